''' <summary>
''' Both tests drive the startup of Form1 inside Ausführen, which runs each one on its own STA
''' thread with a fresh home folder and database and records message boxes in Meldungen. Each test
''' expects the start to report a blocking condition and dispose the form.
''' </summary>
Public Class StartTests
    ' Der Start legt Datenbank und Einstellungsordner an, findet keine Lizenz, meldet das und schließt.
    <Fact>
    Public Sub Start_ohne_Lizenz_meldet_und_beendet()
        Ausführen(Sub()
                      Bankkontakt("Testbank", Blz, Konto, Iban)
                      Dim f As Form1 = ElviLia.My.MyProject.Forms.Form1
                      ' Form1_Load is invoked through reflection, with the form as sender, so the
                      ' startup logic runs without the form being shown.
                      Aufruf(f, "Form1_Load", f, EventArgs.Empty)
                      ' Pumps queued window messages so that the form's closing has taken effect
                      ' before IsDisposed is checked.
                      Application.DoEvents()
                      Assert.Contains(Meldungen, Function(m) m.Contains("Da keine Lizenz gebucht werden konnte"))
                      Assert.True(f.IsDisposed)
                      Assert.Equal("2.5", File.ReadAllText(Path.Combine(BankingTools, "db", "Update")).Trim)
                      Assert.True(Directory.Exists(Path.Combine(BankingTools, "Settings")))
                      ' The registration number stays as Vorbereiten set it, so the load never
                      ' reached the step that assigns it.
                      Assert.Equal("", Subsembly.FinTS.FinDialog.ProductRegisterNo)
                  End Sub)
    End Sub

    ' Ist kein Bankkontakt synchronisiert, bietet der Start die Bankverwaltung an und schließt.
    <Fact>
    Public Sub Start_ohne_synchronisierten_Kontakt_bietet_die_Bankverwaltung_an()
        Ausführen(Sub()
                      Bankkontakt("Testbank", Blz, Konto, Iban)
                      Dim datei = Path.Combine(FinTsOrdner, "Testbank.xml")
                      ' The contact file stays present but is marked unsynchronised.
                      File.WriteAllText(datei, File.ReadAllText(datei).Replace("Synchronised=""true""", "Synchronised=""false"""))
                      ' mitKontakt is False so that NeuesForm1 does not rewrite the contact file
                      ' and undo the change above.
                      Dim f = NeuesForm1(mitKontakt:=False)
                      Assert.Contains(Meldungen, Function(m) m.Contains("Kein gültiger Bankaccount angelegt"))
                      Assert.True(f.IsDisposed)
                  End Sub)
    End Sub
End Class
