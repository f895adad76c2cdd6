Imports Subsembly.FinTS

' Die lokale Datenbank über den Code des Programms: Schema, Listen der Aufträge, Umfüllen nach
' Bank_erledigt und das Laden gespeicherter Kontoauszüge.
Public Class DatenbankTests
    ''' <summary>
    ''' Builds a text fingerprint of five tables so that two snapshots compare as plain strings.
    ''' Each table yields one line made of its name, a colon, and its columns as Name/Type joined by
    ''' commas; the lines are joined by line feeds. Only the column layout is read, so "top 1" is
    ''' enough and empty tables work too.
    ''' </summary>
    Private Shared Function Schema() As String
        Return String.Join(vbLf, {"Bank", "Bank_erledigt", "Kontoauszug", "e_Kontoauszug", "Rechteverwaltung"}.Select(
            Function(t) t & ":" & String.Join(",", Sql("Select top 1 * from " & t).Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName & "/" & c.DataType.Name))))
    End Function

    ''' <summary>
    ''' Inserts one order into the given table (Bank or Bank_erledigt) for the account Konto, with
    ''' the amount as German text "1.234,50" and Terminausführung always True. It returns max(ID)
    ''' afterwards and treats that as the new row's ID. debit goes to debit_remitt, art to Art, and
    ''' ausführung to execute_date.
    ''' </summary>
    Private Shared Function Auftrag(tabelle As String, debit As Integer, art As Integer, ausführung As Date) As Integer
        Sql("INSERT INTO " & tabelle & " (empName,empaccnr,empblz,betrag,ueberwzweck1,ueberwzweck2,name,konummer,datum,debit_remitt,Art,execute_date,Terminausführung,Lastschriftart) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?)",
            "Erika Musterfrau", "DE02120300000000202051", "BYLADEM1001", "1.234,50", "Rechnung", "E2E", "Testbank", Konto, Date.Today, debit, art, ausführung, True, "Einmal- Lastschrift")
        Return CInt(Sql("Select max(ID) from " & tabelle).Rows(0)(0))
    End Function

    ''' <summary>
    ''' Adds a statement entry with dates and amounts as German-formatted text. The purpose "Amount"
    ''' marks a special row: its EntryText and Geprüft are "Amount" and AcctNo is the account
    ''' itself. Every other purpose gets "GUTSCHRIFT", AcctNo "12345" and an empty Geprüft.
    ''' </summary>
    Private Shared Sub Buchung(konto As String, datum As String, betrag As String, zweck As String)
        Sql("INSERT INTO Kontoauszug (EntryDate,ValueDate,EntryText,Betrag,PaymtPurpose,AccountIdentification,AcctNo,BankCode,Name1,Name2,Geprüft) VALUES (?,?,?,?,?,?,?,?,?,?,?)",
            datum, datum, If(zweck = "Amount", "Amount", "GUTSCHRIFT"), betrag, zweck, konto, If(zweck = "Amount", konto, "12345"), "10020030", "Name " & zweck, "", If(zweck = "Amount", "Amount", ""))
    End Sub

    ''' <summary>
    ''' Checks the full column layout at schema version 2.5, then runs db_felder_testen three times
    ''' and expects the layout unchanged each time.
    ''' </summary>
    <Fact>
    Public Sub Schema_erreicht_2_5_und_ein_zweiter_Lauf_ändert_nichts()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' The Update file holds the version marker, which must already read "2.5"
                      ' once the form exists.
                      Dim update = Path.Combine(BankingTools, "db", "Update")
                      Assert.Equal("2.5", File.ReadAllText(update).Trim)
                      Dim vorher = Schema()
                      Assert.Contains("Bank:ID/Int32,empName/String,empaccnr/String,empblz/String,betrag/Decimal,ueberwzweck1/String,ueberwzweck2/String,name/String,konummer/String,datum/DateTime,debit_remitt/Int32,Art/Int32,execute_date/DateTime,Terminausführung/Boolean,GläubigerID/String,Mandat/String,Mandat_Datum/DateTime,Lastschriftart/String", vorher)
                      Assert.Contains("Bank_erledigt:ID/Int32,empName/String", vorher)
                      ' The Bank_erledigt line ends with the same last two columns as Bank,
                      ' directly before the Kontoauszug line.
                      Assert.Contains("Mandat_Datum/DateTime,Lastschriftart/String" & vbLf & "Kontoauszug:", vorher)
                      Assert.Contains("Geprüft/String,Kategorie/String", vorher)
                      Assert.Contains("e_Kontoauszug:ID/Int32,Jahr/Int32,Nummer/Int32,Abholdatum/DateTime,Pfad/String,Format/String,Kontonummer/String,Zeitspanne/String", vorher)
                      Assert.EndsWith("Recht_E_Kontoauszüge/Boolean,Recht_ueberweisung_ausfuehren/Boolean,Recht_lastschrift_ausfuehren/Boolean", vorher)
                      ' Twelve columns, matching the twelve values the statement test adds as a
                      ' rights row.
                      Assert.Equal(12, Sql("Select * from Rechteverwaltung").Columns.Count)

                      ' First rerun, with the marker present.
                      Aufruf(f, "db_felder_testen")
                      Assert.Equal(vorher, Schema())
                      ' Ohne die Marke laufen CREATE TABLE und ALTER TABLE erneut gegen vorhandene
                      ' Tabellen und Spalten: die Fehler bleiben im Modul access.
                      File.Delete(update)
                      Aufruf(f, "db_felder_testen")
                      Assert.Equal(vorher, Schema())
                      ' A run without the marker must write it again with "2.5".
                      Assert.Equal("2.5", File.ReadAllText(update).Trim)
                      ' Unter einer Kultur mit Dezimalpunkt ebenso.
                      Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
                      File.Delete(update)
                      Aufruf(f, "db_felder_testen")
                      Assert.Equal("2.5", File.ReadAllText(update).Trim)
                  End Sub)
    End Sub

    <Fact>
    Public Sub Laden_zeigt_offene_und_erledigte_Aufträge()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' Two open orders (debit 4 with Art 0 due in two days, debit 5 with Art 1
                      ' due in five days) and one completed debit-4 order due today.
                      Auftrag("Bank", 4, 0, Date.Today.AddDays(2))
                      Auftrag("Bank", 5, 1, Date.Today.AddDays(5))
                      Auftrag("Bank_erledigt", 4, 0, Date.Today)
                      f.laden()

                      ' Only one of the two open orders reaches this grid: the one due in two
                      ' days. Its amount text "1.234,50" appears as the decimal 1234.5 in
                      ' Betrag_in_€.
                      Dim offen = CType(f.gc_über_offen.DataSource, DataTable)
                      Assert.Equal(1, offen.Rows.Count)
                      Assert.Equal(1234.5D, offen.Rows(0)("Betrag_in_€"))
                      Assert.Equal(Date.Today.AddDays(2), offen.Rows(0)("Ausführungsdatum"))
                      Assert.Equal(True, offen.Rows(0)("Terminausführung"))
                      ' The completed order shows up in GridControl2.
                      Assert.Equal(1, CType(f.GridControl2.DataSource, DataTable).Rows.Count)
                      ' The first row of GridControl3 reports the procedure "B2B" and carries
                      ' Lastschriftart unchanged; GridControl4 stays empty.
                      Dim lastschriften = CType(f.GridControl3.DataSource, DataTable)
                      Assert.Equal("B2B", lastschriften.Rows(0)("Verfahren"))
                      Assert.Equal("Einmal- Lastschrift", lastschriften.Rows(0)("Lastschriftart"))
                      Assert.Equal(0, CType(f.GridControl4.DataSource, DataTable).Rows.Count)
                  End Sub)
    End Sub

    <Fact>
    Public Sub Erledigt_umfüllen_verschiebt_den_Auftrag_mit_seinem_Ausführungsdatum()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' An order due in ten days is moved by its ID.
                      Dim id = Auftrag("Bank", 4, 0, Date.Today.AddDays(10))
                      Aufruf(f, "erledigt_umfüllen", id)

                      ' The order leaves Bank entirely, and Bank_erledigt keeps its own
                      ' execute_date ten days ahead rather than today. The completed grid is
                      ' refreshed to show that one row.
                      Assert.Equal(0, Sql("Select * from Bank").Rows.Count)
                      Dim erledigt = Sql("Select * from Bank_erledigt")
                      Assert.Equal(1, erledigt.Rows.Count)
                      Assert.Equal(Date.Today.AddDays(10), erledigt.Rows(0)("execute_date"))
                      Assert.Equal("Erika Musterfrau", erledigt.Rows(0)("empName"))
                      Assert.Equal(1234.5D, erledigt.Rows(0)("betrag"))
                      Assert.Equal("Einmal- Lastschrift", erledigt.Rows(0)("Lastschriftart"))
                      Assert.Equal(1, CType(f.GridControl2.DataSource, DataTable).Rows.Count)
                  End Sub)
    End Sub

    <Fact>
    Public Sub Kontoauszüge_laden_zeigt_die_Buchungen_des_Kontos_im_Zeitraum_nach_Datum()
        Ausführen(Sub()
                      Dim f = NeuesForm1()
                      ' The range 1 Dec 2023 to 31 Jan 2024 keeps Gehalt (20.12.2023), Zinsen
                      ' (05.01.2024) and Miete (20.01.2024). Februar falls after the range and
                      ' Fremd belongs to another account. The Amount row is expected to stay out
                      ' although 31.01.2024 is inside the range.
                      Buchung(Konto, "20.01.2024", "-12,50", "Miete")
                      Buchung(Konto, "20.12.2023", "1000,00", "Gehalt")
                      Buchung(Konto, "05.01.2024", "5,25", "Zinsen")
                      Buchung(Konto, "10.02.2024", "-1,00", "Februar")
                      Buchung("1111111111", "15.01.2024", "-7,00", "Fremd")
                      Buchung(Konto, "31.01.2024", "+1004,25", "Amount")
                      ' Gives the user "default" every right, with one value per column of
                      ' Rechteverwaltung.
                      f.dt_rechte_angemeldet = Sql("Select * from Rechteverwaltung")
                      f.dt_rechte_angemeldet.Rows.Add(0, "default", "leer", True, True, True, True, True, True, True, True, True)
                      f.bei_ekonoauszüge_bankwählen.EditValue = f.fcf.Cast(Of FinContact).First
                      f.bei_ekonoauszüge_Kontowählen.EditValue = Konto
                      f.bei_kontoauszüge_datum_start.EditValue = New Date(2023, 12, 1)
                      f.bei_kontoauszüge_datum_ende.EditValue = New Date(2024, 1, 31)
                      f.bci_kontoauszüge_zeitraum.Checked = True
                      ' Tab 0 renders plain statement text, where the purposes must appear in
                      ' ascending date order: Gehalt before Zinsen before Miete.
                      f.XtraTabControl1.SelectedTabPageIndex = 0
                      Aufruf(f, "Kontoauszüge_laden")

                      Dim text As String = CType(Feld(f, "statementTextBox"), TextBox).Text
                      Dim zwecke = {"Gehalt", "Zinsen", "Miete"}.Select(Function(z) text.IndexOf(z)).ToArray
                      Assert.True(zwecke.All(Function(i) i > 0) AndAlso zwecke(0) < zwecke(1) AndAlso zwecke(1) < zwecke(2), text)
                      Assert.DoesNotContain("Februar", text)
                      Assert.DoesNotContain("Fremd", text)
                      Assert.DoesNotContain("Amount", text)
                      ' The Miete line starts with entry date and value date, followed by the
                      ' entry text.
                      Assert.Contains("20.01.2024 20.01.2024   GUTSCHRIFT", text)

                      ' Tab 1 fills GridControl9 instead. The amounts come in the same date order
                      ' as doubles (1000, 5.25, -12.5), while "Betrag '-'" keeps the German text
                      ' "-12,50" for the negative entry.
                      f.XtraTabControl1.SelectedTabPageIndex = 1
                      Aufruf(f, "Kontoauszüge_laden")
                      Dim ansicht = CType(CType(Feld(f, "GridControl9"), DevExpress.XtraGrid.GridControl).DataSource, DataTable)
                      Assert.Equal({1000.0, 5.25, -12.5}, ansicht.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("Betrag"))).ToArray)
                      Assert.Equal("-12,50", ansicht.Rows(2)("Betrag '-'"))
                  End Sub)
    End Sub
End Class
