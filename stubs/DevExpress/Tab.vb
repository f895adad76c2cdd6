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
        Public ReadOnly Property TabPages As New MeldendeListe(Of XtraTabPage)
        Private _selected As XtraTabPage
        Private _showHeader As DefaultBoolean = DefaultBoolean.Default
        Private ReadOnly _kopf As New FlowLayoutPanel With {.WrapContents = False, .BackColor = SystemColors.ControlDark}

        Public Sub New()
            Controls.Add(_kopf)
            TabPages.Hinzugefügt = Sub(p)
                                       p.Besitzer = Me
                                       p.Visible = False
                                       If p.Parent IsNot Me Then Controls.Add(p)
                                   End Sub
            TabPages.Geändert = AddressOf SeitenGeändert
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
                Dim vorher = _selected
                _selected = value
                SeitenGeändert()
                If vorher IsNot Nothing AndAlso TabPages.Contains(vorher) Then RaiseEvent SelectedPageChanged(Me, New TabPageChangedEventArgs(vorher, value))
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

        Friend Sub SeitenGeändert()
            If _selected Is Nothing Then _selected = TabPages.FirstOrDefault()
            _kopf.SuspendLayout()
            _kopf.Controls.Clear()
            For Each p In TabPages
                p.Visible = p Is _selected
                If Not p.PageVisible Then Continue For
                Dim t = p.Reiter
                t.Text = p.Text
                t.Enabled = p.PageEnabled
                t.BackColor = If(p Is _selected, SystemColors.Window, SystemColors.Control)
                _kopf.Controls.Add(t)
            Next
            _kopf.ResumeLayout()
            PerformLayout()
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim h = If(_showHeader = DefaultBoolean.False, 0, 28)
            _kopf.Visible = h > 0
            _kopf.SetBounds(0, 0, Width, h)
            If _selected IsNot Nothing Then _selected.SetBounds(0, h, Width, Math.Max(0, Height - h))
        End Sub

        ''' <summary>
        ''' BeginInit and EndInit do nothing in this stub, so every page added during initialisation
        ''' rebuilds the header strip at once; DevExpress suspends the control's layout and updates
        ''' between the two calls.
        ''' </summary>
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class XtraTabPage
        Inherits Panel
        Friend Besitzer As XtraTabControl
        Private _pageVisible As Boolean = True
        Private _pageEnabled As Boolean = True
        Private _reiter As Button

        Public Property PageVisible As Boolean
            Get
                Return _pageVisible
            End Get
            Set(value As Boolean)
                _pageVisible = value
                If Besitzer IsNot Nothing Then Besitzer.SeitenGeändert()
            End Set
        End Property

        Public Property PageEnabled As Boolean
            Get
                Return _pageEnabled
            End Get
            Set(value As Boolean)
                _pageEnabled = value
                Enabled = value
                If Besitzer IsNot Nothing Then Besitzer.SeitenGeändert()
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            If _reiter IsNot Nothing Then _reiter.Text = Text
        End Sub

        Friend ReadOnly Property Reiter As Button
            Get
                If _reiter Is Nothing Then
                    _reiter = New Button With {.AutoSize = True, .FlatStyle = FlatStyle.Flat, .Margin = New Padding(1, 4, 1, 0)}
                    _reiter.FlatAppearance.BorderSize = 0
                    AddHandler _reiter.Click, Sub() If Besitzer IsNot Nothing Then Besitzer.SelectedTabPage = Me
                End If
                Return _reiter
            End Get
        End Property
    End Class

End Namespace
