Imports System.Data.OleDb
Imports System.IO
Imports DevExpress.XtraCharts
Imports DevExpress.XtraEditors.Controls
Imports Subsembly.FinTS

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    ''' <summary>
    ''' Rebuilds the balance chart, its data grid and the account check list for the range between
    ''' dtp_diagramm_von and dtp_diagramm_bis. It then restores the earlier check marks by position
    ''' and shows only the checked series.
    ''' </summary>
    Private Sub verlauf_laden()
        ' Finds each account number that has balance rows (EntryText and PaymtPurpose both
        ' 'Amount') in the chosen range, one row per account number.
        Dim tab = access.ACCESSAusführen("select AcctNo from Kontoauszug where entryText = 'Amount' and PaymtPurpose = 'Amount' and CDate(EntryDate) BETWEEN #" & Format(dtp_diagramm_von.Value, "yyyy MM dd") & "# and #" & Format(dtp_diagramm_bis.Value, "yyyy MM dd") & "# group by AcctNo")
        ' With no balance rows in the range, the chart, list and grid keep their current content.
        ' The exit also keeps CreateChartData from running, because it reads the first row of a
        ' query with the same filters and would fail on an empty result.
        If tab.Rows.Count = 0 Then
            Exit Sub
        End If
        ' Check states are saved as the text of the CheckState enum, e.g. "Checked", one entry per
        ' list position, before the list is cleared.
        lo_checked_konten.Clear()
        For i = 0 To clb_konten.Items.Count - 1
            lo_checked_konten.Add(clb_konten.Items(i).CheckState.ToString)
        Next

        ' clb_konten, loknrbez and loknr are refilled together below, so the same index refers to
        ' the same account in all three, and series_anzeigen depends on this.
        clb_konten.Items.Clear()
        loknr.Clear()
        loknrbez.Clear()
        loknr.Clear()
        ChartControl1.Series.Clear()
        ' The chart and GridControl12 are bound to the same table, so both show the same balance
        ' rows.
        Dim tab_werte = CreateChartData()
        ChartControl1.DataSource = tab_werte
        GridControl12.DataSource = tab_werte

        GridView7.Columns.Item(0).Group()
        ' With SeriesDataMember set to "Konto", the chart makes one series per distinct account
        ' number, named by that number. This is why series are looked up by the values in loknr.
        ChartControl1.SeriesDataMember = "Konto"
        ChartControl1.SeriesTemplate.ArgumentDataMember = "Datum"
        ChartControl1.SeriesTemplate.ArgumentScaleType = ScaleType.DateTime
        ChartControl1.SeriesTemplate.ValueDataMembers.AddRange(New String() {"ks"})
        ChartControl1.SeriesTemplate.ValueScaleType = ScaleType.Numerical


        ' Each account number from the query is matched against the accounts of every bank access
        ' in fcf. An account found more than once gets one list entry per match.
        For i = 0 To tab.Rows.Count - 1
            Dim hat_name As Boolean = False
            For Each kontakt As FinContact In fcf
                Try
                    For Each konto As FinAcctInfo In kontakt.UPD
                        If konto.AcctNo <> Nothing And konto.AcctNo <> String.Empty Then
                            ' A result of 0 from FinUtil.CompareAcctNo means the stored number and
                            ' the bank-side number count as the same account.
                            If FinUtil.CompareAcctNo(tab.Rows(i)("AcctNo"), konto.AcctNo) = 0 Then

                                ' Accounts hidden through KontoAnzeigen get no list entry, and
                                ' their series is hidden further down.
                                If KontoAnzeigen(konto.AcctNo) = True Then

                                    Dim kontoname As String = String.Empty

                                    ' Remove(14) keeps the first 14 characters but throws when the
                                    ' access name has 14 or fewer, and the catch then uses the
                                    ' full name and only the last five digits. For example,
                                    ' "Volksbank Mitte Nord" with 1234567890 gives "Volksbank Mitt
                                    ' - 1234567890", while "Sparkasse" gives "Sparkasse.. -
                                    ' *67890".
                                    Try
                                        kontoname = kontakt.ContactName.Remove(14) & " - " & tab.Rows(i)("AcctNo").ToString

                                    Catch ex As Exception
                                        ' Math.Max keeps the start index at 0 for numbers shorter
                                        ' than five characters, so those are shown whole.
                                        kontoname = kontakt.ContactName & ".. - " & "*" & tab.Rows(i)("AcctNo").ToString.Remove(0, Math.Max(0, tab.Rows(i)("AcctNo").ToString.Length - 5))
                                    End Try

                                    ' These three lists are filled in the same order so their
                                    ' indexes stay aligned.
                                    clb_konten.Items.Add(kontoname)
                                    loknrbez.Add(kontoname)
                                    loknr.Add(tab.Rows(i)("AcctNo"))
                                    hat_name = True
                                End If

                            End If
                        End If

                    Next
                Catch ex As Exception

                End Try
            Next
            ' An account number without a shown match keeps its series but hides it. The catch
            ' covers a name the chart has no series for.
            If hat_name = False Then
                Try

                    ChartControl1.Series.Item(tab.Rows(i)("AcctNo")).Visible = False
                Catch ex As Exception

                End Try

            End If

        Next


        ' The saved states are applied by position, not by account name. If the new list holds
        ' other accounts or another order, a mark lands on whichever item now has that index. A
        ' shorter new list throws at the first missing index, and the catch ends the restore
        ' there.
        Try
            For i = 0 To lo_checked_konten.Count - 1
                If lo_checked_konten.Item(i) = "Checked" Then
                    clb_konten.Items(i).CheckState = CheckState.Checked

                End If
            Next
            ' Entries that were unchecked or indeterminate before both become unchecked.
            For i = 0 To lo_checked_konten.Count - 1
                If lo_checked_konten.Item(i) <> "Checked" Then
                    clb_konten.Items(i).CheckState = CheckState.Unchecked

                End If
            Next
        Catch ex As Exception

        End Try

        ' Runs even when nothing was restored, since series_anzeigen checks the first item when
        ' none is checked.
        series_anzeigen()
    End Sub

    Private Sub ks_verlauf_berechnen()
        Dim tab_ks As DataTable = access.ACCESSAusführen("Select * from ks_History")
        Dim closing_Balance As Double = 0.0
        If tab_ks.Rows.Count = 0 Then
        End If


        Dim data = access.ACCESSAusführen("Select * from Kontoauszug order by CDate(ValueDate)")

    End Sub

    ''' <summary>
    ''' Each check change makes the series visibility follow the list again.
    ''' </summary>
    Private Sub clb_konten_ItemCheck(sender As Object, e As DevExpress.XtraEditors.Controls.ItemCheckEventArgs) Handles clb_konten.ItemCheck
        series_anzeigen()
    End Sub

    ''' <summary>
    ''' When no item is checked, the pending check change is cancelled.
    ''' </summary>
    Private Sub clb_konten_ItemChecking(sender As Object, e As ItemCheckingEventArgs) Handles clb_konten.ItemChecking
        If clb_konten.CheckedItemsCount = 0 Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Shows the chart series of every checked account and hides the others. It relies on the index
    ''' alignment of clb_konten, loknr and loknrbez built in verlauf_laden.
    ''' </summary>
    Private Sub series_anzeigen()

        ' With items present but none checked, the first item is checked, so at least one account
        ' stays selected.
        If clb_konten.CheckedItemsCount = 0 AndAlso clb_konten.Items.Count > 0 Then
            clb_konten.Items(0).CheckState = CheckState.Checked
        End If
        Try
            ' A series is changed only when the label in loknrbez at the same index equals the
            ' item's text, so an item out of step with loknrbez leaves its series as it is.
            For i = 0 To clb_konten.Items.Count - 1
                If clb_konten.Items(i).CheckState = CheckState.Checked Then
                    For ii = 0 To loknrbez.Count - 1

                        If ChartControl1.Series(loknr.Item(i)) IsNot Nothing Then
                            If loknrbez.Item(i) = clb_konten.Items(i).Value Then
                                ChartControl1.Series(loknr.Item(i)).Visible = True
                                ChartControl1.Series(loknr.Item(i)).Label.ResolveOverlappingMode = ResolveOverlappingMode.HideOverlapped
                            End If
                        End If
                    Next
                Else
                    For ii = 0 To loknrbez.Count - 1

                        If ChartControl1.Series(loknr.Item(i)) IsNot Nothing Then
                            If loknrbez.Item(i) = clb_konten.Items(i).Value Then
                                Try

                                    ChartControl1.Series(loknr.Item(i)).Visible = False
                                Catch ex As Exception

                                End Try

                            End If
                        End If
                    Next
                End If
            Next
        Catch ex As Exception

        End Try


    End Sub

    Private Sub ChartControl2_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' After a Yes, deletes the saved file that links account numbers to the standard accounts,
    ''' kept in the application's folder under the roaming AppData path. A missing file is left
    ''' alone, and No changes nothing.
    ''' </summary>
    Private Sub SimpleButton34_Click(sender As Object, e As EventArgs) Handles SimpleButton34.Click


        If MsgBox("Wollen sie die Verknüpfungen zwischen Kontonummern und den Standardaccounts zurücksetzen.", MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal) = MsgBoxResult.Yes Then

            Dim ordner = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "SYRINEX_Banking")
            Dim konten_datei = Path.Combine(ordner, "konten.sav")
            If File.Exists(konten_datei) Then
                File.Delete(konten_datei)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Reads the "Einstellungen" section of the INI file, whose lines have the form "key=value",
    ''' into my_ini_Einstellungen.
    ''' </summary>
    Private Sub einstellungen_laden()
        Dim auf As String() = ini_system.INI_ReadSection("Einstellungen", ini_pfad)
        ' The list is replaced on every call. An empty section therefore leaves it empty, while
        ' termin and übersicht keep their earlier values.
        my_ini_Einstellungen.Kontoeinstellungen = New List(Of String)
        If auf.Length > 0 Then
            If my_ini_Einstellungen.Kontoeinstellungen Is Nothing Then
                my_ini_Einstellungen.Kontoeinstellungen = New List(Of String)
            Else
                my_ini_Einstellungen.Kontoeinstellungen.Clear()
            End If
            ' Before the scan, termin is off and übersicht is on. Only the exact lowercase value
            ' "true" turns either of them on.
            my_ini_Einstellungen.termin = False
            my_ini_Einstellungen.übersicht = True
            For i = 0 To auf.Length - 1

                Try
                    If Not auf Is Nothing Then
                        If Not auf(i) Is Nothing Then
                            ' A Übersicht or Termin line without "=" throws on Split(…)(1). The
                            ' catch skips that line, and the default stays.
                            Select Case auf(i).Split("=")(0)

                                Case "Übersicht"

                                    Dim sx = auf(i).Split("=")(1)

                                    If sx = "true" Then
                                        my_ini_Einstellungen.übersicht = True
                                    Else
                                        my_ini_Einstellungen.übersicht = False
                                    End If

                                Case "Termin"
                                    Dim sx = auf(i).Split("=")(1)

                                    If sx = "true" Then
                                        my_ini_Einstellungen.termin = True
                                    Else
                                        my_ini_Einstellungen.termin = False
                                    End If

                                ' Every other line is kept whole, e.g.
                                ' "<access>_<account>_Auszüge=false". Kontoauszüge_laden and
                                ' Übersicht later search these lines by prefix.
                                Case Else
                                    my_ini_Einstellungen.Kontoeinstellungen.Add(auf(i))
                            End Select
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
        End If


    End Sub
    ''' <summary>
    ''' A change to either date reloads the statement. Kontoauszüge_laden itself decides whether the
    ''' date range applies.
    ''' </summary>
    Private Sub bei_kontoauszüge_datum_start_EditValueChanged(sender As Object, e As EventArgs) Handles bei_kontoauszüge_datum_start.EditValueChanged
        Kontoauszüge_laden()
    End Sub

    Private Sub bei_kontoauszüge_datum_ende_EditValueChanged(sender As Object, e As EventArgs) Handles bei_kontoauszüge_datum_ende.EditValueChanged
        Kontoauszüge_laden()
    End Sub

    Private Sub Label13_Click(sender As Object, e As EventArgs)
        MsgBox("Diese Option ermöglicht es Lastschriften anzulegen, sie aber erst an dem gewünschten Termin auszuführen. " & vbCrLf & vbCrLf & _
               "Wenn sie also eine Lastschrift mit einem zukünftigem Datum an das Banking übergeben oder eintragen und diese Funktion aktiviert haben wird diese Lastschrift nicht ausgeführt sondern nur im Banking eingetragen. " & vbCrLf & vbCrLf & _
               "Dies funktioniert indem der Aufgabenplanung von Windows eine neue Aufgabe hinzugefügt wird. Diese lässt das SYRINEX-Banking selbstständig prüfen ob Lastschriften zum Ausführen vorhanden sind." & vbCrLf & vbCrLf & _
               "Sie werden 1 Tag vor dem eigentlichen Termin der Lastschrift sowie an dem entsprechenden Tag und in den Tagen danach benachrichtigt.", MsgBoxStyle.Information)
    End Sub

    Private Sub NavBar_Zahlungsv_CalcGroupClientHeight(sender As Object, e As DevExpress.XtraNavBar.NavBarCalcGroupClientHeightEventArgs)
        ' Starts Timer2 at most once every 500 ms. A call within half a second of the last start
        ' is ignored, and d_last is updated only when the timer starts.
        If d_last > Date.Now.AddMilliseconds(-500) Then
            Exit Sub
        End If

        Timer2.Start()
        d_last = Date.Now
    End Sub

    ''' <summary>
    ''' Handles both chart date pickers, so any change to either end of the range rebuilds the
    ''' chart.
    ''' </summary>
    Private Sub dtp_diagramm_von_ValueChanged(sender As Object, e As EventArgs) Handles dtp_diagramm_bis.ValueChanged, dtp_diagramm_von.ValueChanged

        verlauf_laden()

    End Sub

    ''' <summary>
    ''' Each mouse-up on the panel appends one letter to zeichenfolge: "l" for left, "a" for middle
    ''' and "r" for any other button.
    ''' </summary>
    Private Sub Panel15_MouseUp(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            zeichenfolge &= "l"
        ElseIf e.Button = MouseButtons.Middle Then
            zeichenfolge &= "a"
        Else
            zeichenfolge &= "r"
        End If


        ' When the collected letters contain left, other, middle, left in a row, SQL_BOX opens and
        ' the sequence starts over. Otherwise zeichenfolge keeps growing.
        If zeichenfolge.Contains("lral") Then
            SQL_BOX.Show()
            zeichenfolge = String.Empty

        End If

    End Sub

    Private Sub t_geh_Tick(sender As Object, e As EventArgs) Handles t_geh.Tick


    End Sub

    Private Sub SimpleButton1_KeyDown(sender As Object, e As KeyEventArgs) Handles SimpleButton1.KeyDown
    End Sub

    ''' <summary>
    ''' Prints what the selected tab shows: tab 0 the text statement, tab 1 GridControl10 and tab 2
    ''' GridControl9, each grid with a different second argument. Other tabs print nothing.
    ''' </summary>
    Private Sub SimpleButton8_Click_1(sender As Object, e As EventArgs)
        Select Case XtraTabControl1.SelectedTabPageIndex
            Case 0
                drucken()
            Case 1

                drucken_grid(GridControl10, False)

            Case 2
                drucken_grid(GridControl9, True)
        End Select
    End Sub

    ''' <summary>
    ''' Reloads all user rows into db_accounts and lists their login names in the same order, so a
    ''' list index is also a row index in db_accounts.
    ''' </summary>
    Private Sub Rechteverwaltung_laden()
        db_accounts = access.ACCESSAusführen("select * from Rechteverwaltung")
        lbc_mitarbeiter.Items.Clear()
        For i = 0 To db_accounts.Rows.Count - 1
            lbc_mitarbeiter.Items.Add(db_accounts.Rows(i)("Anmeldename"))
        Next


        ' CheckEdit7 is set from Rechteverwaltung_auslesen. A change of its state also runs
        ' CheckEdit7_CheckedChanged, which calls rechte_akti_deakti as well.
        CheckEdit7.Checked = Rechteverwaltung_auslesen()

        rechte_akti_deakti()

        Dim autostart_ordner As String
        Dim autostart As String

        ' Only whether the shortcut exists in the user's Startup folder is checked. When it is
        ' there, the button offers removal, and otherwise the button text is left unchanged.
        autostart_ordner = Environment.GetFolderPath(Environment.SpecialFolder.Startup)
        autostart = System.IO.Path.Combine(autostart_ordner, "ElviLia2019.lnk")


        If File.Exists(autostart) Then
            Me.SimpleButton33.Text = "Programm aus " & vbCrLf & "Autostart löschen"
        End If

    End Sub

    ''' <summary>
    ''' Fills the edit fields from the selected user. The placeholder "Neuer Mitarbeiter" leaves
    ''' them empty.
    ''' </summary>
    Private Sub lbc_mitarbeiter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbc_mitarbeiter.SelectedIndexChanged

        If lbc_mitarbeiter.SelectedIndex < 0 Then
            Exit Sub
        End If


        ' All fields are cleared first, so switching to the placeholder does not show the previous
        ' user's values.
        te_name.Text = String.Empty
        te_passwort1.Text = String.Empty
        te_passwort2.Text = String.Empty
        ce_recht_b_starten.Checked = False
        ce_recht_einstellung_öffnen.Checked = False
        ce_recht_überwei_erstellen.Checked = False
        ce_recht_lastschrift_erstellen.Checked = False
        ce_recht_kontostand_einsehen.Checked = False
        ce_recht_kontoauszüge_einsehen.Checked = False
        ce_recht_ekontoauszüge.Checked = False
        ce_recht_überwei_ausführen.Checked = False
        ce_recht_lastschrift_ausführen.Checked = False
        If lbc_mitarbeiter.Items(lbc_mitarbeiter.SelectedIndex) = "Neuer Mitarbeiter" Then
            Exit Sub
        End If

        ' The selected index is used directly as a row index in db_accounts. This holds because
        ' Rechteverwaltung_laden lists the rows in order and placeholders are only ever appended
        ' after them.
        te_name.Text = db_accounts.Rows(lbc_mitarbeiter.SelectedIndex)("Anmeldename")
        ' The stored password is not shown. "leer" in both fields is the marker that
        ' SimpleButton1_Click reads as "keep the current password".
        te_passwort1.Text = "leer"
        te_passwort2.Text = "leer"
        ce_recht_b_starten.Checked = db_accounts.Rows(lbc_mitarbeiter.SelectedIndex)("Recht_Banking_starten")
        ce_recht_einstellung_öffnen.Checked = db_accounts.Rows(lbc_mitarbeiter.SelectedIndex)("Recht_BEinstellungen")
        ce_recht_überwei_erstellen.Checked = db_accounts.Rows(lbc_mitarbeiter.SelectedIndex)("Recht_Überweißungen")
        ce_recht_lastschrift_erstellen.Checked = db_accounts.Rows(lbc_mitarbeiter.SelectedIndex)("Recht_Lastschriften")
        ce_recht_kontostand_einsehen.Checked = db_accounts.Rows(lbc_mitarbeiter.SelectedIndex)("Recht_Kontostand")
        ce_recht_kontoauszüge_einsehen.Checked = db_accounts.Rows(lbc_mitarbeiter.SelectedIndex)("Recht_Kontoauszüge")
        ce_recht_ekontoauszüge.Checked = db_accounts.Rows(lbc_mitarbeiter.SelectedIndex)("Recht_E_Kontoauszüge")
        ce_recht_überwei_ausführen.Checked = db_accounts.Rows(lbc_mitarbeiter.SelectedIndex)("Recht_ueberweisung_ausfuehren")
        ce_recht_lastschrift_ausführen.Checked = db_accounts.Rows(lbc_mitarbeiter.SelectedIndex)("Recht_lastschrift_ausfuehren")


    End Sub

    ''' <summary>
    ''' Adds the placeholder entry and selects it, which runs lbc_mitarbeiter_SelectedIndexChanged
    ''' and clears the fields. Each click adds one more placeholder until the list is reloaded.
    ''' </summary>
    Private Sub SimpleButton6_Click(sender As Object, e As EventArgs) Handles SimpleButton6.Click
        lbc_mitarbeiter.Items.Add("Neuer Mitarbeiter")
        lbc_mitarbeiter.SelectedIndex = lbc_mitarbeiter.Items.Count - 1


    End Sub

    ''' <summary>
    ''' Saves the edit fields. The placeholder entry is inserted as a new user, and any other entry
    ''' updates the row found by its old login name. Each write reloads the list, which drops the
    ''' placeholder.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        If lbc_mitarbeiter.SelectedIndex < 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If
        ' Both password fields must match. If both hold "leer", the Passwort column is left out of
        ' the statement and keeps its value. Any other matching text is stored as its MD5 hex
        ' string.
        If te_passwort1.Text = te_passwort2.Text Then
            If te_passwort1.Text = "leer" Then
                If lbc_mitarbeiter.Items(lbc_mitarbeiter.SelectedIndex) = "Neuer Mitarbeiter" Then
                    ' The check boxes go into the SQL text as True or False, and only the login
                    ' name is passed as a parameter.
                    access.ACCESSAusführen("Insert into Rechteverwaltung (Anmeldename,Recht_Banking_starten,Recht_BEinstellungen,Recht_Überweißungen,Recht_Lastschriften,Recht_Kontostand,Recht_Kontoauszüge,Recht_E_Kontoauszüge,Recht_ueberweisung_ausfuehren,Recht_lastschrift_ausfuehren) " &
                                           "VALUES (?," & ce_recht_b_starten.Checked.ToString & "," & ce_recht_einstellung_öffnen.Checked.ToString & "," & ce_recht_überwei_erstellen.Checked.ToString & "," & ce_recht_lastschrift_erstellen.Checked.ToString & "," & ce_recht_kontostand_einsehen.Checked.ToString & "," & ce_recht_kontoauszüge_einsehen.Checked.ToString & "," & ce_recht_ekontoauszüge.Checked.ToString & "," & ce_recht_überwei_ausführen.Checked.ToString & "," & ce_recht_lastschrift_ausführen.Checked.ToString & ")",
                                           New OleDbParameter() {New OleDbParameter("@Anmeldename", te_name.Text)})

                    Rechteverwaltung_laden()
                Else
                    ' OleDb parameters are positional. The new name fills the first "?" and the
                    ' old name from db_accounts fills the one in the where clause, so a rename and
                    ' its rights are saved in one update.
                    access.ACCESSAusführen("update Rechteverwaltung set " &
                        "Anmeldename=?," &
                        "Recht_Banking_starten=" & ce_recht_b_starten.Checked.ToString & "," &
                        "Recht_BEinstellungen=" & ce_recht_einstellung_öffnen.Checked.ToString & "," &
                        "Recht_Überweißungen=" & ce_recht_überwei_erstellen.Checked.ToString & "," &
                        "Recht_Lastschriften=" & ce_recht_lastschrift_erstellen.Checked.ToString & "," &
                        "Recht_Kontostand=" & ce_recht_kontostand_einsehen.Checked.ToString & "," &
                        "Recht_Kontoauszüge=" & ce_recht_kontoauszüge_einsehen.Checked.ToString & "," &
                        "Recht_E_Kontoauszüge=" & ce_recht_ekontoauszüge.Checked.ToString & "," &
                        "Recht_ueberweisung_ausfuehren=" & ce_recht_überwei_ausführen.Checked.ToString & "," &
                        "Recht_lastschrift_ausfuehren=" & ce_recht_lastschrift_ausführen.Checked.ToString &
                        " where Anmeldename =?",
                        New OleDbParameter() {New OleDbParameter("@Anmeldename", te_name.Text),
                                              New OleDbParameter("@AlterName", db_accounts.Rows(lbc_mitarbeiter.SelectedIndex)("Anmeldename"))})
                    Rechteverwaltung_laden()
                End If
            Else

                ' get_md5 returns 32 uppercase hex characters, and that string, not the typed
                ' text, goes into Passwort.
                Dim passwort_md5 = get_md5(te_passwort1.Text)
                If lbc_mitarbeiter.Items(lbc_mitarbeiter.SelectedIndex) = "Neuer Mitarbeiter" Then
                    access.ACCESSAusführen("Insert into Rechteverwaltung (Anmeldename,Passwort,Recht_Banking_starten,Recht_BEinstellungen,Recht_Überweißungen,Recht_Lastschriften,Recht_Kontostand,Recht_Kontoauszüge,Recht_E_Kontoauszüge,Recht_ueberweisung_ausfuehren,Recht_lastschrift_ausfuehren) " &
                                           "VALUES (?,?," & ce_recht_b_starten.Checked.ToString & "," & ce_recht_einstellung_öffnen.Checked.ToString & "," & ce_recht_überwei_erstellen.Checked.ToString & "," & ce_recht_lastschrift_erstellen.Checked.ToString & "," & ce_recht_kontostand_einsehen.Checked.ToString & "," & ce_recht_kontoauszüge_einsehen.Checked.ToString & "," & ce_recht_ekontoauszüge.Checked.ToString & "," & ce_recht_überwei_ausführen.Checked.ToString & "," & ce_recht_lastschrift_ausführen.Checked.ToString & ")",
                                           New OleDbParameter() {New OleDbParameter("@Anmeldename", te_name.Text),
                                                                 New OleDbParameter("@Passwort", passwort_md5)})


                    Rechteverwaltung_laden()
                Else
                    access.ACCESSAusführen("update Rechteverwaltung set " &
                        "Anmeldename=?," &
                        "Passwort=?," &
                        "Recht_Banking_starten=" & ce_recht_b_starten.Checked.ToString & "," &
                        "Recht_BEinstellungen=" & ce_recht_einstellung_öffnen.Checked.ToString & "," &
                        "Recht_Überweißungen=" & ce_recht_überwei_erstellen.Checked.ToString & "," &
                        "Recht_Lastschriften=" & ce_recht_lastschrift_erstellen.Checked.ToString & "," &
                        "Recht_Kontostand=" & ce_recht_kontostand_einsehen.Checked.ToString & "," &
                        "Recht_Kontoauszüge=" & ce_recht_kontoauszüge_einsehen.Checked.ToString & "," &
                        "Recht_E_Kontoauszüge=" & ce_recht_ekontoauszüge.Checked.ToString & "," &
                        "Recht_ueberweisung_ausfuehren=" & ce_recht_überwei_ausführen.Checked.ToString & "," &
                        "Recht_lastschrift_ausfuehren=" & ce_recht_lastschrift_ausführen.Checked.ToString &
                        " where Anmeldename =?",
                        New OleDbParameter() {New OleDbParameter("@Anmeldename", te_name.Text),
                                              New OleDbParameter("@Passwort", passwort_md5),
                                              New OleDbParameter("@AlterName", db_accounts.Rows(lbc_mitarbeiter.SelectedIndex)("Anmeldename"))})
                    Rechteverwaltung_laden()
                End If
            End If
        Else
            MsgBox("Passwörter stimmen nicht überein.")

        End If
    End Sub

    ''' <summary>
    ''' Removes the selected user after a Yes. For the placeholder entry it only reloads the list,
    ''' which discards the unsaved entry.
    ''' </summary>
    Private Sub SimpleButton2_Click_1(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        If lbc_mitarbeiter.SelectedIndex < 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If

        If lbc_mitarbeiter.Items(lbc_mitarbeiter.SelectedIndex) = "Neuer Mitarbeiter" Then
            Rechteverwaltung_laden()
        Else

            ' The row is deleted by the login name shown in the list, and No leaves everything as
            ' it is.
            If MsgBox("Wollen Sie den Mitarbeiter '" & lbc_mitarbeiter.Items(lbc_mitarbeiter.SelectedIndex) & "' wirklich löschen?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                access.ACCESSAusführen("delete from Rechteverwaltung" &
                                       " where Anmeldename = ?",
                                       New OleDbParameter() {New OleDbParameter("@Anmeldename", lbc_mitarbeiter.Items(lbc_mitarbeiter.SelectedIndex))})
                Rechteverwaltung_laden()
            End If


        End If


    End Sub

    ''' <summary>
    ''' Switches the rights management on or off according to CheckEdit7, then runs
    ''' rechte_akti_deakti.
    ''' </summary>
    Private Sub CheckEdit7_CheckedChanged(sender As Object, e As EventArgs) Handles CheckEdit7.CheckedChanged

        Rechteverwaltung_aktivieren(CheckEdit7.Checked)

        rechte_akti_deakti()


    End Sub

End Class
