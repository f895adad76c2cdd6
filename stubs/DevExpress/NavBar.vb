' Stand-in for the DevExpress navigation bar (DevExpress.XtraNavBar), built on System.Windows.Forms:
' the groups stacked top to bottom, each a header button that opens or closes the group's
' control container below it.
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraNavBar

    ''' <summary>
    ''' Carries no data in this stub, while the real event arguments expose the link that was
    ''' clicked.
    ''' </summary>
    Public Class NavBarLinkEventArgs
        Inherits EventArgs
    End Class

    Public Class NavBarCalcGroupClientHeightEventArgs
        Inherits EventArgs
        Public Property Height As Integer
    End Class

    Public Class NavBarControl
        Inherits Panel
        Public ReadOnly Property Groups As New MeldendeListe(Of NavBarGroup)

        Public Sub New()
            AutoScroll = True
            Groups.Hinzugefügt = Sub(g)
                                     g.Besitzer = Me
                                     Controls.Add(g.Kopf)
                                     If g.ControlContainer IsNot Nothing AndAlso g.ControlContainer.Parent Is Nothing Then Controls.Add(g.ControlContainer)
                                 End Sub
            Groups.Geändert = AddressOf PerformLayout
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim gesamt = Groups.Sum(Function(g) 26 + If(g.Expanded AndAlso g.ControlContainer IsNot Nothing, g.Innenhöhe(), 0))
            Dim w = ClientSize.Width - If(gesamt > ClientSize.Height AndAlso Not VerticalScroll.Visible, SystemInformation.VerticalScrollBarWidth, 0)
            Dim y = AutoScrollPosition.Y
            Dim offen As New List(Of Control)
            For Each g In Groups
                g.Kopf.Text = If(g.Expanded, "– ", "+ ") & g.Caption
                g.Kopf.SetBounds(0, y, w, 26)
                y += 26
                Dim c = g.ControlContainer
                If c IsNot Nothing AndAlso g.Expanded Then
                    c.SetBounds(0, y, w, g.Innenhöhe())
                    y += c.Height
                    offen.Add(c)
                End If
            Next
            For Each c In Controls.OfType(Of NavBarGroupControlContainer)()
                c.Visible = offen.Contains(c)
            Next
            AutoScrollMinSize = New Size(0, y - AutoScrollPosition.Y)
        End Sub
    End Class

    ' Opening a group by a click raises CalcGroupClientHeight; e.Height sets the group's height.
    Public Class NavBarGroup
        Inherits System.ComponentModel.Component
        Public Event CalcGroupClientHeight As EventHandler(Of NavBarCalcGroupClientHeightEventArgs)
        Public Property Name As String = ""
        Public Property GroupClientHeight As Integer
        Friend Besitzer As NavBarControl
        Friend ReadOnly Kopf As New Button With {.FlatStyle = FlatStyle.Flat, .TextAlign = ContentAlignment.MiddleLeft, .BackColor = SystemColors.ControlDark}
        Private _caption As String = ""
        Private _expanded As Boolean
        Private _container As NavBarGroupControlContainer

        Public Sub New()
            AddHandler Kopf.Click, Sub()
                                       ' In this stub only a click on the header raises
                                       ' CalcGroupClientHeight. Setting Expanded from code lays
                                       ' the group out with GroupClientHeight or the measured
                                       ' height without asking handlers, while the real nav bar
                                       ' raises the event whenever it computes a group's client
                                       ' height.
                                       Expanded = Not Expanded
                                       If Expanded Then
                                           Dim a As New NavBarCalcGroupClientHeightEventArgs With {.Height = Innenhöhe()}
                                           RaiseEvent CalcGroupClientHeight(Me, a)
                                           If a.Height > 0 Then GroupClientHeight = a.Height
                                           NeuAnordnen()
                                       End If
                                   End Sub
        End Sub

        Private Sub NeuAnordnen()
            If Besitzer Is Nothing Then Return
            If _container IsNot Nothing AndAlso _container.Parent Is Nothing Then Besitzer.Controls.Add(_container)
            Besitzer.PerformLayout()
        End Sub

        Friend Function Innenhöhe() As Integer
            If GroupClientHeight > 0 Then Return GroupClientHeight
            If _container Is Nothing OrElse _container.Controls.Count = 0 Then Return 40
            Return _container.Controls.Cast(Of Control).Max(Function(c) c.Bottom) + 4
        End Function

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value
                NeuAnordnen()
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                _expanded = value
                NeuAnordnen()
            End Set
        End Property

        Public Property ControlContainer As NavBarGroupControlContainer
            Get
                Return _container
            End Get
            Set(value As NavBarGroupControlContainer)
                _container = value
                NeuAnordnen()
            End Set
        End Property
    End Class

    Public Class NavBarGroupControlContainer
        Inherits Panel
    End Class

End Namespace
