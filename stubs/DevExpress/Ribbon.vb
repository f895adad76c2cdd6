' Stand-in for the DevExpress ribbon (DevExpress.XtraBars.Ribbon), built on System.Windows.Forms:
' a header strip with one tab per visible page (and the application button), below it the groups
' of the selected page with their items; a status bar docked at the bottom.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraBars.Ribbon

    ' Keeps the ribbon on top and the status bar at the bottom, whatever order the controls are added in.
    Public Class RibbonForm
        Inherits XtraForm
        Public Property Ribbon As RibbonControl
        Public Property StatusBar As RibbonStatusBar

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            For Each c As Control In Controls.Cast(Of Control).ToArray()
                If TypeOf c Is RibbonControl OrElse TypeOf c Is RibbonStatusBar Then c.SendToBack()
            Next
        End Sub
    End Class

    Public Class RibbonControl
        Inherits Control
        Public Event SelectedPageChanged As EventHandler
        Public ReadOnly Property Pages As New NotifyingList(Of RibbonPage)
        Public ReadOnly Property Items As New List(Of BarItem)
        Public ReadOnly Property RepositoryItems As New List(Of DevExpress.XtraEditors.Repository.RepositoryItem)
        Public Property StatusBar As RibbonStatusBar
        Private _appMenu As Object
        Private _selected As RibbonPage
        Private ReadOnly _header As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 27, .WrapContents = False, .BackColor = SystemColors.ControlDark}
        Private ReadOnly _body As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False, .AutoScroll = True, .BackColor = SystemColors.ControlLightLight}
        Private ReadOnly _appButton As New Button With {.Text = "Datei", .AutoSize = True, .FlatStyle = FlatStyle.Flat, .Visible = False, .BackColor = SystemColors.Highlight, .ForeColor = SystemColors.HighlightText}

        Public Sub New()
            Dock = DockStyle.Top
            Height = 142
            Controls.Add(_body)
            Controls.Add(_header)
            _header.Controls.Add(_appButton)
            AddHandler _appButton.Click, AddressOf ShowApplicationMenu
            Pages.Added = Sub(p) p.Ribbon = Me
            Pages.Changed = AddressOf PagesChanged
        End Sub

        Public Property ApplicationButtonDropDownControl As Object
            Get
                Return _appMenu
            End Get
            Set(value As Object)
                _appMenu = value
                _appButton.Visible = TypeOf value Is ApplicationMenu
            End Set
        End Property

        Private Sub ShowApplicationMenu(sender As Object, e As EventArgs)
            Dim m As New ContextMenuStrip
            m.Items.AddRange(CType(_appMenu, ApplicationMenu).ItemLinks.MenuItems())
            m.Show(_appButton, New Point(0, _appButton.Height))
        End Sub

        ' Changing the page from code raises SelectedPageChanged as a click on its tab does.
        Public Property SelectedPage As RibbonPage
            Get
                Return _selected
            End Get
            Set(value As RibbonPage)
                If value Is _selected Then Return
                _selected = value
                PagesChanged()
                RaiseEvent SelectedPageChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ' Rebuilds the tab strip and shows the groups of the selected page. The first page is
        ' selected silently; a hidden selected page gives way to the first visible one.
        Friend Sub PagesChanged()
            Dim visible = Pages.Where(Function(p) p.Visible).ToList()
            If _selected Is Nothing OrElse Not Pages.Contains(_selected) Then
                _selected = visible.FirstOrDefault()
            ElseIf Not _selected.Visible AndAlso visible.Count > 0 Then
                SelectedPage = visible(0)
                Return
            End If
            _header.SuspendLayout()
            While _header.Controls.Count > 1
                _header.Controls.RemoveAt(1)
            End While
            For Each p In visible
                Dim t = p.Tab
                t.Text = p.Text
                t.BackColor = If(p Is _selected, SystemColors.ControlLightLight, SystemColors.Control)
                t.Font = New Font(Font, If(p Is _selected, FontStyle.Bold, FontStyle.Regular))
                _header.Controls.Add(t)
            Next
            _header.ResumeLayout()
            ShowGroups()
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            PagesChanged()
        End Sub

        Friend Sub ShowGroups()
            _body.SuspendLayout()
            _body.Controls.Clear()
            If _selected IsNot Nothing Then
                For Each g In _selected.Groups
                    _body.Controls.Add(g.Panel)
                    g.Panel.PerformLayout()
                Next
            End If
            _body.ResumeLayout()
        End Sub
    End Class

    Public Class RibbonPage
        Inherits System.ComponentModel.Component
        Public Property Name As String = ""
        Public ReadOnly Property Groups As New NotifyingList(Of RibbonPageGroup)
        Friend Ribbon As RibbonControl
        Private _text As String = ""
        Private _visible As Boolean = True
        Private _tab As Button

        Public Sub New()
            Groups.Added = Sub(g) g.Page = Me
            Groups.Changed = Sub() If Ribbon IsNot Nothing AndAlso Ribbon.SelectedPage Is Me Then Ribbon.ShowGroups()
        End Sub

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                If Ribbon IsNot Nothing Then Ribbon.PagesChanged()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If _visible = value Then Return
                _visible = value
                If Ribbon IsNot Nothing Then Ribbon.PagesChanged()
            End Set
        End Property

        Friend ReadOnly Property Tab As Button
            Get
                If _tab Is Nothing Then
                    _tab = New Button With {.AutoSize = True, .FlatStyle = FlatStyle.Flat, .Margin = New Padding(1, 3, 1, 0)}
                    _tab.FlatAppearance.BorderSize = 0
                    AddHandler _tab.Click, Sub() If Ribbon IsNot Nothing Then Ribbon.SelectedPage = Me
                End If
                Return _tab
            End Get
        End Property
    End Class

    ' Its items are laid out top to bottom in columns, with the group's caption below.
    Public Class RibbonPageGroup
        Inherits System.ComponentModel.Component
        Public Property Name As String = ""
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection
        Friend Page As RibbonPage
        Private _text As String = ""
        Private _panel As GroupBox

        Public Sub New()
            ItemLinks.Changed = AddressOf FillPanel
        End Sub

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                If _panel IsNot Nothing Then _panel.Text = value
            End Set
        End Property

        Friend ReadOnly Property Panel As GroupBox
            Get
                If _panel Is Nothing Then
                    _panel = New GroupBox With {.Text = _text, .Height = 94, .Margin = New Padding(2, 1, 2, 1)}
                    AddHandler _panel.Layout, AddressOf ArrangeItems
                    FillPanel()
                End If
                Return _panel
            End Get
        End Property

        Private Sub FillPanel()
            If _panel Is Nothing Then Return
            _panel.SuspendLayout()
            _panel.Controls.Clear()
            For Each l In ItemLinks
                _panel.Controls.Add(l.GetControl())
            Next
            _panel.ResumeLayout()
        End Sub

        Private Sub ArrangeItems(sender As Object, e As LayoutEventArgs)
            Dim x = 4, y = 16, col = 0
            For Each c As Control In _panel.Controls
                If Not c.Visible Then Continue For
                Dim s = c.GetPreferredSize(Size.Empty)
                If y > 16 AndAlso y + s.Height > _panel.Height - 4 Then
                    x += col + 4 : y = 16 : col = 0
                End If
                c.SetBounds(x, y, s.Width, s.Height)
                y += s.Height + 1
                col = Math.Max(col, s.Width)
            Next
            Dim w = Math.Max(x + col + 6, TextRenderer.MeasureText(_text, _panel.Font).Width + 16)
            If _panel.Width <> w Then _panel.Width = w
        End Sub
    End Class

    Public Class RibbonStatusBar
        Inherits Control
        Public Property Ribbon As RibbonControl
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection
        Private ReadOnly _flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False}

        Public Sub New()
            Dock = DockStyle.Bottom
            Height = 27
            BackColor = SystemColors.ControlLight
            Controls.Add(_flow)
            ItemLinks.Changed = Sub()
                                    _flow.Controls.Clear()
                                    For Each l In ItemLinks
                                        _flow.Controls.Add(l.GetControl())
                                    Next
                                End Sub
        End Sub
    End Class

    Public Class ApplicationMenu
        Inherits System.ComponentModel.Component
        Public Property Name As String = ""
        Public Property Ribbon As RibbonControl
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection

        Public Sub AddItem(item As BarItem)
            ItemLinks.Add(item)
        End Sub
    End Class

End Namespace
