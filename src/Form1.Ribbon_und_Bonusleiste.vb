Imports System.IO
Imports System.Data.OleDb
Imports Subsembly.FinTS
Imports DevExpress.XtraBars

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    ' Jeder Weg, der das Programm beenden soll, startet timer_close, damit Form1_Load erst endet.
    Private Sub timer_close_Tick(sender As Object, e As EventArgs) Handles timer_close.Tick
        ' Stopping the timer first keeps Close from being called again on a later tick.
        timer_close.Stop()
        Me.Close()
    End Sub

    Private Sub bci_kontoauszüge_zeitraum_CheckedChanged(sender As Object, e As ItemClickEventArgs) Handles bci_kontoauszüge_zeitraum.CheckedChanged
        ' Toggling the item reloads the statements with the current date range.
        Kontoauszüge_laden()
    End Sub

    ' Gegenstück zu Form1_Load, das die Bonusleiste nach Zeige_Bonusleiste ein- oder ausblendet.
    Private Sub BarCheckItem1_CheckedChanged(sender As Object, e As ItemClickEventArgs) Handles BarCheckItem1.CheckedChanged
        NavBarControl1.Visible = BarCheckItem1.Checked
        ' Saving right away keeps the choice even if the program ends abnormally later.
        My.Settings.Zeige_Bonusleiste = BarCheckItem1.Checked
        My.Settings.Save()
    End Sub

    Private Sub bbi_lastschrift_löschen_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbi_lastschrift_löschen.ItemClick
        ' The count check comes before indexing, because GetSelectedRows returns an empty array
        ' when nothing is selected, and selectedindex(0) would then throw.
        If GridView4.SelectedRowsCount = 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If

        Dim selectedindex() As Integer = GridView4.GetSelectedRows
        ' A negative handle is a DevExpress group row, which has no ID cell.
        If selectedindex(0) < 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If

        ' Wie bei den Überweisungen wird jede ausgewählte Zeile gelöscht.
        If MsgBox("Wollen sie wirklich ihre Auswahl löschen?", MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal) = MsgBoxResult.Yes Then
            ' Each row is deleted by its own statement, and the single ? is bound by position to
            ' that row's ID.
            For Each zeile In selectedindex
                Dim ID As String = GridView4.GetRowCellValue(zeile, "ID")
                access.ACCESSAusführen("delete from Bank where id = ?", New OleDbParameter("@ID", ID))
            Next
        End If
        ' The grids reload whether or not the deletion was confirmed.
        laden()
    End Sub

    ' Kopiert eine abgeschlossene Lastschrift als offene (debit_remitt 5) zurück, mit den Feldern,
    ' die sepa_lastschrift_2013 ohne NULL-Prüfung liest.
    Private Sub bbi_lastschrift_inoffnenekopieren_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbi_lastschrift_inoffnenekopieren.ItemClick
        If GridView6.SelectedRowsCount = 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If

        Dim selectedindex() As Integer = GridView6.GetSelectedRows
        If selectedindex(0) < 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If

        ' Only the first selected row is copied, even when several are selected.
        Dim ID As String = GridView6.GetRowCellValue(selectedindex(0), "ID")
        ' This one array builds the select list, the insert column list and the parameter order,
        ' so the ? positions always line up with the columns.
        Dim felder() As String = {"empName", "empaccnr", "empblz", "betrag", "ueberwzweck1", "ueberwzweck2", "name", "konummer", "Art", "execute_date", "Terminausführung", "GläubigerID", "Mandat", "Mandat_Datum", "Lastschriftart"}
        Dim dttb As DataTable = access.ACCESSAusführen("select " & String.Join(",", felder) & " from Bank_erledigt where ID = ?", New OleDbParameter("@ID", ID))
        Dim parameter As New List(Of OleDbParameter)
        For Each feld As String In felder
            ' Rows(0) needs a matching row in Bank_erledigt, and a DBNull cell is passed on as the
            ' parameter value.
            parameter.Add(New OleDbParameter("@" & feld, dttb.Rows(0)(feld)))
        Next
        ' datum wird wie bei den Überweisungen auf heute gesetzt.
        parameter.Add(New OleDbParameter("@datum", Date.Now.Date))
        ' There are sixteen placeholders, one for each of the fifteen fields plus datum, and
        ' debit_remitt is the literal 5.
        access.ACCESSAusführen("Insert into Bank (" & String.Join(",", felder) & ",datum,debit_remitt) Values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,5)", parameter.ToArray())
        laden()
    End Sub

    ' Zinsrechner der Bonusleiste: Kapital x Zinssatz / 100 für ein Jahr, ein Zwölftel für einen Monat.
    Private Sub SimpleButton30_Click(sender As Object, e As EventArgs) Handles SimpleButton30.Click
        Try
            ' CDbl parses with the current culture. For example, Kapital 1000 and Zinssatz 3 give
            ' 30 for a year, and 2.5 for one month.
            Dim zinsen As Double = CDbl(te_zins_kapital.Text) * CDbl(te_zins_zinssatz.Text) / 100
            If rb_zins_einMonat.Checked Then zinsen = zinsen / 12
            te_zins_ergebnis.Text = zinsen.ToString("N2")
        Catch ex As Exception
            ' Any failed conversion ends here, including an empty field.
            ms_fehler("Bitte Kapital und Zinssatz als Zahl eingeben")
        End Try
    End Sub

    ' Die Kommataste des Taschenrechners.
    Private Sub SimpleButton32_Click(sender As Object, e As EventArgs) Handles SimpleButton32.Click
        ' The evaluator in tb_ergebnis_TextChanged reads the comma as part of a number.
        tb_ergebnis.Text &= ","
    End Sub

    ' Nimmt die Verknüpfung auf, die Rechteverwaltung_laden im Autostart-Ordner sucht, oder löscht sie.
    Private Sub SimpleButton33_Click(sender As Object, e As EventArgs) Handles SimpleButton33.Click
        ' SpecialFolder.Startup is the current user's startup folder.
        Dim autostart As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Startup), "ElviLia2019.lnk")
        Try
            ' Whether the shortcut file exists decides the action, and the button caption then
            ' names the opposite action for the next click.
            If File.Exists(autostart) Then
                File.Delete(autostart)
                Me.SimpleButton33.Text = "Programm in " & vbCrLf & "Autostart aufnehmen"
            Else
                ' WScript.Shell is late-bound COM. CreateShortcut only builds the shortcut object,
                ' and Save writes the .lnk file.
                Dim shell As Object = CreateObject("WScript.Shell")
                Dim verknüpfung As Object = shell.CreateShortcut(autostart)
                verknüpfung.TargetPath = Application.ExecutablePath
                verknüpfung.WorkingDirectory = Application.StartupPath
                verknüpfung.Save()
                Me.SimpleButton33.Text = "Programm aus " & vbCrLf & "Autostart löschen"
            End If
        Catch ex As Exception
            ms_fehler(ex.Message)
        End Try
    End Sub

    ' Wie bbi_übersicht_alleAktualisieren, aber nur für den Bankzugang der ausgewählten Zeile.
    Private Sub bbiAlleKontenEinerBank_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiAlleKontenEinerBank.ItemClick
        Dim rows() As Integer = gvKontouebersicht.GetSelectedRows
        ' The length check guards rows(0), and a negative handle marks a group row.
        If rows.Length = 0 OrElse rows(0) < 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If
        Dim bankzugang As String = gvKontouebersicht.GetRowCellValue(rows(0), "Bankzugang").ToString

        Try
            For Each objfincontact As FinContact In fcf
                ' Every synchronised contact with this name is refreshed, each through its first
                ' UPD entry only.
                If objfincontact.ContactName = bankzugang And objfincontact.IsSynchronised = True Then
                    Dim kontoinfo As FinAcctInfo = objfincontact.UPD(0)
                    If kontoinfo.AcctNo <> String.Empty Then
                        Dim objKontoSaldo As FinAcctBal = New FinAcctBalBuilder(objfincontact).Build(kontoinfo.Acct, True)
                        ' _SendOrder runs the balance order, and AcctBals is read only afterwards
                        ' and may be Nothing.
                        _SendOrder(objKontoSaldo, objfincontact, kontoinfo.AcctNo)
                        If objKontoSaldo.AcctBals IsNot Nothing Then
                            For Each kontostand As FinAcctBalResp In objKontoSaldo.AcctBals
                                KontostandEintragen(kontostand.Account.AcctNo, kontostand.CurrentBal)
                            Next
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' One exception ends the loop for the remaining contacts, but Übersicht still runs.
            MessageBox.Show(ex.Message)
        End Try

        Übersicht()
    End Sub

    ' Öffnen die Exportauswahl (Seite 5) für .syrinexB-Dateien, wie die Einträge der Navigationsleiste.
    Private Sub BarButtonItem8_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItem8.ItemClick
        ' Nothing is passed as the event arguments, so the called handler must not read them.
        NavBarItem5_LinkClicked(sender, Nothing)
    End Sub

    Private Sub BarButtonItem9_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItem9.ItemClick
        ' The call is forwarded to the NavBarItem15 handler with the same Nothing arguments.
        NavBarItem15_LinkClicked(sender, Nothing)
    End Sub
End Class
