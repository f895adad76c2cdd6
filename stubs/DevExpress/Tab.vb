' Stand-in for the DevExpress tab control (DevExpress.XtraTab), built on System.Windows.Forms:
' a strip of page headers (hideable) above the selected page. Indices count every page, hidden or not.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraTab

    Public Class TabPageChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property PrevPage As XtraTabPage
        Public ReadOnly Property Page As XtraTabPage

        Public Sub New(prevPage As XtraTabPage, page As XtraTabPage)
            Me.PrevPage = prevPage
            Me.Page = page
        End Sub
    End Class

    Public Class XtraTabControl
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize
        Public Event SelectedPageChanged As EventHandler(Of TabPageChangedEventArgs)
        Public ReadOnly Property TabPages As New NotifyingList(Of XtraTabPage)
        Private _selected As XtraTabPage
        Private _showHeader As DefaultBoolean = DefaultBoolean.Default
        Private ReadOnly _header As New FlowLayoutPanel With {.WrapContents = False, .BackColor = SystemColors.ControlDark}

        Public Sub New()
            Controls.Add(_header)
            TabPages.Added = Sub(p)
                                 p.Owner = Me
                                 p.Visible = False
                                 If p.Parent IsNot Me Then Controls.Add(p)
                             End Sub
            TabPages.Changed = AddressOf PagesChanged
        End Sub

        Public Property ShowTabHeader As DefaultBoolean
            Get
                Return _showHeader
            End Get
            Set(value As DefaultBoolean)
                _showHeader = value
                PerformLayout()
            End Set
        End Property

        Public Property SelectedTabPage As XtraTabPage
            Get
                Return _selected
            End Get
            Set(value As XtraTabPage)
                If value Is _selected OrElse value Is Nothing Then Return
                Dim prev = _selected
                _selected = value
                PagesChanged()
                If prev IsNot Nothing AndAlso TabPages.Contains(prev) Then RaiseEvent SelectedPageChanged(Me, New TabPageChangedEventArgs(prev, value))
            End Set
        End Property

        ' An index outside the page list changes nothing.
        Public Property SelectedTabPageIndex As Integer
            Get
                Return TabPages.IndexOf(_selected)
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < TabPages.Count Then SelectedTabPage = TabPages(value)
            End Set
        End Property

        Friend Sub PagesChanged()
            If _selected Is Nothing Then _selected = TabPages.FirstOrDefault()
            _header.SuspendLayout()
            _header.Controls.Clear()
            For Each p In TabPages
                p.Visible = p Is _selected
                If Not p.PageVisible Then Continue For
                Dim t = p.Tab
                t.Text = p.Text
                t.Enabled = p.PageEnabled
                t.BackColor = If(p Is _selected, SystemColors.Window, SystemColors.Control)
                _header.Controls.Add(t)
            Next
            _header.ResumeLayout()
            PerformLayout()
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim h = If(_showHeader = DefaultBoolean.False, 0, 28)
            _header.Visible = h > 0
            _header.SetBounds(0, 0, Width, h)
            If _selected IsNot Nothing Then _selected.SetBounds(0, h, Width, Math.Max(0, Height - h))
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class XtraTabPage
        Inherits Panel
        Friend Owner As XtraTabControl
        Private _pageVisible As Boolean = True
        Private _pageEnabled As Boolean = True
        Private _tab As Button

        Public Property PageVisible As Boolean
            Get
                Return _pageVisible
            End Get
            Set(value As Boolean)
                _pageVisible = value
                If Owner IsNot Nothing Then Owner.PagesChanged()
            End Set
        End Property

        Public Property PageEnabled As Boolean
            Get
                Return _pageEnabled
            End Get
            Set(value As Boolean)
                _pageEnabled = value
                Enabled = value
                If Owner IsNot Nothing Then Owner.PagesChanged()
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            If _tab IsNot Nothing Then _tab.Text = Text
        End Sub

        Friend ReadOnly Property Tab As Button
            Get
                If _tab Is Nothing Then
                    _tab = New Button With {.AutoSize = True, .FlatStyle = FlatStyle.Flat, .Margin = New Padding(1, 4, 1, 0)}
                    _tab.FlatAppearance.BorderSize = 0
                    AddHandler _tab.Click, Sub() If Owner IsNot Nothing Then Owner.SelectedTabPage = Me
                End If
                Return _tab
            End Get
        End Property
    End Class

End Namespace
