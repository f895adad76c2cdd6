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
        Public ReadOnly Property Pages As New MeldendeListe(Of RibbonPage)
        Public ReadOnly Property Items As New List(Of BarItem)
        Public ReadOnly Property RepositoryItems As New List(Of DevExpress.XtraEditors.Repository.RepositoryItem)
        Public Property StatusBar As RibbonStatusBar
        Private _appMenu As Object
        Private _selected As RibbonPage
        Private ReadOnly _kopf As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 27, .WrapContents = False, .BackColor = SystemColors.ControlDark}
        Private ReadOnly _inhalt As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False, .AutoScroll = True, .BackColor = SystemColors.ControlLightLight}
        Private ReadOnly _dateiKnopf As New Button With {.Text = "Datei", .AutoSize = True, .FlatStyle = FlatStyle.Flat, .Visible = False, .BackColor = SystemColors.Highlight, .ForeColor = SystemColors.HighlightText}

        Public Sub New()
            Dock = DockStyle.Top
            ' Fixed at 142 pixels in this stub, whereas the real ribbon works out its own height
            ' from its pages and groups.
            Height = 142
            Controls.Add(_inhalt)
            Controls.Add(_kopf)
            _kopf.Controls.Add(_dateiKnopf)
            AddHandler _dateiKnopf.Click, AddressOf AnwendungsmenüZeigen
            Pages.Hinzugefügt = Sub(p) p.Ribbon = Me
            Pages.Geändert = AddressOf SeitenGeändert
        End Sub

        Public Property ApplicationButtonDropDownControl As Object
            Get
                Return _appMenu
            End Get
            Set(value As Object)
                _appMenu = value
                ' The file button appears only for an ApplicationMenu. A backstage view or popup
                ' container, which the real ribbon also opens from its application button, leaves
                ' the button hidden in this stub.
                _dateiKnopf.Visible = TypeOf value Is ApplicationMenu
            End Set
        End Property

        Private Sub AnwendungsmenüZeigen(sender As Object, e As EventArgs)
            Dim m As New ContextMenuStrip
            m.Items.AddRange(CType(_appMenu, ApplicationMenu).ItemLinks.Menüeinträge())
            m.Show(_dateiKnopf, New Point(0, _dateiKnopf.Height))
        End Sub

        ' Changing the page from code raises SelectedPageChanged as a click on its tab does.
        Public Property SelectedPage As RibbonPage
            Get
                Return _selected
            End Get
            Set(value As RibbonPage)
                If value Is _selected Then Return
                _selected = value
                SeitenGeändert()
                RaiseEvent SelectedPageChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ' Rebuilds the tab strip and shows the groups of the selected page. The first page is
        ' selected silently; a hidden selected page gives way to the first visible one.
        Friend Sub SeitenGeändert()
            Dim sichtbar = Pages.Where(Function(p) p.Visible).ToList()
            If _selected Is Nothing OrElse Not Pages.Contains(_selected) Then
                _selected = sichtbar.FirstOrDefault()
            ElseIf Not _selected.Visible AndAlso sichtbar.Count > 0 Then
                SelectedPage = sichtbar(0)
                Return
            End If
            _kopf.SuspendLayout()
            While _kopf.Controls.Count > 1
                _kopf.Controls.RemoveAt(1)
            End While
            For Each p In sichtbar
                Dim t = p.Reiter
                t.Text = p.Text
                t.BackColor = If(p Is _selected, SystemColors.ControlLightLight, SystemColors.Control)
                t.Font = New Font(Font, If(p Is _selected, FontStyle.Bold, FontStyle.Regular))
                _kopf.Controls.Add(t)
            Next
            _kopf.ResumeLayout()
            GruppenZeigen()
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            SeitenGeändert()
        End Sub

        Friend Sub GruppenZeigen()
            _inhalt.SuspendLayout()
            _inhalt.Controls.Clear()
            If _selected IsNot Nothing Then
                For Each g In _selected.Groups
                    _inhalt.Controls.Add(g.Rahmen)
                    g.Rahmen.PerformLayout()
                Next
            End If
            _inhalt.ResumeLayout()
        End Sub
    End Class

    Public Class RibbonPage
        Inherits System.ComponentModel.Component
        Public Property Name As String = ""
        Public ReadOnly Property Groups As New MeldendeListe(Of RibbonPageGroup)
        Friend Ribbon As RibbonControl
        Private _text As String = ""
        Private _visible As Boolean = True
        Private _reiter As Button

        Public Sub New()
            Groups.Hinzugefügt = Sub(g) g.Page = Me
            Groups.Geändert = Sub() If Ribbon IsNot Nothing AndAlso Ribbon.SelectedPage Is Me Then Ribbon.GruppenZeigen()
        End Sub

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                If Ribbon IsNot Nothing Then Ribbon.SeitenGeändert()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If _visible = value Then Return
                _visible = value
                If Ribbon IsNot Nothing Then Ribbon.SeitenGeändert()
            End Set
        End Property

        Friend ReadOnly Property Reiter As Button
            Get
                If _reiter Is Nothing Then
                    _reiter = New Button With {.AutoSize = True, .FlatStyle = FlatStyle.Flat, .Margin = New Padding(1, 3, 1, 0)}
                    _reiter.FlatAppearance.BorderSize = 0
                    AddHandler _reiter.Click, Sub() If Ribbon IsNot Nothing Then Ribbon.SelectedPage = Me
                End If
                Return _reiter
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
        Private _rahmen As GroupBox

        Public Sub New()
            ItemLinks.Geändert = AddressOf RahmenFüllen
        End Sub

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                If _rahmen IsNot Nothing Then _rahmen.Text = value
            End Set
        End Property

        Friend ReadOnly Property Rahmen As GroupBox
            Get
                If _rahmen Is Nothing Then
                    _rahmen = New GroupBox With {.Text = _text, .Height = 94, .Margin = New Padding(2, 1, 2, 1)}
                    AddHandler _rahmen.Layout, AddressOf Anordnen
                    RahmenFüllen()
                End If
                Return _rahmen
            End Get
        End Property

        Private Sub RahmenFüllen()
            If _rahmen Is Nothing Then Return
            _rahmen.SuspendLayout()
            _rahmen.Controls.Clear()
            _rahmen.Controls.AddRange(ItemLinks.Steuerelemente())
            _rahmen.ResumeLayout()
        End Sub

        Private Sub Anordnen(sender As Object, e As LayoutEventArgs)
            Dim x = 4, y = 16, spalte = 0
            For Each c As Control In _rahmen.Controls
                If Not c.Visible Then Continue For
                Dim s = c.GetPreferredSize(Size.Empty)
                ' The real ribbon sizes items by their large or small ribbon style, but this stub
                ' gives every item its preferred size. In the 94-pixel frame, three 22-pixel items
                ' fit in a column (at 16, 39 and 62), and a fourth starts a new column. The first
                ' item of a column is placed even when it is taller than the frame.
                If y > 16 AndAlso y + s.Height > _rahmen.Height - 4 Then
                    x += spalte + 4 : y = 16 : spalte = 0
                End If
                c.SetBounds(x, y, s.Width, s.Height)
                y += s.Height + 1
                spalte = Math.Max(spalte, s.Width)
            Next
            Dim w = Math.Max(x + spalte + 6, TextRenderer.MeasureText(_text, _rahmen.Font).Width + 16)
            If _rahmen.Width <> w Then _rahmen.Width = w
        End Sub
    End Class

    Public Class RibbonStatusBar
        Inherits Control
        Public Property Ribbon As RibbonControl
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection
        Private ReadOnly _leiste As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False}

        Public Sub New()
            Dock = DockStyle.Bottom
            Height = 27
            BackColor = SystemColors.ControlLight
            Controls.Add(_leiste)
            ItemLinks.Geändert = Sub()
                                     _leiste.Controls.Clear()
                                     _leiste.Controls.AddRange(ItemLinks.Steuerelemente())
                                 End Sub
        End Sub
    End Class

    Public Class ApplicationMenu
        Inherits System.ComponentModel.Component
        Public Property Name As String = ""
        Public Property Ribbon As RibbonControl
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection
    End Class

End Namespace
