Imports System.Reflection
Imports System.Drawing
Imports DevExpress.XtraGrid.Views.Grid
Imports Subsembly.FinTS

' Die Ereignisse von Form1: jeweils über das Steuerelement ausgelöst, wie sie der Benutzer auslöst.
Public Class Form1HandlerTests

    ''' <summary>
    ''' Creates an open direct debit in the given table. Order type 5 is the value the tests later
    ''' filter on as debit_remitt = 5. Debtor, IBAN, an amount of 30 and the execution date of 5
    ''' March 2024 are fixed. The end-to-end reference is "E2E-" plus the mandate, so mandate "M-7"
    ''' yields "E2E-M-7".
    ''' </summary>
    Private Shared Function Lastschrift(tabelle As String, mandat As String) As Integer
        Return Auftrag(5, New Date(2024, 3, 5), "Hans Schuldner", "DE12500105170648489890", 30D, mandat, "E2E-" & mandat, tabelle, art:=1, lastschriftart:="Wiederkehrende Lastschrift")
    End Function

    ''' <summary>
    ''' Inserts one credit booking for the test account into Kontoauszug. Date and amount stay text
    ''' as the table holds them, e.g. "10.01.2024" and "100,00", and booking and value date are the
    ''' same. Geprüft is left empty, unlike the balance rows the other tests mark with 'Amount'.
    ''' </summary>
    Private Shared Sub Buchung(datum As String, betrag As String, zweck As String)
        Sql("INSERT INTO Kontoauszug (EntryDate,ValueDate,EntryText,Betrag,PaymtPurpose,AccountIdentification,AcctNo,BankCode,Name1,Name2,Geprüft) VALUES (?,?,?,?,?,?,?,?,?,?,?)",
            datum, datum, "Gutschrift", betrag, zweck, Konto, Konto, Blz, "Firma", "", "")
    End Sub

    ' Wählt Bankzugang und Konto in der Kontoauszug-Leiste, die Tabelle ist offen.
    Private Shared Sub KontoWählen(f As Form1)
        ' Tab index 1 is the view whose grid GridControl10 the period test reads back after this
        ' helper, as Laden does with tab 1 in the member tests.
        f.XtraTabControl1.SelectedTabPageIndex = 1
        ' First throws when no contact is named "Testbank", so a test using this helper fails here
        ' if that contact is not set up.
        f.bei_ekonoauszüge_bankwählen.EditValue = f.fcf.Cast(Of FinContact).First(Function(c) c.ContactName = "Testbank")
        f.bei_ekonoauszüge_Kontowählen.EditValue = Konto
    End Sub

    <Fact>
    Public Sub Timer_close_schließt_das_Fenster()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      f.timer_close.Start()
                      ' Timer ticks only arrive through the message loop, so messages are pumped
                      ' until the form is disposed. The five-second deadline keeps a timer that
                      ' never fires from hanging the test.
                      Dim bis = Date.Now.AddSeconds(5)
                      While Not f.IsDisposed AndAlso Date.Now < bis
                          Application.DoEvents()
                      End While
                      Assert.True(f.IsDisposed)
                      ' The form must be gone and its timer no longer enabled.
                      Assert.False(f.timer_close.Enabled)
                  End Sub)
    End Sub

    ' select_tabcontrol schickt die Seite E-Kontoauszüge auf Tab 11, wo die Auszüge geladen werden (vorher 14).
    <Fact>
    Public Sub Seite_EKontoauszüge_zeigt_die_gespeicherten_Auszüge()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' The stored path names a file that does not exist, which the context-menu
                      ' step below relies on for its message. The period text is stored as given
                      ' and not derived.
                      Sql("INSERT INTO e_Kontoauszug (Jahr,Nummer,Abholdatum,Pfad,Kontonummer,Format,Zeitspanne) VALUES (?,?,?,?,?,?,?)", 2024, 3, #3/5/2024#, "/tmp/a.pdf", Konto, "PDF", "01.02.2024 - 29.02.2024")
                      ' Only the ribbon page changes, and no button is clicked. That alone must
                      ' select XtraTabPage15, set the caption and load the grid.
                      f.RibbonControl1.SelectedPage = f.RibbonPage_EKontoauszüge
                      Assert.Same(f.XtraTabPage15, f.XtraTabControlme.SelectedTabPage)
                      Assert.StartsWith("Speichern unter: ", f.BarButtonItem5.Caption)
                      ' Row 0 of the grid's table must carry statement number 3, the only row
                      ' inserted.
                      Assert.Equal(3, CInt(Tabelle(f, "gc_e_auszüge").Rows(0)("Nummer")))
                      ' Öffnen im Kontextmenü meldet die fehlende Datei.
                      f.gv_e_auszüge.FocusedRowHandle = 0
                      ' The private menu handler is called by reflection, with row 0 focused just
                      ' above as the row to open.
                      Aufruf(f, "ÖffnenToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                      Assert.Contains(Meldungen, Function(m) m.Contains("Die Datei exestiert nicht mehr."))
                  End Sub)
    End Sub

    ' Ohne gewählte Bank meldet der Abruf das fehlende Konto. Die neuen Auszüge der Bank im gewählten Format landen im gewählten Ordner und in e_Kontoauszug; ein zweiter Abruf findet keine. Die Bankwahl lässt sich leeren.
    <Fact>
    Public Sub Elektronische_Kontoauszüge_werden_einmal_abgerufen()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' The target folder is created in the home folder and set as the save path,
                      ' so the file count at the end sees only this test's files.
                      Dim ordner = Directory.CreateDirectory(Path.Combine(HomeOrdner, "Auszüge")).FullName
                      ElviLia.My.MySettings.Default.Kontoauszüge_pfad = ordner
                      ' The file name carries account, year, number, start date and end date, and
                      ' the expected period "01.02.2024 - 29.02.2024" comes from those dates. The
                      ' MT940 file on the next line has no dates, and its expected period is the
                      ' whole year, "01.01.2024 - 31.12.2024".
                      File.WriteAllText(Path.Combine(Bankordner(), Konto & "_2024_3_20240201_20240229.pdf"), "%PDF Auszug 3")
                      File.WriteAllText(Path.Combine(Bankordner(), Konto & "_2024_4.mt940"), ":20:Auszug 4")
                      ' This first click comes before any bank is chosen and must only report the
                      ' missing account.
                      f.bbi_ekonoauszüge_abrufen.PerformClick()
                      Assert.Contains(Meldungen, Function(m) m.Contains("Keine gültiges Konto ausgewählt"))
                      KontoWählen(f)
                      ' The format is set before each click. The third click repeats MT940 and
                      ' must find nothing new, so the table ends with two rows, not three.
                      For Each art In {"PDF", "MT940", "MT940"}
                          f.BarEditItem4.EditValue = art
                          f.bbi_ekonoauszüge_abrufen.PerformClick()
                      Next
                      ' Each row becomes number, format, period and the content of the file at its
                      ' stored path. This shows both that the row exists and that the copied file
                      ' holds the bank's content.
                      Assert.Equal({"3|PDF|01.02.2024 - 29.02.2024|%PDF Auszug 3", "4|MT940|01.01.2024 - 31.12.2024|:20:Auszug 4"},
                                   Sql("Select Nummer, Format, Zeitspanne, Pfad from e_Kontoauszug order by ID").Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1) & "|" & r(2) & "|" & File.ReadAllText(CStr(r(3)))).ToArray())
                      Assert.Equal(2, Directory.GetFiles(ordner).Length)
                      ' Clearing the bank choice has no assertion, so the test fails here only if
                      ' it throws.
                      f.bei_ekonoauszüge_bankwählen.EditValue = Nothing
                  End Sub)
    End Sub

    ' Ohne Bank meldet der Abruf nach Nummer das fehlende Konto, eine Nummer aus Buchstaben wird abgewiesen. Dieselbe Nummer
    ' zweier Konten am selben Tag ergibt zwei Dateien und zwei Einträge; ein erneuter Abruf ersetzt nur den eigenen.
    <Fact>
    Public Sub Kontoauszug_wird_nach_Nummer_abgerufen()
        Ausführen(Sub()
                      ' The second bank shares the first one's bank code, so only the contact and
                      ' the account number tell the two statements apart.
                      Bankkontakt("Zweitbank", Blz, "1234567", "DE02120300000000202051")
                      Dim f = NeuesForm1()
                      ElviLia.My.MySettings.Default.Kontoauszüge_pfad = Directory.CreateDirectory(Path.Combine(HomeOrdner, "Auszüge")).FullName
                      File.WriteAllText(Path.Combine(Bankordner(), Konto & "_2024_3.pdf"), "Auszug A")
                      File.WriteAllText(Path.Combine(Bankordner(), "1234567_2024_3.pdf"), "Auszug B")
                      f.bbi_ekonoauszug_nummer_abrufen.PerformClick()
                      Assert.Contains(Meldungen, Function(m) m.Contains("Keine gültiges Konto ausgewählt"))
                      KontoWählen(f)
                      f.BarEditItem4.EditValue = "PDF"
                      f.te_eauszug_jahr.EditValue = "2024"
                      ' The year is filled but the number "drei" is not numeric. The click must
                      ' stop with the status text and fetch nothing.
                      f.te_kauszug_nr.EditValue = "drei"
                      f.bbi_ekonoauszug_nummer_abrufen.PerformClick()
                      Assert.Equal("Bitte alle relevanten Felder füllen!", f.BSI_Status.Caption)
                      f.te_kauszug_nr.EditValue = "3"
                      ' Statement 3 is fetched three times: first account, second account, then
                      ' the first account again. The repeat replaces only its own row, which is
                      ' why the second account's entry comes first when ordered by ID.
                      For Each konten In {({"Testbank", Konto}), ({"Zweitbank", "1234567"}), ({"Testbank", Konto})}
                          f.bei_ekonoauszüge_bankwählen.EditValue = f.fcf.Cast(Of FinContact).First(Function(c) c.ContactName = konten(0))
                          f.bei_ekonoauszüge_Kontowählen.EditValue = konten(1)
                          f.bbi_ekonoauszug_nummer_abrufen.PerformClick()
                      Next
                      ' Two rows, one per account, each pointing to a file with that account's
                      ' content; the first account's earlier row and file are gone.
                      Assert.Equal({"1234567|Auszug B", Konto & "|Auszug A"},
                                   Sql("Select Kontonummer, Pfad from e_Kontoauszug order by ID").Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & File.ReadAllText(CStr(r(1)))).ToArray())
                  End Sub)
    End Sub

    ' Die Daueraufträge der Bank (pain.001) stehen mit Name, IBAN, Betrag und Zweck in der Textansicht.
    <Fact>
    Public Sub SEPA_Daueraufträge_der_Bank_werden_aufgelistet()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' Each entry holds a number, creditor name, creditor IBAN, amount with a
                      ' comma, and purpose. The number is used only to build the file name, e.g.
                      ' Konto & "_sto1.xml".
                      Dim aufträge = {({"1", "Vermieter", "DE02120300000000202051", "750,00", "Miete"}), ({"2", "Sportverein", "DE12500105170648489890", "15,50", "Beitrag"})}
                      For Each d In aufträge
                          ' The XML amount uses a dot, as in "750.00", the ISO 20022 decimal form.
                          ' The expected text shows "750,00", so the listing must use the comma
                          ' form.
                          File.WriteAllText(Path.Combine(Bankordner(), Konto & "_sto" & d(0) & ".xml"), "<Document xmlns=""urn:iso:std:iso:20022:tech:xsd:pain.001.001.03""><CstmrCdtTrfInitn><PmtInf><DbtrAcct><Id><IBAN>" & Iban &
                              "</IBAN></Id></DbtrAcct><CdtTrfTxInf><Amt><InstdAmt Ccy=""EUR"">" & d(3).Replace(",", ".") & "</InstdAmt></Amt><Cdtr><Nm>" & d(1) & "</Nm></Cdtr><CdtrAcct><Id><IBAN>" & d(2) &
                              "</IBAN></Id></CdtrAcct><RmtInf><Ustrd>" & d(4) & "</Ustrd></RmtInf></CdtTrfTxInf></PmtInf></CstmrCdtTrfInitn></Document>")
                      Next
                      KontoWählen(f)
                      f.bbi_Kontoauszüge_sepa_daueraufträge.PerformClick()
                      ' statementTextBox is a non-public member, read by reflection.
                      Dim text = CType(Feld(f, "statementTextBox"), TextBox).Text
                      For Each d In aufträge
                          ' Every order must appear as four label lines, with a tab between label
                          ' and value.
                          For Each zeile In {"Name:" & vbTab & d(1), "IBAN:" & vbTab & d(2), "Amount:" & vbTab & d(3), "RemittanceInformation:" & vbTab & d(4)}
                              Assert.Contains(zeile, text)
                          Next
                      Next
                  End Sub)
    End Sub

    <Fact>
    Public Sub Bonusleiste_folgt_dem_Haken_und_wird_gespeichert()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Dim fenster As New Form
                      ' NavBarControl1.Visible only reports True while its parent is shown. The
                      ' control is therefore moved into a form that is actually displayed before
                      ' the checkbox is toggled.
                      fenster.Controls.Add(f.NavBarControl1)
                      fenster.Show()
                      f.BarCheckItem1.Checked = True
                      Assert.True(f.NavBarControl1.Visible)
                      f.BarCheckItem1.Checked = False
                      Assert.False(f.NavBarControl1.Visible)
                      ' Reload rereads the persisted settings, so the check proves the handler
                      ' saved the value and did not just change it in memory.
                      ElviLia.My.MySettings.Default.Reload()
                      Assert.False(ElviLia.My.MySettings.Default.Zeige_Bonusleiste)
                      f.BarCheckItem1.Checked = True
                      ElviLia.My.MySettings.Default.Reload()
                      Assert.True(ElviLia.My.MySettings.Default.Zeige_Bonusleiste)
                  End Sub)
    End Sub

    ' Beim ersten Speichern (ohne user.config) behalten die übrigen Einstellungen ihre Werte.
    <Fact>
    Public Sub Speichern_behält_die_übrigen_Einstellungen()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Dim s = ElviLia.My.MySettings.Default
                      ' Deletes every user.config under local application data whose path contains
                      ' "ElviLia". The next save then has no existing file to build on.
                      For Each datei In Directory.GetFiles(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "user.config", SearchOption.AllDirectories).Where(Function(d) d.Contains("ElviLia"))
                          File.Delete(datei)
                      Next
                      s.Reload()
                      ' Toggling in either direction causes a save, and the test does not care
                      ' which value results.
                      f.BarCheckItem1.Checked = Not f.BarCheckItem1.Checked
                      s.Reload()
                      ' "PDF" is the value this unrelated setting must still have after that first
                      ' save.
                      Assert.Equal("PDF", s.Kontoauszug_format)
                  End Sub)
    End Sub

    <Fact>
    Public Sub Taschenrechner_rechnet_mit_Dezimalkomma()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' Keys are clicked in order as a user would. The result field after the
                      ' first three and the calculation label after the next three are checked
                      ' separately.
                      For Each taste In {f.SimpleButton3, f.SimpleButton32, f.SimpleButton9}
                          taste.PerformClick()
                      Next
                      Assert.Equal("1,5", f.tb_ergebnis.Text)
                      For Each taste In {f.SimpleButton24, f.SimpleButton4, f.SimpleButton28}
                          taste.PerformClick()
                      Next
                      Assert.Equal("3,5", f.lbl_rechnung.Text)
                  End Sub)
    End Sub

    ' Ein Minus nach einer Ziffer zieht ab, vor der ersten Ziffer ist es das Vorzeichen.
    <Fact>
    Public Sub Taschenrechner_subtrahiert_und_kennt_das_Vorzeichen()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      For Each taste In {f.SimpleButton23, f.SimpleButton25, f.SimpleButton3, f.SimpleButton4, f.SimpleButton28}
                          taste.PerformClick()
                      Next
                      Assert.Equal("-3", f.lbl_rechnung.Text)
                      For Each taste In {f.SimpleButton29, f.SimpleButton25, f.SimpleButton9, f.SimpleButton26, f.SimpleButton4, f.SimpleButton28}
                          taste.PerformClick()
                      Next
                      Assert.Equal("-10", f.lbl_rechnung.Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub Zinsrechner_für_ein_Jahr_und_einen_Monat()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' Worked case: 1000 at 5 percent for a year gives 1000 × 5 / 100 = 50, shown
                      ' as "50,00".
                      f.te_zins_kapital.Text = "1000"
                      f.te_zins_zinssatz.Text = "5"
                      f.SimpleButton30.PerformClick()
                      Assert.Equal("50,00", f.te_zins_ergebnis.Text)
                      ' With one month chosen the same click gives 50 / 12 = 4.1666…, shown
                      ' rounded as "4,17".
                      f.rb_zins_einMonat.Checked = True
                      f.SimpleButton30.PerformClick()
                      Assert.Equal("4,17", f.te_zins_ergebnis.Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub Lastschrift_löschen_löscht_die_ausgewählte()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' Two open debits with mandates M-1 and M-2 are stored, and laden refills
                      ' the grids from the database.
                      Lastschrift("Bank", "M-1")
                      Lastschrift("Bank", "M-2")
                      Aufruf(f, "laden")
                      f.GridView4.FocusedRowHandle = 1
                      ' The ID of row 1 is read before deleting, so the test can check that
                      ' exactly that row went and not just any row.
                      Dim id = CInt(f.GridView4.GetRowCellValue(1, "ID"))
                      ' The confirmation is answered Yes in advance, and the message check below
                      ' proves the prompt was actually shown.
                      Antwort = DialogResult.Yes
                      f.bbi_lastschrift_löschen.PerformClick()
                      Assert.Contains(Meldungen, Function(m) m.Contains("wirklich ihre Auswahl löschen"))
                      Dim rest = Sql("Select ID from Bank where debit_remitt = 5")
                      Assert.Equal(1, rest.Rows.Count)
                      Assert.NotEqual(id, CInt(rest.Rows(0)("ID")))
                      ' GridControl3 must already show one row, so the handler reloads the grid
                      ' after deleting.
                      Assert.Equal(1, Tabelle(f, "GridControl3").Rows.Count)
                      ' Eine Auswahl mehrerer Zeilen wird ganz gelöscht.
                      Lastschrift("Bank", "M-3")
                      Aufruf(f, "laden")
                      ' Row handles 0 and 1 are written into the grid view's non-public selection
                      ' list by reflection, so the handler sees a multi-row selection. The Yes
                      ' answer set above still applies.
                      GetType(GridView).GetField("_auswahl", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(f.GridView4, New List(Of Integer) From {0, 1})
                      f.bbi_lastschrift_löschen.PerformClick()
                      ' M-3 brought the count back to two, and both selected rows are deleted,
                      ' leaving no type 5 row.
                      Assert.Empty(Sql("Select ID from Bank where debit_remitt = 5").Rows)
                  End Sub)
    End Sub

    ' Die Kopie ist wieder eine offene Lastschrift (5) mit allen Feldern, die sepa_lastschrift_2013 liest.
    <Fact>
    Public Sub Abgeschlossene_Lastschrift_wird_in_offene_kopiert()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' The debit is created in Bank_erledigt, which feeds GridView6, not in Bank.
                      Lastschrift("Bank_erledigt", "M-7")
                      Aufruf(f, "laden")
                      f.GridView6.FocusedRowHandle = 0
                      f.bbi_lastschrift_inoffnenekopieren.PerformClick()
                      ' The copy must land in Bank as type 5, and it must be the only such row
                      ' there.
                      Dim kopie = Sql("Select * from Bank where debit_remitt = 5")
                      Assert.Equal(1, kopie.Rows.Count)
                      Dim z = kopie.Rows(0)
                      ' Every listed field must equal the source. The mandate date and creditor ID
                      ' checked here come from Auftrag itself, since Lastschrift does not pass
                      ' them.
                      Assert.Equal({"Hans Schuldner", "DE12500105170648489890", "M-7", "DE98ZZZ09999999999", "Wiederkehrende Lastschrift", "E2E-M-7", Konto},
                                   {"empName", "empaccnr", "Mandat", "GläubigerID", "Lastschriftart", "ueberwzweck2", "konummer"}.Select(Function(s) CStr(z(s))).ToArray())
                      Assert.Equal(1, CInt(z("Art")))
                      Assert.Equal(30D, CDec(z("betrag")))
                      Assert.Equal(New Date(2020, 1, 15), CDate(z("Mandat_Datum")))
                      Assert.Equal(New Date(2024, 3, 5), CDate(z("execute_date")))
                      ' datum is set to today, while the execution date stays the source's 5 March
                      ' 2024.
                      Assert.Equal(Date.Today, CDate(z("datum")))
                      Assert.Equal(1, Tabelle(f, "GridControl3").Rows.Count)
                  End Sub)
    End Sub

    <Fact>
    Public Sub Doppelklick_auf_offene_Lastschrift_öffnet_sie_zum_Bearbeiten()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Lastschrift("Bank", "M-3")
                      Aufruf(f, "laden")
                      f.GridView4.FocusedRowHandle = 0
                      ' The view's DoubleClick event has no public way to raise it. Its backing
                      ' delegate field DoubleClickEvent is read by reflection and invoked with the
                      ' view as sender.
                      Dim doppelklick = CType(GetType(GridView).GetField("DoubleClickEvent", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f.GridView4), EventHandler)
                      doppelklick(f.GridView4, EventArgs.Empty)
                      ' The edit form is the project's default instance of überweisung, so title
                      ' and mandate field are read from there.
                      Dim ü = ElviLia.My.MyProject.Forms.überweisung
                      Assert.True(ü.Visible)
                      Assert.Equal("SEPA-Lastschrift bearbeiten", ü.Text)
                      Assert.Equal("M-3", ü.te_mandat.Text)
                  End Sub)
    End Sub

    ' Zeitraum-Haken und die beiden Datumsfelder laden die Auszüge neu.
    <Fact>
    Public Sub Zeitraum_und_Datumsfelder_laden_die_Kontoauszüge_neu()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Buchung("10.01.2024", "100,00", "Januar")
                      Buchung("20.02.2024", "200,00", "Februar")
                      KontoWählen(f)
                      f.bei_kontoauszüge_datum_start.EditValue = #1/1/2024#
                      f.bei_kontoauszüge_datum_ende.EditValue = #1/31/2024#
                      ' Setting both dates does not filter while the period checkbox is off, so
                      ' both bookings still show.
                      Assert.Equal(2, Tabelle(f, "GridControl10").Rows.Count)
                      f.bci_kontoauszüge_zeitraum.Checked = True
                      ' Checking the period applies 1–31 January, leaving only the January
                      ' booking.
                      Assert.Equal({"Januar"}, Tabelle(f, "GridControl10").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Verwendungszweck"))).ToArray())
                      f.bei_kontoauszüge_datum_ende.EditValue = #2/29/2024#
                      ' Each date field reloads on its own. Moving the end to 29 February brings
                      ' the February booking back.
                      Assert.Equal(2, Tabelle(f, "GridControl10").Rows.Count)
                      f.bei_kontoauszüge_datum_start.EditValue = #2/1/2024#
                      Assert.Equal({"Februar"}, Tabelle(f, "GridControl10").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Verwendungszweck"))).ToArray())
                      f.bci_kontoauszüge_zeitraum.Checked = False
                      ' Unchecking shows both bookings again, whatever the dates say.
                      Assert.Equal(2, Tabelle(f, "GridControl10").Rows.Count)
                  End Sub)
    End Sub

    ' Ein in der Bankverwaltung (Datei-Menü) angelegter Bankzugang erscheint nach dem Schließen ohne Neustart.
    <Fact>
    Public Sub Neuer_Bankzugang_aus_der_Bankverwaltung_erscheint_sofort()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' The form is loaded as at start-up and marked as fully loaded, so the bank
                      ' lists exist before the administration dialog opens.
                      f.lade_frm1("")
                      f.lade_fertig = True
                      ' This runs while the bank administration dialog is shown. It stores a new
                      ' bank access, then closes the dialog, so the form must pick up the change
                      ' after the dialog returns.
                      BeiDialog = Sub(d)
                                      Bankkontakt("Zweitbank", "50010517", "648489890", "DE12500105170648489890")
                                      d.Close()
                                  End Sub
                      f.BarButtonItem3.PerformClick()
                      ' Both the bank combo's items and the account overview table must contain
                      ' the new access without a restart.
                      Assert.Contains("Zweitbank", CType(f.bei_ekonoauszüge_bankwählen.Edit, DevExpress.XtraEditors.Repository.RepositoryItemComboBox).Items.Cast(Of Object).Select(Function(c) c.ToString()))
                      Assert.Contains("648489890", CType(f.gcKontouebersicht.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Kontonummer"))))
                  End Sub)
    End Sub

    <Fact>
    Public Sub Autostart_Verknüpfung_wird_angelegt_und_entfernt()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Dim verknüpfung = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Startup), "ElviLia2019.lnk")
                      ' Any existing shortcut is removed first, so the first click starts from the
                      ' state without one.
                      If File.Exists(verknüpfung) Then File.Delete(verknüpfung)
                      f.SimpleButton33.PerformClick()
                      ' The shortcut file's text must name the running executable as TargetPath.
                      Assert.Contains("TargetPath=" & Application.ExecutablePath, File.ReadAllText(verknüpfung))
                      ' The caption flips with each click and announces what the next click will
                      ' do.
                      Assert.Equal("Programm aus " & vbCrLf & "Autostart löschen", f.SimpleButton33.Text)
                      f.SimpleButton33.PerformClick()
                      Assert.False(File.Exists(verknüpfung))
                      Assert.Equal("Programm in " & vbCrLf & "Autostart aufnehmen", f.SimpleButton33.Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub Gespeicherte_Kontoauswahl_wird_zurückgesetzt()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Dim ordner = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "SYRINEX_Banking")
                      Directory.CreateDirectory(ordner)
                      ' Only the file's existence matters, not its content. The reset asks first,
                      ' and the Yes answer is set before the click.
                      File.WriteAllText(Path.Combine(ordner, "konten.sav"), "x")
                      Antwort = DialogResult.Yes
                      f.SimpleButton34.PerformClick()
                      Assert.False(File.Exists(Path.Combine(ordner, "konten.sav")))
                  End Sub)
    End Sub

    ' Nur die Konten des Bankzugangs der ausgewählten Zeile bekommen einen neuen Saldo.
    <Fact>
    Public Sub Alle_Konten_einer_Bank_werden_aktualisiert()
        Ausführen(Sub()
                      ' The second bank has its own bank code and gets a statement file too, so
                      ' the test can show that its account is left alone.
                      Bankkontakt("Zweitbank", "10020030", "1234567", "DE44100200300001234567")
                      Dim f = NeuesForm1()
                      ' Builds one MT940 message for a bank code and account. It opens at 1000,00
                      ' credit, books one credit of 49,50, and closes at 1000,00 + 49,50 =
                      ' 1049,50.
                      Dim mt940 = Function(blz As String, konto As String) ":20:STARTUMS" & vbCrLf & ":25:" & blz & "/" & konto & vbCrLf & ":28C:1/1" & vbCrLf &
                                      ":60F:C240301EUR1000,00" & vbCrLf & ":61:2403010301C49,50NMSCNONREF" & vbCrLf & ":86:051?00Gutschrift?20Zins" & vbCrLf & ":62F:C240301EUR1049,50" & vbCrLf & "-"
                      File.WriteAllText(Path.Combine(Bankordner(), Konto & ".sta"), mt940(Blz, Konto))
                      File.WriteAllText(Path.Combine(Bankordner("10020030"), "1234567.sta"), mt940("10020030", "1234567"))
                      f.lade_frm1("")
                      ' The grid row is found by its Bankzugang value rather than by position.
                      ' First throws if no row belongs to the test bank.
                      Dim zeile = Enumerable.Range(0, f.gvKontouebersicht.DataRowCount).First(Function(h) CStr(f.gvKontouebersicht.GetRowCellValue(h, "Bankzugang")) = "Testbank")
                      f.gvKontouebersicht.FocusedRowHandle = zeile
                      f.bbiAlleKontenEinerBank.PerformClick()
                      Dim salden = Sql("Select AcctNo, Betrag from Kontoauszug where PaymtPurpose = 'Amount'")
                      ' Balance rows carry 'Amount' in PaymtPurpose. Only the test bank's account
                      ' gets one, stored as the text "+1049,50", and the second bank's account
                      ' gets none.
                      Assert.Equal({Konto & "=+1049,50"}, salden.Rows.Cast(Of DataRow).Select(Function(r) r("AcctNo") & "=" & r("Betrag")).ToArray())
                      Dim übersicht = CType(f.gcKontouebersicht.DataSource, DataTable).Rows.Cast(Of DataRow)
                      ' Equal(Of Object) compares the boxed values, so the overview must hold a
                      ' Decimal 1049.5; a Double or a string would not match.
                      Assert.Equal(Of Object)(1049.5D, übersicht.Single(Function(r) CStr(r("Kontonummer")) = Konto)("Guthaben"))
                  End Sub)
    End Sub

    <Fact>
    Public Sub Depotauszug_über_die_Übersicht_speichert_den_Depotwert()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' A custody statement in MT535 layout with one holding: 10 units at a market
                      ' price of 125, a holding value of 1250, and a total of 1250 under ADDINFO.
                      File.WriteAllText(Path.Combine(Bankordner(), Konto & ".535"), ":16R:GENL" & vbCrLf & ":28E:1/ONLY" & vbCrLf & ":97A::SAFE//" & Blz & "/" & Konto & vbCrLf & ":16S:GENL" & vbCrLf &
                          ":16R:FIN" & vbCrLf & ":35B:ISIN DE0005140008" & vbCrLf & "Beispiel AG" & vbCrLf & ":93B::AGGR//UNIT/10," & vbCrLf & ":90B::MRKT//ACTU/EUR125," & vbCrLf & ":19A::HOLD//EUR1250," & vbCrLf & ":16S:FIN" & vbCrLf &
                          ":16R:ADDINFO" & vbCrLf & ":19A::HOLP//EUR1250," & vbCrLf & ":16S:ADDINFO" & vbCrLf & "-")
                      KontoWählen(f)
                      f.BarButtonItem2.PerformClick()
                      ' The depot value is a Kontoauszug row marked by Geprüft = 'Amount' for the
                      ' test account, not by PaymtPurpose as with account balances.
                      Dim depot = Sql("Select Betrag, EntryDate from Kontoauszug where Geprüft = 'Amount' and AcctNo = ?", Konto)
                      Assert.Equal(1, depot.Rows.Count)
                      Assert.Equal(1250D, CDec(depot.Rows(0)("Betrag")))
                      ' EntryDate must be today as dd.MM.yyyy text, the day of retrieval, and not
                      ' a date taken from the file.
                      Assert.Equal(Date.Today.ToString("dd.MM.yyyy"), CStr(depot.Rows(0)("EntryDate")))
                      Assert.Contains("DE0005140008", CType(Feld(f, "statementTextBox"), TextBox).Text)
                  End Sub)
    End Sub

    ' BarButtonItem8: die Auswahl für die .syrinexB-Datei (daten_auswählen "über"). Verschoben wird die
    ' gezeigte Zeile, auch ohne Zweck 2; ein Export, der nicht geschrieben werden kann (zu langer Name), löscht nichts.
    <Fact>
    Public Sub Überweisungen_in_Datei_exportieren_öffnet_die_Auswahl()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      For Each name In {"Erika Musterfrau", "Hans Schuldner"}
                          ' Two open transfers of type 1 that differ only in the recipient name,
                          ' so rows can be told apart by name alone. Neither has a second purpose.
                          Sql("INSERT INTO Bank (empName,empaccnr,empblz,betrag,ueberwzweck1,name,konummer,datum,debit_remitt) VALUES (?,?,?,?,?,?,?,?,1)",
                              name, "0532013001", Blz, 12.5D, "Alt", "Max Mustermann", Konto, #3/1/2024#)
                      Next
                      f.BarButtonItem8.PerformClick()
                      Assert.Same(f.XtraTabPage6, f.XtraTabControlme.SelectedTabPage)
                      ' While the selection page is shown the ribbon is disabled.
                      Assert.False(f.RibbonControl1.Enabled)
                      Assert.Equal("Erika Musterfrau", Tabelle(f, "GridControl5").Rows(0)("An_Name"))

                      BeiDialog = Sub(d)
                                      d.Controls.OfType(Of TextBox)().Single().Text = "Hans"
                                      d.DialogResult = DialogResult.OK
                                  End Sub
                      ' The filter editor's dialog gets the typed text in its only text box and is
                      ' confirmed. Button12 then moves the row the filter shows from GridControl5
                      ' into GridControl6.
                      f.GridView8.ShowFilterEditor(f.GridView8.Columns("An_Name"))
                      Aufruf(f, "Button12_Click", Nothing, EventArgs.Empty)
                      Assert.Equal("Hans Schuldner", Tabelle(f, "GridControl6").Rows.Cast(Of DataRow).Single()("An_Name"))
                      Assert.Equal("Erika Musterfrau", Tabelle(f, "GridControl5").Rows.Cast(Of DataRow).Single()("An_Name"))

                      Antwort = DialogResult.Yes
                      ' A 300-character file name cannot be written. With the confirmation
                      ' answered Yes, both rows must still be in Bank afterwards.
                      Dim datei = Path.Combine(HomeOrdner, New String("x"c, 300) & ".syrinexB")
                      BeiDialog = Sub(d) Form1MemberTests.SpeichernUnter(d, datei)
                      Aufruf(f, "Button13_Click", Nothing, EventArgs.Empty)
                      Assert.Equal(2, Sql("Select * from Bank").Rows.Count)
                      Threading.Thread.Sleep(100) : Application.DoEvents() ' der Wächter sieht den Dialog geschlossen
                      ' The dialog lambda captures the variable datei, not its value, so
                      ' reassigning it makes the next save dialog receive the new name.
                      datei = Path.Combine(HomeOrdner, "Export.syrinexB")
                      Aufruf(f, "Button13_Click", Nothing, EventArgs.Empty)
                      ' The file must start with the moved row's name followed by "$". Only that
                      ' row leaves Bank; the other stays.
                      Assert.StartsWith("Hans Schuldner$", File.ReadAllText(datei))
                      Assert.Equal("Erika Musterfrau", Sql("Select empName from Bank").Rows.Cast(Of DataRow).Single()(0))
                  End Sub)
    End Sub

    <Fact>
    Public Sub Übersicht_Schnellzugriff_wechselt_die_Seite()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      f.bbi_übersicht_neueÜberweisung.PerformClick()
                      Assert.Same(f.RibbonPage_Überweisung, f.RibbonControl1.SelectedPage)
                      Assert.Same(f.XtraTabPage1, f.XtraTabControlme.SelectedTabPage)
                      Assert.Equal("SEPA-Überweisung erfassen", ElviLia.My.MyProject.Forms.überweisung.Text)
                      f.bbi_übersicht_kontoauszug.PerformClick()
                      Assert.Same(f.RibbonPage_Kontoauszüge, f.RibbonControl1.SelectedPage)
                      Assert.Same(f.XtraTabPage3, f.XtraTabControlme.SelectedTabPage)
                  End Sub)
    End Sub

    ' Löschen der offenen Überweisungen (Button4_Click): ohne Auswahl nichts, sonst die ganze Auswahl;
    ' die Tabelle zeigt danach wieder nur die offenen Überweisungen.
    <Fact>
    Public Sub Überweisungen_löschen_löscht_die_Auswahl()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' Called on an empty table with nothing selected, the handler must not
                      ' throw.
                      Aufruf(f, "Button4_Click", Nothing, EventArgs.Empty)
                      ' Three open transfers of type 4 and one debit of type 5 are created. The ID
                      ' returned for the first transfer is the row expected to survive.
                      Dim behalten = Auftrag(4, Date.Today)
                      Auftrag(4, Date.Today, "Hans Schuldner")
                      Auftrag(4, Date.Today, "Otto Normal")
                      Auftrag(5, Date.Today)
                      f.laden()
                      Dim gv = Feld(f, "gv_über_offen")
                      ' Grid rows 1 and 2, the second and third transfer, are selected through the
                      ' non-public selection list. The debit is not in this grid.
                      GetType(GridView).GetField("_auswahl", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(gv, New List(Of Integer) From {1, 2})
                      Antwort = DialogResult.Yes
                      Aufruf(f, "Button4_Click", Nothing, EventArgs.Empty)
                      ' Two rows remain in Bank: the kept transfer and the debit, which this
                      ' delete does not touch.
                      Assert.Equal(2, Sql("Select * from Bank").Rows.Count)
                      Assert.Equal(behalten, CInt(Tabelle(f, "gc_über_offen").Rows.Cast(Of DataRow).Single()("ID")))
                      ' The reloaded table must keep the An_IBAN column, so the handler refills
                      ' the grid with the columns laden gives it.
                      Assert.True(Tabelle(f, "gc_über_offen").Columns.Contains("An_IBAN"))
                  End Sub)
    End Sub

    ' Umsatzabruf (statementButton_Click) ohne gebuchte Umsätze: kein Fehler. Ohne erreichbare Bank meldet _SendOrder den Fehlschlag.
    <Fact>
    Public Sub Umsatzabruf_ohne_Umsätze_und_ohne_Bank()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      KontoWählen(f)
                      Dim c As FinContact = f.bei_ekonoauszüge_bankwählen.EditValue
                      ' A statement request for the test account is built with empty start and end
                      ' dates; only what _SendOrder returns for it matters.
                      Dim abruf = New FinAcctMvmtsSpecifiedPeriodBuilder(c).Build(c.UPD.FindAccount(Konto).Acct, False, New Subsembly.Swift.SwiftDate, New Subsembly.Swift.SwiftDate, 0, Nothing)
                      ' With no reachable bank, the private _SendOrder must report failure by
                      ' returning False rather than throwing.
                      Assert.False(CBool(Aufruf(f, "_SendOrder", abruf, c, Konto)))
                      ' Called for its effect on the bank folder. No statement file is written, so
                      ' the retrieval below finds no bookings and must raise no message.
                      Bankordner()
                      Aufruf(f, "statementButton_Click", Nothing, EventArgs.Empty)
                      Assert.Empty(Meldungen)
                  End Sub)
    End Sub
End Class
