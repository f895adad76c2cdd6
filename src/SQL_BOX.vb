' Opened only by the hidden click sequence in Form1.Panel15_MouseUp, which nothing wires up.
Public Class SQL_BOX

End Class
