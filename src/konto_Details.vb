''' <summary>
''' Closes this window when SimpleButton1 is clicked, doing nothing else first.
''' </summary>
Public Class konto_Details

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        Me.Close()
    End Sub
End Class
