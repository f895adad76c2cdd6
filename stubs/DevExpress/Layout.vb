' Stand-in for the DevExpress layout control (DevExpress.XtraLayout), built on System.Windows.Forms: the hosted
' controls keep their designer bounds, item texts are painted as labels, items added at run time are stacked.
Imports DevExpress.Utils

Namespace DevExpress.XtraLayout

    Public Class BaseLayoutItem
        Inherits System.ComponentModel.Component
        Implements System.ComponentModel.ISupportInitialize
        Public Property Name As String = ""
        Public Property CustomizationFormText As String = ""
        Public Property Text As String = ""
        Public Property TextVisible As Boolean = True
        Public Property Location As Point
        Public Property Size As Size
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class LayoutControlItem
        Inherits BaseLayoutItem
        Public Property Control As Control
        Public Property TextLocation As Locations
        Public Property TextSize As Size

        Public Sub New()
        End Sub

        Public Sub New(owner As LayoutControl, control As Control)
            Me.Control = control
            owner.Controls.Add(control)
        End Sub
    End Class

    ' Removing items also removes their controls from the form.
    Public Class LayoutItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of BaseLayoutItem)

        Public Sub AddRange(items As BaseLayoutItem())
            For Each i In items
                Add(i)
            Next
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Entfernen(Me(index))
            MyBase.RemoveItem(index)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each i In Me
                Entfernen(i)
            Next
            MyBase.ClearItems()
        End Sub

        Private Shared Sub Entfernen(i As BaseLayoutItem)
            Dim c = TryCast(i, LayoutControlItem)?.Control
            If c IsNot Nothing AndAlso c.Parent IsNot Nothing Then c.Parent.Controls.Remove(c)
        End Sub
    End Class

    Public Class LayoutControlGroup
        Inherits BaseLayoutItem
        Friend Besitzer As LayoutControl
        Public ReadOnly Property Items As New LayoutItemCollection
        Public Property EnableIndentsWithoutBorders As DefaultBoolean = DefaultBoolean.Default
        Public Property GroupBordersVisible As Boolean = True

        Public Sub BeginUpdate()
            If Besitzer IsNot Nothing Then Besitzer.SuspendLayout()
        End Sub

        Public Sub EndUpdate()
            If Besitzer IsNot Nothing Then Besitzer.ResumeLayout() : Besitzer.Invalidate()
        End Sub

        ' Places the item's control below the controls of the items before it, over the full width.
        Public Sub AddItem(item As BaseLayoutItem)
            Dim c = TryCast(item, LayoutControlItem)?.Control
            If c IsNot Nothing AndAlso c.Parent IsNot Nothing Then
                ' Unlike the real layout control, which positions items from its item tree, this
                ' stub only stacks them: if earlier items' controls under the same parent end at
                ' 40 and 90, the new control starts at 94, or at 4 when there are none. A control
                ' without a parent keeps its bounds and is only added to Items.
                Dim y = Items.OfType(Of LayoutControlItem)().Where(Function(i) i.Control IsNot Nothing AndAlso i.Control.Parent Is c.Parent).Select(Function(i) i.Control.Bottom + 4).DefaultIfEmpty(4).Max()
                Dim breite = Math.Max(60, c.Parent.ClientSize.Width - 8 - SystemInformation.VerticalScrollBarWidth)
                Dim höhe = TextRenderer.MeasureText(c.Text, c.Font, New Size(breite - 10, 0), TextFormatFlags.WordBreak).Height + 12
                c.SetBounds(4, y, breite, Math.Max(28, höhe))
                c.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
            End If
            Items.Add(item)
        End Sub
    End Class

    Public Class LayoutOptionsView
        Public Property UseDefaultDragAndDropRendering As Boolean = True
    End Class

    Public Class LayoutControl
        Inherits Panel
        Implements System.ComponentModel.ISupportInitialize
        Private _root As LayoutControlGroup
        Public ReadOnly Property OptionsView As New LayoutOptionsView

        Public Sub New()
            AutoScroll = True
        End Sub

        Public Property Root As LayoutControlGroup
            Get
                Return _root
            End Get
            Set(value As LayoutControlGroup)
                _root = value
                If value IsNot Nothing Then value.Besitzer = Me
            End Set
        End Property

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        ' Item texts: left of the control, or above it for TextLocation Top.
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If _root Is Nothing Then Return
            For Each i In _root.Items.OfType(Of LayoutControlItem)()
                If Not i.TextVisible OrElse i.Text = "" OrElse i.Control Is Nothing OrElse Not i.Control.Visible OrElse i.Control.Parent IsNot Me Then Continue For
                Dim größe = TextRenderer.MeasureText(i.Text, Font)
                Dim p = If(i.TextLocation = Locations.Top, New Point(i.Control.Left, i.Control.Top - größe.Height - 2),
                           New Point(i.Control.Left - Math.Max(i.TextSize.Width, größe.Width) - 3, i.Control.Top + 3))
                TextRenderer.DrawText(e.Graphics, i.Text, Font, p, ForeColor)
            Next
        End Sub
    End Class

End Namespace
