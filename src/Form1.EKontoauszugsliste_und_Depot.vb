' Fetches bank statements and securities-portfolio lists through the FinTS library, and shows the
' stored statements in grids. Statement requests are checked, sent, written to files and recorded
' in the e_Kontoauszug table, after which the grid is reloaded for the selected account. Grid
' events open a stored file or an MT940 viewer, renumber a row, keep grid focus and colour
' alternate rows. The portfolio path prints page, account, total value and one block per holding
' into a text box, and stores the day's total as an 'Amount' row in the Kontoauszug table. Both
' paths read bank and account from the same two ribbon editors.
Imports System.IO
Imports System.Data.OleDb
Imports Subsembly.FinTS
Imports Subsembly.Sepa
Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

#Region "Buttons"

    ''' <summary>
    ''' Checks contact, account, statement number and year before any order is built; each failed
    ''' check shows a message and returns without contacting the bank. Then it builds an order in
    ''' the configured format, sends it and, for each returned statement, replaces a matching row
    ''' from this year, writes the file and inserts a new row.
    ''' </summary>
    Private Sub bbi_ekonoauszug_nummer_abrufen_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbi_ekonoauszug_nummer_abrufen.ItemClick
        Dim alleInfo As Boolean = False
        Dim FinContactInfo As FinContact = DirectCast(bei_ekonoauszüge_bankwählen.EditValue, FinContact)
        ' The null-conditional yields Nothing when no bank is selected, instead of throwing.
        Dim BankName As String = FinContactInfo?.ContactName

        Dim BankAccountNumber As String = bei_ekonoauszüge_Kontowählen.EditValue
        ' In VB a Nothing string compares equal to String.Empty, so an unselected bank or account
        ' leaves alleInfo False. And evaluates both sides.
        If BankName <> String.Empty And BankAccountNumber <> String.Empty Then
            alleInfo = True
        End If
        If alleInfo = False Then
            MsgBox("Keine gültiges Konto ausgewählt", MsgBoxStyle.SystemModal)
            Exit Sub
        End If

        ' If the format setting matches none of the three cases below, this keeps the enum's zero
        ' value.
        Dim ExtractFormat As FinAcctStmtFormat
        Try
            If FinContactInfo.ContactName = Nothing Then
                ms_fehler("Kein gültiges Konto ausgewählt")
                Exit Sub
            End If
        Catch ex As Exception
            ms_fehler("Kein gültiges Konto ausgewählt")
            Exit Sub
        End Try


        ' FindAccount can return Nothing; reading AcctHolderName then throws, and the Catch below
        ' treats that as an invalid account.
        Dim accountInfo As FinAcctInfo = FinContactInfo.UPD.FindAccount(BankAccountNumber)
        Try
            If accountInfo.AcctHolderName = Nothing Then
                ms_fehler("Kein gültiges Konto ausgewählt")
                Exit Sub
            End If
        Catch ex As Exception
            ms_fehler("Kein gültiges Konto ausgewählt")
            Exit Sub
        End Try

        ' Both editors must be numeric because CInt converts them later for the order, the queries
        ' and the file name.
        If te_kauszug_nr.EditValue = String.Empty Or IsNumeric(te_kauszug_nr.EditValue) = False Then
            ms_fehler("Bitte alle relevanten Felder füllen!")
            Exit Sub
        End If

        If te_eauszug_jahr.EditValue = String.Empty Or IsNumeric(te_eauszug_jahr.EditValue) = False Then
            ms_fehler("Bitte alle relevanten Felder korrekt füllen!")
            Exit Sub
        End If

        Dim lo_acc As FinAcct = accountInfo.Acct

        Dim builder As New FinAcctStmtBuilder(FinContactInfo)


        ' The same setting string is also stored in the Format column, so rows and the
        ' double-click check use exactly "PDF", "MT940" or "ISO8583".
        Select Case My.Settings.Kontoauszug_format
            Case "PDF"
                ExtractFormat = FinAcctStmtFormat.Pdf
            Case "MT940"
                ExtractFormat = FinAcctStmtFormat.Mt940
            Case "ISO8583"
                ExtractFormat = FinAcctStmtFormat.Iso8583
        End Select

        ' Statement number and year come from the text editors, converted with CInt after the
        ' numeric checks above.
        Dim AcctStmtOrder As FinAcctStmtOrder = builder.Build(lo_acc, ExtractFormat, CInt(te_kauszug_nr.EditValue), CInt(te_eauszug_jahr.EditValue), 0, String.Empty)

        'Der Auftrag wird abgesetzt
        _SendOrder(AcctStmtOrder, FinContactInfo, BankAccountNumber)

        'Setzen der Status-, Textnachricht und Daten
        If AcctStmtOrder.Success Then
            ' One file and one table row are produced per returned statement.
            For t As Integer = 0 To AcctStmtOrder.AcctStmts.Count - 1
                Dim resultAcctStmt As FinAcctStmt = AcctStmtOrder.AcctStmts(t)

                Dim jetzt As Date = Date.Now
                ' A statement number of 0 from the bank falls back to the typed number: typed 5
                ' with StmtNo 0 gives 5, while StmtNo 7 gives 7.
                Dim nummer = If(resultAcctStmt.StmtNo <> 0, resultAcctStmt.StmtNo, CInt(te_kauszug_nr.EditValue))
                Dim Zeitspanne As String
                Dim Pfad As String
                ' Each date is rebuilt from year, month and day to drop the time part, giving text
                ' shaped like "dd.MM.yyyy - dd.MM.yyyy".
                Zeitspanne = New DateTime(resultAcctStmt.FromDate.Year, resultAcctStmt.FromDate.Month, resultAcctStmt.FromDate.Day).ToString("dd.MM.yyyy") + " - " + New DateTime(resultAcctStmt.ToDate.Year, resultAcctStmt.ToDate.Month, resultAcctStmt.ToDate.Day).ToString("dd.MM.yyyy")


                ' Rows match on account, year, number and format, fetched this year. The range runs
                ' from 1 January of the current year to tomorrow, so rows stored with today's
                ' date-only value fall inside it.
                Dim de_datatable As DataTable = access.ACCESSAusführen("Select * from e_Kontoauszug where Nummer = " + nummer.ToString + " and Format = '" + My.Settings.Kontoauszug_format + "' and  Abholdatum BETWEEN #" + Date.Now.Year.ToString + " 01 01# and #" + Date.Now.AddDays(1).ToString("yyyy MM dd") + "# and Kontonummer = ? and Jahr = ?", New OleDbParameter() {New OleDbParameter("@Kontonummer", BankAccountNumber), New OleDbParameter("@Jahr", CInt(te_eauszug_jahr.EditValue))})
                If de_datatable.Rows.Count > 0 Then
                    ' Refetching a number replaces only the same statement of this account.
                    access.ACCESSAusführen("Delete from e_Kontoauszug where Nummer = " + nummer.ToString + " and  Abholdatum BETWEEN #" + Date.Now.Year.ToString + " 01 01# and #" + Date.Now.AddDays(1).ToString("yyyy MM dd") + "# and Format = ? and Kontonummer = ? and Jahr = ?", New OleDbParameter() {New OleDbParameter("@Format", My.Settings.Kontoauszug_format), New OleDbParameter("@Kontonummer", BankAccountNumber), New OleDbParameter("@Jahr", CInt(te_eauszug_jahr.EditValue))})
                End If
                ' Target folder comes from the settings; Path.Combine below joins it with the
                ' generated name.
                Dim ordner = My.Settings.Kontoauszüge_pfad

                ' Produces a name like "Kontoauszug5_2024_1234567_yyyyMMdd.Pdf", using the enum name of
                ' StmtFormat. Fetching the same statement of an account twice on one day targets the same file.
                Pfad = Path.Combine(ordner, "Kontoauszug" + nummer.ToString + "_" + CInt(te_eauszug_jahr.EditValue).ToString + "_" + BankAccountNumber + "_" + Date.Now.ToString("yyyyMMdd") + "." + resultAcctStmt.StmtFormat.ToString)

                ' FileMode.Create overwrites an existing file, so a same-day refetch replaces the
                ' earlier file's contents.
                Using fs = New FileStream(Pfad, FileMode.Create, FileAccess.Write)
                    ' Only Length bytes starting at Offset are written, not the whole underlying
                    ' array.
                    fs.Write(resultAcctStmt.StmtBuffer.Bytes, resultAcctStmt.StmtBuffer.Offset, resultAcctStmt.StmtBuffer.Length)
                End Using

                ' Abholdatum stores the date part of jetzt in the same "yyyy MM dd" form as the
                ' BETWEEN range above, so a later refetch this year finds this row.
                access.ACCESSAusführen("Insert into e_Kontoauszug (Jahr,Nummer,Abholdatum,Pfad,Kontonummer,Format,Zeitspanne) VALUES (" & te_eauszug_jahr.EditValue & "," & nummer.ToString & ",#" & jetzt.ToString("yyyy MM dd") & "#,?,?,'" & My.Settings.Kontoauszug_format & "','" & Zeitspanne & "')", New OleDbParameter() {New OleDbParameter("@Pfad", Pfad), New OleDbParameter("@Kontonummer", BankAccountNumber)})
            Next

            ' Reloaded once after all statements are stored, not per statement.
            gv_e_Kontoauszüge_aktualisieren()
        Else
            MsgBox("Es ist ein Fehler aufgetreten")
        End If
    End Sub

    ''' <summary>
    ''' Loads the selected account's rows ordered by year and number, then hides ID and groups by
    ''' Jahr with all groups expanded. ID stays in the data source because the renumber menu reads
    ''' it from the hidden column.
    ''' </summary>
    Private Sub gv_e_Kontoauszüge_aktualisieren()
        Dim FinContactInfo As FinContact = DirectCast(bei_ekonoauszüge_bankwählen.EditValue, FinContact)
        If FinContactInfo Is Nothing Then Exit Sub
        Dim BankName As String = FinContactInfo.ContactName
        Dim BankAccountNumber As String = bei_ekonoauszüge_Kontowählen.EditValue

        ' A Nothing account value is passed as an empty string so the parameter always has a
        ' value.
        gc_e_auszüge.DataSource = access.ACCESSAusführen("Select ID,Jahr,Nummer,Zeitspanne,Format,Abholdatum,Pfad from e_Kontoauszug where Kontonummer=? order by Jahr,Nummer", New OleDbParameter() {New OleDbParameter("@Kontonummer", If(BankAccountNumber, String.Empty))})
        gv_e_auszüge.Columns("ID").Visible = False
        gv_e_auszüge.Columns("Jahr").Group()
        gv_e_auszüge.ExpandAllGroups()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Uses only the first selected row. A negative handle is a group row, which has no Format or
    ''' Pfad cell, so it is rejected.
    ''' </summary>
    Private Sub gv_e_auszüge_DoubleClick(sender As Object, e As EventArgs) Handles gv_e_auszüge.DoubleClick
        Dim index() As Integer = gv_e_auszüge.GetSelectedRows
        If index.Length = 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        Else
            If index(0) < 0 Then
                ms_fehler("Bitte einen Datensatz auswählen")
                Exit Sub
            End If
        End If

        Dim format As String = gv_e_auszüge.GetRowCellValue(index(0), "Format").ToString
        ' Compares with the exact setting value stored at fetch time; MT940 files go to the viewer
        ' form, all others to the shell.
        If format = "MT940" Then
            Dim mt940_form As New MT940_darstellen
            mt940_form.mt940_datei = gv_e_auszüge.GetRowCellValue(index(0), "Pfad").ToString
            mt940_form.Show()
        Else
            Dim filename As String = gv_e_auszüge.GetRowCellValue(index(0), "Pfad").ToString
            If File.Exists(filename) Then
                ' Process.Start on a file path opens it with the program associated with its
                ' extension, e.g. ".Pdf".
                Process.Start(filename)
            Else
                MsgBox("Die Datei exestiert nicht mehr.", MsgBoxStyle.Critical)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The context menu appears at the cursor only on a right click with at least one row selected;
    ''' any exception is ignored.
    ''' </summary>
    Private Sub gv_e_auszüge_MouseUp(sender As Object, e As MouseEventArgs) Handles gv_e_auszüge.MouseUp
        If e.Button = MouseButtons.Right Then
            Try
                Dim index() As Integer = gv_e_auszüge.GetSelectedRows
                If index.Length = 0 Then Exit Sub
                cms_e_auszüge.Show(Cursor.Position)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same open behaviour as the non-MT940 branch of the double-click, for the first selected row.
    ''' </summary>
    Private Sub ÖffnenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ÖffnenToolStripMenuItem.Click
        Dim index() As Integer = gv_e_auszüge.GetSelectedRows
        If index(0) < 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
        Else
            Dim filename As String = gv_e_auszüge.GetRowCellValue(index(0), "Pfad").ToString
            If File.Exists(filename) Then
                Process.Start(filename)
            Else
                MsgBox("Die Datei exestiert nicht mehr.", MsgBoxStyle.Critical)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks for a new number with "1" as default; Cancel returns an empty string, which fails
    ''' TryParse and exits without changes. The row is updated by its ID and the grid reloaded.
    ''' </summary>
    Private Sub NummerÄndernToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NummerÄndernToolStripMenuItem.Click
        Dim index() As Integer = gv_e_auszüge.GetSelectedRows
        If index(0) < 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
        Else
            Dim id As String = gv_e_auszüge.GetRowCellValue(index(0), "ID").ToString
            Dim Wert As String = InputBox("Welche Nummer ist dieser Kontoauszug?", "Nummer des Kontoauszuges", "1")
            Dim neueNummer As Integer
            If Not Integer.TryParse(Wert, neueNummer) Then Exit Sub
            access.ACCESSAusführen("Update e_Kontoauszug set Nummer =" + neueNummer.ToString + " where ID=" + id)
            gv_e_Kontoauszüge_aktualisieren()
        End If
    End Sub

    ''' <summary>
    ''' When focus would move to a negative handle, it is put back on the previous row.
    ''' </summary>
    Private Sub gv_über_offen_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles gv_über_offen.FocusedRowChanged
        Dim view As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)

        ' If the selection is being cleared, restore the focus.
        If e.FocusedRowHandle < 0 Then
            ' Integer.MinValue is the grid's invalid row handle, meaning there was no previous
            ' row, so row 0 is focused instead.
            view.FocusedRowHandle = If(e.PrevFocusedRowHandle = Integer.MinValue, 0, e.PrevFocusedRowHandle)
        End If
    End Sub

    ''' <summary>
    ''' Same focus rule as gv_über_offen, applied to GridView2.
    ''' </summary>
    Private Sub GridView2_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridView2.FocusedRowChanged
        Dim view As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)

        ' If the selection is being cleared, restore the focus.
        If e.FocusedRowHandle < 0 Then
            view.FocusedRowHandle = If(e.PrevFocusedRowHandle = Integer.MinValue, 0, e.PrevFocusedRowHandle)
        End If
    End Sub

    ''' <summary>
    ''' Same focus rule as gv_über_offen, applied to GridView4.
    ''' </summary>
    Private Sub GridView4_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridView4.FocusedRowChanged
        Dim view As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)

        ' If the selection is being cleared, restore the focus.
        If e.FocusedRowHandle < 0 Then
            view.FocusedRowHandle = If(e.PrevFocusedRowHandle = Integer.MinValue, 0, e.PrevFocusedRowHandle)
        End If
    End Sub

    ''' <summary>
    ''' Same focus rule as gv_über_offen, applied to GridView6.
    ''' </summary>
    Private Sub GridView6_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridView6.FocusedRowChanged
        Dim view As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)

        ' If the selection is being cleared, restore the focus.
        If e.FocusedRowHandle < 0 Then
            view.FocusedRowHandle = If(e.PrevFocusedRowHandle = Integer.MinValue, 0, e.PrevFocusedRowHandle)
        End If
    End Sub

    Private Sub Button14_Click_1(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Even row handles get a light grey background; odd rows keep the default. Exceptions leave
    ''' the row unstyled.
    ''' </summary>
    Private Sub GridView5_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles GridView5.RowStyle
        Try
            If e.RowHandle Mod 2 = 0 Then
                e.Appearance.BackColor = Color.FromArgb(233, 233, 233)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With BCI_verwaltung checked, a row takes the colour of the first entry in lo_Kategorien
    ''' whose Name equals its Kategorie cell. The alternating grey applies only when no category
    ''' colour was set.
    ''' </summary>
    Private Sub GridView3_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles GridView3.RowStyle
        Try
            Dim farbe_gesetzt As Boolean = False
            If BCI_verwaltung.Checked Then
                Dim Kategorie As String = String.Empty
                ' A DBNull category stays an empty string, so the category lookup is skipped for
                ' that row.
                If IsDBNull(GridView3.GetRowCellValue(e.RowHandle, "Kategorie")) = False Then
                    Kategorie = GridView3.GetRowCellValue(e.RowHandle, "Kategorie")
                End If

                If Kategorie <> String.Empty Then
                    For Each x_Kategorie In lo_Kategorien
                        If x_Kategorie.Name = Kategorie Then
                            e.Appearance.BackColor = Color.FromArgb(x_Kategorie.Farbe)
                            farbe_gesetzt = True
                            Exit For
                        End If
                    Next
                End If
            End If

            If e.RowHandle Mod 2 = 0 And (farbe_gesetzt = False) Then
                e.Appearance.BackColor = Color.FromArgb(233, 233, 233)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub NavBarItem37_LinkClicked(sender As Object, e As DevExpress.XtraNavBar.NavBarLinkEventArgs)

    End Sub


#End Region


    ''' <summary>
    ''' Clears the text box, checks the selection, builds and sends a portfolio-list order, then
    ''' prints and stores the result. Exceptions are shown in a message box, and Finally resets the
    ''' cursor and re-enables the form on every outcome.
    ''' </summary>
    Private Sub Depotauszug_anfordern()

        statementTextBox.Clear()

        ' Kontaktinformationen holen
        Dim FinContactInfo As FinContact = DirectCast(bei_ekonoauszüge_bankwählen.EditValue, FinContact)

        ' With no contact selected, reading ContactName throws; the empty Catch leaves BankName
        ' empty so the check below stops.
        Dim BankName As String = String.Empty
        Try
            BankName = FinContactInfo.ContactName
        Catch ex As Exception

        End Try

        Dim BankAccountNumber As String = String.Empty
        Try
            ' A Nothing EditValue assigns Nothing, which still compares equal to String.Empty in
            ' the check below.
            BankAccountNumber = bei_ekonoauszüge_Kontowählen.EditValue
        Catch ex As Exception

        End Try

        If BankName = String.Empty Then
            ms_fehler("Bitte ein gültiges Konto auswählen")
            Exit Sub
        End If
        If BankAccountNumber = String.Empty Then
            ms_fehler("Bitte ein gültiges Konto auswählen")
            Exit Sub
        End If


        ' Kontoinformationen holen
        Dim accountInfo As FinAcctInfo = FinContactInfo.UPD.FindAccount(BankAccountNumber)
        Dim PortfListBuilder As New FinPortfListBuilder(FinContactInfo)

        Try
            ' An account not found by FindAccount makes accountInfo Nothing, so .Acct throws and
            ' the Catch shows the exception.
            Dim listOrder As FinPortfListOrder = PortfListBuilder.Build(accountInfo.Acct)

            ' Der Auftrag wird abgesetzt.
            _SendOrder(listOrder, FinContactInfo, BankAccountNumber)

            ' When the bank returns no securities list, nothing is printed or stored, but
            ' Übersicht still runs.
            Dim SoH = listOrder.PortfSecuritiesList
            If SoH Is Nothing = False Then

                statementTextBox.AppendText(_MakePageNumberLine(SoH))
                statementTextBox.AppendText(vbCrLf)

                statementTextBox.AppendText(_MakeSecuritiesAccountLine(SoH))
                statementTextBox.AppendText(vbCrLf)

                statementTextBox.AppendText(_MakeTotalValueLine(SoH))
                statementTextBox.AppendText(vbCrLf)

                ' Removes today's total-value row for this account first, so there is at most one
                ' 'Amount' row per account per day.
                access.ACCESSAusführen("Delete from Kontoauszug where EntryDate = '" + DateTime.Now.ToString("dd.MM.yyyy") + "' and Geprüft = 'Amount' and AcctNo = ?", New OleDbParameter() {New OleDbParameter("@AcctNo", BankAccountNumber)})

                ' The decimal point becomes a comma, e.g. "1234.56" to "1234,56"; text already
                ' using a comma stays unchanged.
                Dim gesamtwert As String = SoH.TotalValue.ToString
                ' The row is stored with today's date as EntryDate and ValueDate, 'Amount' as
                ' purpose, text and Geprüft, and the account number in both AcctNo and
                ' AccountIdentification. The Delete above relies on EntryDate and Geprüft matching
                ' exactly this format.
                access.ACCESSAusführen("insert into Kontoauszug ( EntryDate, ValueDate, Betrag, AcctNo, PaymtPurpose, EntryText,AccountIdentification,Geprüft) Values ('" + DateTime.Now.ToString("dd.MM.yyyy") + "','" + DateTime.Now.ToString("dd.MM.yyyy") + "','" + gesamtwert.Replace(".", ",") + "',?,'Amount','Amount',?,'Amount')", New OleDbParameter() {New OleDbParameter("@AcctNo", BankAccountNumber), New OleDbParameter("@AccountIdentification", BankAccountNumber)})

                ' The count is converted to Boolean, so any non-zero count prints the column
                ' header once.
                If (SoH.NumberOfFinancialInstruments) Then
                    statementTextBox.AppendText(_MakeFinancialInstrumentLineHeader())
                End If

                ' Enumerating SoH yields each holding, and each one gets its own text block.
                For Each theFinancialInstrument As Subsembly.Swift.SwiftStatementOfHoldingsFinancialInstrument In SoH
                    statementTextBox.AppendText(_MakeFinancialInstrumentLine(theFinancialInstrument))
                Next
            End If

            Übersicht()

        Catch ex As System.Exception
            MessageBox.Show(ex.ToString, "Exception")
        Finally
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End Try

    End Sub

#Region "Ressigen interne Funktionen von Subsembly"
    ''' <summary>
    ''' Builds text like "Seite:1 / einzige Seite" plus CRLF; a continuation indicator outside the
    ''' three cases adds no suffix.
    ''' </summary>
    Private Function _MakePageNumberLine(ByVal aStatementOfHoldings As Subsembly.Swift.SwiftStatementOfHoldings) As String
        Diagnostics.Debug.Assert(aStatementOfHoldings IsNot Nothing)

        Dim sb As New System.Text.StringBuilder()

        sb.Append("Seite:")
        sb.Append(aStatementOfHoldings.PageNumber.ToString)

        Select Case aStatementOfHoldings.ContinuationIndicator
            Case Subsembly.Swift.SwiftStatementOfHoldingsContinuationIndicator.Only
                sb.Append(" / einzige Seite")
            Case Subsembly.Swift.SwiftStatementOfHoldingsContinuationIndicator.More
                sb.Append(" / es folgen weitere Seiten")
            Case Subsembly.Swift.SwiftStatementOfHoldingsContinuationIndicator.Last
                sb.Append(" / letzte Seite")
        End Select

        sb.Append(vbCrLf)

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Produces "Depotkonto:" with the account number, a space, then "Depotbankcode:" with the bank
    ''' code and CRLF.
    ''' </summary>
    Private Function _MakeSecuritiesAccountLine(ByVal aStatementOfHoldings As Subsembly.Swift.SwiftStatementOfHoldings) As String
        Diagnostics.Debug.Assert(aStatementOfHoldings IsNot Nothing)

        Dim sb As New System.Text.StringBuilder()

        sb.Append("Depotkonto:")
        sb.Append(aStatementOfHoldings.SecuritiesAccountNumber)
        sb.Append(" ")

        sb.Append("Depotbankcode:")
        sb.Append(aStatementOfHoldings.SecuritiesBankCode)

        sb.Append(vbCrLf)

        Return sb.ToString()
    End Function


    ''' <summary>
    ''' Each holding becomes four lines: packed name, number/quantity/price row, value row, and a
    ''' blank separator. Column widths match the header so values line up under it.
    ''' </summary>
    Private Function _MakeFinancialInstrumentLine(ByVal aFinancialInstrument As Subsembly.Swift.SwiftStatementOfHoldingsFinancialInstrument) As String
        Diagnostics.Debug.Assert(aFinancialInstrument IsNot Nothing)

        ' WKN is preferred and ISIN used only when WKN is Nothing, right-aligned in 12 characters
        ' to match the 12-dash column.
        Dim securityNumber = String.Format("{0,12}", If(aFinancialInstrument.WKN Is Nothing, aFinancialInstrument.ISIN, aFinancialInstrument.WKN))
        ' 16 characters, a space and a 3-character unit make 20, the width of the second column;
        ' "STK" stands in as the unit when no quantity currency is given.
        Dim quantity = String.Format("{0,16} {1,3}", aFinancialInstrument.Quantity, If(aFinancialInstrument.QuantityCurrency IsNot Nothing, aFinancialInstrument.QuantityCurrency, "STK"))
        ' A percentage price shows "%", any other price type shows its currency.
        Dim price = String.Format("{0,16:N2} {1,3}", aFinancialInstrument.Price, If(aFinancialInstrument.PriceType = Subsembly.Swift.SwiftPriceType.Percentage, "%", aFinancialInstrument.PriceCurrency))
        Dim holdingValue = String.Format("{0,16:N2} {1,3}", aFinancialInstrument.HoldingValue, aFinancialInstrument.HoldingCurrency)

        Dim sb As New System.Text.StringBuilder()

        sb.Append(aFinancialInstrument.SecurityName.Pack())
        sb.Append(vbCrLf)

        sb.Append(securityNumber)
        sb.Append("  ")
        sb.Append(quantity)
        sb.Append("  ")
        sb.Append(price)
        sb.Append(vbCrLf)

        sb.Append("    Kurswert")
        sb.Append("  ")
        ' 20 spaces skip the quantity column: 12 + 2 + 20 + 2 puts the holding value at column 36,
        ' the same start as the price.
        sb.Append(New System.String(" "c, 20))
        sb.Append("  ")
        sb.Append(holdingValue)
        sb.Append(vbCrLf)
        sb.Append(vbCrLf)

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Column titles and dashes are 12, 20 and 20 characters wide with two-space gaps, matching the
    ''' instrument lines.
    ''' </summary>
    Private Function _MakeFinancialInstrumentLineHeader() As String
        Dim sb As New System.Text.StringBuilder()

        sb.Append("    WKN/ISIN")
        sb.Append("  ")
        sb.Append("     Anzahl/Nominale")
        sb.Append("  ")
        sb.Append("            Kurs    ")
        sb.Append(vbCrLf)

        sb.Append((New String("-"c, 12)))
        sb.Append("  ")
        sb.Append((New String("-"c, 20)))
        sb.Append("  ")
        sb.Append((New String("-"c, 20)))
        sb.Append(vbCrLf)

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Adds the total and currency only when a currency is present; otherwise only CRLF is
    ''' returned, which prints a blank line.
    ''' </summary>
    Private Function _MakeTotalValueLine(ByVal aSwiftStatementOfHoldings As Subsembly.Swift.SwiftStatementOfHoldings) As String
        Diagnostics.Debug.Assert(aSwiftStatementOfHoldings IsNot Nothing)

        Dim sb As New System.Text.StringBuilder()

        If aSwiftStatementOfHoldings.TotalValueCurrency IsNot Nothing Then
            sb.Append("Gesamtwert des Depots:")
            sb.Append(aSwiftStatementOfHoldings.TotalValue)
            sb.Append(" ")
            sb.Append(aSwiftStatementOfHoldings.TotalValueCurrency)
        End If

        sb.Append(vbCrLf)

        Return sb.ToString()
    End Function
#End Region

    Private Sub DropDownButton1_Click(sender As Object, e As EventArgs)
        Kontoauszüge_holen()
    End Sub

    Private Sub BarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        sepa_daueraufträge()
    End Sub

    Private Sub BarButtonItem3_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Kontoauszüge_holen()
    End Sub

    ''' <summary>
    ''' Starts the portfolio request from the ribbon button.
    ''' </summary>
    Private Sub BarButtonItem2_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem2.ItemClick
        Depotauszug_anfordern()
    End Sub

    ''' <summary>
    ''' Opens the first selected row in the MT940 viewer only when its Format is "MT940"; rows in
    ''' other formats are left alone.
    ''' </summary>
    Private Sub MT940DarstellenToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim index() As Integer = gv_e_auszüge.GetSelectedRows
        If index.Length = 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        Else
            If index(0) < 0 Then
                ms_fehler("Bitte einen Datensatz auswählen")
                Exit Sub
            End If
        End If

        Dim format As String = gv_e_auszüge.GetRowCellValue(index(0), "Format").ToString
        If format = "MT940" Then
            Dim mt940_form As New MT940_darstellen
            mt940_form.mt940_datei = gv_e_auszüge.GetRowCellValue(index(0), "Pfad").ToString
            mt940_form.Show()
        End If

    End Sub

    Private Sub cb_erweitert_CheckedChanged(sender As Object, e As EventArgs)

    End Sub
End Class
