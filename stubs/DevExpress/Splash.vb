' Stand-in for the DevExpress splash screen and wait form (DevExpress.XtraSplashScreen,
' DevExpress.XtraWaitForm), built on System.Windows.Forms. The manager shows one such form at a
' time, non-modal, on the calling (UI) thread.
Imports DevExpress.XtraEditors

Namespace DevExpress.XtraSplashScreen

    Public Enum ShowMode
        Form
        Image
    End Enum

    ' In Image mode the form shows only the splash image and hides its controls.
    Public Class SplashScreen
        Inherits XtraForm
        Public Property ShowMode As ShowMode
        Public ReadOnly Property SplashImageOptions As New EditorImageOptions

        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
            StartPosition = FormStartPosition.CenterScreen
            ShowInTaskbar = False
        End Sub

        Public Property SplashImage As Image
            Get
                Return SplashImageOptions.Image
            End Get
            Set(value As Image)
                SplashImageOptions.Image = value
            End Set
        End Property

        Public Overridable Sub ProcessCommand(cmd As [Enum], arg As Object)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            If ShowMode = ShowMode.Image AndAlso SplashImage IsNot Nothing Then
                For Each c As Control In Controls
                    c.Visible = False
                Next
                Dim s = SplashImage.Size, f = Math.Min(1.0, Math.Min(800 / s.Width, 600 / s.Height))
                ClientSize = New Size(CInt(s.Width * f), CInt(s.Height * f))
                BackgroundImage = SplashImage
                BackgroundImageLayout = ImageLayout.Zoom
                CenterToScreen()
            End If
            MyBase.OnLoad(e)
        End Sub
    End Class

    Public Class SplashScreenManager
        Private Shared _formular As Form
        Private Shared _gezeichnet As Integer
        Private Shared ReadOnly _default As New SplashScreenManager

        Public Shared ReadOnly Property [Default] As SplashScreenManager
            Get
                Return _default
            End Get
        End Property

        Public Shared Sub ShowForm(type As Type)
            ShowForm(Nothing, type, False, False, False)
        End Sub

        ''' <summary>
        ''' useFadeIn and useFadeOut are ignored in this stub, so the form appears and closes at
        ''' once; in DevExpress, setting them fades the splash form in on show and out on close.
        ''' </summary>
        Public Shared Sub ShowForm(parent As Form, type As Type, useFadeIn As Boolean, useFadeOut As Boolean, throwExceptionIfAlreadyOpened As Boolean)
            If _formular IsNot Nothing AndAlso Not _formular.IsDisposed Then
                If throwExceptionIfAlreadyOpened Then Throw New InvalidOperationException("Es ist bereits ein Formular geöffnet.")
                Return
            End If
            _formular = CType(Activator.CreateInstance(type), Form)
            _formular.ShowInTaskbar = False
            If parent IsNot Nothing AndAlso parent.Visible Then
                _formular.StartPosition = FormStartPosition.Manual
                _formular.Location = New Point(parent.Left + (parent.Width - _formular.Width) \ 2, parent.Top + (parent.Height - _formular.Height) \ 2)
                _formular.TopMost = True
            End If
            _formular.Show()
            _formular.Refresh()
        End Sub

        Public Shared Sub CloseForm()
            CloseForm(False)
        End Sub

        Public Shared Sub CloseForm(throwExceptionIfAlreadyClosed As Boolean)
            Dim f = _formular
            _formular = Nothing
            If f Is Nothing OrElse f.IsDisposed Then
                If throwExceptionIfAlreadyClosed Then Throw New InvalidOperationException("Es ist kein Formular geöffnet.")
                Return
            End If
            f.Close()
        End Sub

        ' The caller keeps the UI thread busy, so the form is painted here, at most ten times a second.
        Public Sub SetWaitFormDescription(description As String)
            Dim w = TryCast(_formular, DevExpress.XtraWaitForm.WaitForm)
            If w Is Nothing OrElse w.IsDisposed Then Return
            w.SetDescription(description)
            If Math.Abs(Environment.TickCount - _gezeichnet) < 100 Then Return
            _gezeichnet = Environment.TickCount
            w.Refresh()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraWaitForm

    ' SetDescription fills the form's ProgressPanels.
    Public Class WaitForm
        Inherits XtraForm

        Public Sub New()
            FormBorderStyle = FormBorderStyle.FixedSingle
            ControlBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(260, 72)
        End Sub

        Public Overridable Sub SetDescription(description As String)
            For Each p In Fortschrittsfelder(Me)
                p.Description = description
            Next
        End Sub

        Private Shared Function Fortschrittsfelder(c As Control) As IEnumerable(Of ProgressPanel)
            Return c.Controls.OfType(Of ProgressPanel)().Concat(c.Controls.Cast(Of Control).SelectMany(Function(k) Fortschrittsfelder(k)))
        End Function
    End Class

    ' A running marquee bar with a caption and a description.
    Public Class ProgressPanel
        Inherits Panel
        Private ReadOnly _caption As New Label With {.Dock = DockStyle.Top, .Height = 20, .Text = "Bitte warten",
            .Font = New Font(SystemFonts.DefaultFont, FontStyle.Bold)}
        Private ReadOnly _description As New Label With {.Dock = DockStyle.Top, .Height = 20, .Text = "Wird geladen ..."}
        Private ReadOnly _balken As New ProgressBar With {.Dock = DockStyle.Bottom, .Height = 10, .Style = ProgressBarStyle.Marquee}

        Public Sub New()
            Padding = New Padding(8)
            Controls.Add(_balken)
            Controls.Add(_description)
            Controls.Add(_caption)
        End Sub

        Public Property Caption As String
            Get
                Return _caption.Text
            End Get
            Set(value As String)
                _caption.Text = value
            End Set
        End Property

        Public Property Description As String
            Get
                Return _description.Text
            End Get
            Set(value As String)
                _description.Text = value
            End Set
        End Property
    End Class

End Namespace
