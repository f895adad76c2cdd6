' Stand-in for the Windows Script Host shell object (COM ProgId "WScript.Shell"), which does not exist
' here. CreateObject finds this class by its ProgId; a shortcut is saved as a small text file naming
' its target.
Imports System.Runtime.InteropServices

Namespace WScript
    <ProgId("WScript.Shell")>
    Public Class WshShell
        Public Function CreateShortcut(pfad As String) As WshShortcut
            Return New WshShortcut With {.FullName = pfad}
        End Function
    End Class

    Public Class WshShortcut
        Public Property FullName As String
        Public Property TargetPath As String
        Public Property WorkingDirectory As String

        Public Sub Save()
            File.WriteAllLines(FullName, {"TargetPath=" & TargetPath, "WorkingDirectory=" & WorkingDirectory})
        End Sub
    End Class
End Namespace
