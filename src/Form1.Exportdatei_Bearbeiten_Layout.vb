' Handles the export screen, tab changes, the status-bar error display, the pressed look of the
' picture buttons, opening a selected transfer or direct debit for editing, and saving and
' restoring grid layouts for each user. On export, the rows in dt_export are written to a text
' file, then optionally deleted from Bank or Bank_erledigt, and the form returns to a tab and
' reloads. The shared field exportart decides both the table rows are deleted from and the tab the
' export and cancel handlers return to. Layouts are stored in a folder named after the Anmeldename
' in row 0 of dt_rechte_angemeldet, under settings_ordner. The nine layout file names must be the
' same in Form1_FormClosing, which saves them, and lade_layout, which restores them.
Imports DevExpress.XtraReports.UI
Imports System.Xml
Imports Subsembly.Sepa
Imports Subsembly.FinTS
Imports DevExpress.XtraCharts
Imports System.Runtime.InteropServices
Imports System.ComponentModel


Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    ''' <summary>
    ''' Both Button13 and PictureBox8 raise this handler, so either control starts the export.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click, PictureBox8.Click
        ' dt_export holds the rows staged for export. Nothing is written when it is empty.
        If dt_export.Rows.Count < 1 Then
            ms_fehler("Sie haben keine Daten zu der unteren Datenbank hinzugefügt")
            Exit Sub
        End If
        ' The whole export is built in memory first, so the save dialog only opens once every
        ' record has been formatted.
        Dim inhalt As String = String.Empty
        For i As Integer = 0 To dt_export.Rows.Count - 1
            ' Each record is columns 1 to 10 joined by "$", followed by the current exportart value and
            ' a closing "%". Column 0, the id, is not exported but is used for the delete below. A
            ' row a..j exported from the "über" view becomes "a$b$c$d$e$f$g$h$i$j$über%".
            inhalt = inhalt & dt_export.Rows(i)(1) & "$" & dt_export.Rows(i)(2) & "$" & dt_export.Rows(i)(3) & "$" & dt_export.Rows(i)(4) & "$" & dt_export.Rows(i)(5) & "$" & dt_export.Rows(i)(6) & "$" & dt_export.Rows(i)(7) & "$" & dt_export.Rows(i)(8) & "$" & dt_export.Rows(i)(9) & "$" & dt_export.Rows(i)(10) & "$" & exportart & "%"

        Next
        ' This becomes True only after the file is written. Cancelling the dialog or a failed write
        ' skips the delete prompt, the return to the tab and the reload.
        Dim gespeichert As Boolean = False
        Try

            ' The filter offers only the .syrinexB extension, which also matches the suggested
            ' file name.
            SaveFileDialog1.Filter = "SYRINEX Bankingfiles (*.syrinexB)|*.syrinexB"
            ' The short date and time depend on the current culture. ".", "/" and ":" are replaced so
            ' the name is valid, because "/" and ":" are not allowed in file names.
            SaveFileDialog1.FileName = "SYRINEX_Bankingfile_" & System.DateTime.Now.ToShortDateString.Replace(".", "-").Replace("/", "-") + "_" & System.DateTime.Now.ToShortTimeString.Replace(":", "-") & ".syrinexB"
            If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim datei As String = SaveFileDialog1.FileName
                ' FileMode.Create replaces an existing file of the same name instead of appending
                ' to it.
                Dim filestream As New System.IO.FileStream(datei, System.IO.FileMode.Create)
                Dim streamwriter As New System.IO.StreamWriter(filestream)
                ' All records are written as a single line, and WriteLine adds one line terminator
                ' after the final "%". A StreamWriter built on a stream this way writes UTF-8, so
                ' values such as "über" are stored as multi-byte characters.
                streamwriter.WriteLine(inhalt)
                ' Closing the writer flushes its buffered text into the file, so gespeichert is
                ' set only after the content has reached the stream.
                streamwriter.Close()
                filestream.Close()
                gespeichert = True
            End If
        Catch ex As Exception
            ' A failure in the dialog or in the write shows in the status bar, and gespeichert
            ' stays False.
            ms_fehler(ex.Message)
        End Try
        If gespeichert = True Then
            ' SystemModal keeps the question in front of other windows. Answering No keeps the
            ' database rows, but the tab switch and reload below still run.
            If MsgBox("Wollen sie die Daten aus der Tablelle löschen?", MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal) = MsgBoxResult.Yes Then
                ' Each staged row is deleted with its own parameterised command, using the id from
                ' column 0.
                For i As Integer = 0 To dt_export.Rows.Count - 1
                    ' The table to delete from follows the view being exported: "über", "abbu" and
                    ' "sepa" delete from Bank, while "über_f" and "abbu_f" delete from
                    ' Bank_erledigt. Any other exportart value deletes nothing.
                    Select Case exportart
                        Case "über"
                            ACCESSAusführen("delete from Bank where id = ?", New System.Data.OleDb.OleDbParameter("@id", dt_export.Rows(i)(0)))
                        Case "über_f"
                            ACCESSAusführen("delete from Bank_erledigt where id = ?", New System.Data.OleDb.OleDbParameter("@id", dt_export.Rows(i)(0)))
                        Case "abbu"
                            ACCESSAusführen("delete from Bank where id = ?", New System.Data.OleDb.OleDbParameter("@id", dt_export.Rows(i)(0)))
                        Case "abbu_f"
                            ACCESSAusführen("delete from Bank_erledigt where id = ?", New System.Data.OleDb.OleDbParameter("@id", dt_export.Rows(i)(0)))
                        Case "sepa"
                            ACCESSAusführen("delete from Bank where id = ?", New System.Data.OleDb.OleDbParameter("@id", dt_export.Rows(i)(0)))
                    End Select
                Next
            End If
            ' This runs whether or not the rows were deleted and returns to the tab matching exportart.
            ' The indices must stay in step with the tab order of XtraTabControlme.
            Select Case exportart
                Case "über"
                    XtraTabControlme.SelectedTabPageIndex = 0
                Case "über_f"
                    XtraTabControlme.SelectedTabPageIndex = 1
                Case "abbu"
                    XtraTabControlme.SelectedTabPageIndex = 3
                Case "abbu_f"
                    XtraTabControlme.SelectedTabPageIndex = 4
                Case "sepa"
                    XtraTabControlme.SelectedTabPageIndex = 6
            End Select
            ' The ribbon is enabled again here because XtraTabControlme_SelectedPageChanged turns
            ' it off while tab 5 is shown.
            RibbonControl1.Enabled = True
            ' laden runs after every successful save, whether or not rows were deleted.
            laden()
        End If

    End Sub

    ''' <summary>
    ''' Both Button10 and PictureBox9 raise this handler. dt_export and the database are left as
    ''' they are.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click, PictureBox9.Click
        ' This leaves the export without writing or deleting and goes back to the view it came
        ' from.
        Select Case exportart
            Case "über"
                XtraTabControlme.SelectedTabPageIndex = 0
            Case "über_f"
                XtraTabControlme.SelectedTabPageIndex = 1
            Case "abbu"
                XtraTabControlme.SelectedTabPageIndex = 3
            Case "abbu_f"
                XtraTabControlme.SelectedTabPageIndex = 4
            Case "sepa"
                XtraTabControlme.SelectedTabPageIndex = 6
        End Select
        ' The ribbon is re-enabled even when exportart matches none of the cases and the tab does
        ' not change.
        RibbonControl1.Enabled = True
    End Sub

    Private Sub NavBarItem15_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs)
        ' The view is chosen with "abbu" first, and only then are the ID and debit_remitt columns
        ' hidden.
        daten_auswählen("abbu")
        ausblenden("ID")
        ausblenden("debit_remitt")
    End Sub

    Private Sub NavBarGroup3_CalcGroupClientHeight(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarCalcGroupClientHeightEventArgs)
        ' Index 3 is the same tab the export and cancel handlers use for exportart "abbu".
        XtraTabControlme.SelectedTabPageIndex = 3
    End Sub

    Private Sub NavBarGroup2_CalcGroupClientHeight_1(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarCalcGroupClientHeightEventArgs)
        ' Index 4 is the tab the export and cancel handlers use for exportart "abbu_f".
        XtraTabControlme.SelectedTabPageIndex = 4
    End Sub

    Private Sub NavBarItem14_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs)

    End Sub

    Private Sub XtraTabControlme_SelectedPageChanged(ByVal sender As System.Object, ByVal e As DevExpress.XtraTab.TabPageChangedEventArgs)
        ' Tab 5 is the only index that turns the ribbon off. Every other tab turns it back on.
        If XtraTabControlme.SelectedTabPageIndex = 5 Then
            Me.RibbonControl1.Enabled = False
        Else
            Me.RibbonControl1.Enabled = True
        End If
    End Sub
    Private Sub dtaus_ausführen(datei As String)

        Try
            Dim ein As New Subsembly.FinTS.FinByteBuffer
            ein.AppendString("")

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Exception")
        Finally
            ' The Finally block restores the default cursor and enables the form whether or not an
            ' exception was raised.
            Me.Cursor = Windows.Forms.Cursors.Default
            Me.Enabled = True
        End Try
    End Sub
#Region "Fehlerbehandlung"


    ''' <summary>
    ''' This is the shared error path for the export, edit and selection methods: the message goes
    ''' into the status bar caption instead of a dialog, and timer_fehler is started each time.
    ''' </summary>
    Private Sub ms_fehler(ByVal fehler As String)
        Me.BSI_Status.Caption = fehler
        Me.RibbonStatusBar1.Visible = True
        Me.timer_fehler.Start()
    End Sub

#End Region
    ''' <summary>
    ''' One handler gives all four picture buttons the hand cursor.
    ''' </summary>
    Private Sub PictureBox6_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox9.MouseMove, PictureBox8.MouseMove, PictureBox7.MouseMove, PictureBox6.MouseMove
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub PictureBox6_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox9.MouseLeave, PictureBox8.MouseLeave, PictureBox7.MouseLeave, PictureBox6.MouseLeave
        Me.Cursor = Cursors.Arrow
        ' Only PictureBox6 gets its border reset when the mouse leaves. The other three reset
        ' their borders in their own MouseUp handlers.
        PictureBox6.BorderStyle = BorderStyle.None
    End Sub
    Private Sub PictureBox6_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox6.MouseDown
        ' Each MouseDown and MouseUp pair shows a single border only while the mouse button is
        ' held, which gives the picture a pressed look.
        PictureBox6.BorderStyle = BorderStyle.FixedSingle
    End Sub
    Private Sub PictureBox6_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox6.MouseUp
        PictureBox6.BorderStyle = BorderStyle.None
    End Sub

    Private Sub PictureBox7_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox7.MouseUp
        PictureBox7.BorderStyle = BorderStyle.None
    End Sub

    Private Sub PictureBox7_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox7.MouseDown
        PictureBox7.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub PictureBox8_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox8.MouseUp
        PictureBox8.BorderStyle = BorderStyle.None
    End Sub

    Private Sub PictureBox8_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox8.MouseDown
        PictureBox8.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub PictureBox9_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox9.MouseUp
        PictureBox9.BorderStyle = BorderStyle.None
    End Sub

    Private Sub PictureBox9_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox9.MouseDown
        PictureBox9.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub XtraTabControlme_SelectedPageChanged_1(ByVal sender As System.Object, ByVal e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles XtraTabControlme.SelectedPageChanged
        ' The rights data is reloaded each time tab 8 is selected, not only the first time.
        If XtraTabControlme.SelectedTabPageIndex = 8 Then
            Rechteverwaltung_laden()
        End If

        If XtraTabControlme.SelectedTabPageIndex = 11 Then
            ' Selecting tab 11 likewise reloads the e-statement data every time.
            lade_e_kontoauszug()
        End If

    End Sub

    Private Sub Label1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub Label1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub NavBarItem16_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs)

    End Sub
    Private Sub überweisung_bearbeiten()
        ' A selection is required, and only the first selected row is edited.
        If Me.gv_über_offen.SelectedRowsCount = 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If
        Dim auswahl() As Integer = Me.gv_über_offen.GetSelectedRows
        ' A negative row handle is a grid group row, which has no record behind it.
        If auswahl(0) < 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If

        ' The array has indices 0 to 11: ID, IBAN, name, BIC, amount, two purpose lines, account,
        ' bank name, kind, execution date and the Terminausführung value.
        Dim uebergabe(11) As String
        uebergabe(0) = Me.gv_über_offen.GetRowCellValue(auswahl(0), "ID")
        uebergabe(1) = Me.gv_über_offen.GetRowCellValue(auswahl(0), "An_IBAN")
        uebergabe(2) = Me.gv_über_offen.GetRowCellValue(auswahl(0), "An_Name")
        uebergabe(3) = Me.gv_über_offen.GetRowCellValue(auswahl(0), "An_BIC")
        uebergabe(4) = Me.gv_über_offen.GetRowCellValue(auswahl(0), "Betrag_in_€")
        uebergabe(5) = Me.gv_über_offen.GetRowCellValue(auswahl(0), "Überwzweck_1")
        ' Index 6 stays Nothing when the second purpose line is DBNull.
        If Not IsDBNull(Me.gv_über_offen.GetRowCellValue(auswahl(0), "Überwzweck_2")) Then uebergabe(6) = Me.gv_über_offen.GetRowCellValue(auswahl(0), "Überwzweck_2")
        uebergabe(7) = Me.gv_über_offen.GetRowCellValue(auswahl(0), "Von_Kontonummer")
        uebergabe(8) = bankname_b(uebergabe(7))

        ' A debit_remitt of 4 gives "über" and 5 gives "abbu". Any other value leaves index 9 as
        ' Nothing.
        Select Case Me.gv_über_offen.GetRowCellValue(auswahl(0), "debit_remitt")
            Case 4
                uebergabe(9) = "über"
            Case 5
                uebergabe(9) = "abbu"
        End Select
        ' The row is read again from Bank by ID to get fields the grid does not hold. If no row
        ' has this ID, Rows(0) raises an exception, and nothing in this method catches it.
        Dim daten As DataTable = ACCESSAusführen("Select * from Bank where ID = ?", New System.Data.OleDb.OleDbParameter("@ID", uebergabe(0)))
        If Not IsDBNull(daten.Rows(0)("execute_date")) Then uebergabe(10) = daten.Rows(0)("execute_date")
        uebergabe(11) = daten.Rows(0)("Terminausführung")
        ' A stored value that converts to the text "00:00:00" is passed on as Nothing, so the
        ' editor gets no execution date.
        If uebergabe(10) = "00:00:00" Then
            uebergabe(10) = Nothing
        End If


        überweisung.startebearbeiten(uebergabe)
    End Sub

    Private Sub NavBarItem17_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs)

    End Sub
    Private Sub lastschrift_bearbeiten()
        ' Follows the same selection checks as überweisung_bearbeiten, but reads from GridView4.
        If Me.GridView4.SelectedRowsCount = 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If
        Dim auswahl() As Integer = Me.GridView4.GetSelectedRows
        If auswahl(0) < 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If

        ' This array has 16 entries, from index 0 to 15. Indices 0 to 9 mean the same as in
        ' überweisung_bearbeiten, but index 10 here is the Eintragsdatum from the grid rather than
        ' execute_date. Indices 11 to 15 carry the mandate and creditor data.
        Dim uebergabe(15) As String
        uebergabe(0) = Me.GridView4.GetRowCellValue(auswahl(0), "ID")
        uebergabe(1) = Me.GridView4.GetRowCellValue(auswahl(0), "An_IBAN")
        uebergabe(2) = Me.GridView4.GetRowCellValue(auswahl(0), "An_Name")
        uebergabe(3) = Me.GridView4.GetRowCellValue(auswahl(0), "An_BIC")
        uebergabe(4) = Me.GridView4.GetRowCellValue(auswahl(0), "Betrag_in_€")
        uebergabe(5) = Me.GridView4.GetRowCellValue(auswahl(0), "Überwzweck_1")
        If Not IsDBNull(Me.GridView4.GetRowCellValue(auswahl(0), "Überwzweck_2")) Then
            uebergabe(6) = Me.GridView4.GetRowCellValue(auswahl(0), "Überwzweck_2")
        End If

        uebergabe(7) = Me.GridView4.GetRowCellValue(auswahl(0), "Von_Kontonummer")
        uebergabe(8) = bankname_b(uebergabe(7))

        Select Case Me.GridView4.GetRowCellValue(auswahl(0), "debit_remitt")
            Case 4
                uebergabe(9) = "über"
            Case 5
                uebergabe(9) = "abbu"
        End Select

        Dim daten As DataTable = ACCESSAusführen("select * from bank where ID = ?", New System.Data.OleDb.OleDbParameter("@ID", uebergabe(0)))
        uebergabe(10) = Me.GridView4.GetRowCellValue(auswahl(0), "Eintragsdatum")

        ' Only index 6 is checked for DBNull in this method. Converting DBNull to String raises an
        ' exception, so Art, GläubigerID, Mandat and Mandat_Datum must hold values.
        uebergabe(11) = daten.Rows(0)("Art")
        uebergabe(12) = daten.Rows(0)("GläubigerID")
        uebergabe(13) = daten.Rows(0)("Mandat")
        uebergabe(14) = Me.GridView4.GetRowCellValue(auswahl(0), "Lastschriftart")

        uebergabe(15) = daten.Rows(0)("Mandat_Datum")


        überweisung.startebearbeiten(uebergabe)
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The licence is released before anything else, outside the Try blocks.
        LizenzFreigeben()
        Try
            ' Errors while closing the database connection are ignored, so closing the form
            ' continues.
            If db IsNot Nothing Then
                db.my_conn_beenden()
            End If

        Catch ex As Exception
        End Try
        Try
            ' Layouts and window settings are saved only when both flags are True.
            If lade_fertig = True And soll_settings_speichern Then

                ' The folder name comes from the logged-in user, so each user keeps separate
                ' layouts. The folder is created if it is missing.
                Dim path As String = System.IO.Path.Combine(settings_ordner, dt_rechte_angemeldet.Rows(0)("Anmeldename"))
                If Not System.IO.Directory.Exists(path) Then
                    System.IO.Directory.CreateDirectory(path)
                End If
                ' The file names are not tied to the control names: GridView3 is saved as
                ' dg9_ka.xml and gvKontouebersicht as dg11.xml. lade_layout must use the same
                ' pairs.
                Me.gv_über_offen.SaveLayoutToXml(System.IO.Path.Combine(path, "dg1.xml"))
                Me.GridView2.SaveLayoutToXml(System.IO.Path.Combine(path, "dg2.xml"))
                Me.GridView4.SaveLayoutToXml(System.IO.Path.Combine(path, "dg4.xml"))
                Me.GridView6.SaveLayoutToXml(System.IO.Path.Combine(path, "dg6.xml"))
                Me.GridView8.SaveLayoutToXml(System.IO.Path.Combine(path, "dg8.xml"))
                Me.GridView9.SaveLayoutToXml(System.IO.Path.Combine(path, "dg9.xml"))
                Me.GridView10.SaveLayoutToXml(System.IO.Path.Combine(path, "dg10.xml"))
                Me.gvKontouebersicht.SaveLayoutToXml(System.IO.Path.Combine(path, "dg11.xml"))
                Me.GridView3.SaveLayoutToXml(System.IO.Path.Combine(path, "dg9_ka.xml"))
                My.Settings.Banking_Location = Me.Location
                My.Settings.Banking_Size = Me.Size

                ' A minimized window matches no case, so Banking_WindowState keeps its previous
                ' value. Location and Size are still saved.
                Select Case Me.WindowState
                    Case FormWindowState.Maximized
                        My.Settings.Banking_WindowState = "Maximized"
                    Case FormWindowState.Normal
                        My.Settings.Banking_WindowState = "Normal"
                End Select
                My.Settings.Save()

            End If
            ' CancelAsync only asks the worker to stop. Because it sits in the same Try as the
            ' layout saving, an exception there skips this request.
            If bgw.IsBusy Then bgw.CancelAsync()

        Catch ex As Exception

        End Try
    End Sub
    Private Sub lade_layout()
        Try
            ' The directory is created even when only reading, so a first run leaves an empty
            ' folder for this user.
            Dim path As String = System.IO.Path.Combine(settings_ordner, dt_rechte_angemeldet.Rows(0)("Anmeldename"))
            If Not System.IO.Directory.Exists(path) Then
                System.IO.Directory.CreateDirectory(path)
            End If
            ' Each layout is restored only if its file exists. A missing file leaves that grid
            ' with its current layout.
            If My.Computer.FileSystem.FileExists(System.IO.Path.Combine(path, "dg1.xml")) Then
                Me.gv_über_offen.RestoreLayoutFromXml(System.IO.Path.Combine(path, "dg1.xml"))

            End If
            If My.Computer.FileSystem.FileExists(System.IO.Path.Combine(path, "dg2.xml")) Then
                Me.GridView2.RestoreLayoutFromXml(System.IO.Path.Combine(path, "dg2.xml"))
            End If
            If My.Computer.FileSystem.FileExists(System.IO.Path.Combine(path, "dg4.xml")) Then
                Me.GridView4.RestoreLayoutFromXml(System.IO.Path.Combine(path, "dg4.xml"))
            End If
            If My.Computer.FileSystem.FileExists(System.IO.Path.Combine(path, "dg6.xml")) Then
                Me.GridView6.RestoreLayoutFromXml(System.IO.Path.Combine(path, "dg6.xml"))
            End If
            If My.Computer.FileSystem.FileExists(System.IO.Path.Combine(path, "dg8.xml")) Then
                Me.GridView8.RestoreLayoutFromXml(System.IO.Path.Combine(path, "dg8.xml"))
            End If
            If My.Computer.FileSystem.FileExists(System.IO.Path.Combine(path, "dg9.xml")) Then
                Me.GridView9.RestoreLayoutFromXml(System.IO.Path.Combine(path, "dg9.xml"))
            End If
            If My.Computer.FileSystem.FileExists(System.IO.Path.Combine(path, "dg10.xml")) Then
                Me.GridView10.RestoreLayoutFromXml(System.IO.Path.Combine(path, "dg10.xml"))
            End If
            If My.Computer.FileSystem.FileExists(System.IO.Path.Combine(path, "dg11.xml")) Then
                Me.gvKontouebersicht.RestoreLayoutFromXml(System.IO.Path.Combine(path, "dg11.xml"))
            End If
            ' If any restore raises an exception, the grids after it keep their current layouts,
            ' and the error is swallowed without a message.
            If My.Computer.FileSystem.FileExists(System.IO.Path.Combine(path, "dg9_ka.xml")) Then
                Me.GridView3.RestoreLayoutFromXml(System.IO.Path.Combine(path, "dg9_ka.xml"))
            End If

        Catch ex As Exception

        End Try

    End Sub


End Class
