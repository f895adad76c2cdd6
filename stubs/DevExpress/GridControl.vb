' Stand-in for the DevExpress grid control (DevExpress.XtraGrid), built on System.Windows.Forms: a DataGridView
' in virtual mode shows the rows of the GridView; exports write the shown rows (PDF through PdfPig, XLS through NPOI).
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports UglyToad.PdfPig.Writer

Namespace DevExpress.XtraGrid

    Public Class GridColumnSummaryItem
        Public Property SummaryType As DevExpress.Data.SummaryItemType
        Public Property FieldName As String = ""
        Public Property DisplayFormat As String = ""
    End Class

    Public Class GridGroupSummaryItem
        Inherits GridColumnSummaryItem
        Public Property ShowInGroupColumnFooter As GridColumn
    End Class

    Public Class GridControl
        Inherits UserControl
        Implements System.ComponentModel.ISupportInitialize

        ''' <summary>
        ''' The cells are always read-only and the user cannot add or delete rows, so
        ''' OptionsBehavior.Editable, AllowAddRows and AllowDeleteRows have no effect here, while
        ''' the DevExpress grid lets cells be edited by default.
        ''' </summary>
        Friend ReadOnly Liste As New DataGridView With {.Dock = DockStyle.Fill, .VirtualMode = True, .ReadOnly = True, .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False, .AllowUserToResizeRows = False, .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .BackgroundColor = Color.White, .BorderStyle = BorderStyle.None, .MultiSelect = False}
        Private ReadOnly _suchfeld As New Panel With {.Dock = DockStyle.Top, .Height = 28, .Visible = False}
        Private ReadOnly _suchbox As New TextBox With {.Location = New Point(60, 4), .Width = 220}
        Private ReadOnly _gruppenfeld As New Label With {.Dock = DockStyle.Top, .Height = 24, .Visible = False, .TextAlign = ContentAlignment.MiddleLeft, .BackColor = SystemColors.ControlLight}
        Private ReadOnly _fuß As New Label With {.Dock = DockStyle.Bottom, .Height = 22, .Visible = False, .TextAlign = ContentAlignment.MiddleLeft, .BackColor = SystemColors.ControlLight}
        Private _ds As Object, _sperre, _nachholen As Boolean, _gruppenSchrift As Font
        Friend View As BaseView

        Public ReadOnly Property ViewCollection As New List(Of BaseView)
        Public ReadOnly Property RepositoryItems As New List(Of DevExpress.XtraEditors.Repository.RepositoryItem)
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel

        Public Sub New()
            Dim schließen As New Button With {.Text = "×", .Location = New Point(286, 3), .Size = New Size(24, 22)}
            _suchfeld.Controls.AddRange(New Control() {New Label With {.Text = "Suchen:", .Location = New Point(4, 7), .AutoSize = True}, _suchbox, schließen})
            Controls.AddRange(New Control() {Liste, _gruppenfeld, _suchfeld, _fuß})
            _gruppenSchrift = New Font(Liste.Font, FontStyle.Bold)
            AddHandler _suchbox.TextChanged, Sub() Suchen(_suchbox.Text)
            AddHandler schließen.Click, Sub()
                                             _suchbox.Text = ""
                                             _suchfeld.Visible = False
                                         End Sub
            AddHandler Liste.CellValueNeeded, AddressOf Liste_CellValueNeeded
            AddHandler Liste.CellFormatting, AddressOf Liste_CellFormatting
            AddHandler Liste.SelectionChanged, AddressOf Liste_SelectionChanged
            AddHandler Liste.DoubleClick, Sub(s, e) If Ansicht IsNot Nothing Then Ansicht.AufDoppelklick(e)
            AddHandler Liste.MouseUp, Sub(s, e) If Ansicht IsNot Nothing Then Ansicht.AufMausLos(e)
            AddHandler Liste.ColumnWidthChanged, Sub(s, e) If Not _sperre Then CType(e.Column.Tag, GridColumn).Width = e.Column.Width
            AddHandler Liste.ColumnDisplayIndexChanged, AddressOf Liste_ColumnDisplayIndexChanged
        End Sub

        ''' <summary>
        ''' BeginInit and EndInit do nothing in this stub, so settings made between them take effect
        ''' at once, whereas the DevExpress control uses this pair to hold back its setup until
        ''' initialization ends.
        ''' </summary>
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Property MainView As BaseView
            Get
                If View Is Nothing Then MainView = New GridView
                Return View
            End Get
            Set(value As BaseView)
                View = value
                Dim gv = TryCast(value, GridView)
                If gv IsNot Nothing Then
                    gv.Grid = Me
                    gv.Binden()
                End If
            End Set
        End Property

        Public Property DataSource As Object
            Get
                Return _ds
            End Get
            Set(value As Object)
                ' The grid reads the rows only when a DataSource is set or the view rebuilds
                ' itself; it does not listen to the DataTable, so rows added, changed or removed
                ' later stay unseen until then, while the DevExpress grid follows the list changes
                ' of its source by itself.
                _ds = value
                If Ansicht IsNot Nothing Then Ansicht.Binden()
            End Set
        End Property

        Private ReadOnly Property Ansicht As GridView
            Get
                Return TryCast(MainView, GridView)
            End Get
        End Property

        ' Brings the table in line with the view: columns, row count, focus, selection, panels.
        Friend Sub Anzeigen()
            Dim v = Ansicht
            If v Is Nothing OrElse _sperre Then Return
            _sperre = True
            Try
                Dim spalten = v.VisibleColumns
                If Not Liste.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.Tag).SequenceEqual(spalten) Then
                    Liste.RowCount = 0
                    Liste.Columns.Clear()
                    For Each c In spalten
                        ' Columns are made NotSortable, so a click on a header never sorts the
                        ' rows, unlike the DevExpress grid, which sorts by a column on a header
                        ' click by default.
                        Liste.Columns.Add(New DataGridViewTextBoxColumn With {.HeaderText = c.Caption, .Tag = c, .Width = c.Width, .SortMode = DataGridViewColumnSortMode.NotSortable})
                    Next
                End If
                For Each d As DataGridViewColumn In Liste.Columns
                    Dim c = CType(d.Tag, GridColumn)
                    d.HeaderText = c.Caption
                    If d.Width <> c.Width AndAlso c.Width > 0 Then d.Width = c.Width
                Next
                GruppenBreite()
                Liste.MultiSelect = v.OptionsSelection.MultiSelect
                Liste.AllowUserToOrderColumns = v.OptionsCustomization.AllowColumnMoving
                Liste.AllowUserToResizeColumns = v.OptionsCustomization.AllowColumnResizing
                Liste.DefaultCellStyle.WrapMode = If(v.OptionsView.RowAutoHeight, DataGridViewTriState.True, DataGridViewTriState.False)
                Liste.AutoSizeRowsMode = If(v.OptionsView.RowAutoHeight, DataGridViewAutoSizeRowsMode.DisplayedCells, DataGridViewAutoSizeRowsMode.None)
                Liste.RowCount = 0
                If Liste.ColumnCount > 0 Then Liste.RowCount = v.Zeilen.Count
                If v.OptionsView.RowAutoHeight AndAlso Liste.RowCount <= 500 Then
                    ' Each row holds every line of its tallest cell: Mono draws a cell's text 4 px inside the cell and leaves out a line that does not fit whole.
                    For Each r As DataGridViewRow In Liste.Rows
                        r.Height = Math.Max(Liste.RowTemplate.Height, r.Cells.Cast(Of DataGridViewCell)().Max(Function(c) TextRenderer.MeasureText(CStr(c.FormattedValue), Liste.Font).Height) + 4)
                    Next
                End If
                _gruppenfeld.Visible = v.OptionsView.ShowGroupPanel
                _gruppenfeld.Text = If(v.Gruppen.Count = 0, "Zum Gruppieren eine Spalte wählen", "Gruppiert nach: " & String.Join(", ", v.Gruppen.Select(Function(c) c.Caption)))
                FußZeigen()
            Finally
                _sperre = False
            End Try
            AuswahlSetzen()
        End Sub

        ' Group rows show their text in the first column, which is widened for it.
        Private Sub GruppenBreite()
            Dim v = Ansicht
            If Liste.ColumnCount = 0 OrElse v.GruppenAnzahl = 0 Then Return
            Liste.Columns(0).Width = Math.Max(Liste.Columns(0).Width, Math.Min(350, Enumerable.Range(0, Math.Min(v.GruppenAnzahl, 200)).Max(Function(i) TextRenderer.MeasureText(v.GruppenTexte(i), _gruppenSchrift).Width + 8)))
        End Sub

        Private Sub FußZeigen()
            _fuß.Text = Ansicht.FußText()
            _fuß.Visible = Ansicht.OptionsView.ShowFooter AndAlso _fuß.Text <> ""
        End Sub

        ' Focus or selection changed in code; inside a FocusedRowChanged raised by a click the table is updated afterwards.
        Friend Sub AuswahlZeigen()
            If Ansicht.ImUI AndAlso IsHandleCreated Then
                _nachholen = True
                BeginInvoke(New MethodInvoker(AddressOf AuswahlSetzen))
            Else
                AuswahlSetzen()
            End If
        End Sub

        Private Sub AuswahlSetzen()
            Dim v = Ansicht, i As Integer
            _sperre = True
            _nachholen = False
            Try
                If Liste.ColumnCount > 0 AndAlso v.ZeileVonHandle(v.FocusedRowHandle, i) AndAlso i < Liste.RowCount Then Liste.CurrentCell = Liste(0, i)
                Liste.ClearSelection()
                For Each h In v.GetSelectedRows()
                    If v.ZeileVonHandle(h, i) AndAlso i < Liste.RowCount Then Liste.Rows(i).Selected = True
                Next
            Catch ex As InvalidOperationException
            Catch ex As ArgumentOutOfRangeException
            Finally
                _sperre = False
            End Try
        End Sub

        Friend Sub BreitenAnpassen()
            FußZeigen()
            If Liste.ColumnCount = 0 Then Return
            _sperre = True
            Liste.AutoResizeColumns(If(Liste.RowCount > 500, DataGridViewAutoSizeColumnsMode.DisplayedCells, DataGridViewAutoSizeColumnsMode.AllCells))
            For Each d As DataGridViewColumn In Liste.Columns
                ' Best fit here clamps every width to between 40 and 400 pixels and measures only
                ' the displayed cells above 500 rows; DevExpress best fit has no such fixed upper
                ' limit.
                d.Width = Math.Min(Math.Max(d.Width, 40), 400)
                CType(d.Tag, GridColumn).Width = d.Width
            Next
            GruppenBreite()
            _sperre = False
            Liste.Invalidate()
        End Sub

        Friend Sub SuchfeldZeigen()
            _suchfeld.Visible = True
            _suchbox.Focus()
        End Sub

        Private Sub Suchen(text As String)
            Ansicht.Suchtext = text.Trim()
            Ansicht.Neuaufbau()
        End Sub

        Private Sub Liste_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs)
            If e.RowIndex < Ansicht.Zeilen.Count Then e.Value = Ansicht.ZellText(e.RowIndex, CType(Liste.Columns(e.ColumnIndex).Tag, GridColumn))
        End Sub

        Private Sub Liste_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
            If e.RowIndex < 0 OrElse e.RowIndex >= Ansicht.Zeilen.Count Then Return
            Dim h = Ansicht.Zeilen(e.RowIndex)
            If h < 0 Then
                e.CellStyle.Font = _gruppenSchrift
                e.CellStyle.BackColor = SystemColors.ControlLight
                e.CellStyle.WrapMode = DataGridViewTriState.False
                Return
            End If
            Dim a = Ansicht.ZeilenStil(h).Appearance
            If Not a.BackColor.IsEmpty Then e.CellStyle.BackColor = a.BackColor
            If Not a.ForeColor.IsEmpty Then e.CellStyle.ForeColor = a.ForeColor
        End Sub

        Private Sub Liste_SelectionChanged(sender As Object, e As EventArgs)
            If _sperre OrElse _nachholen OrElse Ansicht Is Nothing Then Return
            If Not Liste.Focused AndAlso Control.MouseButtons = MouseButtons.None Then
                ' The table moved its current row by itself (e.g. when shown): the view's focus stays.
                If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf AuswahlSetzen))
                Return
            End If
            Ansicht.AusUI(Liste.SelectedRows.Cast(Of DataGridViewRow)().Select(Function(r) r.Index).ToList(), Liste.CurrentCellAddress.Y)
        End Sub

        Private Sub Liste_ColumnDisplayIndexChanged(sender As Object, e As DataGridViewColumnEventArgs)
            If _sperre Then Return
            For Each d As DataGridViewColumn In Liste.Columns
                CType(d.Tag, GridColumn).IndexSetzen(d.DisplayIndex)
            Next
        End Sub

        ' Shown columns and data rows as text: row 0 holds the captions.
        Private Function Ausgabe() As List(Of String())
            Dim v = Ansicht, spalten = v.VisibleColumns
            Dim zeilen As New List(Of String()) From {spalten.Select(Function(c) c.Caption).ToArray()}
            For h = 0 To v.DataRowCount - 1
                Dim hh = h
                zeilen.Add(spalten.Select(Function(c) v.GetRowCellDisplayText(hh, c)).ToArray())
            Next
            Return zeilen
        End Function

        Public Sub ExportToCsv(path As String)
            File.WriteAllLines(path, Ausgabe().Select(Function(z) String.Join(";", z.Select(
                Function(t) If(t.IndexOfAny(New Char() {";"c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0, """" & t.Replace("""", """""") & """", t)))), System.Text.Encoding.UTF8)
        End Sub

        Public Sub ExportToText(path As String)
            File.WriteAllLines(path, Ausgabe().Select(Function(z) String.Join(vbTab, z.Select(AddressOf Einzeilig))), System.Text.Encoding.UTF8)
        End Sub

        Private Shared Function Einzeilig(t As String) As String
            Return t.Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, " ")
        End Function

        Public Sub ExportToHtml(path As String)
            Dim sb As New System.Text.StringBuilder("<!DOCTYPE html><html><head><meta charset=""utf-8""></head><body><table border=""1"" cellspacing=""0"" cellpadding=""3"">" & vbCrLf)
            Dim zeilen = Ausgabe()
            For i = 0 To zeilen.Count - 1
                Dim tag = If(i = 0, "th", "td")
                sb.Append("<tr>").Append(String.Concat(zeilen(i).Select(Function(t) "<" & tag & ">" & System.Net.WebUtility.HtmlEncode(t).Replace(vbCrLf, "<br>").Replace(vbLf, "<br>") & "</" & tag & ">"))).Append("</tr>" & vbCrLf)
            Next
            File.WriteAllText(path, sb.Append("</table></body></html>").ToString(), System.Text.Encoding.UTF8)
        End Sub

        ' Excel 97 workbook; numbers are written as numbers.
        Public Sub ExportToXls(path As String)
            Dim v = Ansicht, spalten = v.VisibleColumns, zeilen = Ausgabe()
            Dim mappe As New NPOI.HSSF.UserModel.HSSFWorkbook()
            Dim blatt = mappe.CreateSheet("Daten")
            For i = 0 To zeilen.Count - 1
                Dim z = blatt.CreateRow(i)
                For j = 0 To spalten.Count - 1
                    Dim wert = If(i = 0, Nothing, v.GetRowCellValue(i - 1, spalten(j).FieldName))
                    If wert IsNot Nothing AndAlso Not TypeOf wert Is String AndAlso Not TypeOf wert Is Boolean AndAlso TypeOf wert Is IConvertible AndAlso IsNumeric(wert) Then
                        z.CreateCell(j).SetCellValue(Convert.ToDouble(wert))
                    Else
                        z.CreateCell(j).SetCellValue(zeilen(i)(j))
                    End If
                Next
            Next
            Using f As New FileStream(path, FileMode.Create)
                mappe.Write(f)
            End Using
        End Sub

        ' A4 landscape table; long cells are cut to their column width. A TrueType font of the system carries
        ' umlauts and the euro sign; without one Helvetica gets the text spelled in ASCII.
        Public Sub ExportToPdf(path As String)
            Dim zeilen = Ausgabe()
            Dim pdf As New PdfDocumentBuilder()
            Dim ttf = {IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Fonts), "arial.ttf"), "/usr/share/fonts/truetype/dejavu/DejaVuSans.ttf"}.FirstOrDefault(AddressOf File.Exists)
            Dim schrift = If(ttf Is Nothing, pdf.AddStandard14Font(UglyToad.PdfPig.Fonts.Standard14Fonts.Standard14Font.Helvetica), pdf.AddTrueTypeFont(File.ReadAllBytes(ttf)))
            If ttf Is Nothing Then zeilen = zeilen.Select(Function(z) z.Select(Function(t) New String(t.Replace("ä", "ae").Replace("ö", "oe").Replace("ü", "ue").Replace("Ä", "Ae").Replace("Ö", "Oe").Replace("Ü", "Ue").Replace("ß", "ss").Replace("€", "EUR").Select(Function(ch) If(AscW(ch) < 128, ch, "?"c)).ToArray())).ToArray()).ToList()
            Const größe As Double = 8, rand As Double = 30, zeilenHöhe As Double = 11
            Dim längen = Enumerable.Range(0, zeilen(0).Length).Select(Function(j) CDbl(Math.Min(40, Math.Max(4, zeilen.Max(Function(z) z(j).Length))))).ToArray()
            Dim gesamt = Math.Max(1, längen.Sum())
            Dim seite As PdfPageBuilder = Nothing, y As Double = 0
            For i = 1 To Math.Max(1, zeilen.Count - 1)
                If seite Is Nothing OrElse y < rand Then
                    seite = pdf.AddPage(UglyToad.PdfPig.Content.PageSize.A4, False)
                    y = seite.PageSize.Height - rand
                    PdfZeile(seite, zeilen(0), längen, gesamt, y, schrift, größe) : y -= zeilenHöhe * 1.5
                End If
                If i < zeilen.Count Then PdfZeile(seite, zeilen(i), längen, gesamt, y, schrift, größe) : y -= zeilenHöhe
            Next
            File.WriteAllBytes(path, pdf.Build())
        End Sub

        Private Shared Sub PdfZeile(seite As PdfPageBuilder, werte As String(), längen As Double(), gesamt As Double, y As Double, schrift As PdfDocumentBuilder.AddedFont, größe As Double)
            Dim breite = seite.PageSize.Width - 60, x As Double = 30
            For j = 0 To werte.Length - 1
                Dim w = breite * längen(j) / gesamt
                Dim t = Einzeilig(werte(j))
                Dim passt = CInt(Math.Max(1, w / (größe * 0.55) - 1))
                If t.Length > passt Then t = t.Substring(0, passt)
                seite.AddText(t, größe, New UglyToad.PdfPig.Core.PdfPoint(x, y), schrift)
                x += w
            Next
        End Sub
    End Class

End Namespace
