' Stand-in for the DevExpress chart control (DevExpress.XtraCharts), built on System.Windows.Forms: one line series
' per value of SeriesDataMember in the DataTable, drawn with System.Drawing.
Namespace DevExpress.XtraCharts

    Public Enum ScaleType
        Qualitative
        Numerical
        DateTime
        Auto
    End Enum

    Public Enum ResolveOverlappingMode
        None
        [Default]
        HideOverlapped
        JustifyAroundPoint
        JustifyAllAroundPoint
    End Enum

    Public Class SeriesLabel
        ''' <summary>
        ''' Only stored; this stub draws no point labels, so the mode changes nothing, while
        ''' DevExpress uses it to arrange overlapping labels.
        ''' </summary>
        Public Property ResolveOverlappingMode As ResolveOverlappingMode
    End Class

    Public Class SeriesTemplate
        Public Property ArgumentDataMember As String = ""
        Public Property ArgumentScaleType As ScaleType = ScaleType.Auto
        ''' <summary>
        ''' Never read here, since every value is converted with CDbl, whereas DevExpress reads the
        ''' values according to this scale type.
        ''' </summary>
        Public Property ValueScaleType As ScaleType = ScaleType.Numerical
        Public ReadOnly Property ValueDataMembers As New List(Of String)
    End Class

    Public Class Series
        Friend Chart As ChartControl
        Private _visible As Boolean = True
        Public Property Name As String = ""
        Public ReadOnly Property Label As New SeriesLabel

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                If Chart IsNot Nothing Then Chart.Invalidate()
            End Set
        End Property
    End Class

    Public Class SeriesCollection
        Inherits System.Collections.ObjectModel.Collection(Of Series)

        Default Public Overloads ReadOnly Property Item(name As String) As Series
            Get
                Return Me.FirstOrDefault(Function(s) s.Name = name)
            End Get
        End Property
    End Class

    Public Class ChartControl
        Inherits Control
        Private _ds As Object, _member As String = ""
        Private Shared ReadOnly Farben As Color() = {Color.RoyalBlue, Color.OrangeRed, Color.ForestGreen, Color.DarkViolet, Color.Goldenrod, Color.Teal, Color.Crimson, Color.SaddleBrown, Color.SlateGray, Color.DeepPink}
        Public ReadOnly Property Series As New SeriesCollection
        Public ReadOnly Property SeriesTemplate As New SeriesTemplate

        Public Sub New()
            DoubleBuffered = True
            BackColor = Color.White
            SetStyle(ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property DataSource As Object
            Get
                Return _ds
            End Get
            Set(value As Object)
                _ds = value
                SerienBilden()
            End Set
        End Property

        Public Property SeriesDataMember As String
            Get
                Return _member
            End Get
            Set(value As String)
                _member = value
                SerienBilden()
            End Set
        End Property

        Private ReadOnly Property Tabelle As DataTable
            Get
                ' Any data source other than a DataTable, such as a DataView or a list, gives no
                ' series in this stub, while DevExpress also binds those.
                Return TryCast(_ds, DataTable)
            End Get
        End Property

        ' One series per distinct value of SeriesDataMember, named after the value.
        Private Sub SerienBilden()
            Series.Clear()
            Dim t = Tabelle
            If t IsNot Nothing AndAlso t.Columns.Contains(_member) Then
                For Each wert In t.Rows.Cast(Of DataRow)().Select(Function(r) r(_member).ToString()).Distinct()
                    Series.Add(New Series With {.Name = wert, .Chart = Me})
                Next
            End If
            Invalidate()
        End Sub

        Private Function Punkte(s As Series) As List(Of PointF)
            Dim t = Tabelle, x = SeriesTemplate.ArgumentDataMember, y = SeriesTemplate.ValueDataMembers.FirstOrDefault()
            Dim liste As New List(Of PointF)
            If t Is Nothing OrElse y Is Nothing OrElse Not t.Columns.Contains(x) OrElse Not t.Columns.Contains(y) OrElse Not t.Columns.Contains(_member) Then Return liste
            For Each r As DataRow In t.Rows
                If r(_member).ToString() <> s.Name OrElse IsDBNull(r(x)) OrElse IsDBNull(r(y)) Then Continue For
                ' Arguments are always placed as numbers or dates, whatever ArgumentScaleType
                ' says, so a text argument throws in CDbl here, whereas DevExpress places
                ' qualitative arguments as categories.
                Dim a = If(TypeOf r(x) Is Date, CDate(r(x)).ToOADate(), CDbl(r(x)))
                liste.Add(New PointF(CSng(a), CSng(CDbl(r(y)))))
            Next
            Return liste.OrderBy(Function(p) p.X).ToList()
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            Dim sichtbar = Series.Where(Function(s) s.Visible).Select(Function(s) Tuple.Create(s, Punkte(s), Farben(Series.IndexOf(s) Mod Farben.Length))).Where(Function(s) s.Item2.Count > 0).ToList()
            Dim alle = sichtbar.SelectMany(Function(s) s.Item2).ToList()
            If alle.Count = 0 Then Return
            Dim fläche As New RectangleF(70, 10, Math.Max(10, Width - 230), Math.Max(10, Height - 45))
            Dim x0 = alle.Min(Function(p) p.X), x1 = alle.Max(Function(p) p.X), y0 = alle.Min(Function(p) p.Y), y1 = alle.Max(Function(p) p.Y)
            If x1 = x0 Then x1 = x0 + 1
            If y1 = y0 Then y1 = y0 + 1
            Dim abbilden = Function(p As PointF) New PointF(fläche.Left + (p.X - x0) / (x1 - x0) * fläche.Width, fläche.Bottom - (p.Y - y0) / (y1 - y0) * fläche.Height)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.DrawRectangle(Pens.Gray, fläche.X, fläche.Y, fläche.Width, fläche.Height)
            Dim datum = SeriesTemplate.ArgumentScaleType = ScaleType.DateTime
            Dim beschriften = Function(v As Double) If(datum, Date.FromOADate(v).ToShortDateString(), v.ToString("N0"))
            For k = 0 To 4
                Dim yv = y0 + (y1 - y0) * k / 4, yp = fläche.Bottom - fläche.Height * k / 4
                g.DrawLine(Pens.Gainsboro, fläche.Left, yp, fläche.Right, yp)
                TextRenderer.DrawText(g, yv.ToString("N2"), Font, New Rectangle(0, CInt(yp) - 8, 66, 16), Color.Black, TextFormatFlags.Right)
            Next
            Dim schritte = CInt(Math.Max(1, Math.Min(4, fläche.Width \ 100)))
            For k = 0 To schritte
                Dim xp = fläche.Left + fläche.Width * k / schritte
                TextRenderer.DrawText(g, beschriften(x0 + (x1 - x0) * k / schritte), Font, New Point(CInt(xp) - 30, CInt(fläche.Bottom) + 5), Color.Black)
            Next
            Dim legendeY = 10
            For Each s In sichtbar
                Using stift As New Pen(s.Item3, 2)
                    Dim pts = s.Item2.Select(abbilden).ToArray()
                    If pts.Length > 1 Then g.DrawLines(stift, pts) Else g.FillEllipse(New SolidBrush(s.Item3), pts(0).X - 3, pts(0).Y - 3, 6, 6)
                    g.DrawLine(stift, fläche.Right + 10, legendeY + 7, fläche.Right + 30, legendeY + 7)
                End Using
                TextRenderer.DrawText(g, s.Item1.Name, Font, New Point(CInt(fläche.Right) + 34, legendeY), Color.Black)
                legendeY += 18
            Next
        End Sub
    End Class

End Namespace
