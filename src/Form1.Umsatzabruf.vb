' Fetches FinTS account statements for the bank contact and account picked in the ribbon, and
' manages the open-transfer grid, printing and file-type registration. statementButton_Click and
' Kontoauszüge_holen build a movements order for the chosen period and pass it to _SendOrder. Both
' then parse the returned MT940 data with Swift9xxBase. Kontoauszüge_holen hands the messages to
' Kontoauszuege_in_form, which fills the statement text and a DataTable shared by two grids, and
' stores the messages in form fields for later use. The bankname_* helpers search the synchronised
' contacts in fcf for an account number or IBAN.
Imports DevExpress.XtraGrid.Columns

Imports Subsembly.FinTS
Imports Subsembly.Swift

Imports System.Security.Cryptography
Imports System.Data.OleDb

Imports DevExpress.XtraSplashScreen
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Views.Base
Imports System.ComponentModel
Imports DevExpress.XtraEditors


Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    ''' <summary>
    ''' Shows only the booked lines of the first MT940 message in statementTextBox, with no grid
    ''' output. Kontoauszüge_holen does the same request with more output.
    ''' </summary>
    Private Sub statementButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' A null selection makes bank.ContactName throw; the empty Catch then leaves bank_ empty,
        ' and that is caught by the check below.
        Dim bank As FinContact = bei_ekonoauszüge_bankwählen.EditValue
        Dim bank_ As String = String.Empty
        Try
            bank_ = bank.ContactName
        Catch ex As Exception

        End Try
        Dim konto As String = String.Empty
        Try
            konto = bei_ekonoauszüge_Kontowählen.EditValue
        Catch ex As Exception

        End Try
        ' In Visual Basic, a Nothing string compares equal to String.Empty, so a missing account
        ' string also fails this check.
        If bank_ = String.Empty Then
            ms_fehler("Bitte ein gültiges Konto auswählen")
        Else
            If konto = String.Empty Then
                ms_fehler("Bitte ein gültiges Konto auswählen")
            Else
                ' An Exit Sub inside this Try still runs the Finally block, so the cursor and the
                ' form's Enabled state are reset on every early return.
                Try
                    Me.Cursor = Cursors.WaitCursor
                    Me.Enabled = False
                    Me.statementTextBox.Text = Nothing
                    Dim start As New SwiftDate
                    Dim ende As New SwiftDate

                    ' If no period is checked, start and ende stay as default-constructed
                    ' SwiftDate values when they are passed to Build.
                    If bci_kontoauszüge_zeitraum.Checked = True Then
                        start = New SwiftDate(bei_kontoauszüge_datum_start.EditValue)
                        ende = New SwiftDate(bei_kontoauszüge_datum_ende.EditValue)
                    End If
                    Try
                        If bank.ContactName = Nothing Then
                            'fehlermeldung
                            ms_fehler("Kein gültiges Konto ausgewählt")
                            Exit Sub
                        End If
                    Catch ex As Exception
                        ms_fehler("Kein gültiges Konto ausgewählt")
                        Exit Sub
                    End Try
                    Dim acctinfo As FinAcctInfo
                    ' Looks up the chosen account string in the contact's UPD. If nothing is
                    ' found, acctinfo.AcctHolderName throws, and the Catch below turns that into
                    ' the same error message.
                    acctinfo = bank.UPD.FindAccount(konto)
                    Try
                        If acctinfo.AcctHolderName = Nothing Then
                            'Fehlermedung
                            ms_fehler("Kein gültiges Konto ausgewählt")
                            Exit Sub
                        End If
                    Catch ex As Exception
                        ms_fehler("Kein gültiges Konto ausgewählt")
                        Exit Sub
                    End Try
                    Dim acct As FinAcct
                    acct = acctinfo.Acct()
                    Dim builder As New FinAcctMvmtsSpecifiedPeriodBuilder(bank)

                    Dim mvmts As FinAcctMvmtsSpecifiedPeriod

                    ' The order is built first and given to _SendOrder. BookedTrans is read from
                    ' the same order object only after that call returns.
                    mvmts = builder.Build(acct, False, start, ende, 0, Nothing)
                    _SendOrder(mvmts, bank, konto)

                    ' Starts as an empty array, so Count is 0 and nothing is written when the
                    ' order returned no booked transactions.
                    Dim aMT940() As Swift9xxBase = New Swift9xxBase() {}

                    If Not mvmts.BookedTrans Is Nothing Then
                        aMT940 = Swift9xxBase.ReadAllMessages(mvmts.BookedTrans, 940)
                    End If
                    If aMT940.Count > 0 Then
                        statementTextBox.Text = "Datum  Wert  Informationen                    Betrag EUR" & ControlChars.CrLf
                        statementTextBox.AppendText(ControlChars.CrLf)

                        ' Only aMT940(0) is read; statement lines in any later MT940 message are
                        ' not shown here.
                        For Each lne_ As SwiftStatementLine In aMT940(0).StatementLines
                            statementTextBox.AppendText(_FormatStatementLine(lne_))
                            statementTextBox.AppendText("___________________________________________________________")
                            statementTextBox.AppendText(ControlChars.CrLf)
                            statementTextBox.AppendText("")
                        Next
                    End If
                Catch ex As SwiftException
                    ' SwiftException is caught before Exception so parse errors show their code,
                    ' line and field. The field is shown as "n/a" when it is null.
                    MessageBox.Show(String.Format("Swift Error {0} at Line {1} Field was:" & ControlChars.Lf & ControlChars.Lf & "{2}", ex.Code, ex.Line, If(ex.Field Is Nothing, "n/a", ex.Field.ToString())), "Swift Exception")
                Catch ex As Exception
                    MessageBox.Show(ex.ToString(), "Exception")
                Finally
                    Me.Cursor = Cursors.Arrow
                    Me.Enabled = True
                End Try
            End If
        End If


    End Sub

    ''' <summary>
    ''' Prints only if the dialog is confirmed. The chosen printer settings are copied onto
    ''' PrintDocument1 before Print starts.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs)
        If Me.PrintDialog1.ShowDialog() = DialogResult.OK Then

            Me.PrintDocument1.PrinterSettings = PrintDialog1.PrinterSettings
            Me.PrintDocument1.Print()
        End If
    End Sub


    ''' <summary>
    ''' Estimates the height of a text block of measured size S printed into width B, scaling height
    ''' by the number of widths it overflows. Example: S = 300×20, B = 100 gives (300/100)×20 = 60.
    ''' S = 80×20 gives 20.
    ''' </summary>
    Public Function Ausgabenhöhe(ByVal S As SizeF, ByVal B As Double) As Double
        If S.Width > B Then
            Ausgabenhöhe = (S.Width / B) * S.Height
        Else
            Ausgabenhöhe = S.Height
        End If
    End Function

    ''' <summary>
    ''' Writes the extension key (type name, text/plain content type, text perceived type, ShellNew
    ''' with Nullfile), then the type key with an open command and a default icon under
    ''' HKEY_CLASSES_ROOT. Returns True only if every write succeeds. Keys written before a failure
    ''' stay in the registry.
    ''' </summary>
    Private Function Registerfile(ByVal endung As String, ByVal namedesdateityps As String, ByVal pfadzuprogramm As String, ByVal pfadzuicon As String) As Boolean
        Try

            Dim pKEY As Microsoft.Win32.RegistryKey
            Dim shell As String = endung & "\ShellNew"
            pKEY = My.Computer.Registry.ClassesRoot.CreateSubKey(endung)
            pKEY.SetValue(String.Empty, namedesdateityps)
            pKEY.SetValue("Content Type", "text/plain")
            pKEY.SetValue("PerceivedType", "text")
            pKEY.Close()
            pKEY = My.Computer.Registry.ClassesRoot.CreateSubKey(shell)
            pKEY.SetValue("Nullfile", String.Empty)
            pKEY.Close()
            Dim name3 As String = namedesdateityps & "\shell\open\command"
            Dim name5 As String = namedesdateityps & "\DefaultIcon"
            ' The program path is quoted so paths with spaces work, and " %1" passes the opened
            ' file's path as the argument.
            Dim pfadtoexe As String = """" & pfadzuprogramm & """" & " %1"
            Dim pfadtoico As String = """" & pfadzuicon & """"

            pKEY = My.Computer.Registry.ClassesRoot.CreateSubKey(namedesdateityps)
            pKEY.SetValue(String.Empty, namedesdateityps)
            Dim shell_ As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(name3)
            shell_.SetValue(String.Empty, pfadtoexe)
            Dim ico_ As Microsoft.Win32.RegistryKey
            ico_ = My.Computer.Registry.ClassesRoot.CreateSubKey(name5)
            ico_.SetValue(String.Empty, pfadtoico)
            ' pKEY now refers to the type key; the extension keys opened earlier were closed
            ' before it was reassigned.
            pKEY.Close() : shell_.Close() : ico_.Close()
            Registerfile = True
        Catch ex As Exception
            Registerfile = False

        End Try

    End Function

    ''' <summary>
    ''' These three handlers select tab pages 0, 1 and 2 whenever the navigation bar computes the
    ''' client height of the matching group.
    ''' </summary>
    Private Sub über1_CalcGroupClientHeight(sender As Object, e As DevExpress.XtraNavBar.NavBarCalcGroupClientHeightEventArgs)
        XtraTabControlme.SelectedTabPageIndex = 0
    End Sub

    Private Sub übe2_CalcGroupClientHeight(sender As Object, e As DevExpress.XtraNavBar.NavBarCalcGroupClientHeightEventArgs)
        XtraTabControlme.SelectedTabPageIndex = 1
    End Sub

    Private Sub übe3_CalcGroupClientHeight(sender As Object, e As DevExpress.XtraNavBar.NavBarCalcGroupClientHeightEventArgs)
        XtraTabControlme.SelectedTabPageIndex = 2
    End Sub

    Private Sub NavBarItem3_LinkClicked(sender As Object, e As DevExpress.XtraNavBar.NavBarLinkEventArgs)
    End Sub

    Private Sub NavBarItem1_LinkClicked(sender As Object, e As DevExpress.XtraNavBar.NavBarLinkEventArgs)
    End Sub

    ''' <summary>
    ''' Deletes the selected open transfers from the Bank table by ID after a confirmation prompt,
    ''' then reloads the grid.
    ''' </summary>
    Private Sub NavBarItem2_LinkClicked(sender As Object, e As DevExpress.XtraNavBar.NavBarLinkEventArgs)

        If gv_über_offen.SelectedRowsCount = 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
        Else
            Dim selectedRows As Integer() = gv_über_offen.GetSelectedRows()
            ' Only the first selected handle is checked. A negative DevExpress row handle is a
            ' group row, which has no ID cell to delete.
            If selectedRows(0) < 0 Then
                ms_fehler("Bitte einen Datensatz auswählen")
            Else
                ' Every selected row is deleted.
                If MsgBox("Wollen sie wirklich ihre Auswahl löschen?", MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal) = MsgBoxResult.Yes Then
                    For Each row In selectedRows
                        ' The ID is passed as a positional OleDb parameter that fills the single
                        ' "?" in the delete statement.
                        Dim idParameter As New OleDbParameter("@id", OleDbType.Integer)
                        idParameter.Value = gv_über_offen.GetRowCellValue(row, "ID")
                        access.ACCESSAusführen("delete from Bank where id = ?", idParameter)
                    Next
                End If

                ' The grid is reloaded whatever the answer was, with the columns and the open
                ' transfers (debit_remitt = 4) that laden shows.
                gc_über_offen.DataSource = access.ACCESSAusführen("Select ID,empName as An_Name,empaccnr as An_IBAN,empblz as An_BIC,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,Terminausführung,execute_date as Ausführungsdatum,debit_remitt from Bank where debit_remitt = 4")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Passes the names of the ID and debit_remitt columns, which the open-transfer query also
    ''' selects, to ausblenden after daten_auswählen runs.
    ''' </summary>
    Private Sub NavBarItem5_LinkClicked(sender As Object, e As DevExpress.XtraNavBar.NavBarLinkEventArgs)
        daten_auswählen("über")
        ausblenden("ID")
        ausblenden("debit_remitt")
    End Sub

    Private Sub NavBarItem4_LinkClicked(sender As Object, e As DevExpress.XtraNavBar.NavBarLinkEventArgs)
    End Sub

    ''' <summary>
    ''' Cursor.Current is set again on every mouse move over the picture.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs)
        Cursor.Current = Cursors.Hand
    End Sub
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub PictureBox2_MouseMove(sender As Object, e As MouseEventArgs)
        Cursor.Current = Cursors.Hand
    End Sub

    Private Sub NavBarItem7_LinkClicked(sender As Object, e As DevExpress.XtraNavBar.NavBarLinkEventArgs)
    End Sub

    ''' <summary>
    ''' Fetches both booked and pending (non-booked) transactions for the selected account and
    ''' period. Writes them as text to statementTextBox and as rows to GridControl9 and
    ''' GridControl10. Validation and order building follow statementButton_Click.
    ''' </summary>
    Private Sub Kontoauszüge_holen()

        Dim bank As FinContact = bei_ekonoauszüge_bankwählen.EditValue
        Dim bank_ As String = String.Empty
        Try
            bank_ = bank.ContactName
        Catch ex As Exception

        End Try
        Dim konto As String = String.Empty
        Try
            konto = bei_ekonoauszüge_Kontowählen.EditValue
        Catch ex As Exception

        End Try
        If bank_ = String.Empty Then
            ms_fehler("Bitte ein gültiges Konto auswählen")
        Else
            If konto = String.Empty Then
                ms_fehler("Bitte ein gültiges Konto auswählen")
            Else

                Try
                    Me.Cursor = Cursors.WaitCursor
                    Me.Enabled = False
                    Me.statementTextBox.Text = Nothing
                    Dim start As New SwiftDate
                    Dim ende As New SwiftDate

                    If bci_kontoauszüge_zeitraum.Checked = True Then
                        start = New SwiftDate(bei_kontoauszüge_datum_start.EditValue)
                        ende = New SwiftDate(bei_kontoauszüge_datum_ende.EditValue)
                    End If
                    Try
                        If bank.ContactName = Nothing Then
                            'fehlermeldung
                            ms_fehler("Kein gültiges Konto ausgewählt")
                            Exit Sub
                        End If
                    Catch ex As Exception
                        ms_fehler("Kein gültiges Konto ausgewählt")
                        Exit Sub
                    End Try
                    Dim acctinfo As FinAcctInfo
                    acctinfo = bank.UPD.FindAccount(konto)
                    Try
                        If acctinfo.AcctHolderName = Nothing Then
                            'Fehlermedung
                            ms_fehler("Kein gültiges Konto ausgewählt")
                            Exit Sub
                        End If
                    Catch ex As Exception
                        ms_fehler("Kein gültiges Konto ausgewählt")
                        Exit Sub
                    End Try
                    Dim acct As FinAcct
                    acct = acctinfo.Acct()
                    Dim builder As New FinAcctMvmtsSpecifiedPeriodBuilder(bank)

                    Dim mvmts As FinAcctMvmtsSpecifiedPeriod

                    mvmts = builder.Build(acct, False, start, ende, 0, Nothing)
                    _SendOrder(mvmts, bank, konto)

                    Dim aMT940() As Swift9xxBase
                    Dim avMT940() As Swift9xxBase
                    Dim gebuchte_umsätze As SwiftStatementReader = mvmts.BookedTrans
                    Dim vorgemerkte_umsätze As SwiftStatementReader = mvmts.NonbookedTrans
                    ' The column order here must match the argument order of dt.Rows.Add in
                    ' Kontoauszuege_in_form. Only Betrag is typed Double, so it can take the "c2"
                    ' currency format below.
                    Dim dt As New DataTable
                    dt.Columns.Add("Eintragsdatum")
                    dt.Columns.Add("Ausführdatum")
                    dt.Columns.Add("Aktion")
                    dt.Columns.Add("Kontonummer") 'account number
                    dt.Columns.Add("BLZ") 'bank number
                    dt.Columns.Add("Name")
                    dt.Columns.Add("Verwendungszweck")
                    dt.Columns.Add("Betrag '+'")
                    dt.Columns.Add("Betrag '-'")
                    dt.Columns.Add("Betrag", GetType(Double))

                    ' aMT940 stays Nothing when there are no booked transactions. In that case the
                    ' whole display block below is skipped, even if pending transactions exist.
                    aMT940 = Nothing
                    If Not gebuchte_umsätze Is Nothing Then
                        aMT940 = Swift9xxBase.ReadAllMessages(gebuchte_umsätze, 940)
                    End If
                    If Not vorgemerkte_umsätze Is Nothing Then
                        avMT940 = Swift9xxBase.ReadAllMessages(vorgemerkte_umsätze, 940)
                    End If
                    If Not aMT940 Is Nothing Then
                        ' The booked messages are kept in form fields for other code. The
                        ' background worker is started only while bgw_fertig is set, because
                        ' RunWorkerAsync throws when the worker is already busy.
                        Global_aMT940 = aMT940
                        auszüge_geholt = True
                        kauszüge_drucken = aMT940
                        If bgw_fertig Then
                            bgw.RunWorkerAsync(aMT940)
                        End If

                        DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(Me, GetType(WaitForm1), False, False, False)

                        Dim tb_kontoauszüge As String = String.Empty
                        ' With BCI_verwaltung checked, no text is built at all: neither the header
                        ' nor the per-line text in Kontoauszuege_in_form.
                        If BCI_verwaltung.Checked = False Then
                            tb_kontoauszüge = "Datum  Wert  Informationen                    Betrag EUR" & ControlChars.CrLf
                            tb_kontoauszüge = tb_kontoauszüge & ControlChars.CrLf
                            tb_kontoauszüge = tb_kontoauszüge & "___________________________________________________________________"
                            tb_kontoauszüge = tb_kontoauszüge & ControlChars.CrLf
                        End If


                        ' tb_kontoauszüge is passed ByRef, so the text for the booked lines is
                        ' added to it. The same DataTable comes back and is filled further by the
                        ' pending-transaction pass.
                        dt = Kontoauszuege_in_form(aMT940, tb_kontoauszüge, dt)
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Breite Grid Ansicht vor...")
                        ' Pending transactions are added after a "Vorgemerkte Umsätze" heading in
                        ' the text, as extra rows in the same table.
                        If Not IsNothing(avMT940) Then
                            tb_kontoauszüge = tb_kontoauszüge & ControlChars.CrLf
                            tb_kontoauszüge = tb_kontoauszüge & ControlChars.CrLf
                            tb_kontoauszüge = tb_kontoauszüge & "Vorgemerkte Umsätze"
                            tb_kontoauszüge = tb_kontoauszüge & ControlChars.CrLf
                            tb_kontoauszüge = tb_kontoauszüge & "___________________________________________________________________"
                            tb_kontoauszüge = tb_kontoauszüge & ControlChars.CrLf
                            dt = Kontoauszuege_in_form(avMT940, tb_kontoauszüge, dt)

                        End If

                        statementTextBox.Text = tb_kontoauszüge
                        ' Moves the caret to the end and scrolls there, so the last lines written
                        ' are visible.
                        statementTextBox.SelectionStart = statementTextBox.Text.Length
                        statementTextBox.ScrollToCaret()

                        ' Both grids are bound to the same DataTable object, so they show the same
                        ' rows.
                        GridControl9.DataSource = dt
                        GridControl10.DataSource = dt
                        GridView3.Columns("Betrag").DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
                        GridView3.Columns("Betrag").DisplayFormat.FormatString = "c2"
                        GridView3.BestFitColumns()
                        GridView3.OptionsView.RowAutoHeight = True
                        GridView5.BestFitColumns()
                        GridView5.OptionsView.RowAutoHeight = True

                        DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm()


                    End If

                Catch ex As SwiftException
                    MessageBox.Show(String.Format("Swift Error {0} at Line {1} Field was:" & ControlChars.Lf & ControlChars.Lf & "{2}", ex.Code, ex.Line, If(ex.Field Is Nothing, "n/a", ex.Field.ToString())), "Swift Exception")
                Catch ex As Exception
                    MessageBox.Show(ex.ToString(), "Exception")
                Finally
                    Me.Cursor = Cursors.Arrow
                    Me.Enabled = True
                End Try

            End If
        End If

    End Sub
    ''' <summary>
    ''' Walks every statement line of every message. For each line it appends formatted text to
    ''' tb_kontoauszüge (unless BCI_verwaltung is checked) and adds one row to dt, while updating
    ''' the splash screen's progress text. Returns the same dt it was given.
    ''' </summary>
    Private Function Kontoauszuege_in_form(aaMT940() As Swift9xxBase, ByRef tb_kontoauszüge As String, dt As DataTable) As DataTable

        Dim ii As Integer = 0
        For Each msg As Swift9xxBase In aaMT940

            For Each lne As SwiftStatementLine In msg.StatementLines

                ii = ii + 1
                ' ii counts lines across all messages, while the total shown is the line count of
                ' the current message only.
                DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription(ii.ToString & " Buchungen von " & msg.StatementLines.Count.ToString & " eingelesen...")
                If BCI_verwaltung.Checked = False Then
                    tb_kontoauszüge = tb_kontoauszüge & _FormatStatementLine(lne)
                    tb_kontoauszüge = tb_kontoauszüge & "___________________________________________________________________"
                    tb_kontoauszüge = tb_kontoauszüge & ControlChars.CrLf
                End If


                Try
                    ' The array has 17 slots; only slots 0 to 10 are filled, and only ten of them
                    ' go into the row.
                    Dim aaLine(16) As String
                    Try

                        ' Dates come out as day.month.year. D2 only sets a minimum of two digits,
                        ' so a four-digit year stays four digits.
                        aaLine(0) = String.Format("{0:D2}.{1:D2}.{2:D2}", lne.EntryDate.Day, lne.EntryDate.Month, lne.EntryDate.Year)
                        aaLine(1) = String.Format("{0:D2}.{1:D2}.{2:D2}", lne.ValueDate.Day, lne.ValueDate.Month, lne.ValueDate.Year)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.SystemModal)
                    End Try


                    ' Positive amounts go to slot 2 (the "Betrag '+'" column). Zero and negative
                    ' amounts go to slot 9 ("Betrag '-'"). Slot 10 always gets the amount, for the
                    ' Double Betrag column.
                    If CDbl(SwiftAmt.Format(lne.DecValue, ","c, 2)) > 0 Then
                        aaLine(2) = SwiftAmt.Format(lne.DecValue, ","c, 2)

                    Else
                        aaLine(9) = SwiftAmt.Format(lne.DecValue, ","c, 2)
                    End If
                    aaLine(10) = SwiftAmt.Format(lne.DecValue, ","c, 2)

                    aaLine(3) = lne.PayeePayerAcctNo

                    aaLine(4) = lne.PayeePayerBankCode

                    aaLine(5) = lne.PayeePayerName1

                    aaLine(6) = lne.PayeePayerName2

                    Dim n As String() = lne.PaymtPurpose
                    ' Purpose lines are joined with CRLF into one cell; RowAutoHeight on the grid
                    ' views lets the row grow to show them.
                    If n.Length <> 0 Then
                        aaLine(7) = String.Join(ControlChars.CrLf, n)
                    End If
                    aaLine(8) = lne.EntryText
                    Dim j As Integer
                    ' Empty slots become a single space, and every apostrophe is removed from the
                    ' filled ones.
                    For j = 0 To aaLine.Length - 1

                        If aaLine(j) Is Nothing Then
                            aaLine(j) = " "
                        Else
                            If aaLine(j).Contains("'") Then
                                aaLine(j) = aaLine(j).Replace("'", "")
                            End If
                        End If

                    Next j
                    ' The arguments follow the column order of the table: entry date, value date,
                    ' entry text, account, bank code, name, purpose, plus amount, minus amount,
                    ' amount.
                    dt.Rows.Add(aaLine(0), aaLine(1), aaLine(8), aaLine(3), aaLine(4), aaLine(5), aaLine(7), aaLine(2), aaLine(9), aaLine(10))

                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.SystemModal)
                End Try

            Next
        Next

        Return dt
    End Function

    ''' <summary>
    ''' Counts how many synchronised contacts in fcf hold an account whose number compares equal
    ''' (CompareAcctNo returns 0). One match returns that contact's name, and none returns an empty
    ''' string. Two or more open the Bank_wählen dialog and return resum_contactname.
    ''' </summary>
    Private Function bankname_b(ByVal AcctNum As String) As String
        Dim kontaktname As String = String.Empty
        Dim treffer As Integer = 0
        For Each bank As FinContact In fcf
            If bank.IsSynchronised Then
                For Each acctinfo As FinAcctInfo In bank.UPD
                    If acctinfo.AcctNo <> Nothing And acctinfo.AcctNo <> String.Empty Then
                        Dim vergleich As Integer = FinUtil.CompareAcctNo(AcctNum, acctinfo.AcctNo)
                        If vergleich = 0 Then
                            ' kontaktname keeps the last match, but it is returned only when there
                            ' was exactly one.
                            kontaktname = bank.ContactName
                            treffer = treffer + 1
                        End If
                    End If
                Next
            End If
        Next
        If treffer = 1 Then
            Return kontaktname
        ElseIf treffer = 0 Then
            Return String.Empty
        Else
            ' The False flag is passed with a plain account number; bankname_iban passes True with
            ' an IBAN.
            My.Forms.Bank_wählen.start(AcctNum, False)
            My.Forms.Bank_wählen.ShowDialog()
            Return resum_contactname
        End If
    End Function

    ''' <summary>
    ''' Works like bankname_b, but matches the IBAN of each account instead of its account number.
    ''' </summary>
    Private Function bankname_iban(ByVal iban As String) As String
        Dim kontaktname As String = String.Empty
        Dim treffer As Integer = 0
        For Each bank As FinContact In fcf
            If bank.IsSynchronised Then
                For Each acctinfo As FinAcctInfo In bank.UPD
                    If acctinfo.IBAN <> Nothing And acctinfo.IBAN <> String.Empty Then
                        Dim vergleich As Integer = FinUtil.CompareAcctNo(iban, acctinfo.IBAN)
                        If vergleich = 0 Then
                            kontaktname = bank.ContactName
                            treffer = treffer + 1
                        End If
                    End If
                Next
            End If
        Next
        If treffer = 1 Then
            Return kontaktname
        ElseIf treffer = 0 Then
            Return String.Empty
        Else
            My.Forms.Bank_wählen.start(iban, True)
            My.Forms.Bank_wählen.ShowDialog()
            Return resum_contactname
        End If
    End Function

    ''' <summary>
    ''' Returns a Boolean boxed as Object: True if any synchronised contact holds an account whose
    ''' number compares equal to AcctNum.
    ''' </summary>
    Private Function bankname_bool(ByVal AcctNum As String) As Object
        Dim treffer As Integer = 0
        For Each bank As FinContact In fcf
            If bank.IsSynchronised Then
                For Each acctinfo As FinAcctInfo In bank.UPD
                    If acctinfo.AcctNo <> Nothing And acctinfo.AcctNo <> String.Empty Then
                        Dim vergleich As Integer = FinUtil.CompareAcctNo(AcctNum, acctinfo.AcctNo)
                        If vergleich = 0 Then
                            treffer = treffer + 1
                            ' Exit For leaves only the inner account loop, so treffer counts
                            ' matching contacts, not matching accounts. Example: two contacts with
                            ' the account give 2, and the result is still True.
                            Exit For
                        End If
                    End If
                Next
            End If
        Next
        If treffer > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Works like bankname_bool, but compares IBANs. It returns True as soon as at least one
    ''' synchronised contact holds a matching IBAN.
    ''' </summary>
    Private Function bankname_sepa_bool(ByVal IBAN As String) As Object
        Dim treffer As Integer = 0
        For Each bank As FinContact In fcf
            If bank.IsSynchronised Then
                For Each acctinfo As FinAcctInfo In bank.UPD
                    If acctinfo.IBAN <> Nothing And acctinfo.IBAN <> String.Empty Then
                        Dim vergleich As Integer = FinUtil.CompareAcctNo(IBAN, acctinfo.IBAN)
                        If vergleich = 0 Then
                            treffer = treffer + 1
                            Exit For
                        End If
                    End If
                Next
            End If
        Next
        If treffer > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
