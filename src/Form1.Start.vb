' Prepares the main window on start-up: it extracts bundled files and the Access database next to
' the program, brings the database schema up to date, checks the licence and the program's age,
' and then applies the signed-in user's rights to the ribbon. Form1_Load runs the steps in a fixed
' order, and the later steps read what the earlier ones produce. db_felder_testen adds the tables
' and columns, including the rights columns, that the login part of Form1_Load reads afterwards.
' pos_finden and select_konto restore the saved window size and the saved bank and account.
' Command-line words such as "neuladen" and "-neu" shorten start-up to just the window and account
' restore.
Imports System.IO
Imports System.Threading
Imports System.Xml.Serialization
Imports System.Data.OleDb
Imports DevExpress.XtraCharts
Imports Subsembly.FinTS
Imports WibuCmNET
Imports Subsembly.FinTS.Pluggable.Extensions
Imports DevExpress.XtraBars

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    ''' <summary>
    ''' Each stage can end start-up early: a failed licence check, a failed account sync, or the
    ''' flags michbeenden and beenden_nachüb. When closing is requested after the licence check, it
    ''' goes through timer_close rather than returning normally.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Mono legt das Fenster neu an, wenn ShowInTaskbar wechselt, und meldet dabei erneut Load;
        ' geladen wird je Fenster nur einmal.
        Static geladen As Boolean
        If geladen Then Exit Sub
        geladen = True
        Me.XtraTabControlme.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False
        ' The splash screen opened here is closed only at the end of the full start-up path, after
        ' select_tabcontrol.
        DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(GetType(SplashScreen1))

        FinLicense.SetLicenseToken("YOUR_FINTS_LICENSE_TOKEN")

        ' lUpgraded is set after the first Upgrade call, so later starts don't copy settings from
        ' an earlier install again as long as that flag is kept.
        If My.Settings.lUpgraded = False Then
            My.Settings.Upgrade()
            My.Settings.lUpgraded = True
        End If
        ' A width of zero collapses the first column of the layout panel.
        Me.TableLayoutPanel1.ColumnStyles(0).Width = 0

        ' FinBanks.dat is deleted and written again from the embedded resource on every start. Any
        ' IO error is swallowed, so an old file can stay if the delete or the write fails.
        Dim finbanks_pfad As String = Path.Combine(Application.StartupPath, "FinBanks.dat")
        Try
            If File.Exists(finbanks_pfad) Then
                File.Delete(finbanks_pfad)
            End If
            Dim schreiber As New BinaryWriter(New FileStream(finbanks_pfad, FileMode.Create))
            schreiber.Write(My.Resources.FinBanks)
            schreiber.Close()
        Catch ex As Exception

        End Try

        ' The folders are created one level at a time, BankingTools first and then
        ' BankingTools\db, so that the database file below has a place to go.
        If IO.Directory.Exists(IO.Path.Combine(Application.StartupPath, "BankingTools")) = False Then
            IO.Directory.CreateDirectory(IO.Path.Combine(Application.StartupPath, "BankingTools"))
        End If
        If IO.Directory.Exists(IO.Path.Combine(Application.StartupPath, "BankingTools\db")) = False Then
            IO.Directory.CreateDirectory(IO.Path.Combine(Application.StartupPath, "BankingTools\db"))
        End If
        ' The icons and Banking.mdb are written only when the database does not exist yet. An
        ' existing database, with its data, is never overwritten. A failure is shown in a message
        ' box, and start-up goes on.
        If File.Exists(IO.Path.Combine(Application.StartupPath, "BankingTools\db\Banking.mdb")) = False Then
            Try

                If File.Exists(IO.Path.Combine(Application.StartupPath, "BankingTools\d_add.ico")) = False Then
                    Dim icon_datei As New StreamWriter(IO.Path.Combine(Application.StartupPath, "BankingTools\d_add.ico"))
                    My.Resources.d_add.Save(icon_datei.BaseStream)
                    icon_datei.Close()
                End If
                If File.Exists(IO.Path.Combine(Application.StartupPath, "BankingTools\d_down.ico")) = False Then
                    Dim icon_datei As New StreamWriter(IO.Path.Combine(Application.StartupPath, "BankingTools\d_down.ico"))
                    My.Resources.d_down.Save(icon_datei.BaseStream)
                    icon_datei.Close()
                End If

                ' The third argument False makes WriteAllBytes create the file instead of
                ' appending to it.
                My.Computer.FileSystem.WriteAllBytes(IO.Path.Combine(Application.StartupPath, "BankingTools\db\Banking.mdb"), My.Resources.Banking, False)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "BankingDB")
            End Try

        End If
        ' afsschema.txt maps local names to field names as "local=remote" lines and is written
        ' only if it is missing. "Kunde" appears twice, once for Name1 and once for Name2.
        Dim sStrukturdatei As String = IO.Path.Combine(Application.StartupPath, "BankingTools\db\afsschema.txt")
        If File.Exists(sStrukturdatei) = False Then
            Dim FS As New FileStream(sStrukturdatei, FileMode.Create)
            Dim sw As New StreamWriter(FS)
            sw.Write("Buchungsdatum=EntryDate" & vbNewLine &
                     "Kunde=Name1" & vbNewLine &
                     "Kunde=Name2" & vbNewLine &
                     "Verwendungszweck=PaymtPurpose" & vbNewLine &
                     "Kontonummer=AcctNo" & vbNewLine &
                     "Blz=bankCode" & vbNewLine &
                     "Betrag=Betrag")
            sw.Close()
            FS.Close()
        End If
        ' settings_ordner is extended by "Settings" in place. The static guard above keeps this
        ' from running twice on the same window and producing Settings\Settings.
        settings_ordner = IO.Path.Combine(settings_ordner, "Settings")
        If System.IO.Directory.Exists(settings_ordner) = False Then System.IO.Directory.CreateDirectory(settings_ordner)

        ' This has to run before the rights checks further down, because it creates
        ' Rechteverwaltung and adds the Recht_* columns that are read by name later.
        db_felder_testen()
        ' Command returns the raw command line. Split on an empty string gives one empty element,
        ' so index 0 is safe when no arguments are passed.
        If Command.ToString.Split(" ")(0) = "neuladen" Then
            Me.Visible = False

        End If
        If My.Settings.Zeige_Bonusleiste = True Then
            Me.BarCheckItem1.Checked = True
            Me.NavBarControl1.Visible = True
        Else
            Me.BarCheckItem1.Checked = False
            Me.NavBarControl1.Visible = False
        End If

        ' When the licence check fails, the form is closed and all remaining start-up work in the
        ' Else branch is skipped.
        If Freischaltung.CheckLizenz(Me) = False Then
            MessageBox.Show("Da keine Lizenz gebucht werden konnte wird das SYRINEX-Banking nun beendet.", "Leine Lizenz", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Me.Close()
        Else
            Dim dont_start As Boolean = False

            Dim dat As DateTime = DateTime.Now
            ' Version is used as a year. With Version = N, the warning appears after 1 March of
            ' N+1, and dont_start is set after 1 March of N+2. The Try around the second check
            ' catches an out-of-range year.
            If dat > New DateTime(Version + 1, 3, 1) Then
                MessageBox.Show("Sie verwenden eine veraltete Version des SYRINEX-Bankings. Bitte aktualisieren Sie zeitnah.", "Programm veraltet", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Try
                    If dat > New DateTime(Version + 2, 3, 1) Then
                        dont_start = True
                    End If
                Catch

                End Try
            End If
            ' dont_start only decides whether the FinDialog product number and version are set.
            ' The rest of start-up runs either way.
            If dont_start = False Then
                FinDialog.ProductRegisterNo = "YOUR_PRODUCT_REGISTER_NO"
                FinDialog.ProductVersion = Version.ToString
            End If

            ACCESSPrüfen()
            ' If the account sync reports False, Load ends here, before the login and layout
            ' steps.
            If Bankkonto_synchro() = False Then
                Exit Sub
            End If

            lade_frm1(Command)
            If michbeenden = True Then
                Application.DoEvents()
                Me.timer_close.Start()
                Exit Sub
            End If
            ' With normal arguments and beenden_nachüb False, pos_finden and select_konto run here
            ' and again in the Else branch below.
            If beenden_nachüb = False Then
                pos_finden()
                select_konto()
            End If

            ' For "-neu" or "neuladen" nothing further runs: there is no login, no rights, no
            ' layout and no tab selection.
            If Command.ToString.Split(" ")(0) = "-neu" Or Command.ToString.Split(" ")(0) = "neuladen" Then
            Else
                If beenden_nachüb = True Then

                    Application.DoEvents()
                    Me.timer_close.Start()
                    Exit Sub

                End If
                pos_finden()
                select_konto()
                ausblenden("ID")
                ausblenden("debit_remitt")
                ' lade_fertig is set before the login dialog, so it does not mean that a user has
                ' signed in.
                lade_fertig = True
                bgw.WorkerReportsProgress = True

                Try
                    Me.dtp_diagramm_von.Value = New Date(DateTime.Now.Year, 1, 1)
                Catch

                End Try

                Application.DoEvents()
                ' Every path through this block leaves dt_rechte_angemeldet holding a table whose
                ' Rows(0) is read below as the active user's rights.
                If anmelden = True Then
                    Dim abfrage As Boolean = Rechteverwaltung_auslesen()
                    If abfrage = True Then
                        Dim dt_rech As DataTable = ACCESSAusführen("Select * from Rechteverwaltung")
                        If dt_rech.Rows.Count = 0 Then
                            Rechteverwaltung_aktivieren(False)
                            ' The twelve values follow the column order of Rechteverwaltung: ID,
                            ' login name, password, then the nine rights created by
                            ' db_felder_testen, all True. An empty rights table therefore means
                            ' full access.
                            dt_rech.Rows.Add(0, "default", "leer", True, True, True, True, True, True, True, True, True)
                            Me.dt_rechte_angemeldet = dt_rech

                            Me.XtraTabControlme.Visible = True

                        Else
                            ' Anmeldung is used as a default form instance, and its erfolg and
                            ' Mitarbeiter values are read after the modal dialog closes.
                            Anmeldung.ShowDialog()

                            If Anmeldung.erfolg = True Then
                                angemeldeter_mitarbeiter = Anmeldung.Mitarbeiter
                                ' The parameterised query selects the rights row of the signed-in
                                ' employee ID. Rows(0) assumes that ID still exists.
                                dt_rechte_angemeldet = ACCESSAusführen("Select * from Rechteverwaltung where ID=?", New OleDbParameter("@ID", angemeldeter_mitarbeiter))
                                Me.Text = Me.Text & " (" & dt_rechte_angemeldet.Rows(0)("Anmeldename") & ")"
                                If dt_rechte_angemeldet.Rows(0)("Recht_Banking_starten") = False Then
                                    MsgBox("Sie dürfen das SYRINEX-Banking nicht benutzen.", MsgBoxStyle.Critical)
                                    Me.timer_close.Start()
                                    Exit Sub
                                Else
                                    Me.XtraTabControlme.Visible = True
                                End If


                                ' A right stored as False hides the matching ribbon page or
                                ' disables the matching button. Transfers and direct debits each
                                ' have separate rights for editing and for executing or deleting.
                                If dt_rechte_angemeldet.Rows(0)("Recht_Kontostand") = False Then
                                    Me.RibbonPage_übersicht.Visible = False
                                End If
                                If dt_rechte_angemeldet.Rows(0)("Recht_BEinstellungen") = False Then
                                    Me.BBI_Einstellungen.Enabled = False
                                End If
                                If dt_rechte_angemeldet.Rows(0)("Recht_Überweißungen") = False Then
                                    Me.bbi_überwei_Überw_bearbeiten.Enabled = False
                                End If

                                If dt_rechte_angemeldet.Rows(0)("Recht_Lastschriften") = False Then
                                    Me.bbi_lastschrift_bearbeiten.Enabled = False
                                End If

                                If dt_rechte_angemeldet.Rows(0)("Recht_Kontoauszüge") = False Then
                                    Me.RibbonPage_Kontoauszüge.Visible = False
                                End If
                                If dt_rechte_angemeldet.Rows(0)("Recht_E_Kontoauszüge") = False Then
                                    Me.RibbonPage_EKontoauszüge.Visible = False
                                End If
                                If dt_rechte_angemeldet.Rows(0)("Recht_ueberweisung_ausfuehren") = False Then
                                    Me.bbi_überwei_ausführen.Enabled = False
                                    Me.bbi_überwei_löschen.Enabled = False
                                End If
                                If dt_rechte_angemeldet.Rows(0)("Recht_lastschrift_ausfuehren") = False Then
                                    Me.bbi_lastschrift_ausführen.Enabled = False
                                    Me.bbi_lastschrift_löschen.Enabled = False
                                End If
                            Else
                                MsgBox("Sie haben sich nicht angemeldet.", MsgBoxStyle.Critical)
                                Me.timer_close.Start()
                                Exit Sub
                            End If
                        End If
                    Else
                        Dim dt_re As DataTable = ACCESSAusführen("Select * from Rechteverwaltung")
                        dt_re.Rows.Add(0, "default", "leer", True, True, True, True, True, True, True, True, True)
                        Me.dt_rechte_angemeldet = dt_re

                        Me.XtraTabControlme.Visible = True
                    End If


                Else
                    Dim dt_re As DataTable = ACCESSAusführen("Select * from Rechteverwaltung")
                    dt_re.Rows.Add(0, "default", "leer", True, True, True, True, True, True, True, True, True)
                    Me.dt_rechte_angemeldet = dt_re

                    Me.XtraTabControlme.Visible = True
                End If

                ' After lade_layout, only rights that are True are applied again, to four pages
                ' and settings. A page hidden earlier for a False right stays hidden.
                lade_layout()
                If dt_rechte_angemeldet.Rows(0)("Recht_Kontostand") = True Then
                    Me.RibbonPage_übersicht.Visible = True
                End If
                If dt_rechte_angemeldet.Rows(0)("Recht_Kontoauszüge") = True Then
                    Me.RibbonPage_Kontoauszüge.Visible = True
                End If
                If dt_rechte_angemeldet.Rows(0)("Recht_E_Kontoauszüge") = True Then
                    Me.RibbonPage_EKontoauszüge.Visible = True
                End If
                If dt_rechte_angemeldet.Rows(0)("Recht_BEinstellungen") = True Then
                    Me.BBI_Einstellungen.Enabled = True
                End If
                ' Whatever version.txt contains, the condition holds, so every file directly
                ' inside the "de" folder is deleted, version.txt included. Subfolders are kept,
                ' and errors are ignored.
                Try
                    Dim path_prog As String = IO.Path.Combine(Application.StartupPath, "de")
                    If System.IO.Directory.Exists(path_prog) = False Then
                        System.IO.Directory.CreateDirectory(path_prog)
                    End If
                    Dim path_version As String = IO.Path.Combine(path_prog, "version.txt")
                    Dim version_text As String = String.Empty
                    If System.IO.File.Exists(path_version) Then
                        version_text = System.IO.File.ReadAllText(path_version)
                    End If
                    If version_text = String.Empty Or version_text <> String.Empty Then
                        Dim filePaths As String() = Directory.GetFiles(path_prog)
                        For Each filePath As String In filePaths
                            System.IO.File.Delete(filePath)
                        Next
                    End If
                Catch ex As Exception

                End Try
                select_tabcontrol()
                DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm(False)


            End If
        End If


    End Sub
    Private Sub select_konto()
        Try
            ' In VB a Nothing string compares equal to String.Empty, so settings that were never
            ' saved count as empty and nothing is selected.
            If My.Settings.Ausgewählte_bank <> String.Empty And My.Settings.Ausgewähltes_Konto <> String.Empty Then

                ' Each combo item is cast to FinContact and matched by ContactName. If several
                ' contacts share the name, the last match wins. A failed cast ends the search
                ' silently.
                For u = 0 To (CType(bei_ekonoauszüge_bankwählen.Edit, DevExpress.XtraEditors.Repository.RepositoryItemComboBox)).Items.Count - 1
                    Dim kontakt As FinContact = (CType(bei_ekonoauszüge_bankwählen.Edit, DevExpress.XtraEditors.Repository.RepositoryItemComboBox)).Items(u)
                    If kontakt.ContactName = My.Settings.Ausgewählte_bank Then
                        bei_ekonoauszüge_bankwählen.EditValue = kontakt
                        bei_ekonoauszüge_Kontowählen.EditValue = My.Settings.Ausgewähltes_Konto

                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub pos_finden()
        Try
            ' Any saved state other than "Maximized", including an empty one, restores Normal. The
            ' saved size is applied only when both sides are positive, so a stored 0x0 keeps the
            ' designer size.
            Select Case My.Settings.Banking_WindowState
                Case "Maximized"
                    Me.WindowState = FormWindowState.Maximized
                Case Else
                    Me.WindowState = FormWindowState.Normal
                    If My.Settings.Banking_Size.Height > 0 And My.Settings.Banking_Size.Width > 0 Then
                        Me.Size = My.Settings.Banking_Size
                    End If
            End Select
            ' DoEvents lets the size change be processed before ShowInTaskbar is turned on. That
            ' property change is what triggers the window re-creation that Form1_Load guards
            ' against.
            Application.DoEvents()
            Me.ShowInTaskbar = True
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The file BankingTools\db\Update holds the schema version as text such as "2.3". Its absence
    ''' means the base schema has not been checked yet.
    ''' </summary>
    Private Sub db_felder_testen()
        Dim pfad_update As String = Path.Combine(Application.StartupPath, "BankingTools\db\Update")
        Dim f_db As FileStream
        Dim st_db As StreamReader
        Dim sz_db As String
        ' a_felder and a_art are parallel lists of 16 entries each, matched by index. For example,
        ' index 3 pairs "betrag" with MONEY and index 12 pairs "Terminausführung" with yesno. A
        ' new column must be added at the same position in both lists.
        If File.Exists(pfad_update) = False Then
            Dim a_felder As New List(Of String)
            a_felder.Add("empName")
            a_felder.Add("empaccnr")
            a_felder.Add("empblz")
            a_felder.Add("betrag")
            a_felder.Add("ueberwzweck1")
            a_felder.Add("ueberwzweck2")
            a_felder.Add("name")
            a_felder.Add("konummer")
            a_felder.Add("datum")
            a_felder.Add("debit_remitt")
            a_felder.Add("Art")
            a_felder.Add("execute_date")
            a_felder.Add("Terminausführung")
            a_felder.Add("GläubigerID")
            a_felder.Add("Mandat")
            a_felder.Add("Mandat_Datum")
            Dim a_art As New List(Of String)
            a_art.Add("TEXT(255)")
            a_art.Add("TEXT(255)")
            a_art.Add("TEXT(255)")
            a_art.Add("MONEY")
            a_art.Add("TEXT(255)")
            a_art.Add("TEXT(255)")
            a_art.Add("TEXT(255)")
            a_art.Add("TEXT(255)")
            a_art.Add("Date")
            a_art.Add("Integer")
            a_art.Add("Integer")
            a_art.Add("Date")
            a_art.Add("yesno")
            a_art.Add("TEXT(255)")
            a_art.Add("TEXT(255)")
            a_art.Add("Date")
            ' "top 1" is used only to get the column list, which DataTable fills even when Bank
            ' has no rows. Names are compared exactly, and a missing column is added with ALTER
            ' TABLE.
            Dim dt_bank As DataTable = ACCESSAusführen("Select top 1 * from Bank")
            For u = 0 To a_felder.Count - 1
                Dim vorhanden As Boolean = False
                For uu = 0 To dt_bank.Columns.Count - 1
                    If a_felder(u) = dt_bank.Columns(uu).ColumnName Then
                        vorhanden = True
                        Exit For
                    End If
                Next
                If vorhanden = False Then
                    ACCESSAusführen("ALTER TABLE Bank ADD COLUMN " & a_felder(u) & " " & a_art(u))
                End If
            Next
            ' Bank_erledigt receives the same 16 columns, so rows can carry the same fields in
            ' both tables.
            Dim dt_bank_erl As DataTable = ACCESSAusführen("Select top 1 * from Bank_erledigt")
            For u = 0 To a_felder.Count - 1
                Dim vorhanden As Boolean = False
                For uu = 0 To dt_bank_erl.Columns.Count - 1
                    If a_felder(u) = dt_bank_erl.Columns(uu).ColumnName Then
                        vorhanden = True
                        Exit For
                    End If
                Next
                If vorhanden = False Then
                    ACCESSAusführen("ALTER TABLE bank_erledigt ADD COLUMN " & a_felder(u) & " " & a_art(u))
                End If
            Next
            ' Rechteverwaltung is created here already with Recht_E_Kontoauszüge, which is why the
            ' marker is then written as "2.1" and the 2.0 step is skipped on this path.
            ACCESSAusführen("CREATE TABLE e_Kontoauszug (ID Counter Not NULL Primary Key,Jahr INTEGER,Nummer INTEGER,Abholdatum DATE,Pfad Memo,Format Text(255),Kontonummer Text(255))")
            ACCESSAusführen("CREATE TABLE Rechteverwaltung (ID Counter Not NULL Primary Key,Anmeldename Text(255),Passwort Text(255),Recht_Kontostand yesno,Recht_Kontoauszüge yesno,Recht_BEinstellungen yesno,Recht_Überweißungen yesno,Recht_Lastschriften yesno,Recht_Banking_starten yesno,Recht_E_Kontoauszüge yesno) ")


            Dim f_db_schr As New FileStream(pfad_update, FileMode.Create)
            Dim s_db_schr As New StreamWriter(f_db_schr)
            s_db_schr.Write("2.1")
            s_db_schr.Close()
            f_db_schr.Close()
        End If
        ' From here on, the marker is read again before each step. One start can therefore move
        ' through every step in turn, for example from 2.1 to 2.2, then 2.3, then 2.4 and finally
        ' 2.5.
        f_db = New FileStream(pfad_update, FileMode.Open)
        st_db = New StreamReader(f_db)
        sz_db = st_db.ReadToEnd
        st_db.Close()
        f_db.Close()
        sz_db = sz_db.Replace(".", ",")
        ' The file holds dot notation, which is turned into a comma and parsed with the German
        ' culture, whatever the current culture is.
        Dim db_version As Double = Double.Parse(sz_db, Globalization.CultureInfo.GetCultureInfo("de-DE"))
        ' Only a marker of exactly 2.0, from older installs, adds the E-statement right and moves
        ' to 2.1.
        If db_version = 2.0 Then
            ACCESSAusführen("ALTER TABLE Rechteverwaltung ADD COLUMN Recht_E_Kontoauszüge yesno")
            f_db = New FileStream(pfad_update, FileMode.Create)
            Dim s_db_schr As New StreamWriter(f_db)
            s_db_schr.Write("2.1")
            s_db_schr.Close()
            f_db.Close()
        End If
        ' "2.1" becomes "2,1", which parses in de-DE to the same double as the literal 2.1, so the
        ' exact comparison matches.
        sz_db = System.IO.File.ReadAllText(pfad_update)
        sz_db = sz_db.Replace(".", ",")
        db_version = Double.Parse(sz_db, Globalization.CultureInfo.GetCultureInfo("de-DE"))
        ' e_Kontoauszug gets Zeitspanne, and the marker moves to 2.2.
        If db_version = 2.1 Then
            ACCESSAusführen("ALTER TABLE e_Kontoauszug ADD COLUMN Zeitspanne Text(255)")
            f_db = New FileStream(pfad_update, FileMode.Create)
            Dim s_db_schr As New StreamWriter(f_db)
            s_db_schr.Write("2.2")
            s_db_schr.Close()
            f_db.Close()
        End If
        sz_db = System.IO.File.ReadAllText(pfad_update)
        sz_db = sz_db.Replace(".", ",")
        db_version = Double.Parse(sz_db, Globalization.CultureInfo.GetCultureInfo("de-DE"))
        ' Both Bank and Bank_erledigt get Lastschriftart, so the two tables keep the same columns.
        If db_version = 2.2 Then
            ACCESSAusführen("ALTER TABLE Bank ADD COLUMN Lastschriftart Text(255)")
            ACCESSAusführen("ALTER TABLE Bank_erledigt ADD COLUMN Lastschriftart Text(255)")
            f_db = New FileStream(pfad_update, FileMode.Create)
            Dim s_db_schr As New StreamWriter(f_db)
            s_db_schr.Write("2.3")
            s_db_schr.Close()
            f_db.Close()
        End If
        sz_db = System.IO.File.ReadAllText(pfad_update)
        sz_db = sz_db.Replace(".", ",")
        db_version = Double.Parse(sz_db, Globalization.CultureInfo.GetCultureInfo("de-DE"))
        If db_version = 2.3 Then
            ' DEFAULT '' applies to rows inserted after this change.
            ACCESSAusführen("ALTER TABLE Kontoauszug ADD COLUMN Kategorie Text(255) DEFAULT ''")
            f_db = New FileStream(pfad_update, FileMode.Create)
            Dim s_db_schr As New StreamWriter(f_db)
            s_db_schr.Write("2.4")
            s_db_schr.Close()
            f_db.Close()
        End If
        sz_db = System.IO.File.ReadAllText(pfad_update)
        sz_db = sz_db.Replace(".", ",")
        db_version = Double.Parse(sz_db, Globalization.CultureInfo.GetCultureInfo("de-DE"))
        ' This step also runs for databases created fresh above, because those start at 2.1
        ' without the two execute rights. A marker of 2.5 or any unknown value matches no step, so
        ' a new step has to be appended after this block.
        If db_version = 2.4 Then
            ACCESSAusführen("ALTER TABLE Rechteverwaltung ADD COLUMN Recht_ueberweisung_ausfuehren yesno")
            ACCESSAusführen("ALTER TABLE Rechteverwaltung ADD COLUMN Recht_lastschrift_ausfuehren yesno")
            f_db = New FileStream(pfad_update, FileMode.Create)
            Dim s_db_schr As New StreamWriter(f_db)
            s_db_schr.Write("2.5")
            s_db_schr.Close()
            f_db.Close()
        End If
    End Sub
End Class
