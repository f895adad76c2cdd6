Imports System.Runtime.InteropServices
Imports Subsembly.Sepa

' Die Befehlszeilen-Modi (lade_frm1) und die Übergabe eines zweiten Starts (ladeneueinstanz),
' jeweils hinter der Lizenzprüfung aufgerufen wie von Form1_Load.
Public Class BefehlszeilenTests
    ' Setzt, was Environment.GetCommandLineArgs liefert (Einbettungs-API von Mono): kholen2 liest die
    ' Argumente selbst, -neu startet argv(0), und argv(0) bestimmt auch Application.StartupPath.
    <DllImport("__Internal")>
    Private Shared Function mono_runtime_set_main_args(argc As Integer, argv As String()) As Integer
    End Function

    ''' <summary>
    ''' Runs one step with Environment.GetCommandLineArgs swapped for the given array. The modes
    ''' that read the command line themselves need this, because they ignore the text passed to
    ''' lade_frm1. The old arguments are taken first and are set back in the Finally block. A
    ''' failing step therefore cannot leave a changed argv(0), and with it a changed startup folder,
    ''' for the tests that follow.
    ''' </summary>
    Private Shared Sub MitArgumenten(argumente As String(), schritt As Action)
        Dim vorher = Environment.GetCommandLineArgs()
        mono_runtime_set_main_args(argumente.Length, argumente)
        Try
            schritt()
        Finally
            mono_runtime_set_main_args(vorher.Length, vorher)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the form's beenden_nachüb value through Feld. Each test checks it after a mode that
    ''' should end the program, including OffenPruefen when nothing is due.
    ''' </summary>
    Private Shared Function Beendet(f As Form1) As Boolean
        Return CBool(Feld(f, "beenden_nachüb"))
    End Function

    ''' <summary>
    ''' The admin mode must open exactly one dialog, FinAdminMainForm, and then set beenden_nachüb.
    ''' Afterwards a second bank contact is added and synchronised. The banken mode must then list
    ''' both the existing account and the new one in db/banken.txt under BankingTools, as lines of
    ''' the form "bank;code;account;".
    ''' </summary>
    <Fact>
    Public Sub Admin_öffnet_die_Bankverwaltung_und_banken_schreibt_die_Zugänge()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Dim geöffnet As New List(Of String)
                      ' Each dialog the form shows is recorded by its type name and closed at
                      ' once, so the list holds every dialog the mode opened, in order.
                      BeiDialog = Sub(d)
                                      geöffnet.Add(d.GetType.Name)
                                      d.Close()
                                  End Sub
                      f.lade_frm1("admin")
                      Assert.Equal({"FinAdminMainForm"}, geöffnet)
                      Assert.True(Beendet(f))

                      Bankkontakt("Zweitbank", "50010517", "648489890", "DE12500105170648489890")
                      ' Bankkonto_synchro runs before the banken mode, and the assertions below
                      ' expect the contact added just above among the written lines.
                      Aufruf(f, "Bankkonto_synchro")
                      f.lade_frm1("banken")
                      Dim zeilen = File.ReadAllText(Path.Combine(BankingTools, "db", "banken.txt"))
                      Assert.Contains("Testbank;37040044;0532013000;", zeilen)
                      Assert.Contains("Zweitbank;50010517;648489890;", zeilen)
                  End Sub)
    End Sub

    ''' <summary>
    ''' An MT940 file named after Konto with the extension .sta is put in the bank folder. kholen
    ''' must turn its single :61: line into one Kontoauszug row. kholen2 must do the same while
    ''' reading its own command line and getting an encrypted PIN.
    ''' </summary>
    <Fact>
    Public Sub Kholen_und_kholen2_schreiben_die_Umsätze_in_die_Datenbank()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' The :61: line reads as value date 2024-03-05, entry date 03-05, mark D and
                      ' amount 42,17, so the signed amount is -42,17. In :86:, the code 005 is
                      ' followed by ?-subfields 00 (entry text), 20 (purpose) and 32 (name). The
                      ' balances agree: the opening 1000,00 minus 42,17 gives the closing 957,83.
                      File.WriteAllText(Path.Combine(Bankordner(), Konto & ".sta"), ":20:STARTUMS" & vbCrLf & ":25:37040044/0532013000" & vbCrLf & ":28C:1/1" & vbCrLf &
                          ":60F:C240301EUR1000,00" & vbCrLf & ":61:2403050305D42,17NDDTNONREF" & vbCrLf &
                          ":86:005?00LASTSCHRIFT?20Stromabschlag Maerz?32Stadtwerke" & vbCrLf & ":62F:C240305EUR957,83" & vbCrLf & "-" & vbCrLf)
                      ' The query runs again after each fetch and finds the row by the purpose
                      ' text from subfield 20.
                      Dim umsätze = Function() Sql("Select Betrag from Kontoauszug where PaymtPurpose = 'Stromabschlag Maerz'")
                      f.lade_frm1("kholen " & Konto & " 01.03.2024")
                      ' Betrag is compared as the string "-42,17", so the debit must be stored
                      ' with its minus sign and a decimal comma.
                      Assert.Equal("-42,17", umsätze().Rows.Cast(Of DataRow).Single()(0))
                      Assert.True(Beendet(f))

                      ' kholen2 liest die Befehlszeile selbst; die PIN kommt verschlüsselt (jedes Zeichen 3 Stellen verschoben).
                      Sql("Delete from Kontoauszug")
                      File.WriteAllText(Path.Combine(Bankordner(), "test.pin"), "kiwi17")
                      ' argv(0) stays Application.ExecutablePath so the startup folder does not
                      ' change. The same account, start date and encrypted PIN go both into argv
                      ' and into the text given to lade_frm1.
                      MitArgumenten({Application.ExecutablePath, "kholen2", Konto, "01.03.2024", "Gö2ö5x"}, Sub() f.lade_frm1("kholen2 " & Konto & " 01.03.2024 Gö2ö5x"))
                      Assert.Equal(1, umsätze().Rows.Count)
                      ' No message may be shown during the second fetch.
                      Assert.Empty(Meldungen)
                  End Sub)
    End Sub

    ''' <summary>
    ''' Each open order is run by its own db call, using the value Auftrag returned for it: type 4
    ''' for the transfer and type 5 for the debit, both due in two days. Both must be submitted,
    ''' giving two files in Ausgang that are found by texts from their orders. Both rows must also
    ''' move from Bank to Bank_erledigt.
    ''' </summary>
    <Fact>
    Public Sub Db_führt_eine_offene_Überweisung_und_Lastschrift_aus()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Bankordner()
                      Dim über = Auftrag(4, Date.Today.AddDays(2), "Erika Musterfrau", "DE02120300000000202051", 12.5D)
                      Dim last = Auftrag(5, Date.Today.AddDays(2), "Hans Schuldner", "DE12500105170648489890", 30D, "M-Hans Schuldner")
                      f.lade_frm1("db " & über)
                      f.lade_frm1("db " & last)
                      Assert.Equal(2, Ausgang().Length)
                      Assert.True(Eingereicht("Erika Musterfrau"))
                      Assert.True(Eingereicht("M-Hans Schuldner"))
                      Assert.Equal(0, Sql("Select * from Bank").Rows.Count)
                      Assert.Equal(2, Sql("Select * from Bank_erledigt").Rows.Count)
                      Assert.True(Beendet(f))
                  End Sub)
    End Sub

    ''' <summary>
    ''' A missing id file must only bring up the not-found message and submit nothing. The _alle
    ''' variant then submits both open transfers as one message. Finally the file is written with
    ''' the two ids, each followed by ";", and is run with its path in quotes.
    ''' </summary>
    <Fact>
    Public Sub Sammelüberweisung_aus_Datei_und_alle()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Bankordner()
                      Dim ids = Auftrag(4, Date.Today.AddDays(2), "Erika Musterfrau", "DE02120300000000202051", 12.5D) & ";" & Auftrag(4, Date.Today.AddDays(2), "Hans Schuldner", "DE12500105170648489890", 30D) & ";"
                      Dim datei = Path.Combine(HomeOrdner, "ids.txt")
                      ' The id file is only written further down, so this call points at a path
                      ' that does not exist yet.
                      f.lade_frm1("sepa_sammelueberweisung " & datei)
                      Assert.Contains(Meldungen, Function(m) m.Contains("Die SEPA-Datei konnte nicht gefunden werden."))
                      Assert.Empty(Ausgang())

                      ' _alle reicht alle offenen Überweisungen als einen Auftrag ein und lässt sie offen.
                      f.lade_frm1("sepa_sammelueberweisung_alle")
                      Assert.Single(Ausgang())
                      Assert.True(Eingereicht("<NbOfTxs>2</NbOfTxs>"))
                      Assert.Equal(2, Sql("Select * from Bank").Rows.Count)

                      File.WriteAllText(datei, ids)
                      ' The path in double quotes must still be found. After this run there is one
                      ' more file in Ausgang, Bank is empty, both type 4 orders are in
                      ' Bank_erledigt and the form is left enabled.
                      f.lade_frm1("sepa_sammelueberweisung """ & datei & """")
                      Assert.Equal(2, Ausgang().Length)
                      Assert.Equal(0, Sql("Select * from Bank").Rows.Count)
                      Assert.Equal(2, Sql("Select * from Bank_erledigt where debit_remitt = 4").Rows.Count)
                      Assert.True(f.Enabled)
                      Assert.True(Beendet(f))
                  End Sub)
    End Sub

    ' Die Sammellastschrift zeigt ihre Datei C:\Temp\lastsch2014.xml erst in der Vorschau; unter
    ' MONO_IOMAP=all ist das C:/Temp im aktuellen Ordner.
    <Fact>
    Public Sub Sammellastschrift_aus_Datei_und_alle_nach_der_Vorschau()
        ' A debit file and the _alle variant must both pass through the preview dialog, which
        ' records its row count and presses sb_ausführen. The current directory becomes the home
        ' folder, with a C:/Temp folder inside it. It is set back in the Finally block so the
        ' change does not outlast the test.
        Ausführen(Sub()
                      Dim vorher = Environment.CurrentDirectory
                      Environment.CurrentDirectory = HomeOrdner
                      Directory.CreateDirectory(Path.Combine(HomeOrdner, "C:", "Temp"))
                      Try
                          Dim f = NeuesForm1()
                          Bankordner()
                          Dim vorschau As New List(Of Integer)
                          ' Each preview adds its grid row count to vorschau. The list thus shows
                          ' how many previews appeared and how many debits each one held.
                          BeiDialog = Sub(d)
                                          Dim v = CType(d, frm_Sepadoc_anzeigen)
                                          vorschau.Add(CType(v.GridControl1.DataSource, DataTable).Rows.Count)
                                          v.sb_ausführen.PerformClick()
                                      End Sub
                          Dim ids = Auftrag(5, Date.Today.AddDays(2), "Erika Musterfrau", "DE02120300000000202051", 12.5D) & ";" & Auftrag(5, Date.Today.AddDays(2), "Hans Schuldner", "DE12500105170648489890", 30D, "M-Hans Schuldner")
                          Dim datei = Path.Combine(HomeOrdner, "ids.txt")
                          File.WriteAllText(datei, ids)
                          f.lade_frm1("sepa_sammellastschrift " & datei)
                          Assert.Equal({2}, vorschau)
                          Assert.Single(Ausgang())
                          Assert.Equal(2, Sql("Select * from Bank_erledigt where debit_remitt = 5").Rows.Count)
                          Assert.True(Beendet(f))

                          ' Two new debits of 7 and 8 and one transfer are added. The debit-only
                          ' _alle run must take the two debits and leave the transfer.
                          Auftrag(5, Date.Today.AddDays(2), "Erika Musterfrau", "DE02120300000000202051", 7D)
                          Auftrag(5, Date.Today.AddDays(2), "Hans Schuldner", "DE12500105170648489890", 8D)
                          Auftrag(4, Date.Today.AddDays(2))
                          f.lade_frm1("sepa_sammellastschrift_alle")
                          Assert.Equal({2, 2}, vorschau)
                          Assert.Equal(2, Ausgang().Length)
                          ' CtrlSum 15.00 is 7 plus 8. The earlier debits of 12.50 and 30 are
                          ' already done, and the transfer is not a debit.
                          Assert.True(Eingereicht("<CtrlSum>15.00</CtrlSum>"))
                          ' Die offene Überweisung bleibt.
                          Assert.Equal(4, Sql("Select debit_remitt from Bank").Rows.Cast(Of DataRow).Single()(0))

                          ' Eine Zeile mit ungültiger IBAN oder eine Vorschau, die nicht geschrieben werden kann, halten die ganze Sammellastschrift an.
                          File.WriteAllText(datei, Auftrag(5, Date.Today.AddDays(2), "Erika Musterfrau", "DE02120300000000202051", 5D) & ";" & Auftrag(5, Date.Today.AddDays(2), "Hans Schuldner", "DE00500105170648489890", 6D))
                          ' The second order in the file has an invalid IBAN, so this run must
                          ' stop before any preview.
                          f.lade_frm1("sepa_sammellastschrift " & datei)
                          ' All rows in Bank are given a valid IBAN. After the C: folder is
                          ' deleted, the next run can fail only because its preview file cannot be
                          ' written.
                          Sql("UPDATE Bank SET empaccnr = 'DE12500105170648489890'")
                          Directory.Delete(Path.Combine(HomeOrdner, "C:"), True)
                          f.lade_frm1("sepa_sammellastschrift " & datei)
                          ' Neither of the stopped runs reached the dialog or Ausgang, and the
                          ' debits of 5 and 6 are both still open.
                          Assert.Equal({2, 2}, vorschau)
                          Assert.Equal(2, Ausgang().Length)
                          Assert.Equal(2, Sql("Select * from Bank where debit_remitt = 5").Rows.Count)
                      Finally
                          Environment.CurrentDirectory = vorher
                      End Try
                  End Sub)
    End Sub

    ''' <summary>
    ''' Writes a pain.001.001.03 credit transfer with one payment of 12.50 from the account in Iban.
    ''' The file is UTF-16 XML in the home folder, named after the argument, and its path is
    ''' returned. The argument is also the remittance text, so a test can later pass the same text
    ''' to Eingereicht.
    ''' </summary>
    Private Shared Function PainDatei(name As String) As String
        Dim mi = SepaMessageInfo.Create(SepaWellKnownMessageInfos.Pain_001_001_03)
        Dim msg As SepaCreditTransferPaymentInitiation = mi.NewMessage()
        msg.InitiatingParty.Name = "Max Mustermann"
        Dim pi As New SepaCreditTransferPaymentInformation With {.DebtorAccountIBAN = New SepaIBAN(Iban), .DebtorAgentBIC = New SepaBIC("COBADEFFXXX")}
        pi.Debtor.Name = "Max Mustermann"
        Dim tx As New SepaCreditTransferTransactionInformation With {.CreditorAccountIBAN = New SepaIBAN("DE02120300000000202051"), .CreditorAgentBIC = New SepaBIC(""), .Amount = 12.5D, .RemittanceInformation = name}
        tx.Creditor.Name = "Erika Musterfrau"
        pi.TransactionInformations.Add(tx)
        msg.PaymentInformations.Add(pi)
        Dim pfad = Path.Combine(HomeOrdner, name & ".xml")
        Using w As New Xml.XmlTextWriter(pfad, New System.Text.UnicodeEncoding)
            Call New SepaDocument(mi, msg).WriteXml(w)
        End Using
        Return pfad
    End Function

    <Fact>
    Public Sub Sepa_xml_und_sepa_xml_show_reichen_die_Datei_ein()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Bankordner()
                      ' The quoted path is followed by ";x", and after this run michbeenden must
                      ' be set.
                      f.lade_frm1("sepa_xml """ & PainDatei("ohne Vorschau") & """;x")
                      Assert.Equal("True", File.ReadAllText(Path.Combine(HomeOrdner, "fertig.txt")))
                      Assert.True(CBool(Feld(f, "michbeenden")))
                      BeiDialog = Sub(d) CType(d, frm_Sepadoc_anzeigen).sb_ausführen.PerformClick()
                      ' fertig.txt is deleted so the next check reads what sepa_xml_show writes,
                      ' not the file left by sepa_xml.
                      File.Delete(Path.Combine(HomeOrdner, "fertig.txt"))
                      f.lade_frm1("sepa_xml_show " & PainDatei("mit Vorschau"))
                      Assert.Equal("True", File.ReadAllText(Path.Combine(HomeOrdner, "fertig.txt")))
                      Assert.True(Eingereicht("ohne Vorschau"))
                      Assert.True(Eingereicht("mit Vorschau"))
                      ' Eine einzelne Lastschrift geht als HKDSE an die Bank.
                      Dim mi = SepaMessageInfo.Create(SepaWellKnownMessageInfos.Pain_008_001_02)
                      Dim msg As SepaDirectDebitPaymentInitiation = mi.NewMessage()
                      Dim pi As New SepaDirectDebitPaymentInformation With {.CreditorAccountIBAN = New SepaIBAN(Iban), .CreditorAgentBIC = New SepaBIC("COBADEFFXXX"), .RequestedCollectionDate = Date.Today.AddDays(5)}
                      pi.TransactionInformations.Add(New SepaDirectDebitTransactionInformation With {.Amount = 9D, .MandateIdentification = "M-1", .MandateDateOfSignature = #1/15/2020#, .CreditorSchemeIdentification = "DE98ZZZ09999999999", .DebtorAccountIBAN = New SepaIBAN("DE12500105170648489890"), .DebtorAgentBIC = New SepaBIC(""), .RemittanceInformation = "Einzel"})
                      msg.PaymentInformations.Add(pi)
                      Using w As New Xml.XmlTextWriter(Path.Combine(HomeOrdner, "lastschrift.xml"), New System.Text.UnicodeEncoding)
                          Call New SepaDocument(mi, msg).WriteXml(w)
                      End Using
                      f.lade_frm1("sepa_xml " & Path.Combine(HomeOrdner, "lastschrift.xml"))
                      ' Exactly one file in Ausgang must end with _HKDSE.xml and contain the
                      ' remittance text of this direct debit.
                      Assert.Single(Ausgang(), Function(d) d.EndsWith("_HKDSE.xml") AndAlso File.ReadAllText(d).Contains("Einzel"))
                  End Sub)
    End Sub

    ''' <summary>
    ''' Writes a DTAUS file for Konto. It has an A record of kind Gutschrift, one C record of 12.50
    ''' to account 202051 at bank code 12030000 with the purpose "Rechnung 4711", and the closing E
    ''' record.
    ''' </summary>
    Private Shared Sub DtausDatei(pfad As String)
        Dim b As New Subsembly.FinTS.FinDtaBuilder(10, 2024, True)
        Dim eigen As New Subsembly.FinTS.FinAcct(Konto, "280", Blz) With {.HolderName = "Max Mustermann"}
        b.AppendRecordA(eigen, Subsembly.FinTS.FinDtaBase.DtausType.Gutschrift, Date.Today, 1, Date.Today)
        Dim r As New Subsembly.FinTS.FinRemitt(eigen, New Subsembly.FinTS.FinAcct("202051", "280", "12030000"), "Erika Musterfrau", New Subsembly.Swift.SwiftAmt(12.5D, "EUR"), "51")
        r.PaymtPurpose = {"Rechnung 4711"}
        b.AppendRecordC(r, Nothing)
        b.AppendRecordE()
        File.WriteAllBytes(pfad, b.Buffer.Bytes)
    End Sub

    ''' <summary>
    ''' The third field after the path selects the order kind. With 1, fertig.txt starts with True
    ''' and reports 1 payment totalling 12,50 EUR, and the file is stored byte for byte as
    ''' *_DTAUS_GK.txt. With 2, the same GK file is refused, the bank's reason is written and
    ''' nothing more is stored.
    ''' </summary>
    <Fact>
    Public Sub Dtaus_reicht_die_Datei_ein_und_schreibt_die_Antwort_der_Bank()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Bankordner()
                      Dim pfad = Path.Combine(HomeOrdner, "DTAUS0.TXT")
                      DtausDatei(pfad)
                      f.lade_frm1("dtaus " & pfad & ";" & Konto & ";1")
                      Dim antwort = File.ReadAllText(Path.Combine(HomeOrdner, "fertig.txt"))
                      Assert.StartsWith("True", antwort)
                      Assert.Contains("1 Zahlungen (GK), Summe 12,50 EUR", antwort)
                      Dim abgelegt = Ausgang().Single()
                      Assert.EndsWith("_DTAUS_GK.txt", abgelegt)
                      Assert.Equal(File.ReadAllBytes(pfad), File.ReadAllBytes(abgelegt))
                      Assert.True(Beendet(f))

                      ' Als Lastschriften eingereicht lehnt die Bank dieselbe Datei mit dem Grund ab.
                      f.lade_frm1("dtaus " & pfad & ";" & Konto & ";2")
                      antwort = File.ReadAllText(Path.Combine(HomeOrdner, "fertig.txt"))
                      Assert.StartsWith("False", antwort)
                      Assert.Contains("Der A-Satz kennzeichnet ""GK"", erwartet ""LK"".", antwort)
                      Assert.Single(Ausgang())
                  End Sub)
    End Sub

    ''' <summary>
    ''' With lade_fertig True, neuladen refills the grid of open transfers, which then shows the
    ''' order added just before. With lade_fertig False, the same mode disposes the form.
    ''' </summary>
    <Fact>
    Public Sub Neuladen_lädt_das_laufende_Programm_neu_sonst_endet_es()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      f.lade_fertig = True
                      Auftrag(4, Date.Today.AddDays(2), "Erika Musterfrau", "DE02120300000000202051", 12.5D)
                      f.lade_frm1("neuladen")
                      Assert.Equal(1, CType(f.gc_über_offen.DataSource, DataTable).Rows.Count)
                      f.lade_fertig = False
                      f.lade_frm1("neuladen")
                      Assert.True(f.IsDisposed)
                  End Sub)
    End Sub

    ' -neu startet Application.ExecutablePath (argv(0)) neu; hier ein Skript an Stelle des Programms.
    <Fact>
    Public Sub Neu_startet_das_Programm_erneut_und_schließt_sich()
        ' argv(0) is set to a shell script that writes its working directory into a marker file.
        ' The test can then see that -neu started a new process in the current directory and
        ' disposed the form.
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Dim skript = Path.Combine(Programmordner, Path.GetFileName(HomeOrdner) & ".sh")
                      Dim marke = Path.Combine(HomeOrdner, "gestartet")
                      File.WriteAllText(skript, "#!/bin/sh" & vbLf & "pwd > '" & marke & "'" & vbLf)
                      Try
                          Process.Start("chmod", "+x " & skript).WaitForExit()
                          MitArgumenten({skript}, Sub() f.lade_frm1("-neu"))
                          ' Waits at most 100 times 100 ms, about ten seconds, for the script to
                          ' write the marker. The script is deleted in any case.
                          For i = 1 To 100
                              If File.Exists(marke) Then Exit For
                              Threading.Thread.Sleep(100)
                          Next
                      Finally
                          File.Delete(skript)
                      End Try
                      ' pwd ends its output with a newline, hence the Trim before the comparison.
                      Assert.Equal(Environment.CurrentDirectory, File.ReadAllText(marke).Trim())
                      Assert.True(f.IsDisposed)
                  End Sub)
    End Sub

    ' Die Datei Einstellungen.sav, die einstellungen_laden liest.
    Private Shared Sub Einstellungen(zeile As String)
        ' The whole file is replaced, so each call leaves exactly one setting in the
        ' [Einstellungen] section. It is written with Encoding.Default.
        Dim ini = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "SYRINEX_Banking", "Einstellungen.sav")
        Directory.CreateDirectory(Path.GetDirectoryName(ini))
        File.WriteAllText(ini, "[Einstellungen]" & vbCrLf & zeile & vbCrLf, System.Text.Encoding.Default)
    End Sub

    ''' <summary>
    ''' Type 3 orders due in five days are put into both Bank and Bank_erledigt. abbu 7 must leave
    ''' both dates unchanged and report that a debit is no longer possible. With Termin=true in the
    ''' settings, the same call must instead report the debit as marked for execution.
    ''' </summary>
    <Fact>
    Public Sub Abbu_meldet_nach_der_Einstellung_Termin()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' Ein Auftrag der Art 3 behält beim Start sein Ausführungsdatum.
                      Dim tabellen = {"Bank", "Bank_erledigt"}
                      For Each t In tabellen : Auftrag(3, Date.Today.AddDays(5), tabelle:=t) : Next
                      f.lade_frm1("abbu 7")
                      Assert.All(tabellen, Sub(t) Assert.Equal(Date.Today.AddDays(5), Sql("Select execute_date from " & t).Rows(0)(0)))
                      Assert.Contains(Meldungen, Function(m) m.Contains("Lastschrift nicht mehr möglich"))
                      Einstellungen("Termin=true")
                      f.lade_frm1("abbu 7")
                      Assert.Contains(Meldungen, Function(m) m.Contains("Die Lastschrift wurde zum Ausführen vorgemerkt."))
                      Assert.True(Beendet(f))
                  End Sub)
    End Sub

    ' Mono legt Form1 neu an, sobald ShowInTaskbar wechselt (OffenPruefen, pos_finden), und meldet dabei
    ' erneut Load. Hinter der Lizenzprüfung ruft Form1_Load lade_frm1 auf; hier tut es der Test während
    ' des Ladens, beim Setzen des Hakens der Bonusleiste. Das Laden beginnt dabei nicht von vorn.
    <Fact>
    Public Sub Form1_Load_läuft_je_Fenster_einmal()
        ' A type 5 order due in two days is added, so OffenPruefen finds something due and keeps
        ' the form, unlike the next test, which has no orders. Zeige_Bonusleiste makes Show check
        ' BarCheckItem1, whose handler runs OffenPruefen in the middle of loading. The licence
        ' message must appear once only.
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Auftrag(5, Date.Today.AddDays(2))
                      ' Sonst lädt Upgrade die gespeicherten Einstellungen und der Haken bleibt aus.
                      ElviLia.My.MySettings.Default.lUpgraded = True
                      ElviLia.My.MySettings.Default.Zeige_Bonusleiste = True
                      Dim offen = False
                      AddHandler f.BarCheckItem1.CheckedChanged, Sub()
                                                                     f.lade_frm1("OffenPruefen")
                                                                     ' Records whether the form still exists right after
                                                                     ' OffenPruefen has run inside the load.
                                                                     offen = Not f.IsDisposed
                                                                 End Sub
                      f.Show()
                      Assert.True(offen)
                      Assert.Single(Meldungen, Function(m) m.Contains("Da keine Lizenz"))
                  End Sub)
    End Sub

    <Fact>
    Public Sub OffenPruefen_ohne_Fälliges_beendet_das_Programm()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      f.lade_frm1("OffenPruefen")
                      Assert.True(Beendet(f))
                  End Sub)
    End Sub

    ''' <summary>
    ''' Writes daten.syrinexB in the home folder with the records joined and ended by "%". Each "|"
    ''' becomes "$", so the tests can write fields with "|". For example, "a|b" and "c" give
    ''' "a$b%c%".
    ''' </summary>
    Private Shared Function SyrinexDatei(ParamArray sätze() As String) As String
        Dim pfad = Path.Combine(HomeOrdner, "daten.syrinexB")
        File.WriteAllText(pfad, String.Join("%", sätze.Select(Function(s) s.Replace("|", "$"))) & "%")
        Return pfad
    End Function

    ''' <summary>
    ''' Antwort Yes answers the question about reading the new data. The first record, with type 4
    ''' and über, must become the only open order, its 12,50 read as 12.5. The second, with type 5
    ''' and abbu_f, must go to Bank_erledigt. The two-field record adds nothing, since each table
    ''' holds exactly one row.
    ''' </summary>
    <Fact>
    Public Sub SyrinexB_Datei_trägt_ihre_Sätze_ein()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Antwort = DialogResult.Yes
                      f.lade_frm1(SyrinexDatei("Erika Musterfrau|DE02120300000000202051|BYLADEM1001|12,50|Rechnung 1||Max Mustermann|0532013000|01.03.2024|4|über",
                                               "Hans Schuldner|DE12500105170648489890|BYLADEM1001|30|Beitrag||Max Mustermann|0532013000|01.03.2024|5|abbu_f",
                                               "zu kurz|x"))
                      Assert.Contains(Meldungen, Function(m) m.Contains("Wollen sie die neuen Daten einlesen?"))
                      Dim offen = Sql("Select * from Bank").Rows.Cast(Of DataRow).Single()
                      Assert.Equal("Erika Musterfrau", offen("empName"))
                      Assert.Equal(12.5D, CDec(offen("betrag")))
                      Assert.Equal(4, CInt(offen("debit_remitt")))
                      Assert.Equal("Hans Schuldner", Sql("Select * from Bank_erledigt").Rows.Cast(Of DataRow).Single()("empName"))
                      Assert.Equal(1, CType(f.gc_über_offen.DataSource, DataTable).Rows.Count)
                  End Sub)
    End Sub

    ' Eine .syrinexB-Datei wird an ihrer Endung erkannt, auch in einem Ordner mit Punkt im Namen:
    ' beim Start und bei der Übergabe an das laufende Programm.
    <Fact>
    Public Sub SyrinexB_Datei_in_Ordner_mit_Punkt_wird_gelesen()
        ' The same file is read twice: once through lade_frm1 at start and once handed over
        ' through ladeneueinstanz. Each read must insert its record, hence two rows in Bank.
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Antwort = DialogResult.Yes
                      Dim pfad = Path.Combine(HomeOrdner, ".lokal", "neu.syrinexB")
                      Directory.CreateDirectory(Path.GetDirectoryName(pfad))
                      File.Move(SyrinexDatei("Erika Musterfrau|DE02120300000000202051|BYLADEM1001|12,50|Rechnung 1||Max Mustermann|0532013000|01.03.2024|4|über"), pfad)
                      f.lade_frm1(pfad)
                      f.ladeneueinstanz(pfad)
                      Assert.Equal(2, Sql("Select * from Bank").Rows.Count)
                  End Sub)
    End Sub

    ' Ein zweiter Start übergibt sein erstes Argument an das laufende Programm.
    <Fact>
    Public Sub Zweiter_Start_übergibt_an_das_laufende_Programm()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      Einstellungen("Übersicht=true")
                      f.lade_frm1(String.Empty)
                      f.ladeneueinstanz("-über")
                      ' ü is taken once, so the check after -abbu reads the same form object that
                      ' -über showed.
                      Dim ü = ElviLia.My.MyProject.Forms.überweisung
                      Assert.True(ü.Visible)
                      Assert.Equal("über", Feld(ü, "art"))
                      f.ladeneueinstanz("-abbu")
                      Assert.Equal("abbu", Feld(ü, "art"))

                      f.RibbonControl1.SelectedPage = f.RibbonPage_lastschrift
                      f.ladeneueinstanz("-kontoa")
                      ' With the debit ribbon page selected, -kontoa must switch XtraTabControlme
                      ' to tab index 10.
                      Assert.Equal(10, f.XtraTabControlme.SelectedTabPageIndex)

                      Auftrag(4, Date.Today.AddDays(2), "Erika Musterfrau", "DE02120300000000202051", 12.5D)
                      ' Handed to the running program, -neu refills the open transfers, so the
                      ' order added just above appears in the grid.
                      f.ladeneueinstanz("-neu")
                      Assert.Equal(1, CType(f.gc_über_offen.DataSource, DataTable).Rows.Count)

                      Antwort = DialogResult.Yes
                      ' A handed-over .syrinexB path adds its transfer once the question is
                      ' answered Yes, giving two open rows.
                      f.ladeneueinstanz(SyrinexDatei("Hans Schuldner|DE12500105170648489890|BYLADEM1001|30|Miete||Max Mustermann|0532013000|01.03.2024|4|über"))
                      Assert.Equal(2, CType(f.gc_über_offen.DataSource, DataTable).Rows.Count)

                      ' Ein Argument ohne Punkt (etwa "banken") bleibt ohne Wirkung, statt im laufenden Programm zu werfen.
                      f.ladeneueinstanz("banken")
                  End Sub)
    End Sub
End Class
