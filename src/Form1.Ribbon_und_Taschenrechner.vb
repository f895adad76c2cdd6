' Handles the ribbon commands of the banking form and runs a small calculator in the same partial
' class. Most ribbon handlers switch XtraTabControlme to the page that belongs to the chosen
' ribbon page, store user choices in My.Settings, or pass the selected grid rows' IDs to form
' methods for SEPA transfers and direct debits. The balance refresh asks each synchronised FinTS
' contact for the balance of its first account and writes each returned balance through
' KontostandEintragen. Database changes go through access.ACCESSAusführen with positional OleDb
' parameters, and laden() then reloads the grids. The calculator keys append characters to
' tb_ergebnis, and its TextChanged handler moves each finished operand and operator into
' lbl_rechnung and evaluates it when a line break arrives, sharing state through
' ergebnis_angezeigt.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraTreeList.Nodes
Imports System
Imports Subsembly
Imports Subsembly.FinTS
Imports Subsembly.Swift
Imports System.Xml.Serialization
Imports DevExpress.XtraGrid.Columns
Imports System.Collections.Generic
Imports ClLizenzNET
Imports DevExpress.Spreadsheet
Imports System.Data.OleDb
Imports DevExpress.XtraBars.Ribbon.Gallery
Imports Subsembly.FinTS.Format
Imports DevExpress.XtraBars
Imports DevExpress.XtraCharts

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    ''' <summary>
    ''' Refreshes balances for every contact in fcf that is synchronised, using only the first entry
    ''' of its UPD list and skipping it when that entry has an empty account number. The balance
    ''' order is built for that account and passed to _SendOrder, and its AcctBals are read
    ''' afterwards, so when none came back nothing is entered. Übersicht() sits outside the Try and
    ''' runs even when an exception ends the loop early.
    ''' </summary>
    Private Sub bbi_übersicht_alleAktualisieren_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbi_übersicht_alleAktualisieren.ItemClick

        Try
            For Each objfincontact As FinTS.FinContact In fcf
                If objfincontact.IsSynchronised = True Then
                    Dim kontoinfo As FinTS.FinAcctInfo = objfincontact.UPD(0)
                    If kontoinfo.AcctNo <> String.Empty Then
                        Dim konto As FinTS.FinAcct = kontoinfo.Acct
                        Dim saldo_builder As New FinTS.FinAcctBalBuilder(objfincontact)
                        Dim objKontoSaldo As FinTS.FinAcctBal = saldo_builder.Build(konto, True)
                        _SendOrder(objKontoSaldo, objfincontact, kontoinfo.AcctNo)

                        'Eintragen in das Konto Control

                        If objKontoSaldo.AcctBals IsNot Nothing Then
                            For Each kontostand As FinTS.FinAcctBalResp In objKontoSaldo.AcctBals
                                Dim Datum As String = String.Format("{0:D2}.{1:D2}.{2:D4}", kontostand.CurrentBal.Date.Day, kontostand.CurrentBal.Date.Month, kontostand.CurrentBal.Date.Year)

                                Dim Kontostand_betrag As String = SwiftAmt.Format(kontostand.CurrentBal.Amount, ","c, 2)
                                Dim KS_Vorzeichen As Char = If(kontostand.CurrentBal.IsDebit, "-", "+")
                                Dim Kontonummer_konto = kontostand.Account.AcctNo
                                ' Only the account number and the current balance object are
                                ' handed on for entry into the account control.
                                KontostandEintragen(Kontonummer_konto, kontostand.CurrentBal)
                            Next
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' An exception skips all contacts after the failing one, but the balances already
            ' entered stay in place.
            MessageBox.Show(ex.Message)
        End Try

        Übersicht()
    End Sub
    Private Sub bbi_Kontoauszüge_abrufen_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbi_Kontoauszüge_abrufen.ItemClick
        Kontoauszüge_holen()
    End Sub

    Private Sub bbi_Kontoauszüge_sepa_daueraufträge_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbi_Kontoauszüge_sepa_daueraufträge.ItemClick
        sepa_daueraufträge()
    End Sub

    Private Sub bbi_Kontoauszüge_depot_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbi_Kontoauszüge_depot.ItemClick
        Depotauszug_anfordern()
    End Sub

    Private Sub bbi_Kontoauszüge_drucken_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbi_Kontoauszüge_drucken.ItemClick
        ' The print routine depends on the open tab: page 0 prints through drucken, and pages 1
        ' and 2 print their own grids with a different flag each. Any other page prints nothing.
        Select Case XtraTabControl1.SelectedTabPageIndex
            Case 0
                drucken()
            Case 1
                drucken_grid(GridControl10, False)
            Case 2
                drucken_grid(GridControl9, True)
        End Select

    End Sub

    Private Sub bbi_Kontoauszüge_exportieren_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbi_Kontoauszüge_exportieren.ItemClick
        ' Export exists only for the two grid pages, so on page 0 or any other page the button
        ' does nothing.
        Select Case XtraTabControl1.SelectedTabPageIndex
            Case 1
                export_kontoauszug(GridControl10)
            Case 2
                export_kontoauszug(GridControl9)

        End Select

    End Sub
    ''' <summary>
    ''' When checked, the handler shows the statement list (page 2), widens the first layout column
    ''' to 200 and loads both statement views. When unchecked, it collapses that column to width 0.
    ''' Either way the choice is stored in KS_Checked and saved.
    ''' </summary>
    Private Sub BCI_verwaltung_CheckedChanged(sender As Object, e As ItemClickEventArgs) Handles BCI_verwaltung.CheckedChanged
        If BCI_verwaltung.Checked = True Then
            XtraTabControl1.SelectedTabPageIndex = 2
            TableLayoutPanel1.ColumnStyles(0).Width = 200
            My.Settings.KS_Checked = True
            erw_kontoauszüge_laden()
            ' Lets pending window messages, such as the repaint after the column change, run
            ' before the second load starts.
            Application.DoEvents()
            Kontoauszüge_laden()
        Else
            TableLayoutPanel1.ColumnStyles(0).Width = 0
            My.Settings.KS_Checked = False
        End If

        My.Settings.Save()
    End Sub
    Private Sub bbi_ekonoauszüge_abrufen_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbi_ekonoauszüge_abrufen.ItemClick
        e_kontoauszüge()
    End Sub

    ''' <summary>
    ''' Sends the selected open transfers. A single row goes to sepa_überweisung_2013 and several
    ''' rows go as an ID array to the batch method. Only the first selected handle is checked for
    ''' being negative.
    ''' </summary>
    Private Sub bbi_überwei_ausführen_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbi_überwei_ausführen.ItemClick
        If gv_über_offen.SelectedRowsCount = 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If
        Dim selectedindex() As Integer = gv_über_offen.GetSelectedRows
        If selectedindex(0) < 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If


        If gv_über_offen.SelectedRowsCount > 1 Then
            ' VB array bounds are upper indexes, so SelectedRowsCount - 1 gives exactly one slot
            ' per selected row.
            Dim ausfüh_ids(gv_über_offen.SelectedRowsCount - 1) As String
            For nnn = 0 To gv_über_offen.SelectedRowsCount - 1
                ausfüh_ids(nnn) = gv_über_offen.GetRowCellValue(gv_über_offen.GetSelectedRows()(nnn), "ID")
            Next

            sepa_sammel_überweisung_2013(ausfüh_ids, False, False)
        ElseIf gv_über_offen.SelectedRowsCount = 1 Then
            sepa_überweisung_2013(gv_über_offen.GetRowCellValue(selectedindex(0), "ID"), False)
        End If


    End Sub


    ''' <summary>
    ''' Opens transfer entry through überweisung.starten with the mode "über". The direct debit
    ''' button uses the same entry point with "abbu".
    ''' </summary>
    Private Sub bbi_überwei_neueÜberw_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbi_überwei_neueÜberw.ItemClick
        überweisung.starten("über")
    End Sub

    Private Sub bbi_überwei_Überw_bearbeiten_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbi_überwei_Überw_bearbeiten.ItemClick
        überweisung_bearbeiten()
    End Sub


    ''' <summary>
    ''' Deletes the selected open transfers by ID, running one DELETE per row after a system-modal
    ''' confirmation.
    ''' </summary>
    Private Sub bbi_überwei_löschen_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbi_überwei_löschen.ItemClick
        If gv_über_offen.SelectedRowsCount = 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If

        Dim selectedindex() As Integer = gv_über_offen.GetSelectedRows
        If selectedindex(0) < 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If

        ' Every selected row is deleted.
        If MsgBox("Wollen sie wirklich ihre Auswahl löschen?", MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal) = MsgBoxResult.Yes Then
            For Each zeile In selectedindex
                Dim ID As String = gv_über_offen.GetRowCellValue(zeile, "ID")
                access.ACCESSAusführen("delete from Bank where id = ?", New OleDbParameter("@ID", ID))
            Next
        End If
        ' Reloads whether or not the user confirmed the deletion.
        laden()
    End Sub


    ''' <summary>
    ''' Copies the first selected completed transfer back into the open table Bank so it can be sent
    ''' again. Any further selected rows are ignored.
    ''' </summary>
    Private Sub bbi_überwei_inOffenkopieren_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbi_überwei_inOffenkopieren.ItemClick
        If GridView2.SelectedRowsCount = 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If

        Dim selectedindex() As Integer = GridView2.GetSelectedRows
        If selectedindex(0) < 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If

        Dim ID As String = GridView2.GetRowCellValue(selectedindex(0), "ID")
        ' The aliases fix the column order that the insert below reads by index: item 0 is ID,
        ' items 1 to 8 are the recipient and sender fields, 9 is the entry date, 10 is
        ' debit_remitt and 11 is execute_date.
        Dim dttb As DataTable = access.ACCESSAusführen("select ID,empName as An_Name,empaccnr as An_Kontonummer,empblz as An_Bankleitzahl,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,datum as Eintragsdatum,debit_remitt,execute_date from Bank_erledigt where ID = ?", New OleDbParameter("@ID", ID.ToString))
        ' OleDb matches "?" placeholders by position, not by parameter name, so the parameter
        ' objects must stay in the same order as the column list. The old entry date and
        ' debit_remitt are not copied: datum becomes today and debit_remitt is written as the
        ' literal 4.
        access.ACCESSAusführen("Insert into Bank (empName,empaccnr,empblz,betrag,ueberwzweck1,ueberwzweck2,name,konummer,datum,debit_remitt,execute_date) Values (?,?,?,?,?,?,?,?,?,4,?)",
                               New OleDbParameter("@empName", dttb.Rows(0).Item(1)),
                               New OleDbParameter("@empaccnr", dttb.Rows(0).Item(2)),
                               New OleDbParameter("@empblz", dttb.Rows(0).Item(3)),
                               New OleDbParameter("@betrag", dttb.Rows(0).Item(4)),
                               New OleDbParameter("@ueberwzweck1", dttb.Rows(0).Item(5)),
                               New OleDbParameter("@ueberwzweck2", dttb.Rows(0).Item(6)),
                               New OleDbParameter("@name", dttb.Rows(0).Item(7)),
                               New OleDbParameter("@konummer", dttb.Rows(0).Item(8)),
                               New OleDbParameter("@datum", Date.Now.Date),
                               New OleDbParameter("@execute_date", dttb.Rows(0).Item(11)))
        laden()
    End Sub

    ''' <summary>
    ''' Sends the selected direct debits in the same way as transfers, with GridView4 as the source.
    ''' Several rows go to the batch method and one row goes to sepa_lastschrift_2013.
    ''' </summary>
    Private Sub bbi_lastschrift_ausführen_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbi_lastschrift_ausführen.ItemClick
        If GridView4.SelectedRowsCount = 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If
        Dim selectedindex() As Integer = GridView4.GetSelectedRows
        If selectedindex(0) < 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If

        If GridView4.SelectedRowsCount > 1 Then
            Dim ausfüh_ids(GridView4.SelectedRowsCount - 1) As String
            For nnn = 0 To GridView4.SelectedRowsCount - 1
                ausfüh_ids(nnn) = GridView4.GetRowCellValue(GridView4.GetSelectedRows()(nnn), "ID")
            Next
            sepa_sammel_lastschrift_2013(ausfüh_ids, False)
        ElseIf GridView4.SelectedRowsCount = 1 Then
            sepa_lastschrift_2013(GridView4.GetRowCellValue(selectedindex(0), "ID"))
        End If
    End Sub

    Private Sub bbi_lastschrift_neu_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbi_lastschrift_neu.ItemClick
        überweisung.starten("abbu")
    End Sub

    Private Sub bbi_lastschrift_bearbeiten_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbi_lastschrift_bearbeiten.ItemClick
        lastschrift_bearbeiten()
    End Sub
    Private Sub RibbonControl1_SelectedPageChanged(sender As Object, e As EventArgs) Handles RibbonControl1.SelectedPageChanged
        select_tabcontrol()
    End Sub
    ''' <summary>
    ''' Maps the selected ribbon page, by name, to a tab index of XtraTabControlme. Unlisted page
    ''' names leave the tab unchanged, and any exception is swallowed without a message.
    ''' </summary>
    Private Sub select_tabcontrol()
        Try

            Select Case RibbonControl1.SelectedPage.Name
                Case "RibbonPage_übersicht"
                    XtraTabControlme.SelectedTabPageIndex = 10
                Case "RibbonPage_Kontoauszüge"
                    ' lade_kontoauszüge is raised while both date editors are set and lowered
                    ' before the one explicit Kontoauszüge_laden call.
                    lade_kontoauszüge = True
                    XtraTabControlme.SelectedTabPageIndex = 2
                    ' The default range runs from the first day of the current month to now. For
                    ' example, on the 17th it covers days 1 to 17.
                    bei_kontoauszüge_datum_start.EditValue = New Date(DateTime.Now.Year, DateTime.Now.Month, 1)
                    bei_kontoauszüge_datum_ende.EditValue = DateTime.Now
                    lade_kontoauszüge = False
                    Application.DoEvents()
                    Kontoauszüge_laden()
                Case "RibbonPage_EKontoauszüge"
                    XtraTabControlme.SelectedTabPageIndex = 11
                    gv_e_Kontoauszüge_aktualisieren()
                Case "RibbonPage_Überweisung"
                    ' Clearing the "show completed" toggle makes entering the page always show the
                    ' open list first: page 0 for transfers and page 3 for direct debits.
                    BCI_AbgeschÜberw_anzeigen.Checked = False
                    XtraTabControlme.SelectedTabPageIndex = 0
                Case "RibbonPage_lastschrift"
                    BCI_AbgeschÜberw_anzeigen.Checked = False
                    XtraTabControlme.SelectedTabPageIndex = 3
            End Select
        Catch ex As Exception

        End Try
    End Sub
    Private Sub BBI_Einstellungen_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BBI_Einstellungen.ItemClick
        XtraTabControlme.SelectedTabPageIndex = 8
    End Sub


    Private Sub BarButtonItem3_ItemClick_1(sender As Object, e As ItemClickEventArgs) Handles BarButtonItem3.ItemClick
        FORM_AFSADMIN.Run()
    End Sub

    Private Sub BarButtonItem4_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItem4.ItemClick
        Me.Close()
    End Sub

    ''' <summary>
    ''' One-shot timer: it stops itself and then hides the status bar.
    ''' </summary>
    Private Sub timer_fehler_Tick(sender As Object, e As EventArgs) Handles timer_fehler.Tick
        timer_fehler.Stop()
        RibbonStatusBar1.Visible = False

    End Sub

    ''' <summary>
    ''' Switches between open and completed lists: on the transfer page, checked gives page 1 and
    ''' unchecked gives page 0. On any other ribbon page, checked gives page 4 and unchecked gives
    ''' page 3.
    ''' </summary>
    Private Sub BCI_AbgeschÜberw_anzeigen_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BCI_AbgeschÜberw_anzeigen.ItemClick
        If BCI_AbgeschÜberw_anzeigen.Checked = True Then
            If RibbonControl1.SelectedPage.Name = "RibbonPage_Überweisung" Then
                XtraTabControlme.SelectedTabPageIndex = 1
            Else
                XtraTabControlme.SelectedTabPageIndex = 4
            End If
        Else
            If RibbonControl1.SelectedPage.Name = "RibbonPage_Überweisung" Then
                XtraTabControlme.SelectedTabPageIndex = 0
            Else
                XtraTabControlme.SelectedTabPageIndex = 3
            End If
        End If
    End Sub


    ''' <summary>
    ''' A new account choice reloads the list of the current page, but only on the statement and
    ''' e-statement pages. It then stores the bank's ContactName and the account in My.Settings
    ''' without calling Save here.
    ''' </summary>
    Private Sub bei_ekonoauszüge_Kontowählen_EditValueChanged(sender As Object, e As EventArgs) Handles bei_ekonoauszüge_Kontowählen.EditValueChanged
        Try


            Select Case RibbonControl1.SelectedPage.Name
                Case "RibbonPage_übersicht"

                Case "RibbonPage_Kontoauszüge"
                    Kontoauszüge_laden()
                    ' EditValue of the bank picker is cast to FinContact, so the picker must hold
                    ' contact objects.
                    Dim bank As FinContact = bei_ekonoauszüge_bankwählen.EditValue
                    My.Settings.Ausgewählte_bank = bank.ContactName
                    My.Settings.Ausgewähltes_Konto = bei_ekonoauszüge_Kontowählen.EditValue
                Case "RibbonPage_EKontoauszüge"
                    gv_e_Kontoauszüge_aktualisieren()
                    Dim bank As FinContact = bei_ekonoauszüge_bankwählen.EditValue
                    My.Settings.Ausgewählte_bank = bank.ContactName
                    My.Settings.Ausgewähltes_Konto = bei_ekonoauszüge_Kontowählen.EditValue
                Case "RibbonPage_Überweisung"

                Case "RibbonPage_lastschrift"

            End Select
        Catch ex As Exception
            ' Errors from reloading or from reading the bank are shown with the caption "bei
            ' eKonto".
            MessageBox.Show(ex.Message, "bei eKonto")
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user choose the storage folder for statements, starting at the stored path. The
    ''' setting changes and is saved only when the dialog returns OK.
    ''' </summary>
    Private Sub BarButtonItem5_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItem5.ItemClick
        Dim myfolderbrowser As New FolderBrowserDialog
        myfolderbrowser.Description = "Wo sollen die Kontoauszüge abgelegt werden?"
        myfolderbrowser.SelectedPath = My.Settings.Kontoauszüge_pfad
        If myfolderbrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
            My.Settings.Kontoauszüge_pfad = myfolderbrowser.SelectedPath
            My.Settings.Save()

        End If
    End Sub

    ''' <summary>
    ''' The chosen statement format is written and saved on every change of the editor.
    ''' </summary>
    Private Sub BarEditItem4_EditValueChanged(sender As Object, e As EventArgs) Handles BarEditItem4.EditValueChanged
        My.Settings.Kontoauszug_format = BarEditItem4.EditValue
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Processes every change of the calculator input. A finished operand and its operator move to
    ''' lbl_rechnung, and a line break evaluates the whole lbl_rechnung strictly from left to right,
    ''' with no operator precedence. Example: typing "12+" moves "12+" to the label, then "5" and
    ''' Enter give label "12+5", which evaluates to 17 shown in tb_ergebnis.
    ''' </summary>
    Private Sub tb_ergebnis_TextChanged(sender As Object, e As EventArgs) Handles tb_ergebnis.TextChanged
        Dim mytext As String = tb_ergebnis.Text
        Dim zu_rechnen As String = "0123456789+-*/," & vbCrLf
        Try
            ' A label still holding "Rechnung:" text is cleared before the first real input is
            ' recorded.
            If lbl_rechnung.Text.Contains("Rechnung:") Then lbl_rechnung.Text = String.Empty
            ' After a result has been shown, the next change moves the whole text, result plus the
            ' new key, into the label. Example: result 17 followed by "+" starts the next
            ' calculation as "17+".
            If ergebnis_angezeigt = True Then
                ergebnis_angezeigt = False
                lbl_rechnung.Text = mytext
                mytext = String.Empty
            End If
            ergebnis_angezeigt = False
            'andere buchstaben aus Text enfernen
            For Each Zeichen As Char In mytext
                ' Removes every character outside digits, the four operators, the comma and CR/LF.
                ' Replace drops all copies of a character at once.
                If Not zu_rechnen.Contains(Zeichen) Then
                    mytext = mytext.Replace(Zeichen, String.Empty)
                End If
            Next

            'Wenn Text etwas enthält
            If mytext.Length > 0 Then
                'Erstes Zeichen, wenn 0 wegmachen
                If mytext(0) = "0" Then mytext = mytext.Remove(0, 1)
                '/ dividieren
                Dim teilen As Integer = mytext.IndexOf("/")
                ' The check is greater than 0, not 0 or more, so an operator typed first stays in
                ' the box. This is how a leading minus stays with its number, as in "-5".
                If teilen > 0 Then
                    lbl_rechnung.Text += mytext.Substring(0, teilen + 1)
                    mytext = String.Empty
                End If
                'multiplizieren
                Dim multiplizieren As Integer = mytext.IndexOf("*")
                If multiplizieren > 0 Then
                    lbl_rechnung.Text += mytext.Substring(0, multiplizieren + 1)
                    mytext = String.Empty
                End If

                'subtrahieren
                Dim subtrahieren As Integer = mytext.IndexOf("-")
                If subtrahieren > 0 Then
                    lbl_rechnung.Text += mytext.Substring(0, subtrahieren + 1)
                    mytext = String.Empty
                End If
                'addieren
                Dim addieren As Integer = mytext.IndexOf("+")
                If addieren > 0 Then
                    lbl_rechnung.Text += mytext.Substring(0, addieren + 1)
                    mytext = String.Empty
                End If

                'Enter
                Dim enter As Integer = mytext.IndexOf(vbCrLf)


                ' A line break with nothing before it is simply dropped, so Enter on an empty
                ' entry does not evaluate.
                If enter = 0 Then
                    mytext = mytext.Replace(vbCrLf, String.Empty)

                ElseIf enter > 0 Then
                    ' Cuts the last two characters, which assumes the CR/LF pair was the final
                    ' input.
                    mytext = mytext.Remove(mytext.Length - 2)
                    lbl_rechnung.Text += mytext

                    ' return value
                    Dim erste_zahl As Boolean = True
                    Dim retValue As Double = 0.0
                    ' temporare strings
                    Dim tmpNo As String = String.Empty
                    Dim tmpOp As String = String.Empty
                    Dim ergebnistext As String = lbl_rechnung.Text
                    For Each zeichen As Char In ergebnistext

                        ' A minus joins the number only as its sign, before the first operator
                        ' and before any digit. For example, "-5*2" gives -10 and "9-12" gives -3.
                        If IsNumeric(zeichen) Or zeichen = "," Or erste_zahl And tmpNo = "" And zeichen = "-" Then
                            tmpNo += zeichen.ToString()
                        Else
                            If erste_zahl Then
                                retValue = Convert.ToDouble(tmpNo)
                                tmpOp = zeichen
                                tmpNo = String.Empty
                                erste_zahl = False
                            Else
                                ' Each later operator applies the previous operator to the number
                                ' just finished. Example: "2+3*4" gives (2+3)*4 = 20.
                                Select Case tmpOp
                                    Case "+"
                                        retValue = retValue + Convert.ToDouble(tmpNo)
                                    Case "-"
                                        retValue = retValue - Convert.ToDouble(tmpNo)
                                    Case "*"
                                        retValue = retValue * Convert.ToDouble(tmpNo)
                                    Case "/"
                                        ' Double division by zero yields infinity instead of
                                        ' throwing, so "5/0" does not reach the catch.
                                        retValue = retValue / Convert.ToDouble(tmpNo)
                                End Select

                                tmpOp = zeichen
                                tmpNo = String.Empty
                            End If
                        End If
                    Next
                    ' The last number has no operator after it, so the loop cannot apply it and it
                    ' is applied here.
                    Select Case tmpOp
                        Case "+"
                            retValue = retValue + Convert.ToDouble(tmpNo)
                        Case "-"
                            retValue = retValue - Convert.ToDouble(tmpNo)
                        Case "*"
                            retValue = retValue * Convert.ToDouble(tmpNo)
                        Case "/"
                            retValue = retValue / Convert.ToDouble(tmpNo)
                    End Select

                    ' The result becomes the new input, and the flag makes the next change carry
                    ' it into the label.
                    mytext = retValue.ToString()
                    ergebnis_angezeigt = True
                    tb_ergebnis.SelectionStart = mytext.Length
                End If

            End If
        Catch ex As Exception
            ' Any parse failure clears the pending calculation and shows "0".
            lbl_rechnung.Text = String.Empty
            mytext = "0"
        End Try

        tb_ergebnis.Text = mytext
    End Sub

    ''' <summary>
    ''' Resets both the input and the pending calculation.
    ''' </summary>
    Private Sub SimpleButton29_Click(sender As Object, e As EventArgs) Handles SimpleButton29.Click
        tb_ergebnis.Text = "0"
        lbl_rechnung.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Each calculator key appends its character, and the TextChanged handler then does the
    ''' parsing.
    ''' </summary>
    Private Sub SimpleButton3_Click(sender As Object, e As EventArgs) Handles SimpleButton3.Click
        tb_ergebnis.Text &= "1"

    End Sub

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        tb_ergebnis.Text &= "2"
    End Sub

    Private Sub SimpleButton5_Click(sender As Object, e As EventArgs) Handles SimpleButton5.Click
        tb_ergebnis.Text &= "3"
    End Sub

    Private Sub SimpleButton8_Click_2(sender As Object, e As EventArgs) Handles SimpleButton8.Click
        tb_ergebnis.Text &= "4"
    End Sub

    Private Sub SimpleButton9_Click_2(sender As Object, e As EventArgs) Handles SimpleButton9.Click
        tb_ergebnis.Text &= "5"
    End Sub

    Private Sub SimpleButton11_Click_2(sender As Object, e As EventArgs) Handles SimpleButton11.Click
        tb_ergebnis.Text &= "6"
    End Sub

    Private Sub SimpleButton21_Click(sender As Object, e As EventArgs) Handles SimpleButton21.Click
        tb_ergebnis.Text &= "7"
    End Sub

    Private Sub SimpleButton22_Click(sender As Object, e As EventArgs) Handles SimpleButton22.Click
        tb_ergebnis.Text &= "8"
    End Sub

    Private Sub SimpleButton23_Click(sender As Object, e As EventArgs) Handles SimpleButton23.Click
        tb_ergebnis.Text &= "9"
    End Sub

    Private Sub SimpleButton24_Click(sender As Object, e As EventArgs) Handles SimpleButton24.Click
        tb_ergebnis.Text &= "+"
    End Sub

    Private Sub SimpleButton26_Click(sender As Object, e As EventArgs) Handles SimpleButton26.Click
        tb_ergebnis.Text &= "*"
    End Sub

    Private Sub SimpleButton31_Click(sender As Object, e As EventArgs) Handles SimpleButton31.Click
        tb_ergebnis.Text &= "0"
    End Sub

    Private Sub SimpleButton25_Click(sender As Object, e As EventArgs) Handles SimpleButton25.Click
        tb_ergebnis.Text &= "-"
    End Sub

    Private Sub SimpleButton27_Click(sender As Object, e As EventArgs) Handles SimpleButton27.Click
        tb_ergebnis.Text &= "/"
    End Sub

    Private Sub SimpleButton28_Click(sender As Object, e As EventArgs) Handles SimpleButton28.Click
        ' The Enter key appends CR/LF, which is the line break that TextChanged treats as the
        ' request to evaluate.
        tb_ergebnis.Text &= vbCrLf
    End Sub

    ''' <summary>
    ''' Appends only calculator characters to the input, turning the Enter key (CR) into the CR/LF
    ''' pair that TextChanged looks for. The caret is then moved to the end so the next input
    ''' follows the existing text.
    ''' </summary>
    Private Sub tb_ergebnis_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tb_ergebnis.KeyPress
        Dim zu_rechnen As String = "0123456789+-*/," & vbCrLf
        Dim mystringchar As String = e.KeyChar.ToString
        If zu_rechnen.Contains(mystringchar) Then
            If e.KeyChar = vbCr Then
                tb_ergebnis.Text &= vbCrLf
            Else
                tb_ergebnis.Text &= mystringchar

            End If
        End If
        tb_ergebnis.SelectionStart = tb_ergebnis.Text.Length
    End Sub
End Class
