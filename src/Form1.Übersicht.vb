' Builds the account overview, the statement text and grid views, and the chart data for the
' banking form, all read from the local `kontoauszug` table through `access.ACCESSAusführen`.
' `Übersicht` fills a grouped balance grid from the synchronised `FinContact` entries in `fcf`.
' For each shown account it also adds a button whose `Tag` holds a prepared `konto_Details` form,
' which `kontodetails_öffnen` shows and `kontodetails_schließen` hides. `Kontoauszüge_laden` reads
' the bank and account picked in the ribbon editors and writes either a fixed-width text statement
' or two grids that share one table. Both methods skip accounts according to
' `"<contact>_<account>_..."` entries in `my_ini_Einstellungen.Kontoeinstellungen`, and both match
' account numbers in their stored and zero-padded forms.
Imports System.IO
Imports System.Text
Imports System.Timers
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.ButtonPanel
Imports System.Text.RegularExpressions
Imports Subsembly.FinTS
Imports Subsembly.FinTS.Domain
Imports Subsembly.FinTS.Model
Imports SYRINEX_SQL_2.FormsIntegration
Imports System.Text.RegularExpressions.Regex
Imports DevExpress.XtraBars.Docking2010.Customization
Imports DevExpress.XtraNavBar
Imports System.ComponentModel.Design
Imports DevExpress.Utils
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.Data
Imports DevExpress.Utils.TaskbarAssistant
Imports DevExpress.XtraEditors.Filtering.Templates
Imports DevExpress.XtraGrid.Views.Layout
Imports DevExpress.XtraLayout
Imports DevExpress.XtraSplashScreen
Imports ClLizenzNET
Imports System.Security.Cryptography
Imports System.Data.OleDb

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    ''' <summary>
    ''' Returns at once while the `lade_kontoauszüge` flag is set, or when no bank contact is
    ''' selected in the ribbon editor.
    ''' </summary>
    Private Sub Kontoauszüge_laden()
        If lade_kontoauszüge = True Then Exit Sub
        Dim CF = CType(bei_ekonoauszüge_bankwählen.EditValue, FinContact)
        If CF Is Nothing Then Exit Sub

        Dim cname As String = String.Empty
        Dim konto As String
        Try
            ' Reading the contact name and the account editor value can fail; each failure leaves
            ' its string empty, and the rest of the method then does nothing.
            cname = CF.ContactName
        Catch ex As Exception

        End Try
        konto = String.Empty
        Try
            konto = bei_ekonoauszüge_Kontowählen.EditValue
        Catch ex As Exception

        End Try

        ' Both the bank and the account must be known, because the settings key and the SQL filter
        ' are built from them.
        If cname <> String.Empty And konto <> String.Empty Then
            'Einstellungen prüfen
            Dim lade_auszug As Boolean = True
            'hast du die einstellungen
            Dim try_kontoEinstellungen As Boolean = False
            Dim kontoeinstellungen() As String
            ' If the settings list cannot be read, loading is allowed by default.
            Try
                kontoeinstellungen = my_ini_Einstellungen.Kontoeinstellungen.ToArray()


                try_kontoEinstellungen = True
            Catch ex As Exception
                try_kontoEinstellungen = False

            End Try

            If try_kontoEinstellungen = True Then

                ' The first entry starting with `"<contact>_<account>_Auszüge"` decides:
                ' `"...=true"` loads and any other value blocks. With no matching entry,
                ' `lade_auszug` stays True.
                For i As Integer = 0 To kontoeinstellungen.Length - 1
                    If kontoeinstellungen(i).StartsWith(cname & "_" & konto & "_Auszüge") Then
                        If kontoeinstellungen(i).Split("=")(1) = "true" Then
                            lade_auszug = True
                        Else
                            lade_auszug = False
                        End If
                        Exit For

                    Else
                        'hinzufügen
                        lade_auszug = True
                    End If

                Next

            End If

            If lade_auszug = False Then Exit Sub
            Dim dt As DataTable
            ' An empty statement table ends the method before the wait form is shown.
            dt = access.ACCESSAusführen("Select count(*) from kontoauszug")
            If dt.Rows(0)(0) = "0" Then
                Exit Sub

            End If
            ' The start and end dates from the ribbon are used only when the period checkbox is
            ' ticked.
            Dim von As Date = bei_kontoauszüge_datum_start.EditValue
            Dim bis As Date = bei_kontoauszüge_datum_ende.EditValue

            ' The wait form opened here is closed by `SplashScreenManager.CloseForm` at the end of
            ' the method, after whichever views were built.
            SplashScreenManager.ShowForm(Me, GetType(WaitForm1), False, False, False)
            ' The text statement is built only when `BCI_verwaltung` is unchecked and the first
            ' tab page is active. The grid branch below depends only on the tab index.
            If BCI_verwaltung.Checked <> True Then


                If XtraTabControl1.SelectedTabPageIndex = 0 Then
                    Dim mitnullen As Boolean = False
                    Dim dtk As DataTable
                    Dim d As String = konto
                    ' Left-pads the account number with zeros to 10 digits, so rows stored either
                    ' way match. For example, "1234567" becomes "0001234567", and the query
                    ' accepts both forms.
                    While d.Length < 10
                        d = "0" & d
                    End While

                    ' With the `Recht_Kontostand` right, rows whose `PaymtPurpose` is 'Amount' are
                    ' kept. Without it, the extra `PaymtPurpose <> 'Amount'` condition removes
                    ' them. Rows with `EntryText` 'Amount' are always excluded.
                    If dt_rechte_angemeldet.Rows(0)("Recht_Kontostand") = True Then

                        If bci_kontoauszüge_zeitraum.Checked = True Then
                            ' Access date literals are written as `#yyyy MM dd#`. `EntryDate` is
                            ' converted with `CDate` so that both the BETWEEN filter and the
                            ' ordering compare dates rather than text.
                            dtk = access.ACCESSAusführen("Select ID,EntryDate,ValueDate,EntryText,Betrag,PaymtPurpose,AccountIdentification,Name1 from kontoauszug where EntryText <> 'Amount' and (AccountIdentification = ? or AccountIdentification = ?)" & " and " & "CDate(EntryDate)" & " BETWEEN #" & Format(von, "yyyy MM dd") & "# and #" & Format(bis, "yyyy MM dd") & "# " & "order by " & "CDate(EntryDate)", New OleDbParameter("@konto", konto), New OleDbParameter("@d", d))
                        Else
                            dtk = access.ACCESSAusführen("Select ID,EntryDate,ValueDate,EntryText,Betrag,PaymtPurpose,AccountIdentification,Name1 from kontoauszug where EntryText <> 'Amount' and (AccountIdentification = ? or AccountIdentification = ?) order by " & "CDate(EntryDate)", New OleDbParameter("@konto", konto), New OleDbParameter("@d", d))
                        End If

                    Else

                        If bci_kontoauszüge_zeitraum.Checked = True Then
                            dtk = access.ACCESSAusführen("Select ID,EntryDate,ValueDate,EntryText,Betrag,PaymtPurpose,AccountIdentification,Name1 from kontoauszug where EntryText <> 'Amount' and (AccountIdentification = ? or AccountIdentification = ?)" & " and " & "CDate(EntryDate)" & " BETWEEN #" & Format(von, "yyyy MM dd") & "# and #" & Format(bis, "yyyy MM dd") & "# and PaymtPurpose <> 'Amount' " & "order by " & "CDate(EntryDate)", New OleDbParameter("@konto", konto), New OleDbParameter("@d", d))
                        Else
                            dtk = access.ACCESSAusführen("Select ID,EntryDate,ValueDate,EntryText,Betrag,PaymtPurpose,AccountIdentification,Name1 from kontoauszug where EntryText <> 'Amount' and (AccountIdentification = ? or AccountIdentification = ?) and PaymtPurpose <> 'Amount' order by " & "CDate(EntryDate)", New OleDbParameter("@konto", konto), New OleDbParameter("@d", d))
                        End If

                    End If


                    Dim s As String = String.Empty
                    ' The header spacing matches the fixed columns used below: booking date, value
                    ' date, then the text starting at column 24.
                    s = "Datum      Wert         Informationen                    Betrag EUR" & vbCrLf
                    s &= vbCrLf

                    For i As Integer = 0 To dtk.Rows.Count - 1
                        ' The progress text on the wait form is updated once per booking, e.g. "3
                        ' Buchungen von 40 geladen...".
                        SplashScreenManager.Default.SetWaitFormDescription((i + 1).ToString & " Buchungen von " & dtk.Rows.Count.ToString & " geladen...")

                        Dim sb As New StringBuilder
                        'Zeile 1
                        sb.Append(dtk.Rows(i)("EntryDate").ToString)
                        sb.Append(" "c)
                        sb.Append(dtk.Rows(i)("ValueDate").ToString)
                        sb.Append(" "c, 3)
                        sb.Append(dtk.Rows(i)("EntryText"))
                        ' Pads so that `Betrag` ends at a fixed column. For example, a
                        ' 20-character `EntryText` and "-12,50" (6 characters) give 43-20-6 = 17
                        ' spaces. If the two lengths add up to more than 43, the count is negative
                        ' and `Append` throws.
                        sb.Append(" "c, 43 - dtk.Rows(i)("EntryText").Length - dtk.Rows(i)("Betrag").ToString.Length)
                        sb.Append(dtk.Rows(i)("Betrag"))
                        sb.Append(vbCrLf)
                        'Zeile 2
                        Dim vzw() As String = dtk.Rows(i)("PaymtPurpose").ToString.Split({vbCrLf}, StringSplitOptions.None)

                        For Each text As String In vzw
                            sb.Append(" "c, 24)
                            sb.Append(text)
                            sb.Append(vbCrLf)
                        Next

                        'Zeile 3

                        sb.Append(" "c, 24)

                        sb.Append(dtk.Rows(i)("Name1"))
                        sb.Append(vbCrLf)
                        s &= sb.ToString
                        ' A line of underscores separates consecutive bookings.
                        s &= "___________________________________________________________________"
                        s &= vbCrLf
                    Next

                    statementTextBox.Text = s
                    ' Bookings are sorted by ascending date, so moving the caret to the end
                    ' scrolls to the newest booking.
                    statementTextBox.SelectionStart = statementTextBox.Text.Length
                    statementTextBox.ScrollToCaret()

                End If
            End If

            ' Any tab other than the first shows the grid views. This branch runs even when the
            ' text branch above was skipped.
            If XtraTabControl1.SelectedTabPageIndex <> 0 Then

                SplashScreenManager.Default.SetWaitFormDescription("Breite Grid Ansicht vor...")
                Dim dtAnsicht As DataTable

                Dim d As String = konto
                While d.Length < 10
                    d = "0" & d
                End While

                If bci_kontoauszüge_zeitraum.Checked = True Then
                    ' `Betrag` is split by its leading '-': positive values go to `Betragp` and
                    ' negative ones to `Betragm`, with an empty string in the other column.
                    ' `Cdbl(Betrag)` adds a numeric copy that can be formatted as currency.
                    dtAnsicht = access.ACCESSAusführen("Select EntryDate as Eintragsdatum,ValueDate as Ausführdatum,EntryText as Aktion,AcctNo as Kontonummer,BankCode as BLZ,Name1 as Name,PaymtPurpose as Verwendungszweck,IIF(Betrag like '-%','',Betrag) as 'Betragp',IIF(Betrag like '-%',Betrag,'') as 'Betragm',Cdbl(Betrag)," & "ID,Kategorie" &
  " FROM kontoauszug where (AccountIdentification = ? or AccountIdentification = ?)" & " and " & "CDate(EntryDate)" & " BETWEEN #" & Format(von, "yyyy MM dd") & "# and #" & Format(bis, "yyyy MM dd") & "# and PaymtPurpose <> 'Amount' order by " & "CDate(EntryDate)", New OleDbParameter("@konto", konto), New OleDbParameter("@d", d))


                Else
                    dtAnsicht = access.ACCESSAusführen("Select EntryDate as Eintragsdatum,ValueDate as Ausführdatum,EntryText as Aktion,AcctNo as Kontonummer,BankCode as BLZ,Name1 as Name,PaymtPurpose as Verwendungszweck,IIF(Betrag like '-%','',Betrag) as 'Betragp',IIF(Betrag like '-%',Betrag,'') as 'Betragm',Cdbl(Betrag)," & "ID,Kategorie" &
" FROM kontoauszug where (AccountIdentification = ? or AccountIdentification = ?) and PaymtPurpose <> 'Amount' order by " & "CDate(EntryDate)", New OleDbParameter("@konto", konto), New OleDbParameter("@d", d))
                End If

                ' Columns are renamed by position after the query. The order of the SELECT list
                ' must therefore stay exactly as written; `ID` and `Kategorie` keep their names.
                dtAnsicht.Columns(0).ColumnName = "Eintragsdatum"
                dtAnsicht.Columns(1).ColumnName = "Ausführdatum"
                dtAnsicht.Columns(2).ColumnName = "Aktion"
                dtAnsicht.Columns(3).ColumnName = "Kontonummer"
                dtAnsicht.Columns(4).ColumnName = "BLZ"
                dtAnsicht.Columns(5).ColumnName = "Name"
                dtAnsicht.Columns(6).ColumnName = "Verwendungszweck"
                dtAnsicht.Columns(7).ColumnName = "Betrag '+'"
                dtAnsicht.Columns(8).ColumnName = "Betrag '-'"
                dtAnsicht.Columns(9).ColumnName = "Betrag"
                ' Both grids are bound to the same `DataTable` instance, so changes to its rows
                ' appear in both views.
                GridControl9.DataSource = dtAnsicht
                GridControl10.DataSource = dtAnsicht
                ' Only the numeric column 9, renamed "Betrag", gets currency formatting. The text
                ' columns "Betrag '+'" and "Betrag '-'" are shown as stored.
                GridView3.Columns("Betrag").DisplayFormat.FormatType = FormatType.Numeric
                GridView3.Columns("Betrag").DisplayFormat.FormatString = "c2"
                GridView3.BestFitColumns()
                GridView3.OptionsView.RowAutoHeight = True

                GridView5.BestFitColumns()
                GridView5.OptionsView.RowAutoHeight = True
            End If


            SplashScreenManager.CloseForm()

        End If

    End Sub

    Private Sub übe4_CalcGroupClientHeight(sender As Object, e As NavBarCalcGroupClientHeightEventArgs)
        ' Switches the inner tab control to page 8 whenever the navigation group's client height
        ' is calculated.
        XtraTabControlme.SelectedTabPageIndex = 8
    End Sub

    ''' <summary>
    ''' Repeats until `bankname_b(cn)` returns a non-empty name. Each time, the user may open the
    ''' admin tool via `FORM_AFSADMIN.Run` and the name is checked again. Declining shows a cancel
    ''' message and returns an empty string, which callers must handle.
    ''' </summary>
    Private Function cn_muss_sync(cn) As String
        While bankname_b(cn) = String.Empty
            If MsgBox("Der Vorgang konnte nicht fortgesetzt werden. Wollen sie die Einstellungen im SYRINEX-Bankingadmin überprüfen?", MsgBoxStyle.YesNo Or vbSystemModal) = MsgBoxResult.Yes Then
                FORM_AFSADMIN.Run()
            Else
                MsgBox("Der Vorgang wurde abgebrochen!", MsgBoxStyle.Critical Or vbSystemModal)
                Return String.Empty
            End If
        End While
        Return bankname_b(cn)
    End Function

    ''' <summary>
    ''' Clears both statement grids and the text statement, so data from the previous account is not
    ''' shown for the new one.
    ''' </summary>
    Private Sub tbmeineknr_TextChanged(sender As Object, e As EventArgs)
        GridControl9.DataSource = New DataTable()
        GridControl10.DataSource = New DataTable()

        statementTextBox.Text = String.Empty

    End Sub

    Private Sub gv_über_offen_DoubleClick(sender As Object, e As EventArgs) Handles gv_über_offen.DoubleClick
        überweisung_bearbeiten()
    End Sub

    Private Sub GridView4_DoubleClick(sender As Object, e As EventArgs) Handles GridView4.DoubleClick
        lastschrift_bearbeiten()
    End Sub

    Private Sub NavBarGroup6_CalcGroupClientHeight(sender As Object, e As NavBarCalcGroupClientHeightEventArgs)
        XtraTabControlme.SelectedTabPageIndex = 10
    End Sub

    ''' <summary>
    ''' `Application.DoEvents` lets pending UI messages run before the grid is emptied and rebuilt.
    ''' </summary>
    Private Sub Übersicht()


        'übersicht
        Application.DoEvents()
        gcKontouebersicht.DataSource = New DataTable
        Try
            Dim dt As New DataTable
            ' `Guthaben` is typed `Decimal` so the group and total sums can add it. The string
            ' balances added later are converted when each row is added.
            dt.Columns.Add("Bankzugang")
            dt.Columns.Add("Kontonummer")
            dt.Columns.Add("Kontotyp")
            dt.Columns.Add("Kontoinhaber")
            dt.Columns.Add("Guthaben", GetType(Decimal))
            dt.Columns.Add("Saldo vom")

            Try
                ' Removes the account buttons from a previous run before new ones are added.
                LayoutControlGroup1.BeginUpdate()
                LayoutControlGroup1.Items.Clear()
                LayoutControlGroup1.EndUpdate()

            Catch ex As Exception

            End Try
            If fcf Is Nothing Then
                MessageBox.Show("fcf lee!")

            End If

            For Each Contact As FinContact In fcf

                Try
                    ' Unsynchronised contacts get one placeholder row with a balance of 0 and no
                    ' account buttons.
                    If Contact.IsSynchronised Then

                        For Each Konto As FinAcctInfo In Contact.UPD
                            'Die Bankverbindung muss existieren
                            If Konto.AcctNo <> String.Empty Then


                                ' Accounts listed in the hidden-accounts file get neither a button
                                ' nor a grid row.
                                If Not KontoAnzeigen(Konto.AcctNo) = True Then Continue For

                                LayoutControlGroup1.BeginUpdate()

                                ' The button's `Name` is the account number, and its text stacks
                                ' the contact, number, account name and holder, each cut to 20
                                ' characters.
                                Dim btn As New DevExpress.XtraEditors.SimpleButton
                                btn.Name = Konto.AcctNo
                                Dim btntext As String = cut_text_zulang(Contact.ContactName) & vbCrLf & vbCrLf
                                btntext += cut_text_zulang(Konto.AcctNo) & vbCrLf
                                btntext += cut_text_zulang(Konto.AcctName) & vbCrLf
                                btntext += cut_text_zulang(Konto.AcctHolderName)
                                btn.Text = btntext
                                btn.Font = New Font("Tahoma", 8, FontStyle.Regular)

                                ' One details form is created per button and kept in its `Tag`.
                                ' Closing it only hides it, so the same instance is shown again on
                                ' every click.
                                Dim kdetails = New konto_Details
                                kdetails.Text = "Knr.: " & Konto.AcctNo
                                kdetails.te_knr.Text = Konto.AcctNo
                                kdetails.te_iban.Text = Konto.IBAN
                                kdetails.te_bic.Text = Konto.BIC
                                kdetails.te_blz.Text = Konto.BankCode
                                kdetails.te_inhaber.Text = Konto.AcctHolderName
                                kdetails.te_zugangsname.Text = Contact.ContactName
                                btn.Tag = kdetails
                                AddHandler btn.Click, AddressOf kontodetails_öffnen
                                AddHandler kdetails.FormClosing, AddressOf kontodetails_schließen

                                btn.Appearance.TextOptions.HAlignment = HorzAlignment.Near


                                Dim lci As New LayoutControlItem(LayoutControl1, btn)
                                lci.TextVisible = False
                                LayoutControlGroup1.AddItem(lci)

                                LayoutControlGroup1.EndUpdate()


                                ' A matching `"<contact>_<account>_Übersicht=false"` entry blocks
                                ' the grid row only; the button above has already been added.
                                ' Because a "true" entry never resets `sperre`, any matching
                                ' "false" entry among several decides.
                                Dim ks As String = Contact.ContactName & "_" & Konto.AcctNo & "_Übersicht"
                                Dim sperre As Boolean = False

                                For i As Integer = 0 To my_ini_Einstellungen.Kontoeinstellungen.Count - 1

                                    If my_ini_Einstellungen.Kontoeinstellungen(i).StartsWith(ks) Then

                                        If my_ini_Einstellungen.Kontoeinstellungen(i).Split("=")(1) = "false" Then
                                            sperre = True
                                        Else
                                            Continue For
                                        End If
                                    End If

                                Next

                                If sperre Then Continue For

                                Dim myDate As String = String.Empty
                                Dim myBetrag As String = String.Empty
                                ' Padded to 10 digits for the same reason as in
                                ' `Kontoauszüge_laden`: stored numbers may lack their leading
                                ' zeros.
                                Dim d As String = Konto.AcctNo
                                While d.Length < 10
                                    d = "0" & d
                                End While


                                ' The balance is taken from the newest row by `EntryDate` where
                                ' both `Geprüft` and `PaymtPurpose` are 'Amount'. When no such row
                                ' exists, the grid shows 0 and "---".
                                Dim dt1 = access.ACCESSAusführen("Select TOP 1 * from kontoauszug where Geprüft = 'Amount' and " & "PaymtPurpose = 'Amount'" & " and (AccountIdentification = ? or AccountIdentification = ?) " & "ORDER by " & "CDate(EntryDate)" & "  DESC", New OleDbParameter("@knr", Konto.AcctNo), New OleDbParameter("@d", d))
                                If dt1.Rows.Count = 0 Then
                                    myBetrag = "0"
                                    myDate = "---"
                                Else
                                    myBetrag = dt1.Rows(0)("Betrag")
                                    myDate = dt1.Rows(0)("EntryDate")
                                End If

                                dt.Rows.Add(Contact.ContactName, Konto.AcctNo, Konto.AcctName, Konto.AcctHolderName, myBetrag.Trim, myDate)
                            End If
                        Next
                    Else
                        dt.Rows.Add(Contact.ContactName, "---", "---", "---", 0, "---")
                    End If


                Catch ex As Exception
                    Dim cn As String = ""
                    If Contact IsNot Nothing Then
                        If Contact.BankCode IsNot Nothing Then
                            cn = Contact.ContactName

                        End If
                    End If
                    MessageBox.Show("Fehler bei Bank-Account '" & cn & "' muss neu synchronisiert werden!")

                End Try
            Next

            ' Group footers stay visible so each bank access shows its own balance sum.
            gvKontouebersicht.OptionsView.GroupFooterShowMode = GroupFooterShowMode.VisibleAlways
            gcKontouebersicht.DataSource = dt
            gvKontouebersicht.PopulateColumns()
            gvKontouebersicht.Columns("Guthaben").DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
            gvKontouebersicht.Columns("Guthaben").DisplayFormat.FormatString = "c2"

            Try
                ' Grouping by `Bankzugang` gives one group per contact. If that fails, the grid
                ' stays ungrouped but still gets the summaries.
                CType(gcKontouebersicht.MainView, GridView).Columns("Bankzugang").Group()

            Catch ex As Exception

            End Try

            ' The group summary adds up `Guthaben` per bank access. The column summary below shows
            ' the total over all rows in the grid footer.
            Dim groupSummaryItem As New GridGroupSummaryItem
            groupSummaryItem.FieldName = "Guthaben"
            groupSummaryItem.SummaryType = SummaryItemType.Sum
            groupSummaryItem.DisplayFormat = "Summe {0:c2}"
            groupSummaryItem.ShowInGroupColumnFooter = gvKontouebersicht.Columns.ColumnByFieldName("Guthaben")
            gvKontouebersicht.GroupSummary.Clear()
            gvKontouebersicht.GroupSummary.Add(groupSummaryItem)
            gvKontouebersicht.OptionsView.ShowFooter = True '<- show footer

            gvKontouebersicht.Columns("Guthaben").SummaryItem.SummaryType = SummaryItemType.Sum
            gvKontouebersicht.Columns("Guthaben").SummaryItem.FieldName = "Guthaben"
            gvKontouebersicht.Columns("Guthaben").SummaryItem.DisplayFormat = "Summe {0:c2}"
            gvKontouebersicht.BestFitColumns()

        Catch ex As Exception

            MessageBox.Show(ex.Message & Environment.NewLine & ex.StackTrace, "Übersicht")
        End Try

    End Sub

    ''' <summary>
    ''' Reads the settings file as plain text and hides an account whose number appears wrapped in
    ''' '#'. For example, "#1234567#" hides account 1234567. A missing file or any read error leaves
    ''' every account visible.
    ''' </summary>
    Private Function KontoAnzeigen(knummer As String) As Boolean


        Try

            Dim DateiName As String = Path.Combine(Application.StartupPath, "BankingTools", "Settings", "inv.dll")
            Dim tt As String = String.Empty
            If File.Exists(DateiName) Then
                tt = File.ReadAllText(DateiName)

                ' The '#' delimiters stop a short number from matching inside a longer one; for
                ' example, "123" does not match "#1234567#".
                If tt.Contains("#" & knummer & "#") Then
                    Return False
                Else
                    Return True
                End If

            Else
                Return True
            End If

        Catch ex As Exception
            Return True
        End Try

    End Function

    ''' <summary>
    ''' The sender must be a button built in `Übersicht`, whose `Tag` holds its details form. Any
    ''' failure here is ignored silently.
    ''' </summary>
    Private Sub kontodetails_öffnen(sender As Object, e As EventArgs)
        Try
            Dim btn As DevExpress.XtraEditors.SimpleButton = CType(sender, DevExpress.XtraEditors.SimpleButton)
            Dim konto = CType(btn.Tag, konto_Details)
            konto.Show()
        Catch ex As Exception

        End Try
    End Sub

    ' Closing by the user only hides the details form, so its button can show it again.
    Private Sub kontodetails_schließen(sender As Object, e As FormClosingEventArgs)
        ' Other close reasons, such as closing the owner or exiting the application, are left to
        ' close the form normally.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            CType(sender, Form).Hide()
        End If
    End Sub

    ''' <summary>
    ''' Text longer than 20 characters is cut to 18 characters plus "..", so the result is 20
    ''' characters long. For example, a 25-character name becomes its first 18 characters and "..".
    ''' Text of exactly 20 characters is returned unchanged.
    ''' </summary>
    Private Function cut_text_zulang(txt As String)
        If txt.Length > 20 Then
            Return txt.Substring(0, 18) & ".."

        Else
            Return txt
        End If
    End Function

    Private Sub GridControl1_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub GridView1_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub NavBarItem28_LinkClicked(sender As Object, e As NavBarLinkEventArgs)

    End Sub

    Private Sub bbi_übersicht_neueÜberweisung_ItemClick(sender As Object, e As EventArgs) Handles bbi_übersicht_neueÜberweisung.ItemClick
        ' Switches to the transfer ribbon page, closes any open `überweisung` window, and restarts
        ' it with the mode string "über".
        RibbonControl1.SelectedPage = RibbonPage_Überweisung
        überweisung.Close()
        überweisung.starten("über")
    End Sub

    Private Sub bbi_übersicht_neueLastschrift_ItemClick(sender As Object, e As EventArgs) Handles bbi_übersicht_neueLastschrift.ItemClick
        ' Same sequence as for a new transfer, but on the direct-debit page and with the mode
        ' string "abbu".
        RibbonControl1.SelectedPage = RibbonPage_lastschrift
        überweisung.Close()
        überweisung.starten("abbu")
    End Sub

    Private Sub bbi_übersicht_kontoauszug_ItemClick(sender As Object, e As EventArgs) Handles bbi_übersicht_kontoauszug.ItemClick
        RibbonControl1.SelectedPage = RibbonPage_Kontoauszüge
    End Sub

    ''' <summary>
    ''' With `pp_aktivate` False, page 10 is enabled, page 11 shown and page 12 hidden; True
    ''' reverses all three.
    ''' </summary>
    Private Sub gb3_zustand(pp_aktivate As Boolean)
        If pp_aktivate = False Then
            XtraTabPage10.PageEnabled = True
            XtraTabPage11.PageVisible = True
            XtraTabPage12.PageVisible = False
        Else
            XtraTabPage10.PageEnabled = False
            XtraTabPage11.PageVisible = False
            XtraTabPage12.PageVisible = True
        End If

    End Sub

    Private Sub PictureBox11_MouseHover(sender As Object, e As EventArgs)
        Cursor = Cursors.Hand
    End Sub


    Private Sub SimpleButton8_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub Einstellungen_schreiben()


    End Sub

    Private Sub Einstellungen_speichern()

    End Sub

    ''' <summary>
    ''' Hashes the text encoded with `Encoding.Default`, the system ANSI code page. Returns the 32
    ''' hex digits in upper case without dashes, so the result depends on that code page.
    ''' </summary>
    Public Function get_md5(ByVal txt As String)
        Dim md5ServiceProvider As New MD5CryptoServiceProvider
        md5ServiceProvider.ComputeHash(Encoding.Default.GetBytes(txt))
        Return BitConverter.ToString(md5ServiceProvider.Hash).Replace("-", String.Empty)
    End Function

    Private Sub PictureBox12_MouseHover(sender As Object, e As EventArgs)

    End Sub

    Private Sub PictureBox12_MouseDown(sender As Object, e As MouseEventArgs)

    End Sub

    Private Sub PictureBox12_MouseUp(sender As Object, e As MouseEventArgs)

    End Sub

    Private Sub PictureBox12_MouseLeave(sender As Object, e As EventArgs)

    End Sub

    Private Sub PictureBox12_MouseHover_1(sender As Object, e As EventArgs)
        Cursor = Cursors.Hand
    End Sub

    Private Sub PictureBox12_MouseLeave_1(sender As Object, e As EventArgs)
        Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' The result has four columns, but only `Konto`, `Datum` and `ks` are filled from the
    ''' statement rows; `Bank` stays empty.
    ''' </summary>
    Private Function CreateChartData() As DataTable
        ' Create the table and schema.
        Dim tblData As New DataTable("Table1")
        tblData.Columns.Add("Konto", GetType(String))

        tblData.Columns.Add("Datum", GetType(Date))
        tblData.Columns.Add("ks", GetType(Double))
        tblData.Columns.Add("Bank", GetType(String))


        ' One row per distinct stored account number among rows whose `PaymtPurpose` is 'Amount'.
        ' Before the chart query, stored variants of the same number are merged in the table.
        Dim dt As DataTable = access.ACCESSAusführen("Select AcctNo from Kontoauszug where PaymtPurpose = 'Amount' group by AcctNo")
        Dim myliste As New List(Of String)
        For i As Integer = 0 To dt.Rows.Count - 1

            Dim gefunden As Boolean = False
            For x As Integer = 0 To myliste.Count - 1
                ' Two numbers count as the same account when they match after removing leading
                ' zeros, e.g. "1234567" and "0001234567". The stored rows are then rewritten to the
                ' longer form.
                If dt.Rows(i)(0).ToString.Trim.TrimStart("0"c) = myliste(x).Trim.TrimStart("0"c) Then
                    gefunden = True
                    If dt.Rows(i)(0).ToString.Trim <> myliste(x).Trim Then
                        If dt.Rows(i)(0).ToString.Trim.Length > myliste(x).Trim.Length Then
                            'nur anpassen
                            access.ACCESSAusführen("Update Kontoauszug set AcctNo=? where AcctNo=?", New OleDbParameter("@neu", dt.Rows(i)(0).ToString.Trim), New OleDbParameter("@alt", myliste(x).Trim))
                        Else
                            'nur anpassen
                            access.ACCESSAusführen("Update Kontoauszug set AcctNo=? where AcctNo=?", New OleDbParameter("@neu", myliste(x).Trim), New OleDbParameter("@alt", dt.Rows(i)(0).ToString.Trim))
                        End If
                    End If


                End If


            Next
            If gefunden = False Then
                ' Only the first form seen is kept in the list, and later variants are compared
                ' with it. Rows are still rewritten to whichever form is longer.
                myliste.Add(dt.Rows(i)(0))

            End If
        Next

        ' Chart points are the rows where both `EntryText` and `PaymtPurpose` are 'Amount', with
        ' `EntryDate` between the two chart date pickers.
        Dim dt_ka As DataTable = access.ACCESSAusführen("select * from Kontoauszug where entryText = 'Amount' and " & "PaymtPurpose = 'Amount' and " & "CDate(EntryDate)" & " BETWEEN #" & Format(dtp_diagramm_von.Value, "yyyy MM dd") & "# and #" & Format(dtp_diagramm_bis.Value, "yyyy MM dd") & "#")


        Dim myID As String = dt_ka.Rows(0)("ID")
        Dim myIDe As String = dt_ka.Rows(dt_ka.Rows.Count - 1)("ID")

        For i As Integer = 0 To dt_ka.Rows.Count - 1
            Try
                ' `Betrag` fills `ks` and must convert to `Double`. A row whose values fail to
                ' convert is skipped by the empty Catch, and the chart gets no point for it.
                tblData.Rows.Add(dt_ka.Rows(i)("AcctNo"), dt_ka.Rows(i)("EntryDate"), dt_ka.Rows(i)("Betrag"))

            Catch ex As Exception

            End Try
        Next
        Return tblData

    End Function

    ''' <summary>
    ''' Each change of tab page in `xtpKonto` reloads the history through `verlauf_laden`.
    ''' </summary>
    Private Sub xtpKonto_SelectedPageChanged(sender As Object, e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles xtpKonto.SelectedPageChanged
        verlauf_laden()
    End Sub
End Class
