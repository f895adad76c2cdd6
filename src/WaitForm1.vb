' The wait form Form1 shows while statements are loaded; SplashScreenManager.Default
' .SetWaitFormDescription writes into ProgressPanel1.
Public Class WaitForm1

End Class
