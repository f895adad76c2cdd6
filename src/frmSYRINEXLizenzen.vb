''' <summary>
''' When the button is clicked and the entered code passes CheckLizenzOnline, the form calls
''' LizenzFreigeben, copies customer number, company name and code into its public fields, then
''' closes.
''' </summary>
Public Class frmSYRINEXLizenzen
    Public Kundennummer As String = ""
    Public Firma As String = ""
    Public Code As String = ""
    Private Freischaltung As New clFreischaltung

    Private Sub sb_Click(sender As Object, e As EventArgs) Handles sb.Click
        If Freischaltung.CheckLizenzOnline(Me.teFreischaltcode.Text) Then
            Freischaltung.LizenzFreigeben()
            ' These fields are set only after a passed check, so if the form closes any other way
            ' they keep their empty-string defaults.
            Kundennummer = Me.te_kundennummer.Text
            Firma = Me.teFirmenname.Text
            Code = Me.teFreischaltcode.Text
            Me.Close()
        End If
    End Sub
End Class
