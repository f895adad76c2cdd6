Imports DevExpress.XtraGrid.Views.Grid
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports Subsembly.FinTS
Imports Subsembly.Sepa

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

#Region "konto_synchro_und Übergabe ans Betriebssystem"
    ''' <summary>
    ''' Refresh reloads the contacts and DoEvents lets the window process pending messages. Every
    ''' unsynchronised contact gets its own error message. The result is True when at least one
    ''' contact is synchronised, and False when fcf is empty.
    ''' </summary>
    Private Function Bankkonto_synchro_cn(ByVal cn As String) As Boolean
        Dim d As Boolean = False
        fcf.Refresh()
        Application.DoEvents()
        For Each fc As FinContact In fcf
            If fc.IsSynchronised = False Then
                ms_fehler("Ihr Kono '" + fc.ContactName + "' ist nicht synchronisiert. Dies können sie im SYRINEX-Bankingadmin nachholen.")
            Else
                d = True
            End If
        Next
        Return d
    End Function

    ''' <summary>
    ''' Dispatches a start argument passed to this instance: "-über" and "-abbu" start überweisung
    ''' with a short code, "-kontoa" shows the overview page and "-neu" reloads the grids. Any other
    ''' argument is imported only when its last dot-separated part is exactly "syrinexB"
    ''' (case-sensitive), e.g. "daten.syrinexB".
    ''' </summary>
    Public Sub ladeneueinstanz(ByVal übergabe As String)
        Select Case übergabe
            Case "-über"
                überweisung.starten("über")
            Case "-abbu"
                überweisung.starten("abbu")
            Case "-kontoa"
                RibbonControl1.SelectedPage = RibbonPage_übersicht
            Case "-neu"
                laden()
            Case Else
                If übergabe.Split(".").Length > 1 AndAlso übergabe.Split(".").Last = "syrinexB" Then
                    lese_afsb(übergabe)
                    laden()
                End If
        End Select
    End Sub

    Private Sub lese_afsb(ByVal pfad As String)
        ' FileMode.Open throws when the file is missing, and nothing here catches that.
        Dim f As New FileStream(pfad, FileMode.Open)
        Dim s As New StreamReader(f)
        Dim inhalt As String = String.Empty
        ' Lines are joined without a separator, so records are delimited only by '%' and fields by
        ' '$', never by line breaks.
        While s.Peek <> -1
            inhalt = inhalt & s.ReadLine
        End While
        s.Close()

        ' The whole file is read before the user is asked. Answering No discards it.
        If MsgBox("Wollen sie die neuen Daten einlesen?", MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal) = MsgBoxResult.Yes Then
            ' Each record needs at least 11 '$' fields. Field 3 is the amount, with its comma
            ' turned into a dot, and field 10 is the type. Every single quote is doubled so the
            ' values can stand inside the quoted SQL literals below.
            Dim saetze() As String = inhalt.Split("%")
            For i = 0 To saetze.Count - 1
                Dim value() As String = saetze(i).Split("$")
                If saetze(i).Length < 1 Then Continue For
                If value.Length < 11 Then Continue For
                value(3) = value(3).Replace(",", ".")
                For j As Integer = 0 To value.Length - 1
                    value(j) = value(j).Replace("'", "''")
                Next

                ' "über", "abbu" and "sepa" go into Bank, "über_f" and "abbu_f" into
                ' Bank_erledigt. Any other type is skipped, and fields after index 10 are ignored.
                Select Case value(10)
                    Case "über"
                        access.ACCESSAusführen("Insert into Bank (empName,empaccnr,empblz,betrag,ueberwzweck1,ueberwzweck2,name,konummer,datum,debit_remitt) Values('" & value(0) & "','" & value(1) & "','" & value(2) & "','" & value(3) & "','" & value(4) & "','" & value(5) & "','" & value(6) & "','" & value(7) & "','" & value(8) & "','" & value(9) & "')")
                    Case "über_f"
                        access.ACCESSAusführen("Insert into Bank_erledigt (empName,empaccnr,empblz,betrag,ueberwzweck1,ueberwzweck2,name,konummer,datum,debit_remitt) Values('" & value(0) & "','" & value(1) & "','" & value(2) & "','" & value(3) & "','" & value(4) & "','" & value(5) & "','" & value(6) & "','" & value(7) & "','" & value(8) & "','" & value(9) & "')")
                    Case "abbu"
                        access.ACCESSAusführen("Insert into Bank (empName,empaccnr,empblz,betrag,ueberwzweck1,ueberwzweck2,name,konummer,datum,debit_remitt) Values('" & value(0) & "','" & value(1) & "','" & value(2) & "','" & value(3) & "','" & value(4) & "','" & value(5) & "','" & value(6) & "','" & value(7) & "','" & value(8) & "','" & value(9) & "')")
                    Case "abbu_f"
                        access.ACCESSAusführen("Insert into Bank_erledigt (empName,empaccnr,empblz,betrag,ueberwzweck1,ueberwzweck2,name,konummer,datum,debit_remitt) Values('" & value(0) & "','" & value(1) & "','" & value(2) & "','" & value(3) & "','" & value(4) & "','" & value(5) & "','" & value(6) & "','" & value(7) & "','" & value(8) & "','" & value(9) & "')")
                    Case "sepa"
                        access.ACCESSAusführen("Insert into Bank (empName,empaccnr,empblz,betrag,ueberwzweck1,ueberwzweck2,name,konummer,datum,debit_remitt) Values('" & value(0) & "','" & value(1) & "','" & value(2) & "','" & value(3) & "','" & value(4) & "','" & value(5) & "','" & value(6) & "','" & value(7) & "','" & value(8) & "','" & value(9) & "')")
                End Select
            Next
        End If
    End Sub
#End Region

#Region "Auszahlen und Ausgaben von offen auf erledigt einfügen"
    ''' <summary>
    ''' Moves one row from Bank to Bank_erledigt. Its execution date is the stored execute_date when
    ''' that lies after today, and now otherwise.
    ''' </summary>
    Private Sub erledigt_umfüllen(ByVal id As Integer)


        ' Only the execute_date column of this result is read.
        Dim dt As DataTable = access.ACCESSAusführen("select ID,empName as An_Name,empaccnr as An_Kontonummer,empblz as An_Bankleitzahl,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,datum as Eintragsdatum,debit_remitt,Art,execute_date,Terminausführung,GläubigerID,Mandat,Mandat_Datum,Lastschriftart from bank where ID =" & id.ToString)
        Dim ausführen As DateTime = New DateTime
        Dim ausführung As String = DateTime.Now.ToString.Split(" ")(0)
        ' When the row or its execute_date is missing, the date part of now (as formatted by the
        ' current culture) is kept.
        Try : ausführung = dt.Rows(0)("execute_date") : Catch ex As Exception : End Try


        Try
            ' The text is split on '.' as day, month and year, and each part is converted to
            ' Integer. Any text not in that form falls to the Catch and uses now.
            Dim d As New DateTime(ausführung.Split(".")(2), ausführung.Split(".")(1), ausführung.Split(".")(0))
            If d > DateTime.Now.Date Then
                ausführen = d
            Else
                ausführen = DateTime.Now
            End If
        Catch ex As Exception
            ausführen = DateTime.Now
        End Try
        ' The row is copied first. The original is deleted only after the copy has been given its
        ' date.
        access.ACCESSAusführen("INSERT INTO bank_erledigt SELECT empName,empaccnr,empblz,betrag,ueberwzweck1,ueberwzweck2,name,konummer,datum,debit_remitt,Art,execute_date,Terminausführung,GläubigerID,Mandat,Mandat_Datum,Lastschriftart from bank WHERE ID =" & id.ToString)
        ' The highest id in Bank_erledigt is taken to be the row just copied.
        Dim dt1 As DataTable = access.ACCESSAusführen("select top 1 id from bank_erledigt order by id desc")
        ' Stores only the date part of the DateTime text, formatted by the current culture.
        access.ACCESSAusführen("update bank_erledigt set execute_date = '" & ausführen.ToString.Split(" ")(0) & "' where id = " & dt1.Rows(0)(0))
        access.ACCESSAusführen("delete from Bank where ID = " & id.ToString)
        laden()
    End Sub

    ''' <summary>
    ''' Like erledigt_umfüllen, but the execution date is always now. GläubigerID, Mandat,
    ''' Mandat_Datum and Lastschriftart are not copied.
    ''' </summary>
    Private Sub erledigt_umfüllen2(ByVal id As Integer)
        Dim ausführen As DateTime = DateTime.Now
        access.ACCESSAusführen("INSERT INTO bank_erledigt SELECT empName,empaccnr,empblz,betrag,ueberwzweck1,ueberwzweck2,name,konummer,datum,debit_remitt,Art,execute_date,Terminausführung from bank WHERE ID =" & id.ToString)
        Dim dt1 As DataTable = access.ACCESSAusführen("select top 1 id from bank_erledigt order by id desc")
        access.ACCESSAusführen("update bank_erledigt set execute_date = '" & ausführen.ToString.Split(" ")(0) & "' where id = " & dt1.Rows(0)(0))
        access.ACCESSAusführen("delete from Bank where ID = " & id.ToString)
        laden()
    End Sub
#End Region

#Region "schreib und lesebefehle"
    ''' <summary>
    ''' FileMode.Create overwrites banken.txt. If the folder cannot be created, the error is shown
    ''' and the file open that follows is not caught here.
    ''' </summary>
    Private Sub schreibe_banken(ByVal inhalt As String) 'schreibt die Datei mit einer liste der konos
        Dim pfad As String = Application.StartupPath & "\BankingTools\db\"
        If Directory.Exists(pfad) = False Then
            Try : Directory.CreateDirectory(pfad)
            Catch ex As Exception
                ms_fehler(ex.Message)
            End Try
        End If
        Dim f As FileStream = New FileStream(Application.StartupPath & "\BankingTools\db\banken.txt", FileMode.Create)
        Dim s As StreamWriter = New StreamWriter(f)
        s.WriteLine(inhalt)
        s.Close()
        f.Close()
    End Sub

    Private Sub excel_lesen()


    End Sub

    ''' <summary>
    ''' Writes the argument as a batch file, runs it without a window and waits for it to finish. It
    ''' then deletes the file and closes the form. Any exception shows its message and leaves the
    ''' form open.
    ''' </summary>
    Private Sub überweisung_ausführen(ByVal argument As String)
        Dim pfad As String = Application.StartupPath & "\BankingTools\db\befehl.bat"
        Try
            Dim pfad2 As String = Application.StartupPath & "\BankingTools\db\"
            If Directory.Exists(pfad2) = False Then
                Try : Directory.CreateDirectory(pfad2)
                Catch ex As Exception
                End Try
            End If
            Dim f As FileStream = New FileStream(pfad, FileMode.Create)
            Dim s As StreamWriter = New StreamWriter(f)
            s.WriteLine(argument)
            s.Close()
            f.Close()

            Dim p As New Diagnostics.ProcessStartInfo
            With p
                .FileName = pfad
                .CreateNoWindow = True
                ' The Verb setting is only used when UseShellExecute is True.
                .Verb = "runas"
                .UseShellExecute = False
            End With

            Dim p2 As New Process
            With p2
                .EnableRaisingEvents = True
                .StartInfo = p
            End With
            p2.Start()
            p2.WaitForExit()
            Kill(pfad)
            Me.Close()
        Catch ex As Exception
            ms_fehler(ex.Message)
            Exit Sub
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Reloads the four payment grids, open and done for debit_remitt 4 and 5, each grouped by
    ''' Von_Name. It then refills the bank combo box from fcf, selects the entry when there is
    ''' exactly one, and calls Übersicht.
    ''' </summary>
    Sub laden()
        Dim prüfenliste As New List(Of Boolean)
        prüfenliste.Add(ordner_prüfen(Application.StartupPath & "\BankingTools\db"))
        prüfenliste.Add(datei_prüfen(Application.StartupPath & "\BankingTools\db\banking.mdb"))


        ' The SQL aliases become the grid column names. Group("Von_Name") and the other code that
        ' reads these columns depend on them.
        gc_über_offen.DataSource = access.ACCESSAusführen("Select ID,empName as An_Name,empaccnr as An_IBAN,empblz as An_BIC,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,Terminausführung,execute_date as Ausführungsdatum,debit_remitt from Bank where debit_remitt = 4")
        gv_über_offen.Columns("Von_Name").Group()
        gv_über_offen.BestFitColumns()

        GridControl2.DataSource = access.ACCESSAusführen("Select ID,empName as An_Name,empaccnr as An_IBAN,empblz as An_BIC,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,Terminausführung,debit_remitt from Bank_erledigt where debit_remitt = 4")
        GridView2.Columns("Von_Name").Group()

        ' iif turns art = 1 into "B2B" and any other value into "Core".
        GridControl3.DataSource = access.ACCESSAusführen("Select ID,empName as An_Name,empaccnr as An_IBAN,empblz as An_BIC,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,datum as Eintragsdatum,debit_remitt,Lastschriftart, iif(art=1,'B2B','Core') as Verfahren from Bank where debit_remitt = 5")
        GridView4.Columns("Von_Name").Group()

        GridControl4.DataSource = access.ACCESSAusführen("Select ID,empName as An_Name,empaccnr as An_IBAN,empblz as An_BIC,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,datum as Eintragsdatum,debit_remitt,Lastschriftart, iif(art=1,'B2B','Core') as Verfahren from Bank_erledigt where debit_remitt = 5")
        GridView6.Columns("Von_Name").Group()
        CType(bei_ekonoauszüge_bankwählen.Edit, DevExpress.XtraEditors.Repository.RepositoryItemComboBox).Items.Clear()

        For Each fc As FinContact In fcf
            CType(bei_ekonoauszüge_bankwählen.Edit, DevExpress.XtraEditors.Repository.RepositoryItemComboBox).Items.Add(fc)
        Next
        If CType(bei_ekonoauszüge_bankwählen.Edit, DevExpress.XtraEditors.Repository.RepositoryItemComboBox).Items.Count = 1 Then bei_ekonoauszüge_bankwählen.EditValue = CType(bei_ekonoauszüge_bankwählen.Edit, DevExpress.XtraEditors.Repository.RepositoryItemComboBox).Items(0)


        Übersicht()
    End Sub

#Region "Pfad prüfungen"
    ''' <summary>
    ''' Returns True only when the folder already existed. A newly created folder returns False, and
    ''' a failed creation shows the error and also returns False.
    ''' </summary>
    Private Function ordner_prüfen(ByVal pfad As String) As Boolean
        Dim d As Boolean = False

        If Directory.Exists(pfad) = True Then
            d = True
        Else
            Try : Directory.CreateDirectory(pfad)
            Catch ex As Exception
                ms_fehler(ex.Message)
                Exit Function
            End Try
        End If
        Return d
    End Function

    ''' <summary>
    ''' Returns whether the file exists, without creating it.
    ''' </summary>
    Private Function datei_prüfen(ByVal pfad As String) As Boolean
        Dim d As Boolean = False
        If File.Exists(pfad) = True Then
            d = True
        Else
            d = False
        End If
        Return d
    End Function
#End Region

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs)

    End Sub

#Region "Überweisen an Dienstleister... in englisch "
    ''' <summary>
    ''' Runs the library's send dialog modally with this form as owner. It then replaces
    ''' BankingTrace.log beside the executable with the dialog's trace and returns the order's
    ''' Success flag.
    ''' </summary>
    Private Function _SendOrder(ByVal aOrder As FinOrder, ByVal acontact As FinContact, ByVal accn As String) As Boolean

        ' Bank account information
        Dim uAcct As Subsembly.FinTS.FinAcctInfo = acontact.UPD.FindAccount(accn)

        ' Abduce customer ID
        Dim sCustID As String = uAcct.CustID
        ' An empty customer ID is passed to the dialog as Nothing instead of "".
        If (sCustID = String.Empty) Then sCustID = Nothing

        ' Execute FinTS dialog
        Me.BringToFront()
        Dim frmscript As Subsembly.FinTS.Forms.FinScriptSendOrder = Subsembly.FinTS.Forms.FinScriptSendOrder.Execute(Me, acontact, aOrder, sCustID)

        ' Write the trace log on disk
        Dim sTracePath As String = System.IO.Path.Combine(Application.StartupPath, "BankingTrace.log")
        ' A trace file that cannot be written is ignored, so logging never blocks the order
        ' result.
        Try
            If (System.IO.File.Exists(sTracePath)) Then System.IO.File.Delete(sTracePath)
            System.IO.File.WriteAllText(sTracePath, frmscript.Trace)
        Catch ex As Exception
        End Try

        ' End
        If (Me.Visible) Then Me.BringToFront()
        Return aOrder.Success

    End Function

    ''' <summary>
    ''' Same dialog as _SendOrder, but the account info is supplied by the caller and no trace log
    ''' is written.
    ''' </summary>
    Public Function _SendOrderSEPA(ByVal aOrder As FinOrder, ByVal acontact As FinContact, ByVal sepa As String, ByVal aAcctInfo As FinAcctInfo) As Boolean

        ' Abduce customer ID
        Dim sCustID As String = aAcctInfo.CustID
        If (sCustID = String.Empty) Then sCustID = Nothing

        ' Execute FinTS dialog
        Subsembly.FinTS.Forms.FinScriptSendOrder.Execute(Me, acontact, aOrder, sCustID)

        ' End
        If (Me.Visible) Then Me.BringToFront()
        Return aOrder.Success

    End Function
#End Region

#Region "Auswahlbank löschen"
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs)
        ' Row handles of the selected rows. An empty selection stops with a message.
        Dim rows() As Integer = gv_über_offen.GetSelectedRows()
        If rows.Length = 0 Then ms_fehler("Bitte einen Datensatz auswählen") : Exit Sub

        If MsgBox("Wollen sie wirklich ihre Auswahl löschen?", MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal) = MsgBoxResult.Yes Then
            For Each row In rows
                ' Deletes by the row's ID value, passed as a parameter.
                access.ACCESSAusführen("delete from Bank where id = ?", New OleDbParameter("@ID", gv_über_offen.GetRowCellValue(row, "ID")))
            Next
        End If

        ' The open grid is rebound even when the user answered No.
        gc_über_offen.DataSource = access.ACCESSAusführen("Select ID,empName as An_Name,empaccnr as An_IBAN,empblz as An_BIC,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,Terminausführung,execute_date as Ausführungsdatum,debit_remitt from Bank where debit_remitt = 4")
    End Sub
#End Region

#Region "Ausgabe der Protokolle"
    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs)

    End Sub
#End Region

    ''' <summary>
    ''' The first line reads "day.month.year day.month.year. text", then spaces, the amount and its
    ''' sign. D2 still prints the full year.
    ''' </summary>
    Friend Function _FormatStatementLine(ByVal aStatementLine As Subsembly.Swift.SwiftStatementLine) As String
        ' Output format simmilar to the original MT940 text version

        Dim sbBuilder As StringBuilder = New StringBuilder

        ' Compose the first line
        Dim sEntryDate As String = String.Format("{0:D2}.{1:D2}.{2:D2}", aStatementLine.EntryDate.Day, aStatementLine.EntryDate.Month, aStatementLine.EntryDate.Year)
        Dim sValueDate As String = String.Format("{0:D2}.{1:D2}.{2:D2}.", aStatementLine.ValueDate.Day, aStatementLine.ValueDate.Month, aStatementLine.ValueDate.Year)

        Dim sEntryText As String = "Sonstige Buchung"
        If (aStatementLine.EntryText <> String.Empty) Then sEntryText = aStatementLine.EntryText
        Dim sAmt As String = Subsembly.Swift.SwiftAmt.Format(aStatementLine.Amount.Value, ","c, 2)
        ' "C" and "RD" give '+', and every other mark gives '-'.
        Dim ch As Char = If(aStatementLine.DebitCreditMark = "C" OrElse aStatementLine.DebitCreditMark = "RD", "+"c, "-"c)

        ' Compose first line
        sbBuilder.Append(sEntryDate)
        sbBuilder.Append(" "c)
        sbBuilder.Append(sValueDate)
        sbBuilder.Append(" "c)
        sbBuilder.Append(sEntryText)
        ' Pads so that text, spaces and amount fill 43 characters, and never pads with fewer than
        ' zero spaces. "Lastschrift" (11) with "12,50" (5) gets 27 spaces.
        sbBuilder.Append(" "c, Math.Max(0, 43 - sEntryText.Length - sAmt.Length))
        sbBuilder.Append(sAmt)
        sbBuilder.Append(ch)
        sbBuilder.Append(ControlChars.NewLine)

        ' Payment purpose
        For Each sLine As String In aStatementLine.PaymtPurpose
            ' Purpose lines are indented 14 spaces and the payee name 23, and an empty line
            ' follows each booking.
            sbBuilder.Append(" "c, 14)
            sbBuilder.Append(sLine)
            sbBuilder.Append(ControlChars.NewLine)
        Next

        ' Payee/Payer Name
        sbBuilder.Append(" "c, 23)
        sbBuilder.Append(aStatementLine.PayeePayerName1)
        sbBuilder.Append(ControlChars.NewLine)

        sbBuilder.Append(ControlChars.NewLine)

        Return sbBuilder.ToString
    End Function

    ''' <summary>
    ''' The bank's own entry text is used when present. Only a Nothing text falls back to a name
    ''' chosen by ZkaTranCode, so an empty string is returned as it is.
    ''' </summary>
    Private Function _GetEntryText(ByVal aStmtLine As Subsembly.Swift.SwiftStatementLine) As String
        ' Anpassen der automatischen Texte von Banken
        Dim etext = aStmtLine.EntryText
        If etext Is Nothing Then
            Select Case aStmtLine.ZkaTranCode
                Case "004", "005"
                    etext = "Lastschrift"
                Case "008"
                    etext = "Dauerauftrag"
                Case "013"
                    etext = "EU-Standardüberweisung"
                Case "020"
                    etext = "Überweisung"
                Case "051"
                    etext = "Überweisungsgutschrift"
                Case "052"
                    etext = "Dauerauftragsgutschrift"
                Case Else
                    etext = "Sonstige Buchung"
            End Select
        End If
        Return etext
    End Function
    ''' <summary>
    ''' Formats a balance as "day.month." plus eight spaces, the text, padding, the amount and its
    ''' sign.
    ''' </summary>
    Friend Function _FormatBalance(ByVal aBal As Subsembly.Swift.SwiftBalance, ByVal sText As String) As String

        Dim sbBuilder As StringBuilder = New StringBuilder

        ' Compose the first line
        Dim sDate As String = String.Format("{0:D2}.{1:D2}.", aBal.Date.Day, aBal.Date.Month)
        Dim sAmt As String = Subsembly.Swift.SwiftAmt.Format(aBal.Amount, ","c, 2)
        Dim ch As Char = If(aBal.IsDebit, "-"c, "+"c)

        ' Compose first line
        sbBuilder.Append(sDate)
        sbBuilder.Append("        ")
        sbBuilder.Append(sText)
        ' sText and sAmt together must not exceed 43 characters, because a negative repeat count
        ' makes Append throw.
        sbBuilder.Append(" "c, 43 - sText.Length - sAmt.Length)
        sbBuilder.Append(sAmt)
        sbBuilder.Append(ch)
        sbBuilder.Append(ControlChars.NewLine)

        Return sbBuilder.ToString

    End Function

End Class
