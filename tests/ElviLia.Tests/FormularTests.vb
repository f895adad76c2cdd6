Imports System.Drawing
Imports Subsembly.Sepa

' Die Formulare, die der erste Stand öffnet, aber nicht enthielt: jeweils über den Code, der sie öffnet.
Public Class FormularTests
    ' Wählt im Dialog PIN_hinterlegen das erste Konto, wie ein Doppelklick.
    Private Shared Sub KontoWählen(d As Form)
        ' Runs as the BeiDialog hook, so it acts on the dialog that sb_konto opens; the dialog is
        ' passed as both target and sender.
        Aufruf(d, "GridView1_DoubleClick", d, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Drives a transfer and a direct debit through the überweisung form, submits both through the
    ''' SEPA path, and then checks that a run for an account without bank contact leaves the main
    ''' window usable.
    ''' </summary>
    <Fact>
    Public Sub Überweisung_und_Lastschrift_werden_erfasst_und_ausgeführt()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Bankordner()
                      ' The hook must be set before sb_konto is clicked, because that click opens
                      ' the account dialog that KontoWählen answers.
                      BeiDialog = AddressOf KontoWählen

                      Aufruf(f, "bbi_überwei_neueÜberw_ItemClick", Nothing, Nothing)
                      ' The edit window is read from the My.Forms default instance, so it is the
                      ' same object that the menu handler filled.
                      Dim ü = ElviLia.My.MyProject.Forms.überweisung
                      ü.sb_konto.PerformClick()
                      ü.te_name.Text = "Erika Musterfrau"
                      ü.te_iban.Text = "DE02 1203 0000 0000 2020 51"
                      ü.te_bic.Text = "BYLADEM1001"
                      ü.te_betrag.Text = "12,50"
                      ü.te_zweck.Text = "Rechnung 4711"
                      ü.te_referenz.Text = "RE-4711"
                      ü.sb_speichern.PerformClick()

                      ' debit_remitt 4 marks the transfer row; the debit saved later is looked up
                      ' with 5.
                      Dim über = Sql("Select * from Bank where debit_remitt = 4")
                      Assert.Equal(1, über.Rows.Count)
                      Assert.Equal(Konto, über.Rows(0)("konummer"))
                      ' The IBAN was typed with spaces, so the stored value shows that saving
                      ' removes them.
                      Assert.Equal("DE02120300000000202051", über.Rows(0)("empaccnr"))
                      ' "12,50" was entered with a decimal comma and is stored as 12.5; the export
                      ' checked below writes it as "12.50".
                      Assert.Equal(12.5D, CDec(über.Rows(0)("betrag")))
                      ' Saving also refreshes the open-transfers grid on the main form, which now
                      ' holds this one row.
                      Assert.Equal(1, CType(f.gc_über_offen.DataSource, DataTable).Rows.Count)

                      ' The debit reuses the überweisung form, and reading the default instance
                      ' again picks up the state that the debit menu handler set.
                      Aufruf(f, "bbi_lastschrift_neu_ItemClick", Nothing, Nothing)
                      ü = ElviLia.My.MyProject.Forms.überweisung
                      ü.sb_konto.PerformClick()
                      ü.te_name.Text = "Hans Schuldner"
                      ü.te_iban.Text = "DE12500105170648489890"
                      ü.te_betrag.Text = "30"
                      ü.te_zweck.Text = "Mitgliedsbeitrag"
                      ü.dtp_ausführung.Value = Date.Today.AddDays(3)
                      ü.cb_art.SelectedIndex = 1
                      ü.te_gläubiger.Text = "DE98ZZZ09999999999"
                      ü.te_mandat.Text = "MANDAT-7"
                      ü.dtp_mandat.Value = New Date(2021, 3, 1)
                      ü.cb_lastschriftart.SelectedIndex = 1
                      ü.sb_speichern.PerformClick()

                      Dim last = Sql("Select * from Bank where debit_remitt = 5")
                      Assert.Equal(1, last.Rows.Count)
                      ' Index 1 of cb_art is stored as Art = 1, and index 1 of cb_lastschriftart
                      ' as the text "Serien - Erstlastschrift"; the export checked below shows
                      ' them as B2B and FRST.
                      Assert.Equal(1, CInt(last.Rows(0)("Art")))
                      Assert.Equal("Serien - Erstlastschrift", last.Rows(0)("Lastschriftart"))
                      ' Only the date part is compared, so any time stored with the execution date
                      ' does not matter.
                      Assert.Equal(Date.Today.AddDays(3), CDate(last.Rows(0)("execute_date")).Date)
                      Assert.Equal(1, CType(f.GridControl3.DataSource, DataTable).Rows.Count)

                      ' Die vorhandene SEPA-Ausführung reicht beide bei der Bank ein.
                      Aufruf(f, "sepa_überweisung_2013", über.Rows(0)("ID").ToString, False)
                      ' The debit run takes only the ID, while the transfer run gets an extra
                      ' False argument.
                      Aufruf(f, "sepa_lastschrift_2013", last.Rows(0)("ID").ToString)
                      ' Ausgang yields the files written for submission; each one is read whole so
                      ' that the assertions can search its text.
                      Dim eingereicht = Ausgang().Select(AddressOf File.ReadAllText)
                      Assert.Contains(eingereicht, Function(x) x.Contains("DE02120300000000202051") AndAlso x.Contains("12.50") AndAlso x.Contains("RE-4711"))
                      Assert.Contains(eingereicht, Function(x) x.Contains("DE12500105170648489890") AndAlso x.Contains("MANDAT-7") AndAlso x.Contains("FRST") AndAlso x.Contains("B2B"))
                      ' After submission both orders have left Bank and sit in Bank_erledigt: 0
                      ' open rows and 2 done.
                      Assert.Equal(0, Sql("Select * from Bank").Rows.Count)
                      Assert.Equal(2, Sql("Select * from Bank_erledigt").Rows.Count)

                      ' Ein Auftrag von einem Konto ohne Bankkontakt hält an und gibt das Fenster wieder frei.
                      Dim ohneKontakt = {Auftrag(4, Date.Today), Auftrag(5, Date.Today)}
                      ' The update runs after Auftrag has inserted both new rows, so both point at
                      ' account '999', which has no bank contact.
                      Sql("Update Bank set konummer = '999'")
                      Aufruf(f, "sepa_überweisung_2013", ohneKontakt(0).ToString, False)
                      ' Checked after each run: the window must be enabled again even though the
                      ' run stopped early.
                      Assert.True(f.Enabled)
                      Aufruf(f, "sepa_lastschrift_2013", ohneKontakt(1).ToString)
                      Assert.True(f.Enabled)
                      ' The cursor must also be back to the default after the stopped debit run.
                      Assert.Equal(Cursors.Default, f.Cursor)
                  End Sub)
    End Sub

    ''' <summary>
    ''' Makes two save attempts on one form: the first without a sender account, the second with an
    ''' account but a wrong IBAN.
    ''' </summary>
    <Fact>
    Public Sub Überweisung_ohne_Konto_oder_mit_falscher_IBAN_wird_nicht_gespeichert()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Aufruf(f, "bbi_überwei_neueÜberw_ItemClick", Nothing, Nothing)
                      ' The IBAN typed next differs from the one accepted in the first test only
                      ' in its last digit, and it must be rejected.
                      Dim ü = ElviLia.My.MyProject.Forms.überweisung
                      ü.te_name.Text = "Erika Musterfrau"
                      ü.te_iban.Text = "DE02120300000000202052"
                      ü.te_betrag.Text = "5"
                      ü.sb_speichern.PerformClick()
                      ' The save above ran without an account and must report that; only now is
                      ' the hook set, so the next sb_konto click selects an account.
                      BeiDialog = AddressOf KontoWählen
                      ü.sb_konto.PerformClick()
                      ü.sb_speichern.PerformClick()
                      Assert.Contains(Meldungen, Function(m) m.Contains("Bitte wählen Sie das Auftraggeberkonto."))
                      Assert.Contains(Meldungen, Function(m) m.Contains("Die IBAN des Empfängers ist ungültig."))
                      ' Neither rejected save may write a row.
                      Assert.Equal(0, Sql("Select * from Bank").Rows.Count)
                  End Sub)
    End Sub

    ''' <summary>
    ''' An existing transfer opened for editing must be updated in place rather than saved as a
    ''' second row.
    ''' </summary>
    <Fact>
    Public Sub Überweisung_bearbeiten_ändert_ihre_Zeile()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' termin:=True with a date ten days ahead is what the form must show back in
                      ' ce_termin and dtp_ausführung.
                      Dim id = Auftrag(4, Date.Today.AddDays(10), termin:=True)
                      ' laden reloads the main form's lists so that the edit menu item finds the
                      ' inserted order.
                      f.laden()
                      Aufruf(f, "bbi_überwei_Überw_bearbeiten_ItemClick", Nothing, Nothing)
                      Dim ü = ElviLia.My.MyProject.Forms.überweisung
                      Assert.True(ü.ce_termin.Checked)
                      Assert.Equal(Date.Today.AddDays(10), ü.dtp_ausführung.Value.Date)
                      ü.te_betrag.Text = "99,90"
                      ü.sb_speichern.PerformClick()
                      Dim zeilen = Sql("Select * from Bank")
                      Assert.Equal(1, zeilen.Rows.Count)
                      ' The row keeps the same ID and there is still only one row, so the save
                      ' updated the existing record.
                      Assert.Equal(id, CInt(zeilen.Rows(0)("ID")))
                      Assert.Equal(99.9D, CDec(zeilen.Rows(0)("betrag")))
                      ' The name set by Auftrag survives, so changing the amount leaves the other
                      ' columns as they were.
                      Assert.Equal("Erika Musterfrau", zeilen.Rows(0)("empName"))
                  End Sub)
    End Sub

    ' Index 10 der Lastschrift-Werte ist das Eintragsdatum; das Einzugsdatum muss bleiben.
    <Fact>
    Public Sub Lastschrift_bearbeiten_behält_das_Einzugsdatum()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' Creates a debit due in five days whose mandate reads "M-1"; the edit must
                      ' keep that due date.
                      Auftrag(5, Date.Today.AddDays(5), termin:=True)
                      f.laden()
                      Aufruf(f, "bbi_lastschrift_bearbeiten_ItemClick", Nothing, Nothing)
                      Dim ü = ElviLia.My.MyProject.Forms.überweisung
                      Assert.Equal("M-1", ü.te_mandat.Text)
                      ü.te_mandat.Text = "M-2"
                      ü.sb_speichern.PerformClick()
                      Dim zeile = Sql("Select * from Bank").Rows(0)
                      Assert.Equal("M-2", zeile("Mandat"))
                      ' The five-day offset makes the due date differ from today, so a save that
                      ' wrote today's date here would be caught.
                      Assert.Equal(Date.Today.AddDays(5), CDate(zeile("execute_date")).Date)
                      ' The row keeps its debit marker 5, so editing does not turn it into a
                      ' transfer.
                      Assert.Equal(5, CInt(zeile("debit_remitt")))
                  End Sub)
    End Sub

    ''' <summary>
    ''' Logs in twice through the Anmeldung dialog: first with a wrong and then the right password,
    ''' then as a user without a password.
    ''' </summary>
    <Fact>
    Public Sub Anmeldung_weist_ein_falsches_Passwort_ab()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' Anna's password is stored as the hash from the main form's get_md5; she
                      ' may start banking but not see balances.
                      Sql("Insert into Rechteverwaltung (Anmeldename,Passwort,Recht_Banking_starten,Recht_Kontostand) VALUES (?,?,True,False)",
                          "Anna", f.get_md5("geheim"))
                      ' Bernd gets no Passwort value at all.
                      Sql("Insert into Rechteverwaltung (Anmeldename,Recht_Banking_starten,Recht_Kontostand) VALUES (?,True,True)", "Bernd")
                      Dim a = ElviLia.My.MyProject.Forms.Anmeldung
                      ' BeginInvoke posts the steps to the message queue, so they run once the
                      ' modal loop of ShowDialog is running instead of before the dialog is up.
                      BeiDialog = Sub(d) d.BeginInvoke(Sub()
                                                           ' Index 0 is Anna, the first user inserted.
                                                           a.lbc_benutzer.SelectedIndex = 0
                                                           a.tb_passwort.Text = "falsch"
                                                           ' The first click with the wrong password must leave
                                                           ' a message; the second, with the correct one, must
                                                           ' succeed.
                                                           a.sb_anmelden.PerformClick()
                                                           a.tb_passwort.Text = "geheim"
                                                           a.sb_anmelden.PerformClick()
                                                       End Sub)
                      a.ShowDialog()
                      Assert.Contains(Meldungen, Function(m) m.Contains("Das Passwort ist falsch."))
                      Assert.True(a.erfolg)
                      ' Mitarbeiter holds the ID of the row that logged in; Recht_Kontostand False
                      ' there confirms it is Anna's row and not Bernd's.
                      Dim recht = Sql("Select * from Rechteverwaltung where ID=?", a.Mitarbeiter).Rows(0)
                      Assert.Equal("Anna", recht("Anmeldename"))
                      Assert.False(CBool(recht("Recht_Kontostand")))

                      ' Ein Mitarbeiter ohne Passwort meldet sich mit leerem an.
                      ElviLia.My.MyProject.Forms.Anmeldung = Nothing
                      a = ElviLia.My.MyProject.Forms.Anmeldung
                      BeiDialog = Sub(d) d.BeginInvoke(Sub()
                                                           ' Index 1 is Bernd; no password is typed, so the
                                                           ' text box stays empty.
                                                           a.lbc_benutzer.SelectedIndex = 1
                                                           a.sb_anmelden.PerformClick()
                                                       End Sub)
                      a.ShowDialog()
                      Assert.True(a.erfolg)
                      Assert.Equal("Bernd", Sql("Select * from Rechteverwaltung where ID=?", a.Mitarbeiter).Rows(0)("Anmeldename"))
                  End Sub)
    End Sub

    ' Mit leeren Passwortfeldern gespeichert steht get_md5("") in Passwort; die leere Eingabe passt dazu.
    <Fact>
    Public Sub Mitarbeiter_mit_leeren_Passwortfeldern_meldet_sich_leer_an()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' The user is created through the main form's rights page: SimpleButton6 is
                      ' clicked before the name and both empty passwords are entered, and
                      ' SimpleButton1 stores them.
                      Aufruf(f, "Rechteverwaltung_laden")
                      Aufruf(f, "SimpleButton6_Click", Nothing, EventArgs.Empty)
                      f.te_name.Text = "Kasse"
                      f.te_passwort1.Text = ""
                      f.te_passwort2.Text = ""
                      Aufruf(f, "SimpleButton1_Click", Nothing, EventArgs.Empty)
                      Dim a = ElviLia.My.MyProject.Forms.Anmeldung
                      BeiDialog = Sub(d) d.BeginInvoke(Sub()
                                                           ' The test picks no list entry itself; the Close
                                                           ' afterwards ends the modal loop so that ShowDialog
                                                           ' returns.
                                                           a.sb_anmelden.PerformClick()
                                                           d.Close()
                                                       End Sub)
                      a.ShowDialog()
                      Assert.True(a.erfolg)
                  End Sub)
    End Sub

    ''' <summary>
    ''' Builds a pain.001.001.03 file with two transfers, opens it in the preview and cancels.
    ''' </summary>
    <Fact>
    Public Sub Vorschau_zeigt_Zahlungen_und_Summe_einer_pain_Datei()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Dim mi = SepaMessageInfo.Create(SepaWellKnownMessageInfos.Pain_001_001_03)
                      Dim msg As SepaCreditTransferPaymentInitiation = mi.NewMessage()
                      msg.InitiatingParty.Name = "Max Mustermann"
                      ' A single payment information block holds both transactions, with the
                      ' account under test as debtor, so the preview has one debtor account to
                      ' show.
                      Dim pi As New SepaCreditTransferPaymentInformation With {.DebtorAccountIBAN = New SepaIBAN(Iban), .DebtorAgentBIC = New SepaBIC("COBADEFFXXX")}
                      pi.Debtor.Name = "Max Mustermann"
                      For Each z In {Tuple.Create("Erika Musterfrau", "DE02120300000000202051", 12.5D), Tuple.Create("Hans Schuldner", "DE12500105170648489890", 50D)}
                          Dim tx As New SepaCreditTransferTransactionInformation With {.CreditorAccountIBAN = New SepaIBAN(z.Item2), .CreditorAgentBIC = New SepaBIC(""), .Amount = z.Item3, .RemittanceInformation = "Zweck " & z.Item1}
                          tx.Creditor.Name = z.Item1
                          pi.TransactionInformations.Add(tx)
                      Next
                      msg.PaymentInformations.Add(pi)
                      ' The file goes into HomeOrdner, the same folder where fertig.txt is read
                      ' afterwards.
                      Dim pfad = Path.Combine(HomeOrdner, "auftrag.xml")
                      ' UnicodeEncoding writes UTF-16, so the preview has to read a file that is
                      ' not UTF-8.
                      Using w As New Xml.XmlTextWriter(pfad, New System.Text.UnicodeEncoding)
                          Call New SepaDocument(mi, msg).WriteXml(w)
                      End Using

                      Dim vorschau As frm_Sepadoc_anzeigen = Nothing
                      ' The hook only captures the preview and cancels it; the grid and the labels
                      ' are read after lade_frm1 returns.
                      BeiDialog = Sub(d)
                                      vorschau = CType(d, frm_Sepadoc_anzeigen)
                                      vorschau.sb_abbrechen.PerformClick()
                                  End Sub
                      ' The preview is opened through the command string that lade_frm1 handles,
                      ' with the file path after the keyword.
                      f.lade_frm1("sepa_xml_show " & pfad)
                      Dim zeilen = CType(vorschau.GridControl1.DataSource, DataTable)
                      Assert.Equal(2, zeilen.Rows.Count)
                      ' Row order follows the file: Hans Schuldner was added second, with 50.
                      Assert.Equal("Hans Schuldner", zeilen.Rows(1)("Name"))
                      Assert.Equal(50D, CDec(zeilen.Rows(1)("Betrag")))
                      Assert.Contains(Iban, vorschau.lbl_konto.Text)
                      ' 12.50 + 50 = 62.50, shown with a German decimal comma.
                      Assert.Contains("Summe: 62,50 EUR", vorschau.lbl_summe.Text)
                      ' Cancelling records its reason in fertig.txt.
                      Assert.Equal("Von User abgebrochen", File.ReadAllText(Path.Combine(HomeOrdner, "fertig.txt")))
                  End Sub)
    End Sub

    ''' <summary>
    ''' A truncated XML file must not be offered for execution, and the read error must reach
    ''' fertig.txt.
    ''' </summary>
    <Fact>
    Public Sub Vorschau_gibt_den_Lesefehler_an_fertig_txt()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Dim pfad = Path.Combine(HomeOrdner, "kaputt.xml")
                      ' The Document element is never closed, so parsing fails.
                      File.WriteAllText(pfad, "<Document><kein/>")
                      Dim vorschau As frm_Sepadoc_anzeigen = Nothing
                      BeiDialog = Sub(d)
                                      vorschau = CType(d, frm_Sepadoc_anzeigen)
                                      vorschau.sb_abbrechen.PerformClick()
                                  End Sub
                      f.lade_frm1("sepa_xml_show " & pfad)
                      ' sb_ausführen stays disabled when the file could not be read.
                      Assert.False(vorschau.sb_ausführen.Enabled)
                      Dim text = File.ReadAllText(Path.Combine(HomeOrdner, "fertig.txt"))
                      Assert.NotEqual("", text)
                      ' The file keeps the error text; the later cancel click must not replace it
                      ' with the cancel note.
                      Assert.NotEqual("Von User abgebrochen", text)
                      ' Nothing is handed to the bank for the broken file.
                      Assert.Empty(Ausgang())
                  End Sub)
    End Sub

    ''' <summary>
    ''' Registers a one-transaction MT940 file in e_Kontoauszug and opens it by double-clicking the
    ''' statement grid.
    ''' </summary>
    <Fact>
    Public Sub MT940_darstellen_zeigt_die_Auszugsdatei()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Dim datei = Path.Combine(HomeOrdner, "auszug.sta")
                      ' Written in ISO-8859-1 and expected back intact with "März"; the opening
                      ' credit is 1000,00, one debit is 42,17, and the closing credit is 957,83 =
                      ' 1000,00 − 42,17.
                      File.WriteAllText(datei, ":20:STARTUMS" & vbCrLf & ":25:37040044/0532013000" & vbCrLf & ":28C:1/1" & vbCrLf &
                          ":60F:C240301EUR1000,00" & vbCrLf & ":61:2403050305D42,17NDDTNONREF" & vbCrLf &
                          ":86:005?00LASTSCHRIFT?20Stromabschlag März?32Stadtwerke" & vbCrLf & ":62F:C240305EUR957,83" & vbCrLf & "-" & vbCrLf, System.Text.Encoding.GetEncoding("ISO-8859-1"))
                      ' The table row carries the path and the format of the statement file.
                      Sql("Insert into e_Kontoauszug (Jahr,Nummer,Pfad,Format,Kontonummer) VALUES (2024,1,?,'MT940','0532013000')", datei)
                      ' The grid is bound directly, without the form's own loading, so it holds
                      ' the inserted statement.
                      f.gc_e_auszüge.DataSource = Sql("Select ID,Jahr,Nummer,Zeitspanne,Format,Abholdatum,Pfad from e_Kontoauszug")
                      Aufruf(f, "gv_e_auszüge_DoubleClick", f.gv_e_auszüge, EventArgs.Empty)
                      ' Single also proves that the double-click opened exactly one display
                      ' window.
                      Dim anzeige = Application.OpenForms.OfType(Of MT940_darstellen).Single()
                      Dim text = anzeige.tb_auszug.Text
                      Assert.Contains("37040044/0532013000", text)
                      ' In the :61: line, 240305 is the value date and 0305 the entry date, and
                      ' both come out as 05.03.2024.
                      Assert.Contains("05.03.2024 05.03.2024. LASTSCHRIFT", text)
                      ' The D in the :61: line marks a debit, shown as the amount with a trailing
                      ' minus; the closing C balance gets a trailing plus.
                      Assert.Contains("42,17-", text)
                      Assert.Contains("Stromabschlag März", text)
                      Assert.Contains("Endsaldo", text)
                      Assert.Contains("957,83+", text)
                  End Sub)
    End Sub

    ''' <summary>
    ''' Creates a category through Kategorie_anlegen: an empty name is rejected, then a named one
    ''' with a colour is saved.
    ''' </summary>
    <Fact>
    Public Sub Neue_Kategorie_erscheint_mit_ihrer_Farbe()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Dim rechte = Sql("Select * from Rechteverwaltung")
                      ' Adds a row with nine True values and hands the table to the form as the
                      ' logged-in rights before the statements page is loaded.
                      rechte.Rows.Add(0, "default", "leer", True, True, True, True, True, True, True, True, True)
                      f.dt_rechte_angemeldet = rechte
                      Aufruf(f, "erw_kontoauszüge_laden")
                      BeiDialog = Sub(d) d.BeginInvoke(Sub()
                                                           Dim k = CType(d, Kategorie_anlegen)
                                                           ' The first save runs with an empty name and must
                                                           ' raise the name message; the dialog stays open for
                                                           ' the second save.
                                                           k.sb_speichern.PerformClick()
                                                           k.te_kategorie.Text = "Versicherung"
                                                           ' Setting the panel's BackColor is enough for the
                                                           ' saved colour to match, as the last assertion
                                                           ' checks.
                                                           k.pnl_farbe.BackColor = Color.FromArgb(255, 10, 20, 30)
                                                           k.sb_speichern.PerformClick()
                                                       End Sub)
                      Aufruf(f, "SimpleButton7_Click", Nothing, EventArgs.Empty)
                      Assert.Contains(Meldungen, Function(m) m.Contains("Bitte geben Sie einen gültigen Namen für die Kategorie ein."))
                      Assert.Contains("Versicherung", f.lbc_kategorien.Items.Cast(Of Object).Select(Function(x) x.ToString))
                      ' Feld reads the form's lo_Kategorien member; each element's Name and Farbe
                      ' are read the same way.
                      Dim liste = CType(Feld(f, "lo_Kategorien"), IEnumerable).Cast(Of Object)
                      Dim neu = liste.Single(Function(k) CStr(Feld(k, "Name")) = "Versicherung")
                      ' The colour is stored as its ARGB integer, so the comparison goes through
                      ' ToArgb.
                      Assert.Equal(Color.FromArgb(255, 10, 20, 30).ToArgb, CInt(Feld(neu, "Farbe")))
                  End Sub)
    End Sub

    ' OffenPruefen öffnet die Erinnerung mit jedem Auftrag, der ab heute fällig ist, Überweisungen eingeschlossen und als solche benannt.
    <Fact>
    Public Sub Erinnerung_listet_die_fälligen_Aufträge()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' Creates three orders: a transfer due in two days, a debit three days ago,
                      ' and a debit for Hans Schuldner in three days.
                      Auftrag(4, Date.Today.AddDays(2), termin:=True)
                      Auftrag(5, Date.Today.AddDays(-3), termin:=True)
                      Auftrag(5, Date.Today.AddDays(3), "Hans Schuldner", termin:=True)
                      f.lade_frm1("OffenPruefen")
                      Dim zeilen = CType(Application.OpenForms.OfType(Of OffeneLastschriften).Single().GridControl1.DataSource, DataTable)
                      ' The past-dated debit is absent; the transfer's Art reads "Überweisung" and
                      ' the debit's reads CORE, in that order.
                      Assert.Equal({"Erika Musterfrau|Überweisung", "Hans Schuldner|CORE"}, zeilen.Rows.Cast(Of DataRow).Select(Function(r) r("empName") & "|" & r("Art")).ToArray())
                      ' The purpose cell holds two lines joined by CRLF.
                      Assert.Equal("Beitrag" & vbCrLf & "E2E-1", zeilen.Rows(0)("zweck"))
                  End Sub)
    End Sub

    ' Findet Bank_wählen keinen Bankzugang zum Konto, schließt OK den Dialog ohne Auswahl.
    <Fact>
    Public Sub Bank_wählen_ohne_passenden_Zugang_schließt_ohne_Auswahl()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Dim d As New Bank_wählen
                      ' The account number given to start has no bank access set up by this test.
                      d.start("4711")
                      Aufruf(d, "Button1_Click", Nothing, EventArgs.Empty)
                      ' The assertion reads resum_contactname on the main form, so pressing OK
                      ' must leave it empty.
                      Assert.Equal("", f.resum_contactname)
                  End Sub)
    End Sub
End Class
