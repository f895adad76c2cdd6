' Stand-in for the DevExpress bar items (DevExpress.XtraBars): buttons, check items, edit items and
' static captions. An item is a Component; every link of it (in a ribbon group or the status bar)
' gets its own WinForms control, which the item keeps up to date. Menus are built when they open.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraBars

    ''' <summary>
    ''' Carries no data in this stub, while the DevExpress ItemClickEventArgs gives the clicked Item
    ''' and Link.
    ''' </summary>
    Public Class ItemClickEventArgs
        Inherits EventArgs
    End Class

    Public Class BarItemLink
        Public ReadOnly Property Item As BarItem
        Friend Steuerelement As Control

        Friend Sub New(item As BarItem)
            Me.Item = item
            item.Links.Add(Me)
        End Sub

        Friend Function SteuerelementHolen() As Control
            If Steuerelement Is Nothing Then
                Steuerelement = Item.SteuerelementErzeugen()
                Item.SteuerelementAktualisieren(Steuerelement)
            End If
            Return Steuerelement
        End Function
    End Class

    Public Class BarItemLinkCollection
        Inherits MeldendeListe(Of BarItemLink)

        Public Overloads Function Add(item As BarItem) As BarItemLink
            Dim l As New BarItemLink(item)
            Add(l)
            Return l
        End Function

        ' The controls of the links, for a ribbon group or the status bar.
        Friend Function Steuerelemente() As Control()
            Return Me.Select(Function(l) l.SteuerelementHolen()).ToArray()
        End Function

        ' The items of the links as menu entries, for menus built when they open.
        Friend Function Menüeinträge() As ToolStripItem()
            Return Me.Select(Function(l) l.Item.MenüeintragErzeugen()).ToArray()
        End Function
    End Class

    Public Class BarItem
        Inherits System.ComponentModel.Component
        Public Property Name As String = ""
        Public ReadOnly Property ImageOptions As New EditorImageOptions
        Public Event ItemClick As EventHandler(Of ItemClickEventArgs)
        Friend ReadOnly Links As New List(Of BarItemLink)
        Private _caption As String = ""
        Private _enabled As Boolean = True

        Public Sub New()
            ImageOptions.Geändert = AddressOf LinksAktualisieren
        End Sub

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value
                LinksAktualisieren()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                LinksAktualisieren()
            End Set
        End Property

        ' A click by the user (or a test); a disabled item cannot be clicked.
        Public Sub PerformClick()
            If Enabled Then Geklickt()
        End Sub

        Protected Overridable Sub Geklickt()
            KlickMelden()
        End Sub

        Protected Sub KlickMelden()
            RaiseEvent ItemClick(Me, New ItemClickEventArgs)
        End Sub

        Friend Sub LinksAktualisieren()
            For Each l In Links
                If l.Steuerelement Is Nothing Then Continue For
                SteuerelementAktualisieren(l.Steuerelement)
                If l.Steuerelement.Parent IsNot Nothing Then l.Steuerelement.Parent.PerformLayout()
            Next
        End Sub

        Friend Overridable Function SteuerelementErzeugen() As Control
            Dim b As New Button With {.AutoSize = True, .FlatStyle = FlatStyle.Flat, .MinimumSize = New Size(0, 24), .TextAlign = ContentAlignment.MiddleLeft}
            b.FlatAppearance.BorderSize = 0
            AddHandler b.Click, AddressOf PerformClick
            Return b
        End Function

        Friend Overridable Sub SteuerelementAktualisieren(c As Control)
            c.Text = Caption
            c.Enabled = Enabled
            If TypeOf c Is ButtonBase Then
                Dim b = CType(c, ButtonBase)
                b.Image = ImageOptions.Image
                If b.Image IsNot Nothing Then b.TextImageRelation = TextImageRelation.ImageBeforeText
            End If
        End Sub

        Friend Overridable Function MenüeintragErzeugen() As ToolStripItem
            Dim m As New ToolStripMenuItem(Caption, ImageOptions.Image) With {.Enabled = Enabled}
            AddHandler m.Click, AddressOf PerformClick
            Return m
        End Function
    End Class

    Public Class BarButtonItem
        Inherits BarItem
    End Class

    ' Checked changes raise CheckedChanged (also from code, only on a real change); a click
    ' toggles Checked first and then raises ItemClick.
    Public Class BarCheckItem
        Inherits BarItem
        ''' <summary>
        ''' The arguments here carry no Item or Link, unlike the DevExpress ItemClickEventArgs
        ''' passed with CheckedChanged.
        ''' </summary>
        Public Event CheckedChanged As EventHandler(Of ItemClickEventArgs)
        Private _checked As Boolean

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                If _checked = value Then Return
                _checked = value
                LinksAktualisieren()
                RaiseEvent CheckedChanged(Me, New ItemClickEventArgs)
            End Set
        End Property

        Protected Overrides Sub Geklickt()
            Checked = Not Checked
            KlickMelden()
        End Sub

        ' A check box with its tick: Mono draws a flat button-style one the same checked and unchecked.
        Friend Overrides Function SteuerelementErzeugen() As Control
            Dim c As New CheckBox With {.AutoSize = True, .AutoCheck = False, .FlatStyle = FlatStyle.Flat, .MinimumSize = New Size(0, 24)}
            AddHandler c.Click, AddressOf PerformClick
            Return c
        End Function

        Friend Overrides Sub SteuerelementAktualisieren(c As Control)
            MyBase.SteuerelementAktualisieren(c)
            CType(c, CheckBox).Checked = Checked
        End Sub

        Friend Overrides Function MenüeintragErzeugen() As ToolStripItem
            Dim m = CType(MyBase.MenüeintragErzeugen(), ToolStripMenuItem)
            m.Checked = Checked
            Return m
        End Function
    End Class

    Public Class BarStaticItem
        Inherits BarItem

        Friend Overrides Function SteuerelementErzeugen() As Control
            Return New Label With {.AutoSize = True, .Padding = New Padding(3, 5, 3, 3)}
        End Function
    End Class

    ' Shows its repository item as the editor: a combo box, a date picker, a check box or a text
    ' box. EditValue follows the user's input; EditValueChanged is raised on every real change.
    Public Class BarEditItem
        Inherits BarItem
        Public Event EditValueChanged As EventHandler
        Public Property EditWidth As Integer = 120
        Private _edit As Object
        Private _value As Object
        Private _sperre As Boolean

        Public Property Edit As Object
            Get
                Return _edit
            End Get
            Set(value As Object)
                _edit = value
                For Each l In Links
                    If l.Steuerelement IsNot Nothing Then
                        Dim p = l.Steuerelement
                        While p.Controls.Count > 1
                            p.Controls(1).Dispose()
                        End While
                        p.Controls.Add(EditorErzeugen())
                        SteuerelementAktualisieren(p)
                    End If
                Next
            End Set
        End Property

        Public Property EditValue As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                If Object.Equals(_value, value) Then Return
                _value = value
                LinksAktualisieren()
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private Sub AusEditor(value As Object)
            If Not _sperre Then EditValue = value
        End Sub

        Friend Overrides Function SteuerelementErzeugen() As Control
            Dim p As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False, .Margin = New Padding(2)}
            p.Controls.Add(New Label With {.AutoSize = True, .Padding = New Padding(0, 5, 0, 0)})
            p.Controls.Add(EditorErzeugen())
            Return p
        End Function

        Private Function EditorErzeugen() As Control
            If TypeOf _edit Is RepositoryItemComboBox Then
                Dim cb As New ComboBox With {.Width = EditWidth}
                Dim ri = CType(_edit, RepositoryItemComboBox)
                AddHandler cb.DropDown, Sub()
                                            _sperre = True
                                            ListeFüllen(cb, ri)
                                            _sperre = False
                                        End Sub
                AddHandler cb.SelectedIndexChanged, Sub() If cb.SelectedIndex >= 0 Then AusEditor(cb.SelectedItem)
                AddHandler cb.KeyPress, Sub(s, e) e.Handled = ri.TextEditStyle = TextEditStyles.DisableTextEditor
                AddHandler cb.Leave, Sub() If cb.SelectedIndex < 0 AndAlso cb.Text <> If(_value, "").ToString() Then AusEditor(cb.Text)
                Return cb
            ElseIf TypeOf _edit Is RepositoryItemDateEdit Then
                Dim d As New DateTimePicker With {.Width = EditWidth, .Format = DateTimePickerFormat.Short}
                AddHandler d.ValueChanged, Sub() AusEditor(d.Value.Date)
                Return d
            ElseIf TypeOf _edit Is RepositoryItemCheckEdit Then
                Dim c As New CheckBox With {.AutoSize = True}
                AddHandler c.CheckedChanged, Sub() AusEditor(c.Checked)
                Return c
            End If
            Dim t As New TextBox With {.Width = EditWidth}
            AddHandler t.TextChanged, Sub() AusEditor(t.Text)
            Return t
        End Function

        Private Sub ListeFüllen(cb As ComboBox, ri As RepositoryItemComboBox)
            cb.Items.Clear()
            For Each o In ri.Items
                cb.Items.Add(o)
            Next
            If _value IsNot Nothing AndAlso cb.Items.Contains(_value) Then
                cb.SelectedItem = _value
            Else
                cb.SelectedIndex = -1
                cb.Text = If(_value, "").ToString()
            End If
        End Sub

        Friend Overrides Sub SteuerelementAktualisieren(c As Control)
            c.Enabled = Enabled
            c.Controls(0).Text = Caption
            c.Controls(0).Visible = Caption <> ""
            Dim ed = c.Controls(1)
            _sperre = True
            Try
                If TypeOf ed Is ComboBox Then
                    ListeFüllen(CType(ed, ComboBox), CType(_edit, RepositoryItemComboBox))
                ElseIf TypeOf ed Is DateTimePicker Then
                    If TypeOf _value Is Date Then CType(ed, DateTimePicker).Value = CDate(_value)
                ElseIf TypeOf ed Is CheckBox Then
                    CType(ed, CheckBox).Checked = TypeOf _value Is Boolean AndAlso CBool(_value)
                ElseIf ed.Text <> If(_value, "").ToString() Then
                    ed.Text = If(_value, "").ToString()
                End If
            Finally
                _sperre = False
            End Try
        End Sub
    End Class

    ' Declared by the main form, never linked.
    Public Class BarSubItem
        Inherits BarItem
    End Class

    Public Class BarButtonGroup
        Inherits BarItem
    End Class

    Public Class PopupMenu
        Inherits System.ComponentModel.Component
        Public Property Name As String = ""
        Public Property Ribbon As Object
    End Class

End Namespace
