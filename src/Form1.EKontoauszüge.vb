Imports System.Security.Cryptography
Imports DevExpress.Charts.Native
Imports DevExpress.LookAndFeel
Imports DevExpress.Utils.DirectXPaint.Svg
Imports DevExpress.XtraNavBar
Imports Subsembly

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

#Region "Rechteverwaltung"
    ''' <summary>
    ''' Enables the rights-management controls when CheckEdit7 is checked and disables the same set
    ''' otherwise. When enabling, SimpleButton6 is clicked in code, but only if lbc_mitarbeiter has
    ''' no items yet.
    ''' </summary>
    Private Sub rechte_akti_deakti()
        If CheckEdit7.Checked Then
            lbc_mitarbeiter.Enabled = True
            SimpleButton6.Enabled = True
            SimpleButton2.Enabled = True
            GroupControl9.Enabled = True
            GroupControl10.Enabled = True
            SimpleButton1.Enabled = True
            LabelControl1.Enabled = True
            ' PerformClick runs SimpleButton6's Click handlers as if the user had pressed it. It
            ' is skipped when the list already has entries.
            If lbc_mitarbeiter.Items.Count = 0 Then SimpleButton6.PerformClick()
        Else
            lbc_mitarbeiter.Enabled = False
            SimpleButton6.Enabled = False
            SimpleButton2.Enabled = False
            GroupControl9.Enabled = False
            GroupControl10.Enabled = False
            SimpleButton1.Enabled = False
            LabelControl1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Returns whether rights management is on. A stored file is read first. If the file is
    ''' missing, the Rechteverwaltung table decides, and that result is written to the file, so
    ''' later calls read the file and no longer query the table.
    ''' </summary>
    Private Function Rechteverwaltung_auslesen() As Boolean
        Dim Datei_Pfad = IO.Path.Combine(settings_ordner, "Banking.dll")
        'Ist Datei vorhanden?
        If IO.File.Exists(Datei_Pfad) Then
            Dim Wert As String = String.Empty
            'Einlesen des Wertes
            Dim FS As New IO.FileStream(Datei_Pfad, IO.FileMode.Open)
            Dim SR As New IO.StreamReader(FS)
            ' The whole file content is compared. Any text other than the get_md5 result of
            ' "True", including an empty file, gives False.
            Wert = SR.ReadToEnd()
            SR.Close()
            FS.Close()
            'Überprüfen ob der Wert dem Hash von "True" entspricht
            If Wert = get_md5("True") Then
                Return True
            Else
                Return False
            End If
        Else
            'Datei ist noch nicht vorhanden
            Dim rv As DataTable = access.ACCESSAusführen("select * from Rechteverwaltung")
            ' Any row at all in Rechteverwaltung counts as enabled.
            If rv.Rows.Count > 0 Then
                Rechteverwaltung_aktivieren(True)
                Return True
            Else
                Rechteverwaltung_aktivieren(False)
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Writes the get_md5 text of Boolean.ToString, which is "True" or "False". FileMode.Create
    ''' truncates an existing file, so the file only ever holds the latest value.
    ''' </summary>
    Private Sub Rechteverwaltung_aktivieren(value As Boolean)
        Dim Datei_Pfad = IO.Path.Combine(settings_ordner, "Banking.dll")
        Dim FS As New IO.FileStream(Datei_Pfad, IO.FileMode.Create)
        Dim SW As New IO.StreamWriter(FS)
        SW.Write(get_md5(value.ToString))
        SW.Close()
        FS.Close()
    End Sub
#End Region

#Region "Elektronische Kontoauszüge"
    Private Sub NavBarItem32_LinkClicked(sender As Object, e As NavBarLinkEventArgs)

    End Sub

    ''' <summary>
    ''' Asks the bank for all SEPA standing orders of the selected account. Each one is printed into
    ''' statementTextBox as Name, BIC, IBAN, Amount, EndToEnd and RemittanceInformation lines,
    ''' followed by a blank line.
    ''' </summary>
    Private Sub sepa_daueraufträge()
        ''Sicherstellen das die Textbox upgedated wird 
        statementTextBox.Clear()

        Dim contact As FinTS.FinContact = bei_ekonoauszüge_bankwählen.EditValue

        ' Use the user parameters and account information to build an order
        ' (job in FinTS jargon) to request the standing orders of a customer account.
        ' This transaction still goes to the bank, so we need an authorised
        ' account for this to work.

        Dim bankzugang As String = String.Empty
        ' A null bank selection throws here. The exception is swallowed, so bankzugang stays empty
        ' and the check below reports it.
        Try
            bankzugang = contact.ContactName
        Catch ex As Exception

        End Try
        Dim Kontonummer As String = String.Empty
        Try
            Kontonummer = bei_ekonoauszüge_Kontowählen.EditValue
        Catch ex As Exception

        End Try

        ' In Visual Basic, Nothing compares equal to String.Empty, so an unselected account is
        ' also caught by these checks.
        If bankzugang = String.Empty Then ms_fehler("Bitte ein gültiges Konto auswählen") : Exit Sub
        If Kontonummer = String.Empty Then ms_fehler("Bitte ein gültiges Konto auswählen") : Exit Sub

        ' This lookup is outside the Try. If it yields Nothing, the failure happens at
        ' acctInfo.Acct below and is shown by the outer Catch.
        Dim acctInfo As FinTS.FinAcctInfo =
    contact.UPD.FindAccount(Kontonummer)

        Dim orderBuilder As FinTS.FinSepaAllStoBuilder =
  New FinTS.FinSepaAllStoBuilder(contact)

        Try
            Dim order As FinTS.FinSepaAllSto =
  orderBuilder.Build(acctInfo.Acct, Nothing, Nothing, 0, Nothing)

            _SendOrder(order, contact, Kontonummer)

            ' If the order was executed (even if unsuccessful), process the
            ' standing orders and show them in the text box.

            If order.Executed Then
                ' Only the first payment information and its first transaction of each standing
                ' order are read. An empty list there throws into the outer Catch and ends the
                ' loop.
                For Each sto In order.AllSepaStos

                    Dim document As Sepa.SepaDocument =
      sto.SepaDocument
                    Dim initiation As Sepa.SepaCreditTransferPaymentInitiation =
      CType(document.Message, Sepa.SepaCreditTransferPaymentInitiation)
                    Dim inf As Sepa.SepaCreditTransferPaymentInformation =
     initiation.PaymentInformations(0)
                    Dim tra As Sepa.SepaCreditTransferTransactionInformation =
     inf.TransactionInformations(0)


                    ' A field that fails here shows a message and moves on to the next standing
                    ' order. Lines already appended for this one stay in the box.
                    Try
                        Me.statementTextBox.AppendText("Name:" & vbTab & tra.Creditor.Name)
                        Me.statementTextBox.AppendText(vbCrLf)
                        Me.statementTextBox.AppendText("BIC:" & vbTab & tra.CreditorAgentBIC.ToString())
                        Me.statementTextBox.AppendText(vbCrLf)
                        Me.statementTextBox.AppendText("IBAN:" & vbTab & tra.CreditorAccountIBAN.ToString())
                        Me.statementTextBox.AppendText(vbCrLf)
                        Me.statementTextBox.AppendText("Amount:" & vbTab & tra.Amount.ToString())
                        Me.statementTextBox.AppendText(vbCrLf)
                        Me.statementTextBox.AppendText("EndToEnd:" & vbTab & tra.EndToEndId)
                        Me.statementTextBox.AppendText(vbCrLf)
                        Me.statementTextBox.AppendText("RemittanceInformation:" & vbTab & tra.RemittanceInformation)
                        Me.statementTextBox.AppendText(vbCrLf)
                        Me.statementTextBox.AppendText(vbCrLf)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "Sepa")
                    End Try
                Next
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Exception")
        Finally
            ' Finally restores the cursor and re-enables the form on every path through the Try,
            ' including exceptions.
            Me.Cursor = Cursors.Default

            Me.Enabled = True
        End Try

    End Sub

    Private Sub SimpleButton9_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub NavBarGroup2_CalcGroupClientHeight_2(sender As Object, e As NavBarCalcGroupClientHeightEventArgs)
        ' Runs whenever the navigation group's client height is calculated, not only on a click,
        ' and switches the tab control to page index 14 each time.
        XtraTabControlme.SelectedTabPageIndex = 14
    End Sub

    ''' <summary>
    ''' Fills the bank list from fcf. When there is exactly one contact it is selected, which raises
    ''' EditValueChanged and fills the account list. The method then makes sure a statement folder
    ''' exists and shows the saved format.
    ''' </summary>
    Private Sub lade_e_kontoauszug()
        bei_ekonoauszüge_bankwählen.Edit.Items.Clear()
        For Each fc As FinTS.FinContact In fcf
            bei_ekonoauszüge_bankwählen.Edit.Items.Add(fc)
        Next
        If bei_ekonoauszüge_bankwählen.Edit.Items.Count = 1 Then bei_ekonoauszüge_bankwählen.EditValue = bei_ekonoauszüge_bankwählen.Edit.Items(0)
        gv_e_Kontoauszüge_aktualisieren()


        Dim pfad As String = My.Settings.Kontoauszüge_pfad
        ' An empty or missing folder falls back to StartupPath\Kontoauszüge. The folder is created
        ' and the new path is saved to the settings.
        If pfad = String.Empty Or Not IO.Directory.Exists(pfad) Then
            Dim newpfad = IO.Path.Combine(Application.StartupPath, "Kontoauszüge")
            If Not IO.Directory.Exists(newpfad) Then IO.Directory.CreateDirectory(newpfad)
            My.Settings.Kontoauszüge_pfad = newpfad
            My.Settings.Save()
            pfad = newpfad
        End If

        ' Only the last path segment is shown. For example, "C:\Daten\Kontoauszüge" gives
        ' "Kontoauszüge". A path without "\" gives LastIndexOf -1, so Remove(0, 0) keeps the whole
        ' text.
        BarButtonItem5.Caption = ("Speichern unter: " & pfad.Remove(0, pfad.LastIndexOf("\") + 1))

        BarEditItem4.EditValue = My.Settings.Kontoauszug_format
    End Sub

    Private Sub NavBarItem34_ItemChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub SimpleButton9_Click_1(sender As Object, e As EventArgs)
        e_kontoauszüge()
    End Sub

    Private Sub NavBarItem34_LinkClicked(sender As Object, e As NavBarLinkEventArgs)

    End Sub

    ''' <summary>
    ''' Fetches electronic statements in the configured format, writes each one to the statement
    ''' folder and records it in e_Kontoauszug.
    ''' </summary>
    Private Sub e_kontoauszüge()

        Dim isComplete As Boolean = False

        Dim contact As FinTS.FinContact = bei_ekonoauszüge_bankwählen.EditValue
        ' The ?. operator yields Nothing when no bank is selected. That Nothing equals
        ' String.Empty in the check below.
        Dim bankzugang As String = contact?.ContactName
        Dim Kontonummer As String = bei_ekonoauszüge_Kontowählen.EditValue

        If bankzugang = String.Empty Or Kontonummer = String.Empty Then
            isComplete = False
        Else
            isComplete = True
        End If


        If isComplete = False Then
            MsgBox("Keine gültiges Konto ausgewählt", MsgBoxStyle.SystemModal, Nothing) : Exit Sub
        End If


        Dim acctInfo As FinTS.FinAcctInfo
        Dim _TargetAcct As FinTS.FinAcct

        ' Use the user parameters and account information to build an order
        ' (job in FinTS jargon) to request a statement for a customer account.
        ' This transaction still goes to the bank, so we need an authorised
        ' account for this to work.
        Try
            If contact.ContactName = Nothing Then ms_fehler("Kein gültiges Konto ausgewählt") : Exit Sub
        Catch ex As Exception
            ms_fehler("Kein gültiges Konto ausgewählt")
            Exit Sub
        End Try

        acctInfo = contact.UPD.FindAccount(bei_ekonoauszüge_Kontowählen.EditValue)
        Try
            ' A Nothing account makes this line throw. The Catch then reports the same message as
            ' an empty holder name.
            If acctInfo.AcctHolderName = Nothing Then ms_fehler("Kein gültiges Konto ausgewählt") : Exit Sub
        Catch ex As Exception
            ms_fehler("Kein gültiges Konto ausgewählt")
            Exit Sub
        End Try
        _TargetAcct = acctInfo.Acct

        Try
            Dim orderBuilder As FinTS.FinAcctStmtBuilder = New FinTS.FinAcctStmtBuilder(contact)

            If orderBuilder.IsSupported = False Then
                MsgBox("Ihr Konto unterstützt leider keine elektronischen Kontoauszüge." & vbNewLine & "Bitte Synchronisieren Sie das Konto erneut oder wenden Sie sich an Ihre Bank.", vbInformation, Nothing)
                Exit Sub
            End If

            Dim format As FinTS.FinAcctStmtFormat
            ' Any setting text other than these three cases leaves format at the enum's default
            ' zero value.
            Select Case My.Settings.Kontoauszug_format
                Case "PDF"
                    format = FinTS.FinAcctStmtFormat.Pdf
                Case "MT940"
                    format = FinTS.FinAcctStmtFormat.Mt940
                Case "ISO8583"
                    format = FinTS.FinAcctStmtFormat.Iso8583
            End Select

            Dim order As FinTS.FinAcctStmtOrder = orderBuilder.Build(
                _TargetAcct, format, 0, 0, 0, String.Empty)

            ' Send the order to the bank and wait for a reply (may take a while)
            _SendOrder(order, contact, Kontonummer)


            ' If the order was successful, process the  statement files and save them to disk.
            If order.Success Then
                ' StmtNo is declared outside the loop. A non-numeric InputBox answer keeps the
                ' previous statement's number, or 0 for the first statement.
                Dim StmtNo As Integer
                For i As Integer = 0 To order.AcctStmts.Count - 1
                    Dim statement As FinTS.FinAcctStmt = order.AcctStmts(i)
                    Dim date1 As Date = Date.Now
                    Dim Possible_Number_exists As DataTable
                    ' Looks for this account's statements in the same format, fetched from 1
                    ' January of this year up to tomorrow, with the highest Nummer first. LIKE
                    ' without wildcards acts as an exact match.
                    Possible_Number_exists = access.ACCESSAusführen("Select * from e_Kontoauszug where Kontonummer like ?" &
                                            " and Format = ?" &
                                            " and Abholdatum BETWEEN #" & Date.Now.Year.ToString & " 01 01# and #" &
                                            Date.Now.AddDays(1).ToString("yyyy MM dd") & "# order by Nummer desc",
                                            New OleDb.OleDbParameter("Kontonummer", Kontonummer),
                                            New OleDb.OleDbParameter("Format", My.Settings.Kontoauszug_format))
                    If Possible_Number_exists.Rows.Count = 0 Then 'Noch kein Kontoauszug für dieses Jahr vorhanden
                        If statement.StmtNo = 0 Then ' Keine Nummer vergeben
                            Dim neue_Nummer As String = InputBox("Leider hat die Bank keine Nummer zu dem Kontoauszug mitgegeben." & vbNewLine & "Welche Nummer hat dieser Kontoauszug?",
                                                                                         "Nummer des Kontoauszuges", "1")
                            If IsNumeric(neue_Nummer) Then
                                StmtNo = neue_Nummer
                            End If
                        Else
                            StmtNo = statement.StmtNo
                        End If
                    Else
                        ' Once a number exists this year, the bank's number is ignored. If the
                        ' highest stored Nummer is 7, this statement gets 8. The row inserted
                        ' below is then found on the next pass, so a second statement in the same
                        ' order gets 9.
                        StmtNo = Possible_Number_exists.Rows(0)("Nummer") + 1
                    End If

                    ' Gives the covered period as "dd.MM.yyyy - dd.MM.yyyy", built from the date
                    ' parts only.
                    Dim zeitspanne As String = (New Date(statement.FromDate.Year, statement.FromDate.Month, statement.FromDate.Day)).ToString("dd.MM.yyyy") &
                        " - " & (New Date(statement.ToDate.Year, statement.ToDate.Month, statement.ToDate.Day)).ToString("dd.MM.yyyy")

                    Dim pfad As String
                    ' The name is Kontoauszug, the number, "_", the account, "_", today as
                    ' yyyyMMdd, then the enum name of StmtFormat as the extension. FileMode.Create
                    ' overwrites a file with the same number, account and day.
                    pfad = IO.Path.Combine(My.Settings.Kontoauszüge_pfad, "Kontoauszug" & StmtNo.ToString & "_" & Kontonummer & "_" & Date.Now.ToString("yyyyMMdd") &
                            "." & statement.StmtFormat.ToString)
                    Using file = New IO.FileStream(pfad, IO.FileMode.Create, IO.FileAccess.Write)
                        ' Only Length bytes, starting at Offset, are taken from the shared buffer.
                        file.Write(statement.StmtBuffer.Bytes, statement.StmtBuffer.Offset, statement.StmtBuffer.Length)
                    End Using
                    ' Nummer, Abholdatum and Jahr are concatenated into the SQL. The four "?"
                    ' values are bound by position, so the parameter order must stay Pfad,
                    ' Kontonummer, Format, Zeitspanne.
                    access.ACCESSAusführen("Insert into e_Kontoauszug (Nummer,Abholdatum,Pfad,Kontonummer,Format,Jahr,Zeitspanne)" &
                                      " VALUES (" & StmtNo.ToString & ",#" & date1.ToString("yyyy MM dd") & "#,?,?,?," &
                                      Date.Now.Year & ",?)",
                                      New OleDb.OleDbParameter("Pfad", pfad),
                                      New OleDb.OleDbParameter("Kontonummer", Kontonummer),
                                      New OleDb.OleDbParameter("Format", My.Settings.Kontoauszug_format),
                                      New OleDb.OleDbParameter("Zeitspanne", zeitspanne))
                Next

                ' For each statement file included in the order, save it
                ' to a file in the specified format and directory.

                gv_e_Kontoauszüge_aktualisieren()
            Else
                MsgBox("Es ist ein Fehler aufgetreten")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the account list for the chosen bank. An unsynchronised contact only shows a
    ''' message and leaves the previous account list as it was.
    ''' </summary>
    Private Sub bei_ekonoauszüge_bankwählen_EditValueChanged(sender As Object, e As EventArgs) Handles bei_ekonoauszüge_bankwählen.EditValueChanged
        Dim contact As FinTS.FinContact = bei_ekonoauszüge_bankwählen.EditValue
        Try
            If contact.IsSynchronised = False Then
                MsgBox("Konto nicht gültig") : Exit Sub
            End If
            bei_ekonoauszüge_Kontowählen.EditValue = String.Empty
            bei_ekonoauszüge_Kontowählen.Edit.Items.Clear()
            For Each item As FinTS.FinAcctInfo In contact.UPD
                If item.AcctNo <> Nothing And item.AcctNo <> String.Empty Then
                    ' Only account numbers for which KontoAnzeigen returns True are offered. When
                    ' exactly one remains, it is selected below.
                    If KontoAnzeigen(item.AcctNo) Then bei_ekonoauszüge_Kontowählen.Edit.Items.Add(item.AcctNo)
                End If
            Next
            If bei_ekonoauszüge_Kontowählen.Edit.Items.Count = 1 Then bei_ekonoauszüge_Kontowählen.EditValue = bei_ekonoauszüge_Kontowählen.Edit.Items(0)
        Catch ex As Exception
            ms_fehler(ex.Message)
        End Try

    End Sub

    Private Sub cb_konto_eauszüge_SelectedIndexChanged(sender As Object, e As EventArgs)
        gv_e_Kontoauszüge_aktualisieren()
    End Sub

    Private Sub SimpleButton11_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub FolderBrowserDialog1_HelpRequest(sender As Object, e As EventArgs)

    End Sub
#End Region

End Class
