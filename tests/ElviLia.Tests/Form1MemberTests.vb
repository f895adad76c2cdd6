Imports System.Collections
Imports System.Drawing.Printing
Imports System.Globalization
Imports System.Reflection
Imports System.Text
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports Subsembly.FinTS
Imports Subsembly.Swift

' Die Mitglieder von Form1 aus Form1.Kontoauszüge_speichern_und_drucken.vb und die Abläufe, die auf ihnen aufbauen.
Public Class Form1MemberTests

    ' MT940 der Bank: je Buchung (Tag, Betrag mit Vorzeichen, Zweck, Name) eine Nachricht mit Schlusssaldo; Saldo ab 1000,00.
    Private Shared Function Mt940(konto As String, ParamArray buchungen() As Tuple(Of Date, Decimal, String, String)) As String
        ' The text is built one message per booking, and saldo carries the running balance, so
        ' each message opens with the previous closing balance. Example: bookings -50,50 and
        ' +1234,56 give 1000,00 → 949,50 in the first message, then 949,50 → 2184,06 in the
        ' second.
        Dim sb As New StringBuilder, saldo As Decimal = 1000D
        ' The MT940 debit/credit mark: D below zero, C for zero and above.
        Dim dc = Function(x As Decimal) If(x < 0, "D", "C")
        ' MT940 amounts are unsigned and use a decimal comma. Formatting with the invariant
        ' culture fixes the dot that is then replaced, so -50.5 becomes "50,50".
        Dim betrag = Function(x As Decimal) Math.Abs(x).ToString("0.00", CultureInfo.InvariantCulture).Replace(".", ",")
        For Each bu In buchungen
            sb.AppendLine(":20:STARTUMS").AppendLine(":25:" & Blz & "/" & konto).AppendLine(":28C:1/1")
            sb.AppendLine(":60F:" & dc(saldo) & bu.Item1.ToString("yyMMdd") & "EUR" & betrag(saldo))
            ' The :61: date is the value date as yyMMdd followed by the entry date as MMdd, both
            ' the booking day; 1 March 2024 gives "2403010301".
            sb.AppendLine(":61:" & bu.Item1.ToString("yyMMddMMdd") & dc(bu.Item2) & betrag(bu.Item2) & "NMSCNONREF")
            ' :86: starts with code 005 for debits and 051 for credits, with ?00 as the booking
            ' text. ?20 holds the purpose, ?30 a BIC, ?31 an IBAN and ?32 the counterparty name. A
            ' "?21" inside the purpose therefore opens a second purpose line.
            sb.AppendLine(":86:" & If(bu.Item2 < 0, "005?00Lastschrift", "051?00Gutschrift") & "?20" & bu.Item3 & "?30BYLADEM1001?31DE02120300000000202051?32" & bu.Item4)
            ' The balance is updated before :62F: is written, so the closing balance includes this
            ' booking.
            saldo += bu.Item2
            sb.AppendLine(":62F:" & dc(saldo) & bu.Item1.ToString("yyMMdd") & "EUR" & betrag(saldo)).AppendLine("-")
        Next
        Return sb.ToString()
    End Function

    Private Shared Function B(tag As Date, betrag As Decimal, zweck As String, name As String) As Tuple(Of Date, Decimal, String, String)
        Return Tuple.Create(tag, betrag, zweck, name)
    End Function

    Private Shared Function Umsätze(anzahl As Integer) As Tuple(Of Date, Decimal, String, String)()
        ' Generates anzahl bookings on consecutive days from 2 January 2024. Each i divisible by 3
        ' is a credit of 500 + i, and the others are debits of -(10,5 + i). So i = 0 → +500, 1 →
        ' -11,50, 2 → -12,50, 3 → +503.
        Return Enumerable.Range(0, anzahl).Select(Function(i) B(#1/2/2024#.AddDays(i), If(i Mod 3 = 0, 500D + i, -10.5D - i), "Buchung " & i, "Partner " & i)).ToArray()
    End Function

    Private Shared Sub Holen(f As Form1, Optional kontonummer As String = Konto)
        ' Calls the private retrieval directly, without the BackgroundWorker that Abrufen goes
        ' through. The start date is 1 January 2024, and the account defaults to the test account.
        Aufruf(f, "Kontoauszüge_holen", kontonummer, New SwiftDate(#1/1/2024#))
    End Sub

    ' Abruf über die Schaltfläche "Abrufen": die Umsätze gehen im BackgroundWorker in die Datenbank.
    ' Monos WindowsFormsSynchronizationContext stellt über ein statisches Steuerelement des ersten
    ' UI-Threads zu; RunWorkerCompleted käme sonst nie auf diesem Test-Thread an.
    Private Shared Sub Abrufen(f As Form1)
        ' The static field is looked up by name; when it is not there the lookup returns Nothing
        ' and the redirection is skipped.
        Dim zusteller = GetType(WindowsFormsSynchronizationContext).GetField("invoke_control", BindingFlags.Static Or BindingFlags.NonPublic)
        If zusteller IsNot Nothing Then
            Dim c As New Control
            ' CreateControl gives the control a handle on this thread, so work posted through it
            ' lands in this thread's message queue.
            c.CreateControl()
            zusteller.SetValue(Nothing, c)
        End If
        Aufruf(f, "bbi_Kontoauszüge_abrufen_ItemClick", Nothing, Nothing)
        Dim worker = CType(Feld(f, "bgw"), ComponentModel.BackgroundWorker)
        ' Messages are pumped until the worker is idle and the form's bgw_fertig flag is set. The
        ' completion handler only runs through the message loop, and the flag makes the loop wait
        ' for the form's own completion step as well.
        While worker.IsBusy OrElse Not CBool(Feld(f, "bgw_fertig"))
            Application.DoEvents()
        End While
    End Sub

    Private Shared Function Rechte() As DataTable
        Dim dt = Sql("Select * from Rechteverwaltung")
        ' Adds one in-memory row granting every flag to the table read from Rechteverwaltung. The
        ' form thus sees a user with full rights without a database change.
        dt.Rows.Add(0, "default", "leer", True, True, True, True, True, True, True, True, True)
        Return dt
    End Function

    ' Wählt Bankzugang und Konto wie der Benutzer und lädt die Auszüge des Tabs.
    Private Shared Sub Laden(f As Form1, tab As Integer)
        ' Full rights are set before bank, account and tab change, since those changes and the
        ' loading come after.
        f.dt_rechte_angemeldet = Rechte()
        f.bei_ekonoauszüge_bankwählen.EditValue = f.fcf.Cast(Of FinContact).First(Function(c) c.ContactName = "Testbank")
        f.bei_ekonoauszüge_Kontowählen.EditValue = Konto
        ' The tab decides which view Kontoauszüge_laden fills, as the tests read them: 0 the text
        ' view in statementTextBox, 1 the table GridControl10, 2 "Kontoauszug plus" with
        ' GridControl9.
        f.XtraTabControl1.SelectedTabPageIndex = tab
        Aufruf(f, "Kontoauszüge_laden")
    End Sub

    ' Ein Drucker für Monos Druckdienst, damit PrintDocument ohne CUPS-Drucker druckt.
    Private Shared Sub Testdrucker()
        Dim a = GetType(PrinterSettings).Assembly
        Dim dienst = a.GetType("System.Drawing.Printing.PrintingServicesUnix")
        ' PrintingServicesUnix is looked up by name in the System.Drawing assembly; if it is not
        ' found, nothing is changed.
        If dienst Is Nothing Then Return
        ' A printer entry is built through its non-public constructor with four empty strings,
        ' which is all it needs to be listed under a name.
        Dim drucker = Activator.CreateInstance(a.GetType("System.Drawing.Printing.SysPrn+Printer"), BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Object() {"", "", "", ""}, Nothing)
        Dim liste As New Druckertabelle
        liste("Testdrucker") = drucker
        ' The custom table replaces the static list of installed printers, and the default printer
        ' is set to its one name, so PrintDocument finds a printer.
        dienst.GetField("installed_printers", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, liste)
        dienst.GetField("default_printer", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, "Testdrucker")
    End Sub

    ' Mono liest die Druckerliste bei jedem Zugriff neu (Clear und CUPS); der Testdrucker bleibt,
    ' ein CUPS-Drucker wird dabei ersetzt statt doppelt hinzugefügt.
    Private Class Druckertabelle
        Inherits Hashtable
        ''' <summary>
        ''' Clear does nothing, so the test printer survives each reread of the list.
        ''' </summary>
        Public Overrides Sub Clear()
        End Sub
        Public Overrides Sub Add(key As Object, value As Object)
            ' Assigning through the indexer overwrites an existing key, whereas Hashtable.Add
            ' would throw on a name already present.
            Me(key) = value
        End Sub
    End Class

    ' Gibt im Speichern-Dialog (Mono) den Dateinamen ein und klickt "Speichern".
    Friend Shared Sub SpeichernUnter(d As Form, datei As String)
        Dim flags = BindingFlags.Instance Or BindingFlags.NonPublic
        ' The dialog form keeps its FileDialog in the non-public field owner. Its name combo box
        ' and Save button are reached through that.
        Dim dialog = d.GetType.GetField("owner", flags).GetValue(d)
        CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dialog), ComboBox).Text = datei
        CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(dialog), Button).PerformClick()
    End Sub

    Private Shared Function Überweisung(ausführung As Date, termin As Boolean) As String
        Bankordner()
        Sql("INSERT INTO Bank (empName,empaccnr,empblz,betrag,ueberwzweck1,name,konummer,datum,execute_date,Terminausführung,debit_remitt) VALUES (?,?,?,?,?,?,?,?,?,?,4)",
            "Erika Musterfrau", "DE02120300000000202051", "BYLADEM1001", 20.5D, "Rechnung 1", "Max Mustermann", Konto, Date.Today, ausführung, termin)
        ' The highest ID is the row just inserted. It is returned as text because the tests pass
        ' IDs to the transfer methods as strings.
        Return CStr(Sql("Select max(ID) from Bank").Rows(0)(0))
    End Function

    <Fact>
    Public Sub Abgeholte_Umsätze_werden_einmal_gespeichert_und_angezeigt()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      File.WriteAllText(Path.Combine(Bankordner(), Konto & ".sta"), Mt940(Konto, B(#3/1/2024#, -50.5D, "Miete März", "Erika Musterfrau"), B(#3/2/2024#, 1234.56D, "Gehalt", "Firma GmbH")))
                      Laden(f, 0)
                      ' Fetching twice must not store the bookings twice.
                      Abrufen(f)
                      Abrufen(f)
                      ' Rows with PaymtPurpose 'Amount' are balances and are left out, so only the
                      ' two bookings count.
                      Dim zeilen = Sql("Select * from Kontoauszug where PaymtPurpose <> 'Amount' order by ID")
                      Assert.Equal(2, zeilen.Rows.Count)
                      ' For the debit: both dates come from :61:, "Lastschrift" from ?00, and the
                      ' signed amount with comma. The IBAN from ?31 becomes AcctNo and the BIC
                      ' from ?30 becomes BankCode.
                      Assert.Equal({"01.03.2024", "01.03.2024", "Lastschrift", "-50,50", "Miete März", Konto, "DE02120300000000202051", "BYLADEM1001", "Erika Musterfrau"},
                                   {"EntryDate", "ValueDate", "EntryText", "Betrag", "PaymtPurpose", "AccountIdentification", "AcctNo", "BankCode", "Name1"}.Select(Function(s) CStr(zeilen.Rows(0)(s))).ToArray())
                      Assert.Equal("1234,56", zeilen.Rows(1)("Betrag"))

                      ' Loading tab 0 again fills the text view from the stored rows.
                      Laden(f, 0)
                      Dim text = CType(Feld(f, "statementTextBox"), TextBox).Text
                      Assert.Contains("01.03.2024 01.03.2024   Lastschrift", text)
                      Assert.Contains("Miete März", text)
                      Assert.Contains("1234,56", text)
                      Laden(f, 1)
                      Dim grid = Tabelle(f, "GridControl10")
                      Assert.Equal(2, grid.Rows.Count)
                      Assert.Equal("Miete März", grid.Rows(0)("Verwendungszweck"))
                      Assert.Equal(-50.5, CDbl(grid.Rows(0)("Betrag")))
                      Assert.Equal("Firma GmbH", grid.Rows(1)("Name"))
                      ' The table view and the "plus" view must be bound to the same DataTable
                      ' instance.
                      Assert.Same(grid, Tabelle(f, "GridControl9"))
                  End Sub)
    End Sub

    ' Jede Zeile eines mehrzeiligen Verwendungszwecks steht eingerückt auf einer eigenen Zeile.
    <Fact>
    Public Sub Mehrzeiliger_Zweck_steht_zeilenweise_im_Kontoauszug()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' The "?21" inside the purpose opens a second purpose line in the :86:
                      ' field.
                      File.WriteAllText(Path.Combine(Bankordner(), Konto & ".sta"), Mt940(Konto, B(#3/1/2024#, -50.5D, "Miete März?21Wohnung 3", "Vermieter")))
                      Holen(f)
                      Laden(f, 0)
                      ' Each purpose line is indented by 24 spaces and ends with a line break.
                      Assert.Contains(Space(24) & "Miete März" & vbCrLf & Space(24) & "Wohnung 3" & vbCrLf, CType(Feld(f, "statementTextBox"), TextBox).Text)
                  End Sub)
    End Sub

    ' Frische Installation ohne Einstellungen.sav: die Übersicht zeigt trotzdem jeden Saldo.
    <Fact>
    Public Sub Übersicht_zeigt_je_Konto_den_neuesten_Saldo()
        Ausführen(Sub()
                      Bankkontakt("Zweitbank", Blz, "1234567", "DE44370400440001234567")
                      Dim f = NeuesForm1()
                      File.WriteAllText(Path.Combine(Bankordner(), Konto & ".sta"), Mt940(Konto, B(#3/1/2024#, -50.5D, "Miete", "Vermieter"), B(#3/4/2024#, 100D, "Gehalt", "Firma")))
                      File.WriteAllText(Path.Combine(Bankordner(), "1234567.sta"), Mt940("0001234567", B(#2/27/2024#, 20D, "Zins", "Bank"), B(#3/3/2024#, -1500D, "Kauf", "Autohaus")))
                      Holen(f)
                      Holen(f, "1234567")
                      f.lade_frm1("")
                      Assert.DoesNotContain(Meldungen, Function(m) m.Contains("muss neu synchronisiert werden"))
                      Dim dt = CType(f.gcKontouebersicht.DataSource, DataTable)
                      Dim zeile = Function(k As String) dt.Rows.Cast(Of DataRow).Single(Function(r) CStr(r("Kontonummer")) = k)
                      ' Worked: 1000 - 50,50 + 100 = 1049,50, dated 4 March. The second account
                      ' has 1000 + 20 - 1500 = -480, dated 3 March. Each is the balance after the
                      ' later booking.
                      Assert.Equal(Of Object)(1049.5D, zeile(Konto)("Guthaben"))
                      Assert.Equal("04.03.2024", zeile(Konto)("Saldo vom"))
                      Assert.Equal(Of Object)(-480D, zeile("1234567")("Guthaben"))
                      Assert.Equal("03.03.2024", zeile("1234567")("Saldo vom"))
                      ' Die Kontodetails öffnen sich nach dem Schließen wieder.
                      Dim knopf = CType(f.LayoutControl1.Controls(Konto), DevExpress.XtraEditors.SimpleButton)
                      ' The account's button keeps its details form in Tag. After closing, a
                      ' second click must show that same form again rather than a disposed one.
                      Dim details = CType(knopf.Tag, Form)
                      knopf.PerformClick()
                      details.Close()
                      knopf.PerformClick()
                      Assert.True(details.Visible And Not details.IsDisposed)
                  End Sub)
    End Sub

    ' Verlauf der Übersicht: je Konto eine Reihe mit seinen Salden; ein abgewähltes Konto wird ausgeblendet.
    <Fact>
    Public Sub Verlauf_zeigt_je_Konto_eine_Reihe()
        Ausführen(Sub()
                      Bankkontakt("Zweitbank", Blz, "1234567", "DE44370400440001234567")
                      Dim f = NeuesForm1()
                      File.WriteAllText(Path.Combine(Bankordner(), Konto & ".sta"), Mt940(Konto, B(#3/1/2024#, -50.5D, "Miete", "Vermieter")))
                      ' After one booking each, the balances are 1000 - 50,50 = 949,50 and 1000 +
                      ' 20 = 1020.
                      File.WriteAllText(Path.Combine(Bankordner(), "1234567.sta"), Mt940("0001234567", B(#3/3/2024#, 20D, "Zins", "Bank")))
                      Holen(f)
                      Holen(f, "1234567")
                      ' Showing the chart page and changing either date reload the chart data.
                      f.xtpKonto.SelectedTabPage = f.XtraTabPage17
                      f.dtp_diagramm_von.Value = #3/1/2024#
                      f.dtp_diagramm_bis.Value = #3/31/2024#
                      ' Each chart row holds the account as written in its MT940 with leading
                      ' zeros kept, the balance date, and the balance in ks.
                      Assert.Equal({"0532013000|01.03.2024|949,5", "0001234567|03.03.2024|1020"},
                                   CType(f.ChartControl1.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) r("Konto") & "|" & CDate(r("Datum")).ToString("dd.MM.yyyy") & "|" & r("ks")).ToArray())
                      For Each i In {1, 0}
                          f.clb_konten.SelectedIndex = i
                          ' OnKeyDown is protected, so a Space key press is sent by reflection.
                          ' Each of the two items is selected and toggled once.
                          Aufruf(f.clb_konten, "OnKeyDown", New KeyEventArgs(Keys.Space))
                      Next
                      Assert.Equal({"0532013000=True", "0001234567=False"}, f.ChartControl1.Series.Select(Function(s) s.Name & "=" & s.Visible).ToArray())
                      ' Eine Kontonummer, die sich nur in inneren Nullen unterscheidet, bleibt ein eigenes Konto.
                      Sql("INSERT INTO Kontoauszug (EntryDate,ValueDate,EntryText,Betrag,PaymtPurpose,AccountIdentification,AcctNo,Geprüft) VALUES (?,?,'Amount','+5,00','Amount',?,?,'Amount')", "05.03.2024", "05.03.2024", "1023004567", "1023004567")
                      ' The date change reloads, and the row must still exist exactly once.
                      f.dtp_diagramm_bis.Value = #3/30/2024#
                      Assert.Equal(1, Sql("Select ID from Kontoauszug where AcctNo = '1023004567'").Rows.Count)
                      ' Sind alle Konten ausgeblendet, bleibt die Kontenliste leer.
                      File.WriteAllText(Path.Combine(BankingTools, "Settings", "inv.dll"), "#0532013000#1234567#")
                      f.dtp_diagramm_bis.Value = #3/29/2024#
                      Assert.Equal(0, f.clb_konten.Items.Count)
                  End Sub)
    End Sub

    ' "Automatisch zuordnen" gibt den Buchungen die Kategorie, deren Wort sie enthalten; "Kategorien zurücksetzen" leert sie.
    <Fact>
    Public Sub Kategorien_werden_zugeordnet_und_zurückgesetzt()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      File.WriteAllText(Path.Combine(Bankordner(), Konto & ".sta"), Mt940(Konto, B(#3/1/2024#, -800D, "Miete März", "Vermieter"), B(#3/2/2024#, -40D, "Tanken", "Tankstelle Nord"), B(#3/3/2024#, 2D, "Zinsen", "Bank")))
                      Holen(f)
                      Laden(f, 2)
                      ' The Verwaltung checkbox is checked before the category buttons are used.
                      f.BCI_verwaltung.Checked = True
                      Dim kategorien = Function() Sql("Select Kategorie from Kontoauszug where PaymtPurpose <> 'Amount' order by ID").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString).ToArray()
                      f.SimpleButton15.PerformClick()
                      ' The petrol station booking gets "Tankstelle" from its counterparty name,
                      ' not its purpose "Tanken". The interest booking contains no category word
                      ' and stays empty.
                      Assert.Equal({"Miete", "Tankstelle", ""}, kategorien())
                      f.SimpleButton20.PerformClick()
                      Assert.Equal({"", "", ""}, kategorien())
                  End Sub)
    End Sub

    ' Form1 mit 90 abgeholten Buchungen, der Tab geladen, der Druckdialog wird bestätigt.
    Private Shared Function Druckbereit(tab As Integer) As Form1
        ' The test printer is installed before the form is created.
        Testdrucker()
        Dim f = NeuesForm1()
        ' 90 bookings make the printout longer than one page.
        File.WriteAllText(Path.Combine(Bankordner(), Konto & ".sta"), Mt940(Konto, Umsätze(90)))
        Holen(f)
        ' Every dialog shown from here on, including the print dialog, is confirmed with OK.
        BeiDialog = Sub(d) d.DialogResult = DialogResult.OK
        Laden(f, tab)
        Return f
    End Function

    <Fact>
    Public Sub Kontoauszug_als_Text_wird_gedruckt()
        Ausführen(Sub()
                      Dim f = Druckbereit(0)
                      Dim textfeld = CType(Feld(f, "statementTextBox"), TextBox)
                      Dim text = textfeld.Text
                      ' PreviewPrintController renders pages into in-memory images instead of a
                      ' printer, so the page count and the first page's pixels can be checked.
                      Dim vorschau As New PreviewPrintController
                      f.PrintDocument1.PrintController = vorschau
                      Aufruf(f, "bbi_Kontoauszüge_drucken_ItemClick", Nothing, Nothing)
                      Assert.True(vorschau.GetPreviewPageInfo().Length > 1)
                      ' Der Text bleibt, wie er war, und wird in der übergebenen Farbe (Rot) gedruckt.
                      Assert.Equal(text, textfeld.Text)
                      Dim seite As New System.Drawing.Bitmap(vorschau.GetPreviewPageInfo()(0).Image)
                      ' Every pixel of the first page is scanned for one that is clearly red: R
                      ' above 200 and G below 100.
                      Assert.Contains(Enumerable.Range(0, seite.Width * seite.Height).Select(Function(i) seite.GetPixel(i Mod seite.Width, i \ seite.Width)), Function(p) p.R > 200 AndAlso p.G < 100)
                  End Sub)
    End Sub

    <Fact>
    Public Sub Kontoauszug_plus_Grid_wird_gedruckt()
        Ausführen(Sub()
                      Dim f = Druckbereit(2)
                      Dim vorschau As New PreviewPrintController
                      ' For tab 2 the click prints through GridDruck, so that document's
                      ' controller is replaced.
                      f.GridDruck.PrintController = vorschau
                      Aufruf(f, "bbi_Kontoauszüge_drucken_ItemClick", Nothing, Nothing)
                      Assert.True(vorschau.GetPreviewPageInfo().Length > 1)
                  End Sub)
    End Sub

    ' "Summenzeile anzeigen" zeigt unter "Kontoauszug plus" die Summe der gezeigten Beträge.
    <Fact>
    Public Sub Summenzeile_zeigt_die_Summe_der_Beträge()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      File.WriteAllText(Path.Combine(Bankordner(), Konto & ".sta"), Mt940(Konto, B(#3/1/2024#, -50.5D, "Miete", "Vermieter"), B(#3/2/2024#, 1234.56D, "Gehalt", "Firma GmbH")))
                      Holen(f)
                      Laden(f, 2)
                      f.cb_auszüge_fußzeile.Checked = True
                      ' -50,50 + 1234,56 = 1184,06, formatted as currency in the current culture.
                      ' The footer label is GridControl9's non-public _fuß.
                      Assert.Contains((1184.06).ToString("c2"), CType(Feld(Feld(f, "GridControl9"), "_fuß"), Label).Text)
                  End Sub)
    End Sub

    ' "Exportieren (Textansicht als MT940)" schreibt nur die geholten Buchungen des gezeigten Kontos: nach dem
    ' Abruf des Girokontos hat ein danach ohne Abruf gewähltes anderes Konto keine.
    <Fact>
    Public Sub MT940_Export_ergibt_dieselben_Buchungen()
        Ausführen(Sub()
                      Bankkontakt("Zweitbank", Blz, "1234567", "DE44370400440001234567")
                      Dim f = NeuesForm1()
                      Dim mt940Text = Mt940(Konto, B(#3/1/2024#, -50.5D, "Miete März", "Erika Musterfrau"), B(#3/2/2024#, 1234.56D, "Gehalt", "Firma GmbH"))
                      File.WriteAllText(Path.Combine(Bankordner(), Konto & ".sta"), mt940Text)
                      Holen(f)
                      Laden(f, 0)
                      ' The second bank is chosen without a retrieval, so there are no bookings
                      ' for it and the export must report that.
                      f.bei_ekonoauszüge_bankwählen.EditValue = f.fcf.Cast(Of FinContact).First(Function(c) c.ContactName = "Zweitbank")
                      f.BarButtonItem7.PerformClick()
                      Assert.Contains(Meldungen, Function(m) m.Contains("Es liegen keine Daten vor."))
                      Laden(f, 0)
                      Dim datei = Path.Combine(HomeOrdner, "export.sta")
                      BeiDialog = Sub(d) SpeichernUnter(d, datei)
                      f.BarButtonItem7.PerformClick()
                      ' Reduces messages to one string per statement line plus each closing
                      ' balance, so the source text and the exported file compare field by field.
                      Dim buchungen = Function(msgs As Swift9xxBase()) msgs.SelectMany(Function(m) m.StatementLines.Select(Function(l) String.Join("|", m.AccountIdentification, l.EntryDate, l.ValueDate, l.DecValue, l.EntryText, String.Join("/", l.PaymtPurpose), l.PayeePayerName1, l.PayeePayerAcctNo)) _
                                                                                                .Concat({m.ClosingBalance.Date.ToString() & m.ClosingBalance.DecValue})).ToList()
                      ' The export is read as ISO-8859-1, code page 28591, so "März" comes back
                      ' intact.
                      Dim zurück = Swift9xxBase.ReadAllMessages(New SwiftStatementReader(File.ReadAllText(datei, Encoding.GetEncoding(28591))), 940)
                      Assert.Equal(buchungen(Swift9xxBase.ReadAllMessages(New SwiftStatementReader(mt940Text), 940)), buchungen(zurück))
                      Assert.Contains("Miete März", File.ReadAllText(datei, Encoding.GetEncoding(28591)))
                  End Sub)
    End Sub

    ' Der Export der Tabellenansicht schreibt die gezeigten Buchungen; das Format folgt der Dateiendung.
    <Fact>
    Public Sub Export_der_Tabelle_schreibt_die_Buchungen_als_CSV_und_PDF()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      File.WriteAllText(Path.Combine(Bankordner(), Konto & ".sta"), Mt940(Konto, B(#3/1/2024#, -50.5D, "Miete März", "Erika Musterfrau"), B(#3/2/2024#, 1234.56D, "Gehalt", "Firma GmbH")))
                      Holen(f)
                      Laden(f, 1)
                      For Each endung In {"csv", "pdf"}
                          Dim datei = Path.Combine(HomeOrdner, "export." & endung)
                          BeiDialog = Sub(d) SpeichernUnter(d, datei)
                          Aufruf(f, "BarButtonItem7_ItemClick", Nothing, EventArgs.Empty)
                          ' The CSV is read as text. The PDF's text is extracted page by page with
                          ' PdfPig and joined.
                          Dim inhalt = If(endung = "csv", File.ReadAllText(datei),
                                          String.Join(" ", UglyToad.PdfPig.PdfDocument.Open(datei).GetPages().Select(Function(seite) seite.Text)))
                          Assert.Contains("Miete März", inhalt)
                          Assert.Contains("Firma GmbH", inhalt)
                      Next
                  End Sub)
    End Sub

    ' Nach einer Sammelüberweisung bleibt das Hauptfenster nicht gesperrt; das Eintragsdatum
    ' sofortiger Überweisungen trennt sie nicht.
    <Fact>
    Public Sub Sammelüberweisung_gibt_das_Fenster_wieder_frei()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' One transfer is due today and one yesterday, neither scheduled
                      ' (Terminausführung False), and they must still go out together.
                      Dim ids = {Überweisung(Date.Today, False), Überweisung(Date.Today.AddDays(-1), False)}
                      Aufruf(f, "sepa_sammel_überweisung_2013", ids, False, False)
                      ' Exactly one order must be sent for both.
                      Assert.Single(Ausgang())
                      Assert.True(f.Enabled)
                  End Sub)
    End Sub

    ' Verschiedene Ausführungsdaten in einer Sammelüberweisung halten sie an.
    <Fact>
    Public Sub Sammelüberweisung_mit_verschiedenen_Ausführungsdaten_wird_nicht_gesendet()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' Both transfers are scheduled, one three and one five days ahead.
                      Dim ids = {Überweisung(Date.Today.AddDays(3), True), Überweisung(Date.Today.AddDays(5), True)}
                      Aufruf(f, "sepa_sammel_überweisung_2013", ids, False, False)
                      Assert.Contains(Meldungen, Function(m) m.Contains("das selbe Ausführungsdatum"))
                      Assert.Empty(Ausgang())
                      Assert.Equal(2, Sql("Select * from Bank").Rows.Count)

                      ' Ebenso eine Zeile mit ungültiger IBAN: keine geht ein, keine wird erledigt.
                      ids = {Überweisung(Date.Today, False), CStr(Auftrag(4, Date.Today, empfängerIban:="DE02120300000000202052"))}
                      Aufruf(f, "sepa_sammel_überweisung_2013", ids, False, False)
                      Assert.Contains(Meldungen, Function(m) m.Contains("Ungültige IBAN"))
                      Assert.Empty(Ausgang())
                      ' Nothing is marked done: the two rows from the first attempt plus these two
                      ' make four.
                      Assert.Equal(4, Sql("Select * from Bank").Rows.Count)
                      Assert.True(f.Enabled)
                  End Sub)
    End Sub

    ' Kann die SEPA-Datei nicht geschrieben werden (hier von einem anderen Programm gesperrt), sagt es eine Meldung.
    <Fact>
    Public Sub Überweisung_als_SEPA_Datei_meldet_den_Fehler_beim_Speichern()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Dim datei = Path.Combine(HomeOrdner, "sepa.xml")
                      Dim sperre As FileStream = Nothing
                      BeiDialog = Sub(d)
                                      SpeichernUnter(d, datei)
                                      ' The lock is taken right after the path is chosen, with
                                      ' FileShare.None, so the program's own write fails. It is
                                      ' released only after the call returns.
                                      sperre = New FileStream(datei, FileMode.Create, FileAccess.Write, FileShare.None)
                                  End Sub
                      Aufruf(f, "sepa_überweisung_2013", Überweisung(Date.Today, False), True)
                      sperre.Dispose()
                      Assert.Contains(Meldungen, Function(m) m.Contains("nicht gespeichert"))
                      Assert.True(f.Enabled)
                  End Sub)
    End Sub

    ' Jedes Neuladen von "Kontoauszug plus" fügt die Spalten nicht noch einmal an.
    <Fact>
    Public Sub Spaltenauswahl_wächst_beim_Neuladen_nicht()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      f.dt_rechte_angemeldet = Rechte()
                      ' The grid is bound directly to a three-column query, so the column lists
                      ' have something to fill without a retrieval.
                      CType(Feld(f, "GridControl9"), GridControl).DataSource = Sql("Select EntryDate, Betrag, Kategorie from Kontoauszug")
                      Aufruf(f, "erw_kontoauszüge_laden")
                      Dim spalten = f.clbc_Spalten.Items.Count
                      ' Both the column list and the grouping list are counted after the first
                      ' load. A second load must leave both counts unchanged.
                      Dim gruppen = f.cb_kontoauszüge_gruppieren.Items.Count
                      Assert.True(spalten > 0)
                      Aufruf(f, "erw_kontoauszüge_laden")
                      Assert.Equal(spalten, f.clbc_Spalten.Items.Count)
                      Assert.Equal(gruppen, f.cb_kontoauszüge_gruppieren.Items.Count)
                  End Sub)
    End Sub

    ' Ein ohne Passwort gespeicherter Benutzer lässt sich auswählen.
    <Fact>
    Public Sub Benutzer_ohne_Passwort_lässt_sich_auswählen()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Aufruf(f, "Rechteverwaltung_laden")
                      ' SimpleButton6 starts a new entry. "leer" typed in both password fields
                      ' must be stored as NULL.
                      Aufruf(f, "SimpleButton6_Click", Nothing, EventArgs.Empty)
                      f.te_name.Text = "Kasse"
                      f.te_passwort1.Text = "leer"
                      f.te_passwort2.Text = "leer"
                      f.ce_recht_kontostand_einsehen.Checked = True
                      Aufruf(f, "SimpleButton1_Click", Nothing, EventArgs.Empty)
                      Assert.True(IsDBNull(Sql("Select Passwort from Rechteverwaltung where Anmeldename = 'Kasse'").Rows(0)(0)))
                      ' The checkbox is cleared before selecting, so the checked state afterwards
                      ' must come from the saved user.
                      f.ce_recht_kontostand_einsehen.Checked = False
                      f.lbc_mitarbeiter.SelectedIndex = f.lbc_mitarbeiter.Items.IndexOf("Kasse")
                      Assert.Equal("Kasse", f.te_name.Text)
                      Assert.True(f.ce_recht_kontostand_einsehen.Checked)
                      ' Speichern und Löschen ohne gewählten Mitarbeiter ändern nichts.
                      f.lbc_mitarbeiter.SelectedIndex = -1
                      f.te_passwort1.Text = ""
                      f.te_passwort2.Text = ""
                      Aufruf(f, "SimpleButton1_Click", Nothing, EventArgs.Empty)
                      Aufruf(f, "SimpleButton2_Click_1", Nothing, EventArgs.Empty)
                      Assert.Equal(1, Sql("Select * from Rechteverwaltung").Rows.Count)
                  End Sub)
    End Sub

    ' Eine Überweisung ohne zweiten Zweck und ohne Ausführungsdatum lässt sich bearbeiten.
    <Fact>
    Public Sub Überweisung_ohne_Zweck2_und_Datum_lässt_sich_bearbeiten()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' ueberwzweck2 and execute_date are not given and stay NULL.
                      Sql("INSERT INTO Bank (empName,empaccnr,empblz,betrag,ueberwzweck1,name,konummer,datum,Terminausführung,debit_remitt) VALUES (?,?,?,?,?,?,?,?,?,4)",
                          "Erika Musterfrau", "DE02120300000000202051", "BYLADEM1001", 20.5D, "Rechnung 1", "Max Mustermann", Konto, Date.Today, False)
                      f.laden()
                      CType(Feld(f, "gv_über_offen"), GridView).FocusedRowHandle = 0
                      Aufruf(f, "überweisung_bearbeiten")
                      Dim ü = ElviLia.My.MyProject.Forms.überweisung
                      Assert.Equal("Erika Musterfrau", ü.te_name.Text)
                      ' The missing second purpose must show as an empty reference, and the
                      ' missing date as today.
                      Assert.Equal("", ü.te_referenz.Text)
                      Assert.Equal(Date.Today, ü.dtp_ausführung.Value.Date)
                  End Sub)
    End Sub

    ' Hat das Konto der Überweisung keinen Bankzugang, bricht dtaus_ausführen nach der Meldung ab.
    <Fact>
    Public Sub Dtaus_ausführen_ohne_Bankzugang_bricht_ab()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Überweisung(Date.Today, False)
                      ' Account 4711 has no bank access, so dtaus_ausführen must stop after its
                      ' message.
                      Sql("UPDATE Bank SET konummer = '4711'")
                      f.laden()
                      Aufruf(f, "dtaus_ausführen")
                      Assert.Contains(Meldungen, Function(m) m.Contains("Der Vorgang konnte nicht fortgesetzt werden."))
                  End Sub)
    End Sub
End Class
