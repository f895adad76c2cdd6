Imports System.IO
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports Subsembly.FinTS
Imports Subsembly.Swift
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

#Region "Kontoauszüge in die Datenbank"
    ' Läuft im BackgroundWorker (bgw_DoWork): kein Zugriff auf Steuerelemente.
    ' Eine Zeile je Buchung; schon gespeicherte Buchungen werden übersprungen. Gleiche Buchungen
    ' innerhalb eines Abrufs zählen einzeln, damit zwei gleiche Buchungen beide gespeichert werden.
    Private Sub kontoauszüge_in_db_schreiben(ByVal swifts As Swift9xxBase())
        ' Counts how often each exact booking key has been seen so far in this call. Comparing
        ' that count with the number of stored rows lets identical bookings in one fetch all be
        ' saved, while a later re-fetch adds nothing. Example with two identical bookings and none
        ' stored: the first gives stored 0 < 1 and is inserted, the second gives 1 < 2 and is
        ' inserted. After a re-fetch, 2 < 1 and 2 < 2 are both false, so nothing is added.
        Dim gezählt As New Dictionary(Of String, Integer)
        For Each msg As Swift9xxBase In swifts
            ' :25: ist "BLZ/Kontonummer" oder eine IBAN; gespeichert wird die Kontonummer.
            Dim konto As String = If(msg.AccountIdentification, String.Empty).Split("/"c).Last().Trim()
            ' Only a 22-character identifier that starts with two letters is shortened, to its
            ' last ten characters. In a German-style IBAN those are the account number after the
            ' country code, check digits and bank code, e.g. DE89370400440532013000 becomes
            ' 0532013000.
            If konto.Length = 22 AndAlso Not IsNumeric(konto.Substring(0, 2)) Then konto = konto.Substring(12)
            For Each lne As SwiftStatementLine In msg.StatementLines
                ' The ten values must stay in the column order used by both the select and the
                ' insert below. The amount is written with a comma and two decimals, and purpose
                ' lines are joined with CRLF. Missing payee fields become empty strings, so the "=
                ' ?" comparison can match them on a later run.
                Dim werte() As String = {datum_text(lne.EntryDate), datum_text(lne.ValueDate), _GetEntryText(lne), SwiftAmt.Format(lne.DecValue, ","c, 2), String.Join(vbCrLf, lne.PaymtPurpose), konto,
                                         If(lne.PayeePayerAcctNo, String.Empty), If(lne.PayeePayerBankCode, String.Empty), If(lne.PayeePayerName1, String.Empty), If(lne.PayeePayerName2, String.Empty)}
                Dim schlüssel As String = String.Join("|", werte)
                gezählt(schlüssel) = If(gezählt.ContainsKey(schlüssel), gezählt(schlüssel), 0) + 1
                ' OleDb binds "?" by position, so every parameter can carry the same name "@p".
                ' The one array serves both the duplicate check and the insert.
                Dim parameter() As OleDbParameter = werte.Select(Function(w) New OleDbParameter("@p", w)).ToArray()
                Dim dt As DataTable = access.ACCESSAusführen("Select count(*) from Kontoauszug where EntryDate = ? and ValueDate = ? and EntryText = ? and Betrag = ? and PaymtPurpose = ? and AccountIdentification = ? and AcctNo = ? and BankCode = ? and Name1 = ? and Name2 = ?", parameter)
                ' Inserts only while fewer identical rows are stored than have been seen in this
                ' call. Kategorie always starts as an empty string.
                If CInt(dt.Rows(0)(0)) < gezählt(schlüssel) Then
                    access.ACCESSAusführen("insert into Kontoauszug (EntryDate, ValueDate, EntryText, Betrag, PaymtPurpose, AccountIdentification, AcctNo, BankCode, Name1, Name2, Kategorie) Values (?,?,?,?,?,?,?,?,?,?,'')", parameter)
                End If
            Next
            ' Der Schlusssaldo wird der Kontostand dieses Tages (Übersicht und Diagramm lesen nur diese Zeilen).
            KontostandEintragen(konto, msg.ClosingBalance)
        Next
    End Sub

    ' Wie bbi_übersicht_auswahlaktualisieren: eine 'Amount'-Zeile je Konto und Tag, die neueste gewinnt.
    Private Sub KontostandEintragen(ByVal kontonummer As String, ByVal saldo As SwiftBalance)
        ' With no closing balance, no 'Amount' row is touched for this statement.
        If saldo Is Nothing Then Exit Sub
        Dim EntryDate As String = datum_text(saldo.Date)
        ' Removes that day's earlier 'Amount' row before inserting the new one, so at most one
        ' balance per account and day remains. The LIKE with a leading % also replaces a row whose
        ' AcctNo merely ends with kontonummer.
        access.ACCESSAusführen("delete from Kontoauszug where EntryDate = ? and Geprüft = 'Amount' and AcctNo like ?", New OleDbParameter("@EntryDate", EntryDate), New OleDbParameter("@AcctNo", "%" & kontonummer))
        ' The sign is stored as text in front of the amount: a debit of 1234.5 is stored as
        ' "-1234,50", a credit as "+1234,50". EntryDate and ValueDate both take the balance date.
        access.ACCESSAusführen("insert into Kontoauszug ( EntryDate, ValueDate, Betrag, AcctNo, PaymtPurpose, EntryText,AccountIdentification,Geprüft) Values (?,?,?,?,'Amount','Amount',?,'Amount')", New OleDbParameter("@EntryDate", EntryDate), New OleDbParameter("@ValueDate", EntryDate), New OleDbParameter("@Betrag", If(saldo.IsDebit, "-", "+") & SwiftAmt.Format(saldo.Amount, ","c, 2)), New OleDbParameter("@AcctNo", kontonummer), New OleDbParameter("@AccountIdentification", kontonummer))
    End Sub

    ' Das Textformat TT.MM.JJJJ der Datumsspalten von Kontoauszug.
    Private Function datum_text(ByVal d As SwiftDate) As String
        ' D2 and D4 zero-pad each part, so day 5 and month 3 become "05.03." followed by the
        ' four-digit year. The duplicate check only matches if stored dates use this same form.
        Return String.Format("{0:D2}.{1:D2}.{2:D4}", d.Day, d.Month, d.Year)
    End Function
#End Region

#Region "Kontoauszüge holen ohne Oberfläche (kholen, kholen2)"
    ''' <summary>
    ''' Calls kholen_ohnePin with no PIN.
    ''' </summary>
    Private Sub Kontoauszüge_holen(ByVal konto As String, ByVal ab As SwiftDate)
        kholen_ohnePin(konto, ab, Nothing)
    End Sub

    ' Holt die Umsätze von ab bis heute und schreibt sie sofort (nicht im BackgroundWorker) in die
    ' Datenbank: danach schließt Load das Programm.
    Private Sub kholen_ohnePin(ByVal konto As String, ByVal ab As SwiftDate, ByVal pin As String)
        ' Stays a fresh, empty contact when no entry of fcf has the name cn. When several entries
        ' match, the last one wins.
        Dim bank As New FinContact
        Dim cn As String = bankname_b(konto)
        If cn = String.Empty Then
            ms_fehler("Kein gültiges Konto ausgewählt")
            Exit Sub
        End If
        For Each c As FinContact In fcf
            If c.ContactName = cn Then bank = c
        Next
        Try
            ' Everything from the account lookup to the database write runs inside one Try, so any
            ' failure ends in a single error message. Bookings already inserted before the failure
            ' remain stored.
            Dim acctinfo As FinAcctInfo = bank.UPD.FindAccount(konto)
            Dim builder As New FinAcctMvmtsSpecifiedPeriodBuilder(bank)
            ' Requests bookings from ab up to today.
            Dim mvmts As FinAcctMvmtsSpecifiedPeriod = builder.Build(acctinfo.Acct, False, ab, New SwiftDate(Date.Today), 0, Nothing)
            ' Die PIN geht an den Bankdialog, der dann nicht danach fragt.
            FinDialog.Pin = pin
            ' The Boolean result is not checked. Whether anything is saved depends only on
            ' BookedTrans being filled.
            _SendOrder(mvmts, bank, konto)
            If mvmts.BookedTrans IsNot Nothing Then
                ' The parsed messages are kept in Global_aMT940, where export_mt940 later reads
                ' them.
                Global_aMT940 = Swift9xxBase.ReadAllMessages(mvmts.BookedTrans, 940)
                kontoauszüge_in_db_schreiben(Global_aMT940)
            End If
        Catch ex As Exception
            ms_fehler("Kontoauszüge konnten nicht geholt werden: " & ex.Message)
        End Try
    End Sub
#End Region

#Region "Drucken und MT940-Export"
    ''' <summary>
    ''' Printing is delegated to the Button7_Click handler.
    ''' </summary>
    Private Sub drucken()
        Button7_Click(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' PrintPage runs once per page. The druck_* fields carry the job from drucken_grid through all
    ''' page calls: druck_pos is the next row to print, druck_letzte_gruppe the last group header
    ''' printed, druck_seite the page number.
    ''' </summary>
    Friend WithEvents GridDruck As New PrintDocument
    Private druck_view As GridView
    Private druck_spalten As List(Of GridColumn)
    Private druck_anteile As List(Of Integer)
    Private druck_gruppe As GridColumn
    Private druck_plus As Boolean
    Private druck_titel As String
    Private druck_pos As Integer
    Private druck_letzte_gruppe As String
    Private druck_seite As Integer

    ' Druckt die Zeilen des Grids, wie es sie zeigt, mit seinen sichtbaren Spalten. plus =
    ' "Kontoauszug plus": Gruppenköpfe der Gruppierung aus cb_kontoauszüge_gruppieren,
    ' Kategoriefarben und, wenn die Fußzeile an ist, die Summe der Beträge.
    Private Sub drucken_grid(ByVal grid As GridControl, ByVal plus As Boolean)
        ' The grid's main view must be a GridView, otherwise CType throws.
        druck_view = CType(grid.MainView, GridView)
        If grid.DataSource Is Nothing OrElse druck_view.DataRowCount = 0 Then
            MsgBox("Es liegen keine Daten vor.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' The ID column is never printed, even when it is visible.
        druck_spalten = druck_view.VisibleColumns.Where(Function(c) c.FieldName <> "ID").ToList()
        druck_plus = plus
        ' The group column is found by its caption matching the combo box text. If no visible
        ' column matches, no group headers are printed.
        druck_gruppe = If(plus, druck_spalten.FirstOrDefault(Function(c) c.Caption = cb_kontoauszüge_gruppieren.Text), Nothing)
        ' Spaltenbreite nach dem längsten Text (erste Zeile, höchstens 40 Zeichen)
        druck_anteile = druck_spalten.Select(Function(c) Math.Min(40, Math.Max(c.Caption.Length, Enumerable.Range(0, druck_view.DataRowCount).Max(Function(i) druck_view.GetRowCellDisplayText(i, c).Split(ControlChars.Cr)(0).Length))) + 2).ToList()
        druck_titel = "Kontoauszüge " & Convert.ToString(bei_ekonoauszüge_bankwählen.EditValue) & " " & Convert.ToString(bei_ekonoauszüge_Kontowählen.EditValue)
        ' The date range is added to the title only when the period option is checked.
        If bci_kontoauszüge_zeitraum.Checked Then druck_titel &= "  " & Format(bei_kontoauszüge_datum_start.EditValue, "dd.MM.yyyy") & " - " & Format(bei_kontoauszüge_datum_ende.EditValue, "dd.MM.yyyy")
        ' Nothing is printed unless the dialog is confirmed. Print raises BeginPrint once and then
        ' PrintPage until HasMorePages is False.
        If Me.PrintDialog1.ShowDialog() = DialogResult.OK Then
            GridDruck.PrinterSettings = PrintDialog1.PrinterSettings
            GridDruck.DocumentName = druck_titel
            GridDruck.Print()
        End If
    End Sub

    ''' <summary>
    ''' Resets the paging state, so a second print job starts again at the first row and page 1.
    ''' </summary>
    Private Sub GridDruck_BeginPrint(sender As Object, e As PrintEventArgs) Handles GridDruck.BeginPrint
        druck_pos = 0
        druck_seite = 0
        druck_letzte_gruppe = Nothing
    End Sub

    Private Sub GridDruck_PrintPage(sender As Object, e As PrintPageEventArgs) Handles GridDruck.PrintPage
        Dim schrift As New Font("Arial", 8)
        Dim fett As New Font("Arial", 8, FontStyle.Bold)
        ' Monos Druck setzt Text in Punkt, Linien und Rechtecke in 1/100 Zoll (e.MarginBounds), und schneidet
        ' so den Text in Zellen weg; in Punkt stimmen beide.
        e.Graphics.PageUnit = GraphicsUnit.Point
        ' Converts the margins from hundredths of an inch to points (72 per inch, so factor 0.72):
        ' a 100 margin becomes 72 points.
        Dim r As Rectangle = Rectangle.Round(New RectangleF(e.MarginBounds.X * 0.72F, e.MarginBounds.Y * 0.72F, e.MarginBounds.Width * 0.72F, e.MarginBounds.Height * 0.72F))
        druck_seite += 1
        e.Graphics.DrawString(druck_titel & "    Seite " & druck_seite, New Font("Arial", 11, FontStyle.Bold), Brushes.Black, r.Left, r.Top)
        Dim y As Single = r.Top + 30
        ' Splits the printable width in proportion to druck_anteile. Shares of 10 and 30 on a
        ' 400-point width give columns of 100 and 300 points.
        Dim breiten As List(Of Single) = druck_anteile.Select(Function(a) CSng(r.Width * a / druck_anteile.Sum())).ToList()
        Dim x As Single = r.Left
        For i As Integer = 0 To druck_spalten.Count - 1
            e.Graphics.DrawString(druck_spalten(i).Caption, fett, Brushes.Black, New RectangleF(x, y, breiten(i), 30))
            x += breiten(i)
        Next
        y += fett.GetHeight(e.Graphics) + 4
        e.Graphics.DrawLine(Pens.Black, r.Left, y - 2, r.Right, y - 2)
        Dim erste As Boolean = True
        While druck_pos < druck_view.DataRowCount
            Dim texte As List(Of String) = druck_spalten.Select(Function(c) druck_view.GetRowCellDisplayText(druck_pos, c)).ToList()
            Dim h As Single = schrift.GetHeight(e.Graphics)
            For i As Integer = 0 To texte.Count - 1
                ' The row height is the tallest cell text wrapped to its column width, but never
                ' less than one line of the font.
                h = Math.Max(h, e.Graphics.MeasureString(texte(i), schrift, CInt(breiten(i))).Height)
            Next
            Dim gruppe As String = If(druck_gruppe Is Nothing, Nothing, druck_view.GetRowCellDisplayText(druck_pos, druck_gruppe))
            ' Space for a group header is reserved on the first row and whenever the group text
            ' differs from the last header printed.
            Dim kopf As Single = If(druck_gruppe IsNot Nothing AndAlso (druck_pos = 0 OrElse gruppe <> druck_letzte_gruppe), fett.GetHeight(e.Graphics) + 4, 0)
            ' A row that does not fit ends the page, and it is printed first on the next page. The
            ' check is skipped for the first row of a page, so a row taller than the page is still
            ' printed and the job cannot loop forever.
            If y + kopf + h > r.Bottom AndAlso Not erste Then
                e.HasMorePages = True
                Exit Sub
            End If
            If kopf > 0 Then
                e.Graphics.DrawString(druck_gruppe.Caption & ": " & gruppe, fett, Brushes.Black, r.Left, y + 2)
                y += kopf
                druck_letzte_gruppe = gruppe
            End If
            If druck_plus Then
                ' Every row is compared with every category. A match fills the whole row width
                ' with the category colour before the text is drawn over it.
                For Each k As Struc_Kategorien In lo_Kategorien
                    If k.Name = Convert.ToString(druck_view.GetRowCellValue(druck_pos, "Kategorie")) Then e.Graphics.FillRectangle(New SolidBrush(Color.FromArgb(k.Farbe)), r.Left, y, r.Width, h)
                Next
            End If
            x = r.Left
            For i As Integer = 0 To texte.Count - 1
                e.Graphics.DrawString(texte(i), schrift, Brushes.Black, New RectangleF(x, y, breiten(i), h))
                x += breiten(i)
            Next
            y += h + 2
            druck_pos += 1
            erste = False
        End While
        ' The total is printed only in "plus" mode, with the footer option checked and a Betrag
        ' column present.
        If druck_plus AndAlso cb_auszüge_fußzeile.Checked AndAlso druck_view.Columns("Betrag") IsNot Nothing Then
            ' If the total does not fit, another page is requested. The row loop is then skipped
            ' there because druck_pos is already at the end, so that page holds only the title,
            ' column headers and total.
            If y + 20 > r.Bottom AndAlso Not erste Then
                e.HasMorePages = True
                Exit Sub
            End If
            ' Adds up Betrag over all rows of the view and skips non-numeric cells. "c2" formats
            ' the sum as currency in the current culture.
            Dim summe As Double = Enumerable.Range(0, druck_view.DataRowCount).Select(Function(i) druck_view.GetRowCellValue(i, "Betrag")).Where(Function(v) IsNumeric(v)).Sum(Function(v) CDbl(v))
            e.Graphics.DrawLine(Pens.Black, r.Left, y, r.Right, y)
            e.Graphics.DrawString("Summe Betrag: " & summe.ToString("c2"), fett, Brushes.Black, r.Left, y + 4)
        End If
        ' Ends the job once all rows, and any total, are drawn.
        e.HasMorePages = False
    End Sub

    ' Speichert die zuletzt von der Bank geholten Umsätze (Global_aMT940) des Kontos der Textansicht als MT940-Datei.
    Private Sub export_mt940()
        ' :25: ist "BLZ/Kontonummer" oder eine IBAN: verglichen werden die letzten zehn Stellen.
        Dim konto As String = Strings.Right("0000000000" & Convert.ToString(bei_ekonoauszüge_Kontowählen.EditValue), 10)
        ' Both sides are left-padded with zeros to ten characters before comparing, so "12345" and
        ' "BLZ/0000012345" match as "0000012345". When nothing has been fetched yet, Global_aMT940
        ' is Nothing and the empty array leads to the message below.
        Dim auszüge() As Swift9xxBase = If(Global_aMT940, New Swift9xxBase() {}).Where(Function(m) Strings.Right("0000000000" & If(m.AccountIdentification, String.Empty).Split("/"c).Last().Trim(), 10) = konto).ToArray()
        If auszüge.Length = 0 Then
            MsgBox("Es liegen keine Daten vor.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        Dim save_file_dialog As New SaveFileDialog
        save_file_dialog.Filter = "MT940 Datei (*.sta)|*.sta|Alle Dateien (*.*)|*.*"
        save_file_dialog.FileName = "Kontoauszüge " & Date.Today.ToString("dd.MM.yyyy") & ".sta"
        save_file_dialog.RestoreDirectory = True
        If save_file_dialog.ShowDialog() = DialogResult.OK Then
            ' Writes each message's raw text without trailing whitespace, joined by CRLF with a
            ' final CRLF, encoded as ISO-8859-1.
            File.WriteAllText(save_file_dialog.FileName, String.Join(vbCrLf, auszüge.Select(Function(m) m.Text.TrimEnd())) & vbCrLf, System.Text.Encoding.GetEncoding("ISO-8859-1"))
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Delegates to clFreischaltung.
    ''' </summary>
    Private Sub LizenzFreigeben()
        Freischaltung.LizenzFreigeben()
    End Sub

End Class
