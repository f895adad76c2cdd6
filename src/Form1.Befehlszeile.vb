Imports System.Data.OleDb
Imports System.IO
Imports System.Text.Encoding
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Drawing
Imports System.Xml
Imports System.Data.DataTable
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports DevExpress.Utils.Drawing
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Card
Imports DevExpress.XtraGrid.Views.Tile
Imports Subsembly.FinTS
Imports Subsembly.FinTS.Utils.Extensions
Imports Subsembly.Swift
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraCharts
Imports DevExpress.XtraGrid.Columns.GridColumn
Imports System.Linq

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    ''' <summary>
    ''' Sets the named column to hidden in each of the eight grids. Each grid has its own Try, so a
    ''' grid whose MainView is not a GridView, or that lacks the column, is skipped without stopping
    ''' the others. The first four grids rely on the Catch alone. The last four first test for
    ''' Nothing.
    ''' </summary>
    Private Sub ausblenden(name As String)

        Try
            CType(gc_über_offen.MainView, GridView).Columns.Item(name).Visible = False
        Catch ex As Exception

        End Try
        Try
            CType(GridControl2.MainView, GridView).Columns.Item(name).Visible = False
        Catch ex As Exception

        End Try
        Try
            CType(GridControl3.MainView, GridView).Columns.Item(name).Visible = False
        Catch ex As Exception

        End Try
        Try
            CType(GridControl4.MainView, GridView).Columns.Item(name).Visible = False
        Catch ex As Exception

        End Try
        Try
            Dim x As GridView = GridControl5.MainView
            If x.Columns.Item(name) IsNot Nothing Then
                x.Columns.Item(name).Visible = False
            Else
            End If

        Catch ex As Exception

        End Try
        Try
            If CType(GridControl6.MainView, GridView).Columns.Item(name) IsNot Nothing Then
                CType(GridControl6.MainView, GridView).Columns.Item(name).Visible = False
            Else
            End If

        Catch ex As Exception

        End Try
        Try
            If CType(GridControl7.MainView, GridView).Columns.Item(name) IsNot Nothing Then
                CType(GridControl7.MainView, GridView).Columns.Item(name).Visible = False
            Else
            End If

        Catch ex As Exception

        End Try
        Try
            If CType(GridControl8.MainView, GridView).Columns.Item(name) IsNot Nothing Then
                CType(GridControl8.MainView, GridView).Columns.Item(name).Visible = False
            Else
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Handles the command-line string passed to the form. The first space-separated word picks an
    ''' action, and the rest are its arguments. An empty string means a normal interactive start
    ''' through laden. Many branches set beenden_nachüb when the form has not finished loading, so a
    ''' run started only for one command can end after it.
    ''' </summary>
    Public Sub lade_frm1(übergabe As String)

        ' Without any FinTS contact nothing else can run, so every path here sets michbeenden,
        ' even after the admin dialog was opened.
        If fcf.Count = 0 Then
            If MsgBox("Um das SYRINEX-Banking verwenden zu können muss pro User mindestens ein Bankzugang angelegt sein." & vbCrLf & "Wollen Sie jetzt einen neuen Bankzugang anlegen?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information) = MsgBoxResult.Yes Then
                Me.michbeenden = True
                Me.FORM_AFSADMIN.Run()
                Me.michbeenden = True
            Else
                Me.michbeenden = True
            End If
        Else

            ' One row is enough to read the column captions. Missing columns are added to both
            ' Bank and Bank_erledigt, but only Bank's columns are checked.
            Dim dt_anzeigen As DataTable = access.ACCESSAusführen("Select top 1 * from Bank")
            Dim execute As Boolean = False
            Dim terminausführung As Boolean = False
            For index = 0 To dt_anzeigen.Columns.Count - 1
                If dt_anzeigen.Columns(index).Caption = "execute_date" Then
                    execute = True
                End If
                If dt_anzeigen.Columns(index).Caption = "Terminausführung" Then
                    terminausführung = True
                End If
            Next
            If terminausführung = False Then
                access.ACCESSAusführen("ALTER table Bank add Terminausführung YesNo")
                access.ACCESSAusführen("ALTER table Bank_erledigt add Terminausführung YesNo")
            End If
            If execute = False Then
                access.ACCESSAusführen("ALTER table Bank add execute_date date")
                access.ACCESSAusführen("ALTER table Bank_erledigt add execute_date date")
            End If
            ' Rows of types 1 and 3 that have no execute_date get their datum copied into it. This
            ' is done once per row, since the next start no longer finds them as NULL.
            dt_anzeigen = access.ACCESSAusführen("Select * from bank where execute_date IS NULL and (debit_remitt = 1 or debit_remitt = 3)")
            If dt_anzeigen.Rows.Count > 0 Then
                For index = 0 To dt_anzeigen.Rows.Count - 1
                    access.ACCESSAusführen("update Bank set execute_date = ? where ID = ?", New OleDbParameter("@datum", dt_anzeigen.Rows(index).Item("datum")), New OleDbParameter("@ID", dt_anzeigen.Rows(index).Item("ID")))
                Next
            End If
            dt_anzeigen = access.ACCESSAusführen("Select * from bank_erledigt where execute_date IS NULL and (debit_remitt = 1 or debit_remitt = 3)")
            If dt_anzeigen.Rows.Count > 0 Then
                For index = 0 To dt_anzeigen.Rows.Count - 1
                    access.ACCESSAusführen("update bank_erledigt set execute_date = ? where ID = ?", New OleDbParameter("@datum", dt_anzeigen.Rows(index).Item("datum")), New OleDbParameter("@ID", dt_anzeigen.Rows(index).Item("ID")))
                Next
            End If


            ' Settings must be loaded before my_ini_Einstellungen is read below. A failure is
            ' shown and loading continues.
            Try
                einstellungen_laden()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Eisntellungen laden")
            End Try
            Try
                If my_ini_Einstellungen.übersicht = False Then
                    RibbonPage_übersicht.Visible = False
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "RB")
            End Try

            If übergabe = String.Empty Then
                laden()
            Else
                ' When parameter.txt sits next to the executable, the raw command line is copied
                ' to the clipboard and a message is shown before the command runs.
                If File.Exists(Path.Combine(Application.StartupPath, "parameter.txt")) Then
                    Clipboard.SetText(String.Join(" ", Environment.GetCommandLineArgs))
                    MessageBox.Show("Parameter")

                End If
                ' Splitting on single spaces means an argument that contains a space, such as a
                ' path, is cut into several tokens.
                Dim übergabearray() As String = übergabe.Split(" ")
                Dim code = übergabearray(0)
                Select Case code
                    Case "admin"
                        FORM_AFSADMIN.Run()
                        ' If the form was not yet loaded, the program is marked to end after this
                        ' command.
                        If lade_fertig = False Then
                            beenden_nachüb = True
                        End If
                    Case "banken"
                        Dim übergabestring As String = String.Empty
                        ' übergabestring is never reset inside the loop, and schreibe_banken is
                        ' called once per contact. The second call therefore receives the first
                        ' contact's fields as well: name;code;accounts; of contact A followed by
                        ' those of contact B.
                        For Each acct As FinContact In fcf
                            übergabestring += acct.ContactName & ";"
                            übergabestring += acct.BankCode & ";"

                            For Each acctInfo As FinAcctInfo In acct.UPD
                                übergabestring += acctInfo.AcctNo & ";"
                            Next


                            schreibe_banken(übergabestring)
                            If lade_fertig = False Then
                                beenden_nachüb = True
                            End If
                        Next

                        'Prüfen Kontoauszüge holen

                    Case "kholen"
                        ' Moving the window far off-screen keeps it out of sight while statements
                        ' are fetched.
                        Location = New System.Drawing.Point(5000, 5000)

                        If übergabe.Split(" ").Count < 2 Then
                            Exit Sub
                        End If
                        anmelden = False
                        If IsNumeric(übergabe.Split(" ")(1)) Then
                            ' "kholen <account> <date>" has three tokens and fetches with the
                            ' normal PIN prompt. A fourth token is passed on as the PIN to
                            ' kholen_ohnePin. Any other token count does nothing. Date.Parse
                            ' throws on an unreadable date.
                            Select Case übergabe.Split(" ").Length
                                Case 3
                                    Kontoauszüge_holen(übergabe.Split(" ")(1), New SwiftDate(Date.Parse(übergabe.Split(" ")(2))))
                                Case 4
                                    kholen_ohnePin(übergabe.Split(" ")(1), New SwiftDate(Date.Parse(übergabe.Split(" ")(2))), übergabe.Split(" ")(3))
                            End Select


                        End If
                        If lade_fertig = False Then
                            beenden_nachüb = True
                        End If

                    Case "kholen2"
                        ' This branch reads Environment.GetCommandLineArgs rather than übergabe.
                        ' Element 0 is the program path, 1 is "kholen2", 2 is the account, 3 the
                        ' date and 4 the optional password. Remove("") drops only the first empty
                        ' argument.
                        Dim mylÜbergabeliste As List(Of String) = Environment.GetCommandLineArgs().ToList()
                        If mylÜbergabeliste.Contains("") Then
                            mylÜbergabeliste.Remove("")
                        End If
                        Location = New System.Drawing.Point(5000, 5000)

                        anmelden = False
                        Dim Bankkonto As String = übergabe.Split(" ")(1)
                        ' Four entries fetch with a PIN prompt. Five entries carry an encoded
                        ' password, which is decoded below before the fetch.
                        If IsNumeric(mylÜbergabeliste(2)) Then
                            Select Case mylÜbergabeliste.Count
                                Case 4
                                    Kontoauszüge_holen(mylÜbergabeliste(2), New SwiftDate(Date.Parse(mylÜbergabeliste(3))))
                                Case 5
                                    Dim x2 As String = "EVe4MNGDLklmabcdÄÖnopqrs t352ü1wxy678juvzäöghi9ÜfUWCFHXYZKOPSTQRIJAB-_.,;:~+#*ß$@€|<?>[]/&%§()=0" & Chr(34) & "'"

                                    Dim passwort As String = mylÜbergabeliste(4)
                                    Dim ausgabe As String = String.Empty
                                    ' Each character is replaced by the character three places
                                    ' further along x2, wrapping past the end. With x2 of length
                                    ' L, position 4 becomes 7, while position L-2 gives index L+1
                                    ' and so becomes 1. A character missing from x2 has IndexOf -1
                                    ' and maps to x2(2).
                                    For Each item In passwort
                                        Dim position As Integer = x2.IndexOf(item.ToString)

                                        Dim index As Integer
                                        If position + 3 > x2.Length - 1 Then
                                            index = position + 3

                                            If index < x2.Length Then
                                                position = index - (x2.Length - 1)
                                            Else
                                                position = index - x2.Length
                                            End If
                                        Else
                                            position = position + 3
                                        End If
                                        ausgabe += x2(position)
                                    Next
                                    kholen_ohnePin(mylÜbergabeliste(2), New SwiftDate(Date.Parse(mylÜbergabeliste(3))), ausgabe)
                            End Select


                        End If
                        If lade_fertig = False Then
                            beenden_nachüb = True
                        End If

                    ' "db <ID>" looks up debit_remitt of that Bank row. A value of 4 sends it as a
                    ' single transfer, 5 as a single debit, and any other value does nothing.
                    Case "db"
                        'Ausgabe Datenbank
                        If übergabe.Split(" ").Count = 2 Then
                            ' If no row has this ID, an error is shown and the method returns
                            ' before any banking call.
                            Dim dt_art As DataTable = access.ACCESSAusführen("Select debit_remitt from Bank where ID = ?", New OleDbParameter("@ID", übergabe.Split(" ")(1)))
                            If dt_art.Rows.Count = 0 Then
                                MessageBox.Show("Aktion konnte nicht ausgeführt werden!", "Fehler")
                                If lade_fertig = False Then
                                    beenden_nachüb = True
                                End If
                                Exit Sub
                            End If
                            Dim art = dt_art.Rows(0).Item(0)

                            Select Case art
                                Case 4
                                    'Überweisung'
                                    If übergabe.Split(" ").Count < 2 Then
                                        Exit Sub
                                    End If
                                    If IsNumeric(übergabe.Split(" ")(1)) Then
                                        sepa_überweisung_2013(übergabe.Split(" ")(1), False)
                                    End If
                                    If lade_fertig = False Then
                                        beenden_nachüb = True
                                    End If

                                Case 5
                                    If übergabe.Split(" ").Count < 2 Then
                                        Exit Sub
                                    End If
                                    If IsNumeric(übergabe.Split(" ")(1)) Then
                                        sepa_lastschrift_2013(übergabe.Split(" ")(1))
                                    End If
                                    If lade_fertig = False Then
                                        beenden_nachüb = True
                                    End If

                            End Select


                        End If

                        'Überweisung
                    Case "sepa_sammelueberweisung"
                        If übergabe.Split(" ").Count < 2 Then
                            Exit Sub
                        End If
                        ' The token is a file path with its quotes removed. The file holds a
                        ' semicolon-separated list that is handed to the batch transfer.
                        Dim Dateipfad = übergabe.Split(" ")(1).Replace(ControlChars.Quote, String.Empty)
                        If System.IO.File.Exists(Dateipfad) Then
                            Dim txt_pruefsumme As String = System.IO.File.ReadAllText(Dateipfad)
                            ' A trailing semicolon is cut so that Split yields no empty last
                            ' entry: "12;15;" becomes {"12","15"}.
                            If txt_pruefsumme.EndsWith(";") Then
                                txt_pruefsumme = txt_pruefsumme.Remove(txt_pruefsumme.Length - 1)
                            End If
                            Dim splitarray() As String = txt_pruefsumme.Split(";")
                            sepa_sammel_überweisung_2013(splitarray, False, False)
                        Else
                            MsgBox("Die SEPA-Datei konnte nicht gefunden werden.", MsgBoxStyle.Critical)
                        End If
                        If lade_fertig = False Then
                            beenden_nachüb = True
                        End If

                    Case "sepa_sammelueberweisung_alle"
                        ' Every Bank row with type 4 is collected by ID. One row goes out as a
                        ' single transfer, and two or more go out as one batch.
                        Dim dt As DataTable = access.ACCESSAusführen("Select * from Bank where debit_remitt=4")
                        Dim mylist As New List(Of String)
                        For i = 0 To dt.Rows.Count - 1
                            mylist.Add(dt.Rows(i).Item("ID"))
                        Next
                        If mylist.Count = 0 Then
                            MsgBox("Keine Überweisungen gefunden.")

                        Else
                            If mylist.Count = 1 Then
                                sepa_überweisung_2013(mylist(0), False)
                            Else
                                sepa_sammel_überweisung_2013(mylist.ToArray, True, False)
                            End If

                        End If

                        If lade_fertig = False Then
                            beenden_nachüb = True
                        End If

                    ' Same file handling as the batch transfer above, but the list is handed to
                    ' the batch debit.
                    Case "sepa_sammellastschrift"
                        If übergabe.Split(" ").Count < 2 Then
                            Exit Sub
                        End If
                        Dim Dateipfad = übergabe.Split(" ")(1).Replace(ControlChars.Quote, String.Empty)
                        If System.IO.File.Exists(Dateipfad) Then
                            Dim txt_pruefsumme As String = System.IO.File.ReadAllText(Dateipfad)
                            If txt_pruefsumme.EndsWith(";") Then
                                txt_pruefsumme = txt_pruefsumme.Remove(txt_pruefsumme.Length - 1)
                            End If
                            Dim splitarray() As String = txt_pruefsumme.Split(";")
                            sepa_sammel_lastschrift_2013(splitarray, False)
                        Else
                            MsgBox("Die SEPA-Datei konnte nicht gefunden werden.", MsgBoxStyle.Critical)
                        End If
                        If lade_fertig = False Then
                            beenden_nachüb = True
                        End If

                    Case "sepa_sammellastschrift_alle"
                        ' Same collection for type 5. Only when two or more debits were sent as a
                        ' batch are all type 5 rows deleted from Bank afterwards.
                        Dim dt As DataTable = access.ACCESSAusführen("Select * from Bank where debit_remitt=5")
                        Dim mylist As New List(Of String)
                        For i = 0 To dt.Rows.Count - 1
                            mylist.Add(dt.Rows(i).Item("ID"))
                        Next
                        If mylist.Count = 0 Then
                            MsgBox("Keine Lastschrift gefunden.")

                        Else

                            If mylist.Count = 1 Then
                                sepa_lastschrift_2013(mylist(0))
                            Else
                                sepa_sammel_lastschrift_2013(mylist.ToArray, True)
                                access.ACCESSAusführen("Delete from Bank where debit_remitt=5")
                            End If
                        End If
                        If lade_fertig = False Then
                            beenden_nachüb = True
                        End If

                    ' An already loaded form refreshes its data. A form started only for this
                    ' command closes instead.
                    Case "neuladen"

                        If lade_fertig = True Then
                            laden()
                        Else
                            Me.Close()
                        End If
                    ' Only a message is shown, chosen by the termin setting. Nothing is written to
                    ' the database here.
                    Case "abbu"
                        If übergabe.Split(" ").Count < 2 Then
                            Exit Sub
                        End If
                        If IsNumeric(übergabe.Split(" ")(1)) Then
                            If my_ini_Einstellungen.termin = True Then
                                MessageBox.Show("Die Lastschrift wurde zum Ausführen vorgemerkt.", "Vorgemerkt", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)


                            Else
                                MsgBox("Lastschrift nicht mehr möglich")
                            End If
                        End If
                        If lade_fertig = False Then
                            beenden_nachüb = True
                        End If
                    ' Everything up to the first space is removed, and then the quotes. The part
                    ' before the first semicolon is the SEPA file, which dtaus_sepa submits and
                    ' answers in fertig.txt next to it.
                    Case "sepa_xml"
                        anmelden = False
                        übergabe = übergabe.Remove(0, übergabe.IndexOf(" ") + 1)
                        übergabe = übergabe.Replace(ControlChars.Quote, String.Empty)
                        dtaus_sepa((übergabe.Split(";")(0)))
                        If lade_fertig = False Then
                            beenden_nachüb = True
                            Me.michbeenden = True
                        End If
                    ' The document is shown first, and it is submitted only if the dialog reports
                    ' ausführen. Otherwise fertig.txt is still written in the same folder, with
                    ' the dialog's error or a cancel text, so a waiting caller finds an answer
                    ' either way.
                    Case "sepa_xml_show"
                        anmelden = False
                        übergabe = übergabe.Remove(0, übergabe.IndexOf(" ") + 1)
                        übergabe = übergabe.Replace(ControlChars.Quote, String.Empty)
                        Dim frm_show_doc As New frm_Sepadoc_anzeigen
                        frm_show_doc.pfad_sepadoc = übergabe.Split(";")(0)
                        frm_show_doc.ShowDialog()

                        If frm_show_doc.ausführen = True Then

                            dtaus_sepa((übergabe.Split(";")(0)))

                        Else
                            Dim txtpath As String = Path.GetDirectoryName(übergabe.Split(";")(0))
                            txtpath = Path.Combine(txtpath, "fertig.txt")
                            ' FileMode.Create replaces any earlier fertig.txt in that folder.
                            Dim fs As New FileStream(txtpath, FileMode.Create)
                            Dim sw As New StreamWriter(fs, [Default])
                            If frm_show_doc.hab_fehler = String.Empty Then
                                sw.Write("Von User abgebrochen")
                            Else
                                sw.Write(frm_show_doc.hab_fehler)
                            End If

                            sw.Close()
                            fs.Close()
                        End If

                        If lade_fertig = False Then
                            beenden_nachüb = True
                            Me.michbeenden = True
                        End If

                    Case "dtaus"

                        ' After the command word the argument reads "path;account;type". Type 1
                        ' submits the file as a transfer and 2 as a debit, and other values do
                        ' nothing. A string with fewer than three parts throws here.
                        Dim übergabe2 As String = übergabe.Remove(0, übergabe.IndexOf(" ") + 1)


                        Select Case übergabe2.Split(";")(2)
                            Case 1
                                dtaus_überweisung(übergabe2.Split(";")(0), übergabe2.Split(";")(1))
                            Case 2
                                dtaus_lastschrift(übergabe2.Split(";")(0), übergabe2.Split(";")(1))
                        End Select

                        If lade_fertig = False Then
                            beenden_nachüb = True
                        End If

                    ' A new instance of the same executable is started in the current directory,
                    ' and then this instance exits.
                    Case "-neu"
                        Dim Info As New ProcessStartInfo()
                        Info.UseShellExecute = True
                        Info.WorkingDirectory = Environment.CurrentDirectory
                        Info.FileName = Application.ExecutablePath

                        Process.Start(Info)
                        Application.Exit()
                        Me.Close()
                    Case "OffenPruefen"
                        ' The date is formatted as year month day for the Access # literal, so
                        ' rows with execute_date after yesterday count as open.
                        Dim datum As String = Format(Date.Now.AddDays(-1), "yyyy MM dd")
                        Dim dt_offen As DataTable = access.ACCESSAusführen("select * from Bank where execute_date > #" & datum & "#")
                        If dt_offen.Rows.Count > 0 Then
                            Dim lastA As Int32 = 0
                            Dim lastbuchung As Int32 = 0
                            For index = 0 To dt_offen.Rows.Count - 1
                                If dt_offen.Rows(index).Item("debit_remitt") = 1 Then
                                    lastA += 1

                                Else
                                    If dt_offen.Rows(index).Item("debit_remitt") = 2 Then
                                        lastbuchung += 1
                                    End If
                                End If

                            Next
                            ' The list of open items is shown. If the main form was not loaded, it
                            ' loads without a taskbar button so the list can use its data.
                            OffeneLastschriften.Show()
                            If Not lade_fertig Then
                                ShowInTaskbar = False
                                laden()
                            End If
                        Else
                            ' With nothing open, a command-line start just ends.
                            If Not lade_fertig Then beenden_nachüb = True
                        End If

                    Case Else
                        Try
                            ' Any other argument is treated as a file. Only a last dot-separated
                            ' part of "syrinexB" is read and followed by a reload. Errors here are
                            ' swallowed.
                            Dim datei As String = übergabe.Split(".").Last
                            If datei = "syrinexB" Then
                                lese_afsb(übergabe)
                                Call laden()

                            End If

                        Catch ex As Exception

                        End Try

                End Select

            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when FinTsPfad holds at least one file and at least one contact loaded
    ''' from it is synchronised. Otherwise the user may open the banking admin, and the form closes
    ''' in either case.
    ''' </summary>
    Private Function Bankkonto_synchro()
        Dim test As Boolean = False

        ' The folder is created if missing, so the file count below cannot fail on a missing
        ' directory.
        If Not Directory.Exists(FinTsPfad) Then Directory.CreateDirectory(FinTsPfad)
        If Directory.GetFiles(FinTsPfad).Length = 0 Then
            test = False
        Else
            test = True
        End If
        If test = True Then
            ' fcf is replaced only when files exist, so an empty folder leaves the earlier contact
            ' list in place.
            fcf = New FinContactFolder(FinTsPfad, ".xml")
            test = False
            For Each Acct As FinContact In fcf
                If Acct.IsSynchronised Then
                    test = True
                End If
            Next
        End If
        If test = False Then

            If MessageBox.Show("Kein gültiger Bankaccount angelegt, bitte erledigen sie dies nun.", "Bankaccount anlegen", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                FORM_AFSADMIN.Run()

            Else
                MsgBox("Das Programm wird jetzt beendet.", MsgBoxStyle.SystemModal)
            End If
            Close()
        End If
        Return test
    End Function

End Class
