' Stand-in for the DevExpress grid views and columns (DevExpress.XtraGrid.Views.*, DevExpress.XtraGrid.Columns):
' the view keeps the row handles, grouping, focus and selection of the DataTable its GridControl shows.
Imports System.Globalization
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base

Namespace DevExpress.XtraGrid.Views.Base

    Public Class BaseView
        Inherits System.ComponentModel.Component
        Implements System.ComponentModel.ISupportInitialize
        Public Property Name As String = ""
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class FocusedRowChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property PrevFocusedRowHandle As Integer
        Public ReadOnly Property FocusedRowHandle As Integer
        Public Sub New(prev As Integer, focused As Integer)
            PrevFocusedRowHandle = prev
            FocusedRowHandle = focused
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid

    Public Enum GroupFooterShowMode
        Hidden
        VisibleIfExpanded
        VisibleAlways
    End Enum

    Public Class RowStyleEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Sub New(handle As Integer)
            RowHandle = handle
        End Sub
    End Class

    Public Class GridOptionsView
        Friend View As GridView
        Private _gruppenfeld, _zeilenhöhe, _fuß As Boolean
        ''' <summary>
        ''' ShowDetailButtons and ShowIndicator are never read: the table never shows a row
        ''' indicator column, while the DevExpress view shows one by default.
        ''' </summary>
        Public Property ShowDetailButtons As Boolean = True
        Public Property ShowIndicator As Boolean = True
        ''' <summary>
        ''' GroupFooterShowMode is never read and no group footers are drawn; group summaries appear
        ''' only in the text of the group row.
        ''' </summary>
        Public Property GroupFooterShowMode As GroupFooterShowMode
        Public Property ShowGroupPanel As Boolean
            Get
                Return _gruppenfeld
            End Get
            Set(value As Boolean)
                _gruppenfeld = value : View.Zeigen()
            End Set
        End Property
        Public Property RowAutoHeight As Boolean
            Get
                Return _zeilenhöhe
            End Get
            Set(value As Boolean)
                _zeilenhöhe = value : View.Zeigen()
            End Set
        End Property
        Public Property ShowFooter As Boolean
            Get
                Return _fuß
            End Get
            Set(value As Boolean)
                _fuß = value : View.Zeigen()
            End Set
        End Property
    End Class

    Public Class GridOptionsBehavior
        Public Property AllowAddRows As DefaultBoolean = DefaultBoolean.Default
        Public Property AllowDeleteRows As DefaultBoolean = DefaultBoolean.Default
        ''' <summary>
        ''' Editable and ReadOnly are never read: the table is always read-only, unlike the
        ''' DevExpress view, where cells are editable by default.
        ''' </summary>
        Public Property Editable As Boolean = True
        Public Property [ReadOnly] As Boolean
        ''' <summary>
        ''' AutoExpandAllGroups is never read, because every group is shown expanded here; in
        ''' DevExpress, group rows start collapsed unless this option is set.
        ''' </summary>
        Public Property AutoExpandAllGroups As Boolean
    End Class

    Public Class GridOptionsCustomization
        Public Property AllowColumnMoving As Boolean = True
        Public Property AllowColumnResizing As Boolean = True
        Public Property AllowFilter As Boolean = True
        Public Property AllowGroup As Boolean = True
        Public Property AllowQuickHideColumns As Boolean = True
    End Class

    Public Class GridOptionsMenu
        Public Property EnableColumnMenu As Boolean = True
        Public Property EnableFooterMenu As Boolean = True
        Public Property EnableGroupPanelMenu As Boolean = True
        Public Property ShowDateTimeGroupIntervalItems As Boolean = True
        Public Property ShowGroupSortSummaryItems As Boolean = True
        Public Property ShowGroupSummaryEditorItem As Boolean
    End Class

    Public Class GridOptionsSelection
        Public Property EnableAppearanceFocusedCell As Boolean = True
        Public Property EnableAppearanceHideSelection As Boolean = True
        Public Property MultiSelect As Boolean
    End Class

    ' Group row of the view: rows Start..Ende-1 of the shown data rows.
    Friend Class GridGruppe
        Public Ebene, Start, Ende As Integer
        Public Spalte As GridColumn
        Public Wert As Object
    End Class

    ' Row handles: data rows 0..n-1 in display order, group rows -1, -2, ...; no row is Integer.MinValue.
    Public Class GridView
        Inherits BaseView
        Friend Const KeineZeile As Integer = Integer.MinValue
        Friend Grid As GridControl
        Friend ReadOnly Gruppen As New List(Of GridColumn)
        Friend ReadOnly Zeilen As New List(Of Integer)
        Friend Suchtext As String = ""
        Friend ImUI As Boolean
        Private ReadOnly _daten As New List(Of DataRow), _gruppen As New List(Of GridGruppe)
        Private ReadOnly _zeileVon As New Dictionary(Of Integer, Integer)
        Private _fokus As Integer = KeineZeile, _auswahl As New List(Of Integer)
        Private _autoSpalten, _sperre As Boolean, _layout As DataTable

        Public ReadOnly Property Columns As GridColumnCollection
        Public ReadOnly Property OptionsView As New GridOptionsView With {.View = Me}
        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior
        Public ReadOnly Property OptionsCustomization As New GridOptionsCustomization
        Public ReadOnly Property OptionsMenu As New GridOptionsMenu
        Public ReadOnly Property OptionsSelection As New GridOptionsSelection
        Public ReadOnly Property GroupSummary As New List(Of GridGroupSummaryItem)

        Public Event FocusedRowChanged As EventHandler(Of FocusedRowChangedEventArgs)
        Public Event RowStyle As EventHandler(Of RowStyleEventArgs)
        Public Event DoubleClick As EventHandler
        Public Event MouseUp As MouseEventHandler

        Public Sub New()
            Columns = New GridColumnCollection(Me)
        End Sub

        Public Property GridControl As GridControl
            Get
                Return Grid
            End Get
            Set(value As GridControl)
                Grid = value
                If value IsNot Nothing AndAlso value.View IsNot Me Then value.MainView = Me
            End Set
        End Property

        Friend ReadOnly Property Tabelle As DataTable
            Get
                ' Only a DataTable is accepted as a source; any other DataSource, such as a
                ' DataView, BindingSource or list, leaves the view without rows, while DevExpress
                ' binds to any IList or IListSource.
                Return If(Grid Is Nothing, Nothing, TryCast(Grid.DataSource, DataTable))
            End Get
        End Property

        ' Shown columns in display order (visible ones, by VisibleIndex).
        Public ReadOnly Property VisibleColumns As List(Of GridColumn)
            Get
                Return Columns.Where(Function(c) c.Visible).OrderBy(Function(c) If(c.VisibleIndex < 0, Integer.MaxValue, c.VisibleIndex)).ToList()
            End Get
        End Property

        Public ReadOnly Property DataRowCount As Integer
            Get
                Return _daten.Count
            End Get
        End Property

        Public Property FocusedRowHandle As Integer
            Get
                Return _fokus
            End Get
            Set(value As Integer)
                If value = _fokus OrElse Not Gültig(value) Then Return
                Dim alt = _fokus
                _fokus = value
                _auswahl = New List(Of Integer) From {value}
                If Grid IsNot Nothing Then Grid.AuswahlZeigen()
                RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(alt, value))
            End Set
        End Property

        Public ReadOnly Property SelectedRowsCount As Integer
            Get
                Return _auswahl.Count
            End Get
        End Property

        Public Function GetSelectedRows() As Integer()
            Return _auswahl.OrderBy(Function(h) _zeileVon(h)).ToArray()
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, fieldName As String) As Object
            Return Wert(DatenZeile(rowHandle), fieldName)
        End Function

        Public Function GetRowCellDisplayText(rowHandle As Integer, column As GridColumn) As String
            Return Text(DatenZeile(rowHandle), column)
        End Function

        Public Sub SetRowCellValue(rowHandle As Integer, fieldName As String, value As Object)
            Dim r = DatenZeile(rowHandle)
            If r Is Nothing OrElse Not r.Table.Columns.Contains(fieldName) Then Return
            r(fieldName) = If(value, DBNull.Value)
            If Grid IsNot Nothing Then Grid.Liste.Invalidate()
        End Sub

        Public Sub PopulateColumns()
            SpaltenErzeugen(Tabelle)
            Neuaufbau()
        End Sub

        Public Sub ClearGrouping()
            If Gruppen.Count = 0 Then Return
            Gruppen.Clear()
            Neuaufbau()
        End Sub

        Public Sub ExpandAllGroups()
            ' Groups are always shown expanded.
        End Sub

        Public Sub BestFitColumns()
            If Grid IsNot Nothing Then Grid.BreitenAnpassen()
        End Sub

        Public Sub ShowFindPanel()
            If Grid IsNot Nothing Then Grid.SuchfeldZeigen()
        End Sub

        ''' <summary>
        ''' The filter is only a case-insensitive "contains" text for one column; the DevExpress
        ''' filter editor builds filter expressions with operators and conditions across columns.
        ''' </summary>
        Public Sub ShowFilterEditor(column As GridColumn)
            If column Is Nothing Then Return
            Using f As New Form With {.Text = "Filter", .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent,
                                      .ClientSize = New Size(330, 95), .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False}
                Dim l As New Label With {.Text = "Zeilen zeigen, deren Spalte """ & column.Caption & """ enthält:", .Bounds = New Rectangle(10, 10, 310, 18)}
                Dim t As New TextBox With {.Text = column.FilterText, .Bounds = New Rectangle(10, 32, 310, 20)}
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Bounds = New Rectangle(160, 62, 75, 25)}
                Dim ab As New Button With {.Text = "Abbrechen", .DialogResult = DialogResult.Cancel, .Bounds = New Rectangle(245, 62, 75, 25)}
                f.Controls.AddRange(New Control() {l, t, ok, ab})
                f.AcceptButton = ok : f.CancelButton = ab
                If f.ShowDialog(Grid) = DialogResult.OK Then
                    column.FilterText = t.Text.Trim()
                    Neuaufbau()
                End If
            End Using
        End Sub

        Public Sub SaveLayoutToXml(path As String)
            Dim t As New DataTable("Spalte")
            t.Columns.Add("FieldName")
            t.Columns.Add("Visible", GetType(Boolean))
            t.Columns.Add("VisibleIndex", GetType(Integer))
            t.Columns.Add("Width", GetType(Integer))
            t.Columns.Add("GroupIndex", GetType(Integer))
            For Each c In Columns
                t.Rows.Add(c.FieldName, c.Visible, c.VisibleIndex, c.Width, Gruppen.IndexOf(c))
            Next
            ' The layout file is a DataTable XML with schema that holds only FieldName, Visible,
            ' VisibleIndex, Width and the group position of each column; DevExpress writes its own
            ' layout XML with more settings, and neither format is read by the other.
            t.WriteXml(path, XmlWriteMode.WriteSchema)
        End Sub

        ' Files this view did not write (other formats) are ignored.
        Public Sub RestoreLayoutFromXml(path As String)
            Dim t As New DataTable
            Try
                t.ReadXml(path)
            Catch ex As Exception
                Return
            End Try
            If Not t.Columns.Contains("FieldName") OrElse Not t.Columns.Contains("VisibleIndex") Then Return
            If Columns.Count = 0 Then _layout = t Else LayoutAnwenden(t)
        End Sub

        Private Sub LayoutAnwenden(t As DataTable)
            _sperre = True
            Dim gruppiert As New SortedList(Of Integer, GridColumn)
            For Each r As DataRow In t.Rows
                Dim c = Columns(r("FieldName").ToString())
                If c Is Nothing Then Continue For
                c.Visible = CBool(r("Visible"))
                c.VisibleIndex = CInt(r("VisibleIndex"))
                c.Width = CInt(r("Width"))
                If CInt(r("GroupIndex")) >= 0 Then gruppiert(CInt(r("GroupIndex"))) = c
            Next
            Gruppen.Clear()
            Gruppen.AddRange(gruppiert.Values)
            _sperre = False
            Neuaufbau()
        End Sub

        Friend Sub AufDoppelklick(e As EventArgs)
            RaiseEvent DoubleClick(Me, e)
        End Sub

        Friend Sub AufMausLos(e As MouseEventArgs)
            RaiseEvent MouseUp(Me, e)
        End Sub

        Friend Function ZeilenStil(handle As Integer) As RowStyleEventArgs
            Dim e As New RowStyleEventArgs(handle)
            RaiseEvent RowStyle(Me, e)
            Return e
        End Function

        ' Selection made by the user in the table: line indices of the selected rows and of the current row.
        Friend Sub AusUI(zeilenIndizes As IEnumerable(Of Integer), aktuell As Integer)
            _auswahl = zeilenIndizes.Where(Function(i) i < Zeilen.Count).Select(Function(i) Zeilen(i)).ToList()
            Dim neu = If(aktuell >= 0 AndAlso aktuell < Zeilen.Count, Zeilen(aktuell), _fokus)
            If neu = _fokus Then Return
            Dim alt = _fokus
            _fokus = neu
            ImUI = True
            Try
                RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(alt, neu))
            Finally
                ImUI = False
            End Try
        End Sub

        Friend Function ZeileVonHandle(handle As Integer, ByRef index As Integer) As Boolean
            Return _zeileVon.TryGetValue(handle, index)
        End Function

        Friend Function ZellText(zeile As Integer, c As GridColumn) As String
            Dim h = Zeilen(zeile)
            If h >= 0 Then Return Text(_daten(h), c)
            Return If(c Is VisibleColumns.FirstOrDefault(), GruppenTexte(-1 - h), "")
        End Function

        ' Group row text with the group summaries (the same summary added twice shows once).
        Friend Function GruppenTexte(i As Integer) As String
            Dim g = _gruppen(i)
            Dim summen = GroupSummary.Select(Function(s) Zusammenfassung(_daten.Skip(g.Start).Take(g.Ende - g.Start), s.FieldName, s.SummaryType, s.DisplayFormat)).Distinct()
            Return New String(" "c, 4 * g.Ebene) & g.Spalte.Caption & ": " & Text(_daten(g.Start), g.Spalte) & "   " & String.Join("   ", summen)
        End Function

        Friend ReadOnly Property GruppenAnzahl As Integer
            Get
                Return _gruppen.Count
            End Get
        End Property

        ' Text of the footer: the column summaries over all shown rows.
        Friend Function FußText() As String
            Return String.Join("    ", Columns.Where(Function(c) c.SummaryItem.SummaryType <> SummaryItemType.None).Select(
                Function(c) c.Caption & ": " & Zusammenfassung(_daten, If(String.IsNullOrEmpty(c.SummaryItem.FieldName), c.FieldName, c.SummaryItem.FieldName), c.SummaryItem.SummaryType, c.SummaryItem.DisplayFormat)))
        End Function

        Friend Sub Zeigen()
            If Grid IsNot Nothing AndAlso Not _sperre Then Grid.Anzeigen()
        End Sub

        ' Called when the GridControl gets a DataSource: columns are created when the view has none
        ' (or only created ones that belong to another table).
        Friend Sub Binden()
            Dim t = Tabelle
            If t IsNot Nothing AndAlso (Columns.Count = 0 OrElse (_autoSpalten AndAlso Not Columns.Select(Function(c) c.FieldName).SequenceEqual(t.Columns.Cast(Of DataColumn).Select(Function(d) d.ColumnName)))) Then
                SpaltenErzeugen(t)
                If _layout IsNot Nothing AndAlso Columns.Count > 0 Then LayoutAnwenden(_layout) : _layout = Nothing
            End If
            Neuaufbau()
        End Sub

        Private Sub SpaltenErzeugen(t As DataTable)
            _sperre = True
            Columns.Clear()
            If t IsNot Nothing Then
                For Each d As DataColumn In t.Columns
                    Columns.Add(New GridColumn With {.FieldName = d.ColumnName, .Name = "col" & d.ColumnName, .Visible = True, .VisibleIndex = Columns.Count})
                Next
            End If
            _autoSpalten = True
            _sperre = False
        End Sub

        ' Builds the shown rows (filter, grouping) and keeps focus and selection on the same data rows.
        Friend Sub Neuaufbau()
            If _sperre Then Return
            Dim altFokus = _fokus, altZeile = DatenZeile(_fokus)
            Dim altAuswahl = _auswahl.Select(Function(h) DatenZeile(h)).Where(Function(r) r IsNot Nothing).ToList()
            _daten.Clear() : _gruppen.Clear() : Zeilen.Clear() : _zeileVon.Clear()
            Dim t = Tabelle
            Dim pos As New Dictionary(Of DataRow, Integer)
            If t IsNot Nothing Then
                Dim vergleicher = Comparer(Of Object).Create(AddressOf Vergleichen)
                Dim reihen As IEnumerable(Of DataRow) = t.Rows.Cast(Of DataRow)().Where(Function(r) r.RowState <> DataRowState.Deleted AndAlso Passt(r)).ToList()
                If Gruppen.Count > 0 Then
                    Dim o = reihen.OrderBy(Function(r) Wert(r, Gruppen(0).FieldName), vergleicher)
                    For Each g In Gruppen.Skip(1)
                        o = o.ThenBy(Function(r) Wert(r, g.FieldName), vergleicher)
                    Next
                    reihen = o
                End If
                Dim offen(Gruppen.Count - 1) As GridGruppe
                For Each r In reihen
                    Dim ab = 0
                    While ab < Gruppen.Count AndAlso offen(ab) IsNot Nothing AndAlso Vergleichen(offen(ab).Wert, Wert(r, Gruppen(ab).FieldName)) = 0
                        ab += 1
                    End While
                    For ebene = ab To Gruppen.Count - 1
                        offen(ebene) = New GridGruppe With {.Ebene = ebene, .Spalte = Gruppen(ebene), .Wert = Wert(r, Gruppen(ebene).FieldName), .Start = _daten.Count}
                        _zeileVon(-1 - _gruppen.Count) = Zeilen.Count
                        Zeilen.Add(-1 - _gruppen.Count)
                        _gruppen.Add(offen(ebene))
                    Next
                    pos(r) = _daten.Count
                    _zeileVon(_daten.Count) = Zeilen.Count
                    Zeilen.Add(_daten.Count)
                    _daten.Add(r)
                    For Each g In offen
                        g.Ende = _daten.Count
                    Next
                Next
            End If
            Dim neu = KeineZeile
            If altZeile IsNot Nothing AndAlso pos.ContainsKey(altZeile) Then
                neu = pos(altZeile)
            ElseIf altFokus < 0 AndAlso Gültig(altFokus) Then
                neu = altFokus
            ElseIf _daten.Count > 0 Then
                neu = 0
            End If
            _auswahl = altAuswahl.Where(Function(r) pos.ContainsKey(r)).Select(Function(r) pos(r)).ToList()
            If Not _auswahl.Contains(neu) AndAlso neu <> KeineZeile AndAlso (_auswahl.Count = 0 OrElse Not OptionsSelection.MultiSelect) Then _auswahl = New List(Of Integer) From {neu}
            If neu = KeineZeile Then _auswahl.Clear()
            _fokus = neu
            Zeigen()
            ' A view without rows raises nothing: handlers treat every call as a row to show.
            If neu <> KeineZeile AndAlso (neu <> altFokus OrElse DatenZeile(neu) IsNot altZeile) Then RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(altFokus, neu))
        End Sub

        Private Function Gültig(h As Integer) As Boolean
            Return (h >= 0 AndAlso h < _daten.Count) OrElse (h < 0 AndAlso h <> KeineZeile AndAlso -1 - h < _gruppen.Count)
        End Function

        Private Function DatenZeile(h As Integer) As DataRow
            If h < 0 OrElse h >= _daten.Count Then Return Nothing
            Dim r = _daten(h)
            Return If(r.RowState = DataRowState.Detached OrElse r.RowState = DataRowState.Deleted, Nothing, r)
        End Function

        Private Function Passt(r As DataRow) As Boolean
            If Suchtext <> "" AndAlso Not VisibleColumns.Any(Function(c) Text(r, c).IndexOf(Suchtext, StringComparison.CurrentCultureIgnoreCase) >= 0) Then Return False
            Return Columns.All(Function(c) c.FilterText = "" OrElse Text(r, c).IndexOf(c.FilterText, StringComparison.CurrentCultureIgnoreCase) >= 0)
        End Function

        Private Shared Function Wert(r As DataRow, feld As String) As Object
            Return If(r IsNot Nothing AndAlso r.Table.Columns.Contains(feld), r(feld), Nothing)
        End Function

        Private Shared Function Text(r As DataRow, c As GridColumn) As String
            Dim v = Wert(r, c.FieldName)
            If TypeOf v Is Date AndAlso c.DisplayFormat.FormatString = "" Then Return CDate(v).ToShortDateString()
            Return c.DisplayFormat.GetDisplayText(v)
        End Function

        Private Shared Function Vergleichen(a As Object, b As Object) As Integer
            Dim leerA = a Is Nothing OrElse IsDBNull(a), leerB = b Is Nothing OrElse IsDBNull(b)
            If leerA OrElse leerB Then Return If(leerA, 0, 1) - If(leerB, 0, 1)
            If a.GetType() Is b.GetType() AndAlso TypeOf a Is IComparable Then Return CType(a, IComparable).CompareTo(b)
            Return String.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCulture)
        End Function

        ' Sum, count, min, max or average of a field; text fields count when they read as numbers.
        Friend Shared Function Zusammenfassung(zeilen As IEnumerable(Of DataRow), feld As String, art As SummaryItemType, format As String) As String
            Dim werte = zeilen.Where(Function(r) r.Table.Columns.Contains(feld)).Select(Function(r) r(feld)).Where(Function(v) Not IsDBNull(v)).ToList()
            Dim zahlen As New List(Of Double)
            For Each v In werte
                Dim d As Double
                If TypeOf v Is String Then
                    If Double.TryParse(CStr(v), NumberStyles.Any, CultureInfo.CurrentCulture, d) Then zahlen.Add(d)
                ElseIf TypeOf v Is IConvertible AndAlso Not TypeOf v Is Date Then
                    zahlen.Add(Convert.ToDouble(v))
                End If
            Next
            Dim ergebnis As Object
            Select Case art
                Case SummaryItemType.Sum : ergebnis = zahlen.Sum()
                Case SummaryItemType.Count : ergebnis = werte.Count
                Case SummaryItemType.Min : ergebnis = If(zahlen.Count = 0, 0, zahlen.Min())
                Case SummaryItemType.Max : ergebnis = If(zahlen.Count = 0, 0, zahlen.Max())
                Case SummaryItemType.Average : ergebnis = If(zahlen.Count = 0, 0, zahlen.Average())
                Case Else : Return ""
            End Select
            Try
                Return String.Format(If(String.IsNullOrEmpty(format), "{0}", format), ergebnis)
            Catch ex As FormatException
                Return ergebnis.ToString()
            End Try
        End Function
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Columns

    Public Class GridColumnCollection
        Inherits System.Collections.ObjectModel.Collection(Of GridColumn)
        Private ReadOnly _view As DevExpress.XtraGrid.Views.Grid.GridView

        Friend Sub New(view As DevExpress.XtraGrid.Views.Grid.GridView)
            _view = view
        End Sub

        Default Public Overloads ReadOnly Property Item(fieldName As String) As GridColumn
            Get
                Return ColumnByFieldName(fieldName)
            End Get
        End Property

        Public Function ColumnByFieldName(fieldName As String) As GridColumn
            Return Me.FirstOrDefault(Function(c) c.FieldName = fieldName)
        End Function

        Public Sub AddRange(columns As GridColumn())
            For Each c In columns
                Add(c)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As GridColumn)
            MyBase.InsertItem(index, item)
            item.View = _view
            _view.Neuaufbau()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            _view.Gruppen.Remove(Me(index))
            MyBase.RemoveItem(index)
            _view.Neuaufbau()
        End Sub

        Protected Overrides Sub ClearItems()
            _view.Gruppen.Clear()
            MyBase.ClearItems()
            _view.Neuaufbau()
        End Sub
    End Class

    Public Class GridColumn
        Inherits System.ComponentModel.Component
        Friend View As DevExpress.XtraGrid.Views.Grid.GridView
        Friend FilterText As String = ""
        Private _caption As String, _visible As Boolean, _index As Integer = -1
        Public Property Name As String = ""
        Public Property FieldName As String = ""
        Public Property Width As Integer = 75
        Public Property ColumnEdit As DevExpress.XtraEditors.Repository.RepositoryItem
        Public ReadOnly Property DisplayFormat As New FormatInfo
        Public ReadOnly Property SummaryItem As New GridColumnSummaryItem

        Public Property Caption As String
            Get
                Return If(String.IsNullOrEmpty(_caption), FieldName, _caption)
            End Get
            Set(value As String)
                _caption = value : Geändert()
            End Set
        End Property

        ''' <summary>
        ''' Visible and VisibleIndex are kept apart here, so a visible column may have index -1, in
        ''' which case it is placed last; in DevExpress a column is visible exactly when its
        ''' VisibleIndex is 0 or more, and setting one property changes the other.
        ''' </summary>
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If value = _visible Then Return
                _visible = value : Geändert()
            End Set
        End Property

        Public Property VisibleIndex As Integer
            Get
                Return _index
            End Get
            Set(value As Integer)
                If value = _index Then Return
                _index = value : Geändert()
            End Set
        End Property

        Friend Sub IndexSetzen(i As Integer)
            _index = i
        End Sub

        Public Sub Group()
            If View Is Nothing OrElse View.Gruppen.Contains(Me) Then Return
            View.Gruppen.Add(Me)
            View.Neuaufbau()
        End Sub

        Private Sub Geändert()
            If View IsNot Nothing Then View.Neuaufbau()
        End Sub
    End Class

End Namespace
