' Splash screen that shows Start.png from the program folder when that file exists. If the program
' was started with any command-line arguments, a two-second timer hides the screen once it has
' been shown.
Imports DevExpress.XtraSplashScreen
Imports System.IO

Public Class SplashScreen1

    Public Enum SplashScreenCommand
        SomeCommandId
    End Enum

    Public Sub New()
        InitializeComponent()
        Dim s As String = System.IO.Path.Combine(Application.StartupPath, "Start.png")
        If System.IO.File.Exists(s) = True Then
            Me.SplashImage = System.Drawing.Image.FromFile(s)
        End If

    End Sub

    Public Overrides Sub ProcessCommand(ByVal cmd As [Enum], ByVal arg As Object)
        MyBase.ProcessCommand(cmd, arg)

    End Sub

    Dim WithEvents t As New Timer() With {.Interval = 2000}

    Private Sub SplashScreen1_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        If My.Application.CommandLineArgs.Count > 0 Then
            t.Start()
        End If
    End Sub

    ''' <summary>
    ''' Stopping first makes the tick fire only once.
    ''' </summary>
    Private Sub t_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles t.Tick
        t.Stop()
        Me.Visible = False
    End Sub
End Class
