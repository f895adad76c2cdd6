' Builds a per-user "extended statements" view on GridView3 and keeps its settings as small text
' files under settings_ordner\<Anmeldename>. Categories are files in a Kategorien folder: the file
' name is the category and the content is a colour number. erw_kontoauszüge_laden reads these into
' lo_Kategorien, which the list box drawing and the bulk update both read. Visible columns, the
' grouping column and the footer switch are saved under Kontoauszug_plus when changed and restored
' by the same load. Categories are written to the Kontoauszug table through
' access.ACCESSAusführen, either for the first selected grid row or by text matching, and a FinTS
' balance fetch stores the balance as its own row marked 'Amount'.
Imports Subsembly.FinTS
Imports Subsembly.FinTS.Banks
Imports Subsembly.FinTS.Connection
Imports Subsembly.FinTS.Win32
Imports System.IO
Imports System.Data.OleDb
Imports Subsembly.Zka.Metadata

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

#Region "Erweiterte Kontoauszuege"

    'benötigt das Steuerelement Grid: Kontoauszüge plus
    ' und darin das GridView3
    'Einstellung: Für jeden Anwender umsetzen!

    Sub erw_kontoauszüge_laden()

        Dim ordner As String
        ' Every settings path here starts from the first row of dt_rechte_angemeldet, so a
        ' logged-in user row must exist before any of these handlers run.
        ordner = Path.Combine(settings_ordner, dt_rechte_angemeldet.Rows(0)("Anmeldename"))
        If Not Directory.Exists(ordner) Then
            Directory.CreateDirectory(ordner)
        End If

        ordner = Path.Combine(ordner, "Kategorien")
        ' Defaults are seeded only when the Kategorien folder is missing; an existing but empty
        ' folder stays empty, so deleting every category does not bring the defaults back.
        If Not Directory.Exists(ordner) Then
            Directory.CreateDirectory(ordner)
            ' The number is stored as text and only converted when lbc_kategorien_DrawItem passes
            ' it to Color.FromArgb, so any file placed here must hold an integer.
            File.WriteAllText(Path.Combine(ordner, "Amazon"), "-16711681")
            File.WriteAllText(Path.Combine(ordner, "Geldautomat"), "-8355585")
            File.WriteAllText(Path.Combine(ordner, "Miete"), "-32640")
            File.WriteAllText(Path.Combine(ordner, "Paypal"), "-2461482")
            File.WriteAllText(Path.Combine(ordner, "Tankstelle"), "-32768")

        End If

        ' This method runs more than once, so the lists are emptied first to avoid duplicate
        ' categories and columns.
        lo_Kategorien.Clear()
        clbc_Spalten.Items.Clear()
        cb_kontoauszüge_gruppieren.Items.Clear()

        ' Each file becomes one category, in the order Directory.GetFiles returns them, which that
        ' API does not promise to be sorted.
        For Each datei As String In Directory.GetFiles(ordner)
            Dim name As String = Path.GetFileName(datei)
            Dim farbe As String = File.ReadAllText(datei)
            Dim k As Struc_Kategorien
            k.Name = name
            k.Farbe = farbe
            lo_Kategorien.Add(k)
        Next
        ' The list box is refilled only after lo_Kategorien is complete, because its DrawItem
        ' handler looks up each item's colour in that list by name.
        lb_kategorien_laden()
        For Each spalte As DevExpress.XtraGrid.Columns.GridColumn In GridView3.Columns
            ' The ID column is never offered in the checklist, and the grouping combo only gets
            ' captions of columns visible at this moment, so a hidden column cannot be restored as
            ' the grouping.
            If Not spalte.Name = "ID" Then
                clbc_Spalten.Items.Add(spalte.Caption, spalte.Visible)
                If spalte.Visible Then
                    cb_kontoauszüge_gruppieren.Items.Add(spalte.Caption)
                End If
            End If

        Next

        ordner = Path.Combine(settings_ordner, dt_rechte_angemeldet.Rows(0)("Anmeldename"))
        Dim ordner_program As String = Path.Combine(ordner, "Kontoauszug_plus")
        If Not Directory.Exists(ordner_program) Then
            Directory.CreateDirectory(ordner_program)
        End If

        ' The "group" file holds one caption. Selecting the matching combo entry is what regroups
        ' the grid, through cb_kontoauszüge_gruppieren_SelectedIndexChanged. An empty file, or a
        ' caption no longer offered, leaves the combo unselected.
        ordner_program = Path.Combine(ordner_program, "group")
        If File.Exists(ordner_program) Then
            Dim text As String = File.ReadAllText(ordner_program)
            If Not text = String.Empty Then
                For i = 0 To cb_kontoauszüge_gruppieren.Items.Count - 1
                    If cb_kontoauszüge_gruppieren.Items(i) = text Then
                        cb_kontoauszüge_gruppieren.SelectedIndex = i
                        Exit For
                    End If
                Next

            End If

        End If

        ordner_program = Path.Combine(ordner, "Kontoauszug_plus")
        ordner_program = Path.Combine(ordner_program, "spalten")
        ' The "spalten" file has entries of the form Caption=CheckState;, for example
        ' "Betrag=Checked;Kategorie=Unchecked;". Split leaves an empty last piece after the final
        ' ";", which the empty check skips.
        If File.Exists(ordner_program) Then
            Dim text As String = File.ReadAllText(ordner_program)
            Dim arr As String() = text.Split(";")
            For Each ar As String In arr
                If Not ar = String.Empty Then
                    Dim name As String = ar.Split("=")(0)
                    Dim status As String = ar.Split("=")(1)
                    For i = 0 To clbc_Spalten.Items.Count - 1
                        ' Matching uses the item value, which is the caption added above. Saved
                        ' captions with no item are ignored.
                        If clbc_Spalten.Items(i).Value = name Then
                            ' Only the exact text "Checked" checks an item; any other state name,
                            ' such as "Indeterminate", unchecks it.
                            If status = "Checked" Then
                                clbc_Spalten.Items(i).CheckState = CheckState.Checked
                            Else
                                clbc_Spalten.Items(i).CheckState = CheckState.Unchecked
                            End If
                        End If
                    Next
                End If
            Next

        End If

        ordner = Path.Combine(settings_ordner, dt_rechte_angemeldet.Rows(0)("Anmeldename"))
        ordner_program = Path.Combine(ordner, "Kontoauszug_plus")
        ordner_program = Path.Combine(ordner_program, "show_footer")
        If (File.Exists(ordner_program)) Then
            Dim text As String = File.ReadAllText(ordner_program)
            ' The file holds Boolean.ToString output written by
            ' cb_auszüge_fußzeile_CheckedChanged, so only "True" switches the footer on. A missing
            ' file leaves the checkbox unchanged.
            If text = "True" Then
                cb_auszüge_fußzeile.Checked = True
            Else
                cb_auszüge_fußzeile.Checked = False
            End If
        End If

    End Sub


    ''' <summary>
    ''' Only names go into the list box; the colours are applied per item while drawing.
    ''' </summary>
    Private Sub lb_kategorien_laden()
        lbc_kategorien.Items.Clear()
        For Each k As Struc_Kategorien In lo_Kategorien
            lbc_kategorien.Items.Add(k.Name)
        Next
    End Sub

    Private Sub ks_erweitert_load()
        ' Mirrors the stored KS_Checked setting into BCI_verwaltung; nothing in this region writes
        ' the setting back.
        If My.Settings.KS_Checked Then
            BCI_verwaltung.Checked = True
        Else
            BCI_verwaltung.Checked = False
        End If
    End Sub


    Private Sub SimpleButton7_Click(sender As Object, e As EventArgs) Handles SimpleButton7.Click
        Dim ka As New Kategorie_anlegen
        ' ShowDialog is modal, so the reload runs only after the dialog closes, re-reading the
        ' category folder and rebuilding all three lists.
        ka.ShowDialog()
        erw_kontoauszüge_laden()

    End Sub

    Private Sub SimpleButton13_Click(sender As Object, e As EventArgs) Handles SimpleButton13.Click
        If lbc_kategorien.SelectedIndex > -1 Then
            ' The list item text is used directly as the file name, which matches how
            ' erw_kontoauszüge_laden named the items.
            Dim kategorie As String = lbc_kategorien.Items(lbc_kategorien.SelectedIndex)
            If MsgBox("Wollen Sie die Kategorie " & kategorie & " wirklich löschen?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim ordner As String
                ordner = Path.Combine(settings_ordner, dt_rechte_angemeldet.Rows(0)("Anmeldename"))
                If Not Directory.Exists(ordner) Then
                    Directory.CreateDirectory(ordner)
                End If

                ordner = Path.Combine(ordner, "Kategorien")
                If Not Directory.Exists(ordner) Then
                    Directory.CreateDirectory(ordner)
                End If
                Dim datei As String = Path.Combine(ordner, kategorie)
                If File.Exists(datei) Then
                    ' Only the category file is removed. Rows in Kontoauszug that already carry
                    ' this category keep it until changed by hand or by a bulk run.
                    File.Delete(datei)
                End If

                erw_kontoauszüge_laden()
            End If
        End If

    End Sub


    Private Sub lbc_kategorien_DrawItem(sender As Object, e As DevExpress.XtraEditors.ListBoxDrawItemEventArgs) Handles lbc_kategorien.DrawItem
        ' Linear search by name on every item draw. Items without a matching category keep the
        ' default background, and the colour text is converted to Integer implicitly.
        For Each k As Struc_Kategorien In lo_Kategorien
            If k.Name = e.Item Then
                e.Appearance.BackColor = System.Drawing.Color.FromArgb(k.Farbe)
                Exit For
            End If

        Next

    End Sub

    Private Sub GridView3_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridView3.FocusedRowChanged
        ' Shows the stored category of the first selected row in tb_kategorie, so the textbox
        ' always reflects the row that Kategorie_speichern would write to.
        If GridView3.SelectedRowsCount = 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If
        Dim rows() As Integer
        rows = GridView3.GetSelectedRows()
        If rows(0) < 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If
        Try
            ' DBNull and any read failure both end as an empty textbox, so a missing Kategorie
            ' column does not interrupt row navigation.
            If Not IsDBNull(GridView3.GetRowCellValue(rows(0), "Kategorie")) Then
                Dim kategorie As String = GridView3.GetRowCellValue(rows(0), "Kategorie")
                tb_kategorie.Text = kategorie

            Else
                tb_kategorie.Text = String.Empty
            End If
        Catch ex As Exception
            tb_kategorie.Text = String.Empty
        End Try

    End Sub

    Private Sub lbc_kategorien_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles lbc_kategorien.MouseDoubleClick
        If lbc_kategorien.SelectedIndex < 0 Then Exit Sub
        ' A double-click both fills the textbox and saves at once, so it assigns the clicked
        ' category to the first selected row without any further step.
        tb_kategorie.Text = lbc_kategorien.Items(lbc_kategorien.SelectedIndex)
        Kategorie_speichern()
    End Sub

    ''' <summary>
    ''' Writes tb_kategorie.Text to the database row whose ID is in the first selected grid row,
    ''' then sets the grid cell too, so the view matches without a reload.
    ''' </summary>
    Private Sub Kategorie_speichern()
        If GridView3.SelectedRowsCount = 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If
        Dim rows() As Integer
        rows = GridView3.GetSelectedRows()
        If rows(0) < 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If

        Dim id As String = GridView3.GetRowCellValue(rows(0), "ID")

        ' The ID is read as text and any vbNewLine sequences are stripped before it is bound as a
        ' parameter.
        id = id.Replace(vbNewLine, String.Empty)

        ' OleDb binds parameters by position, not by name, so the category parameter must come
        ' before the ID to match the order of the two "?" placeholders.
        access.ACCESSAusführen("Update Kontoauszug set Kategorie = ? where ID = ?", New OleDbParameter("@Kategorie", tb_kategorie.Text), New OleDbParameter("@ID", id))
        GridView3.SetRowCellValue(rows(0), "Kategorie", tb_kategorie.Text)
    End Sub

    Private Sub SimpleButton14_Click(sender As Object, e As EventArgs) Handles SimpleButton14.Click
        ' The textbox is cleared even when no row is selected and the method exits early.
        tb_kategorie.Text = String.Empty
        If GridView3.SelectedRowsCount = 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If
        Dim rows() As Integer
        rows = GridView3.GetSelectedRows()
        If rows(0) < 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If

        Dim id As String = GridView3.GetRowCellValue(rows(0), "ID")


        ' The category is set to an empty string rather than NULL. The FocusedRowChanged handler
        ' shows both as an empty textbox.
        access.ACCESSAusführen("Update Kontoauszug set Kategorie = '' where ID = ?", New OleDbParameter("@ID", id))
        GridView3.SetRowCellValue(rows(0), "Kategorie", String.Empty)
    End Sub

    Private Sub clbc_Spalten_ItemCheck(sender As Object, e As DevExpress.XtraEditors.Controls.ItemCheckEventArgs) Handles clbc_Spalten.ItemCheck
        Dim spaltenname As String = String.Empty
        ' Every check change rebuilds the whole "spalten" string from all items and reapplies
        ' visibility to every column whose caption matches. Two columns with the same caption
        ' therefore both follow one item.
        For i = 0 To clbc_Spalten.Items.Count - 1
            spaltenname += clbc_Spalten.Items(i).Value & "=" & clbc_Spalten.Items(i).CheckState.ToString() & ";"
            For k = 0 To GridView3.Columns.Count - 1
                Dim name As String = clbc_Spalten.Items(i).Value
                If name = GridView3.Columns(k).Caption Then
                    If clbc_Spalten.Items(i).CheckState = CheckState.Checked Then
                        GridView3.Columns(k).Visible = True
                    Else
                        GridView3.Columns(k).Visible = False
                    End If

                End If
            Next
        Next

        GridView3.BestFitColumns()
        Dim ordner As String = Path.Combine(settings_ordner, dt_rechte_angemeldet.Rows(0)("Anmeldename"))
        Dim ordner_program As String = Path.Combine(ordner, "Kontoauszug_plus")
        If Not Directory.Exists(ordner_program) Then
            Directory.CreateDirectory(ordner_program)
        End If
        ordner_program = Path.Combine(ordner_program, "spalten")
        ' The file is overwritten each time, so it always describes the complete checklist in its
        ' current order.
        File.WriteAllText(ordner_program, spaltenname)

    End Sub

    ''' <summary>
    ''' Returns the six parameters in the positional order of the placeholders in
    ''' SimpleButton15_Click's update. For kategorie "Miete" and kontonummer "12345" it gives the
    ''' value "Miete", four copies of "%Miete%" (contains) and "%12345" (account ends with). An
    ''' empty account selection yields just "%", which matches every non-null account.
    ''' </summary>
    Private Function Kategorie_parameter(kategorie As String, kontonummer As String) As OleDbParameter()
        Dim muster As String = "%" & kategorie & "%"
        Return {New OleDbParameter("@Kategorie", kategorie),
                New OleDbParameter("@Name1", muster),
                New OleDbParameter("@Name2", muster),
                New OleDbParameter("@PaymtPurpose", muster),
                New OleDbParameter("@EntryText", muster),
                New OleDbParameter("@Konto", "%" & kontonummer)}
    End Function

    Private Sub SimpleButton15_Click(sender As Object, e As EventArgs) Handles SimpleButton15.Click
        ' Categories are applied in list order, and every matching row is overwritten. A row whose
        ' texts contain two category names ends up with the one processed last, and manual
        ' assignments are replaced as well.
        For Each kategorie As Struc_Kategorien In lo_Kategorien
            Dim datum_start As Date = bei_kontoauszüge_datum_start.EditValue
            Dim datum_ende As Date = bei_kontoauszüge_datum_ende.EditValue
            Dim kontonummer As String = bei_ekonoauszüge_Kontowählen.EditValue


            If bci_kontoauszüge_zeitraum.Checked = True Then
                ' Balance rows inserted by the refresh below are skipped through PaymtPurpose <>
                ' 'Amount'. The date range is written into the SQL as # literals while the other
                ' values stay positional parameters, and BETWEEN includes both end dates.
                access.ACCESSAusführen("Update Kontoauszug set Kategorie = ? where (Name1 like ? or Name2 like ? or PaymtPurpose like ? or EntryText like ?) and AccountIdentification like ? and PaymtPurpose <> 'Amount' and CDate(EntryDate) BETWEEN #" & Format(datum_start, "yyyy MM dd") & "# and #" & Format(datum_ende, "yyyy MM dd") & "#", Kategorie_parameter(kategorie.Name, kontonummer))
            Else
                access.ACCESSAusführen("Update Kontoauszug set Kategorie = ? where (Name1 like ? or Name2 like ? or PaymtPurpose like ? or EntryText like ?) and AccountIdentification like ? and PaymtPurpose <> 'Amount'", Kategorie_parameter(kategorie.Name, kontonummer))
            End If
        Next
        ' Reloads the statement grid so the new categories become visible.
        Kontoauszüge_laden()
    End Sub

    Private Sub cb_kontoauszüge_gruppieren_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_kontoauszüge_gruppieren.SelectedIndexChanged
        ' Any earlier grouping is removed first, so at most one column is grouped at a time.
        GridView3.ClearGrouping()
        Dim gruppieren As String = cb_kontoauszüge_gruppieren.Text
        Dim text As String = String.Empty
        For i = 0 To GridView3.Columns.Count - 1
            If gruppieren = GridView3.Columns(i).Caption Then
                GridView3.Columns(i).Group()
                ' text stays empty when no caption matches, so the saved "group" file then
                ' restores no grouping on the next load.
                text = GridView3.Columns(i).Caption
                Exit For
            End If
        Next
        Dim ordner As String = Path.Combine(settings_ordner, dt_rechte_angemeldet.Rows(0)("Anmeldename"))
        Dim ordner_program As String = Path.Combine(ordner, "Kontoauszug_plus")
        If Not Directory.Exists(ordner_program) Then
            Directory.CreateDirectory(ordner_program)
        End If
        ordner_program = Path.Combine(ordner_program, "group")
        File.WriteAllText(ordner_program, text)
        GridView3.BestFitColumns()
        ' Groups are expanded so the rows stay visible after regrouping.
        GridView3.ExpandAllGroups()
    End Sub


    Private Sub SimpleButton16_Click(sender As Object, e As EventArgs) Handles SimpleButton16.Click
        GridView3.ShowFindPanel()
    End Sub

    Private Sub SimpleButton17_Click(sender As Object, e As EventArgs) Handles SimpleButton17.Click
        ' Opens the filter editor with the column at index 3 of GridView3.Columns preselected.
        GridView3.ShowFilterEditor(GridView3.Columns(3))

    End Sub

    Private Sub CheckButton1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckButton1.CheckedChanged
        If CheckButton1.Checked = True Then
            GridView3.OptionsView.ShowGroupPanel = True
        Else
            GridView3.OptionsView.ShowGroupPanel = False
        End If
    End Sub

    Private Sub tb_kategorie_KeyDown(sender As Object, e As KeyEventArgs) Handles tb_kategorie.KeyDown
        ' Enter in the category box saves to the first selected row, like a double-click in the
        ' category list.
        If e.KeyCode = Keys.Enter Then
            Kategorie_speichern()
        End If
    End Sub

    Private Sub SimpleButton18_Click(sender As Object, e As EventArgs) Handles SimpleButton18.Click
        Dim ordner As String = Path.Combine(settings_ordner, dt_rechte_angemeldet.Rows(0)("Anmeldename"))
        Dim ordner_program As String = Path.Combine(ordner, "Kontoauszug_plus")
        If Not Directory.Exists(ordner_program) Then
            Directory.CreateDirectory(ordner_program)
        End If
        ordner_program = Path.Combine(ordner_program, "group")
        ' Writing an empty "group" file makes the next erw_kontoauszüge_laden leave the grouping
        ' combo unselected.
        File.WriteAllText(ordner_program, String.Empty)
        cb_kontoauszüge_gruppieren.SelectedIndex = -1
        GridView3.ClearGrouping()
    End Sub

    Private Sub XtraTabControl1_SelectedPageChanged(sender As Object, e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles XtraTabControl1.SelectedPageChanged

        ' Leaving the tab at index 2 always unchecks BCI_verwaltung.
        If Not XtraTabControl1.SelectedTabPageIndex = 2 Then
            BCI_verwaltung.Checked = False
        End If

        ' The grid is reloaded both when leaving and when entering XtraTabPage10, compared by page
        ' name.
        If e.PrevPage.Name = XtraTabPage10.Name Then

            Kontoauszüge_laden()

        End If
        If e.Page.Name = XtraTabPage10.Name Then

            Kontoauszüge_laden()

        End If
    End Sub


    Private Sub cb_auszüge_fußzeile_CheckedChanged(sender As Object, e As EventArgs) Handles cb_auszüge_fußzeile.CheckedChanged
        If cb_auszüge_fußzeile.Checked = True Then
            GridView3.OptionsView.ShowFooter = True
        Else
            GridView3.OptionsView.ShowFooter = False
        End If
        Dim ordner As String = Path.Combine(settings_ordner, dt_rechte_angemeldet.Rows(0)("Anmeldename"))
        Dim ordner_program As String = Path.Combine(ordner, "Kontoauszug_plus")
        If Not Directory.Exists(ordner_program) Then
            Directory.CreateDirectory(ordner_program)
        End If
        ordner_program = Path.Combine(ordner_program, "show_footer")
        ' Stores "True" or "False", the exact text that erw_kontoauszüge_laden compares against.
        File.WriteAllText(ordner_program, cb_auszüge_fußzeile.Checked.ToString)

    End Sub

    Private Sub SimpleButton20_Click(sender As Object, e As EventArgs) Handles SimpleButton20.Click
        ' Clears the categories of all non-balance rows of the selected account, optionally
        ' limited to the date range. It uses the same account suffix pattern and # literals as the
        ' bulk categorisation.
        Dim kontonummer As String = bei_ekonoauszüge_Kontowählen.EditValue
        Dim datum_start As Date = bei_kontoauszüge_datum_start.EditValue
        Dim datum_ende As Date = bei_kontoauszüge_datum_ende.EditValue
        If bci_kontoauszüge_zeitraum.Checked = True Then
            access.ACCESSAusführen("Update Kontoauszug set Kategorie = '' where AccountIdentification like ? and PaymtPurpose <> 'Amount' and CDate(EntryDate) BETWEEN #" & Format(datum_start, "yyyy MM dd") & "# and #" & Format(datum_ende, "yyyy MM dd") & "#", New OleDbParameter("@Konto", "%" & kontonummer))
        Else
            access.ACCESSAusführen("Update Kontoauszug set Kategorie = '' where AccountIdentification like ? and PaymtPurpose <> 'Amount'", New OleDbParameter("@Konto", "%" & kontonummer))
        End If
        Kontoauszüge_laden()
    End Sub

    Private Sub SimpleButton19_Click(sender As Object, e As EventArgs) Handles SimpleButton19.Click
        Dim ordner As String = Path.Combine(settings_ordner, dt_rechte_angemeldet.Rows(0)("Anmeldename"))
        ' Resets the layout: deletes dg9_ka.xml in the user folder and every file in
        ' Kontoauszug_plus (columns, grouping, footer). A file that fails to delete is skipped
        ' silently.
        Dim datei As String = Path.Combine(ordner, "dg9_ka.xml")


        If File.Exists(datei) Then
            File.Delete(datei)
        End If

        Dim ordner_program As String = Path.Combine(ordner, "Kontoauszug_plus")
        For Each datei2 As String In Directory.GetFiles(ordner_program)
            Try
                File.Delete(datei2)
            Catch ex As Exception

            End Try

        Next

        ' Unchecking and then checking raises a Checked change even when BCI_verwaltung was
        ' already checked.
        BCI_verwaltung.Checked = False
        BCI_verwaltung.Checked = True

    End Sub

    Private Sub bbi_übersicht_auswahlaktualisieren_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbi_übersicht_auswahlaktualisieren.ItemClick
        ' status records the last stage reached and is appended to any error message shown by the
        ' outer Catch.
        Dim status As String = "Start"
        Try
            Dim rows() As Integer

            rows = gvKontouebersicht.GetSelectedRows
            If rows(0) < 0 Then
                ms_fehler("Bitte einen Datensatz auswählen")
                Exit Sub
            End If
            If gvKontouebersicht.GetRowCellValue(rows(0), "Kontonummer").ToString.Length < 1 Then
                ms_fehler("Bitte einen Datensatz auswählen")
                Exit Sub
            End If
            Dim kn As String = gvKontouebersicht.GetRowCellValue(rows(0), "Kontonummer")
            ' This check runs before the form is disabled, so this early exit needs no UI restore.
            If Bankkonto_synchro_cn(kn) = False Then
                Exit Sub
            End If
            Dim bank As String
            bank = bankname_b(kn)
            Me.Cursor = Cursors.WaitCursor
            ' From here on, every Exit Sub inside the Try skips the restore at the end, so each
            ' one must reset the cursor and Enabled itself.
            Me.Enabled = False

            Dim contact As New FinContact
            ' The contact whose ContactName equals the bank name is used, and the last match wins.
            ' With no match, contact stays a newly created FinContact, and a failing account
            ' lookup is handled by the Catch below.
            For Each c As FinContact In fcf
                If c.ContactName = bank Then
                    contact = c

                End If
            Next

            Dim kontoinfo As FinAcctInfo
            Try
                kontoinfo = contact.UPD.FindAccount(kn)
            Catch ex As Exception

                Me.Cursor = Cursors.Default
                Me.Enabled = True
                If MsgBox("Der Vorgang konnte nicht fortgesetzt werden. Wollen sie die Einstellungen im SYRINEX-Bankingadmin überprüfen?", MsgBoxStyle.SystemModal + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    FORM_AFSADMIN.Run()
                End If

                Exit Sub
            End Try

            status = "Vor Abruf"
            Dim acct As FinAcct = kontoinfo.Acct
            Dim builder As New FinAcctBalBuilder(contact)
            ' Builds the balance order for the account and hands it to _SendOrder with the contact
            ' and account number. Only the first entry of res.AcctBals is used afterwards.
            Dim res As FinAcctBal = builder.Build(acct, False)


            _SendOrder(res, contact, kn)


            status = "Daten erhalten"
            Dim response As FinAcctBalResp = Nothing
            If Not res.AcctBals Is Nothing AndAlso res.AcctBals.Length > 0 Then
                response = res.AcctBals(0)
            End If

            If Not response Is Nothing Then
                status = "Start DB import"
                ' A response without a current balance stops the import, but the UI is restored
                ' first.
                If response.CurrentBal Is Nothing Then
                    Me.Cursor = Cursors.Default
                    Me.Enabled = True
                    MessageBox.Show("Kontostand konnte nicht abgerufen werden!", _
                                    "Fehler beim Abruf")
                    Exit Sub
                End If

                Dim saldo As Subsembly.Swift.SwiftBalance = response.CurrentBal

                Dim EntryDate As String
                Dim amount_str As String
                Dim sign As Char
                ' The date becomes day, month and four-digit year, dot-separated and zero-padded,
                ' and is used as both EntryDate and ValueDate. The sign comes from IsDebit.
                EntryDate = String.Format("{0:D2}.{1:D2}.{2:D4}", saldo.Date.Day, saldo.Date.Month, saldo.Date.Year)
                amount_str = Subsembly.Swift.SwiftAmt.Format(saldo.Amount, ","c, 2)
                sign = If(saldo.IsDebit, "-"c, "+"c)

                status = "Insert DB"
                ' One balance row per account and date: a row marked Geprüft = 'Amount' for the
                ' same EntryDate and account suffix is looked up first. If one exists, only the
                ' first match is deleted and replaced, so a second fetch on the same day
                ' overwrites the balance.
                Dim dt As DataTable = access.ACCESSAusführen("Select ID from Kontoauszug where EntryDate = ? and Geprüft = 'Amount' and AcctNo like ?", New OleDbParameter("@EntryDate", EntryDate), New OleDbParameter("@AcctNo", "%" & kn))
                If dt.Rows.Count = 0 Then

                    ' The amount goes from comma to dot here and back to comma in the parameter,
                    ' so a formatted "1234,50" on a debit is stored as "-1234,50".
                    amount_str = amount_str.Replace(",", ".")
                    access.ACCESSAusführen("insert into Kontoauszug ( EntryDate, ValueDate, Betrag, AcctNo,PaymtPurpose, EntryText,AccountIdentification,Geprüft) Values (?,?,?,?,'Amount','Amount',?,'Amount')", New OleDbParameter("@EntryDate", EntryDate), New OleDbParameter("@ValueDate", EntryDate), New OleDbParameter("@Betrag", sign & amount_str.Replace(".", ",")), New OleDbParameter("@AcctNo", kn), New OleDbParameter("@AccountIdentification", kn))
                Else
                    amount_str = amount_str.Replace(",", ".")
                    access.ACCESSAusführen("delete from Kontoauszug where ID = ?", New OleDbParameter("@ID", dt.Rows(0)(0)))
                    access.ACCESSAusführen("insert into Kontoauszug ( EntryDate, ValueDate, Betrag, AcctNo, PaymtPurpose, EntryText,AccountIdentification,Geprüft) Values (?,?,?,?,'Amount','Amount',?,'Amount')", New OleDbParameter("@EntryDate", EntryDate), New OleDbParameter("@ValueDate", EntryDate), New OleDbParameter("@Betrag", sign & amount_str.Replace(".", ",")), New OleDbParameter("@AcctNo", kn), New OleDbParameter("@AccountIdentification", kn))
                End If
                status = "Fertig"
            End If


        Catch ex As Exception
            ' Any failure shows the message with the stage reached. Übersicht and the UI restore
            ' below then still run, because the exception is caught here rather than leaving the
            ' method.
            MessageBox.Show(ex.Message & vbNewLine & status, _
                                   "Fehler beim Refresh")

        End Try

        Übersicht()

        Me.Cursor = Cursors.Default
        Me.Enabled = True

    End Sub

#End Region

End Class
