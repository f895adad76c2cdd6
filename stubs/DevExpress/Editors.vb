' Stand-in for the DevExpress editors (DevExpress.XtraEditors) and the look-and-feel settings
' (DevExpress.LookAndFeel), built on System.Windows.Forms.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.LookAndFeel

    Public Class UserLookAndFeel
        ''' <summary>
        ''' Only stored; nothing is drawn with the skin here, while DevExpress paints the owner with
        ''' it when UseDefaultLookAndFeel is off.
        ''' </summary>
        Public Property SkinName As String = ""
        Public Property UseDefaultLookAndFeel As Boolean = True
    End Class

End Namespace

Namespace DevExpress.XtraEditors

    Public Class XtraForm
        Inherits Form
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public ReadOnly Property IconOptions As New FormIconOptions(Me)
    End Class

    Public Class FormIconOptions
        Private ReadOnly _formular As Form

        Friend Sub New(formular As Form)
            _formular = formular
        End Sub

        Public Property Icon As Icon
            Get
                Return _formular.Icon
            End Get
            Set(value As Icon)
                _formular.Icon = value
            End Set
        End Property
    End Class

    ' The image of buttons and bar items; Geändert lets the owner show it.
    Public Class EditorImageOptions
        Private _image As Image
        Friend Geändert As Action

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                If Geändert IsNot Nothing Then Geändert()
            End Set
        End Property
    End Class

    Public Class SimpleButton
        Inherits Button
        Public ReadOnly Property Appearance As New AppearanceObject With {.Ziel = Me}
        Public ReadOnly Property ImageOptions As New EditorImageOptions
        ''' <summary>
        ''' Only stored here, as on CheckEdit and TextEdit, whereas DevExpress takes the editor's
        ''' appearance from the style controller.
        ''' </summary>
        Public Property StyleController As Object

        Public Sub New()
            UseVisualStyleBackColor = True
            ImageOptions.Geändert = Sub()
                                        Image = ImageOptions.Image
                                        TextImageRelation = TextImageRelation.ImageBeforeText
                                    End Sub
        End Sub

        ' Clicks also when the button sits on a page that is not shown at the moment.
        Public Shadows Sub PerformClick()
            If Enabled Then OnClick(EventArgs.Empty)
        End Sub
    End Class

    Public Class CheckButton
        Inherits CheckBox

        Public Sub New()
            Appearance = System.Windows.Forms.Appearance.Button
            TextAlign = ContentAlignment.MiddleCenter
        End Sub
    End Class

    Public Class CheckEdit
        Inherits CheckBox
        Public ReadOnly Property Properties As New RepositoryItemCheckEdit
        Public Property StyleController As Object

        Public Sub New()
            AutoSize = True
        End Sub
    End Class

    Public Class TextEdit
        Inherits TextBox
        Public ReadOnly Property Properties As New RepositoryItemTextEdit
        Public Property StyleController As Object

        ''' <summary>
        ''' Gives back the Text string, so an assigned number or date returns as text, while
        ''' DevExpress keeps the assigned object as EditValue.
        ''' </summary>
        Public Property EditValue As Object
            Get
                Return Text
            End Get
            Set(value As Object)
                Text = If(value Is Nothing, "", value.ToString())
            End Set
        End Property
    End Class

    Public Class LabelControl
        Inherits Label
        Public ReadOnly Property Appearance As New AppearanceObject With {.Ziel = Me}
        ''' <summary>
        ''' Only stored; the WinForms border of the label stays unchanged, while DevExpress draws
        ''' the border this value names.
        ''' </summary>
        Public Shadows Property BorderStyle As BorderStyles

        Public Sub New()
            AutoSize = True
        End Sub
    End Class

    Public Class GroupControl
        Inherits GroupBox
        Implements System.ComponentModel.ISupportInitialize

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class ListBoxDrawItemEventArgs
        Inherits EventArgs
        Public ReadOnly Property Item As Object
        Public ReadOnly Property Appearance As AppearanceObject

        Public Sub New(item As Object, appearance As AppearanceObject)
            Me.Item = item
            Me.Appearance = appearance
        End Sub
    End Class

    ' Owner-drawn list: DrawItem may set the item's background through e.Appearance.BackColor.
    Public Class ListBoxControl
        Inherits ListBox
        Public Shadows Event DrawItem As EventHandler(Of ListBoxDrawItemEventArgs)

        Public Sub New()
            DrawMode = DrawMode.OwnerDrawFixed
            ItemHeight = 18
            IntegralHeight = False
        End Sub

        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            If e.Index < 0 OrElse e.Index >= Items.Count Then Return
            Dim a As New AppearanceObject With {.BackColor = BackColor, .ForeColor = ForeColor}
            ' The handler gets only Item and Appearance, and the stub always paints the item
            ' itself afterwards, unlike DevExpress, whose arguments also give the index, bounds
            ' and a Handled flag for custom drawing.
            RaiseEvent DrawItem(Me, New ListBoxDrawItemEventArgs(Items(e.Index), a))
            Using b As New SolidBrush(a.BackColor)
                e.Graphics.FillRectangle(b, e.Bounds)
            End Using
            If (e.State And DrawItemState.Selected) <> 0 Then
                Using p As New Pen(SystemColors.Highlight, 2)
                    e.Graphics.DrawRectangle(p, e.Bounds.X + 1, e.Bounds.Y + 1, e.Bounds.Width - 3, e.Bounds.Height - 3)
                End Using
            End If
            TextRenderer.DrawText(e.Graphics, GetItemText(Items(e.Index)), Font, New Rectangle(e.Bounds.X + 3, e.Bounds.Y, e.Bounds.Width - 3, e.Bounds.Height),
                                  a.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
        End Sub
    End Class

    ' Items(i) is a CheckedListBoxItem. ItemChecking is raised only before a change by the user;
    ' ItemCheck after every change, by the user or from code.
    Public Class CheckedListBoxControl
        Inherits ListBox
        Public Event ItemCheck As EventHandler(Of DevExpress.XtraEditors.Controls.ItemCheckEventArgs)
        Public Event ItemChecking As EventHandler(Of ItemCheckingEventArgs)
        Private ReadOnly _items As CheckedListBoxItemCollection

        Public Sub New()
            DrawMode = DrawMode.OwnerDrawFixed
            ItemHeight = 18
            IntegralHeight = False
            _items = New CheckedListBoxItemCollection(Me)
        End Sub

        Public Shadows ReadOnly Property Items As CheckedListBoxItemCollection
            Get
                Return _items
            End Get
        End Property

        Friend ReadOnly Property Einträge As ObjectCollection
            Get
                Return MyBase.Items
            End Get
        End Property

        Public ReadOnly Property CheckedItemsCount As Integer
            Get
                Return MyBase.Items.Cast(Of CheckedListBoxItem)().Count(Function(i) i.CheckState = CheckState.Checked)
            End Get
        End Property

        Friend Sub ZustandGeändert()
            Invalidate()
            RaiseEvent ItemCheck(Me, New DevExpress.XtraEditors.Controls.ItemCheckEventArgs)
        End Sub

        Private Sub Umschalten(index As Integer)
            If index < 0 OrElse index >= MyBase.Items.Count Then Return
            Dim a As New ItemCheckingEventArgs
            RaiseEvent ItemChecking(Me, a)
            If Not a.Cancel Then _items(index).CheckState = If(_items(index).CheckState = CheckState.Checked, CheckState.Unchecked, CheckState.Checked)
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim i = IndexFromPoint(e.Location)
            If i >= 0 AndAlso e.X < ItemHeight + 2 Then Umschalten(i)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Space Then Umschalten(SelectedIndex)
        End Sub

        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            If e.Index < 0 OrElse e.Index >= MyBase.Items.Count Then Return
            e.DrawBackground()
            Dim eintrag = _items(e.Index)
            Dim kästchen As New Rectangle(e.Bounds.X + 2, e.Bounds.Y + 2, e.Bounds.Height - 4, e.Bounds.Height - 4)
            ControlPaint.DrawCheckBox(e.Graphics, kästchen, If(eintrag.CheckState = CheckState.Checked, ButtonState.Checked, ButtonState.Normal))
            Dim gewählt = (e.State And DrawItemState.Selected) <> 0
            TextRenderer.DrawText(e.Graphics, eintrag.ToString(), Font, New Rectangle(kästchen.Right + 4, e.Bounds.Y, e.Bounds.Width - kästchen.Right - 4, e.Bounds.Height),
                                  If(gewählt, SystemColors.HighlightText, ForeColor), TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
        End Sub
    End Class

    ' EditValue takes an Image or the bytes of one.
    Public Class PictureEdit
        Inherits PictureBox
        Public ReadOnly Property Properties As New RepositoryItemPictureEdit
        Private _value As Object

        Public Sub New()
            SizeMode = PictureBoxSizeMode.Zoom
        End Sub

        Public Property EditValue As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                _value = value
                If TypeOf value Is Byte() Then
                    Image = Image.FromStream(New MemoryStream(CType(value, Byte())))
                Else
                    Image = TryCast(value, Image)
                End If
            End Set
        End Property
    End Class

    Public Class MarqueeProgressBarControl
        Inherits ProgressBar
        Public ReadOnly Property Properties As New RepositoryItemMarqueeProgressBar
        Public Property EditValue As Object

        Public Sub New()
            Style = ProgressBarStyle.Marquee
        End Sub
    End Class

End Namespace
