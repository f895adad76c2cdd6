' Login before Form1 applies the rights: Mitarbeiter is the Rechteverwaltung ID of the user,
' erfolg says whether the password matched. Passwort holds Form1.get_md5 of the password; a
' user saved without one has NULL there and logs in with an empty password.
Public Class Anmeldung
    Public erfolg As Boolean = False
    Public Mitarbeiter As String = String.Empty
    Private benutzer As DataTable

    Private Sub Anmeldung_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        erfolg = False
        Mitarbeiter = String.Empty
        tb_passwort.Text = String.Empty
        benutzer = access.ACCESSAusführen("Select ID, Anmeldename, Passwort from Rechteverwaltung")
        lbc_benutzer.Items.Clear()
        For Each zeile As DataRow In benutzer.Rows
            lbc_benutzer.Items.Add(zeile("Anmeldename").ToString)
        Next
        If lbc_benutzer.Items.Count > 0 Then lbc_benutzer.SelectedIndex = 0
        tb_passwort.Select()
    End Sub

    Private Sub sb_anmelden_Click(sender As Object, e As EventArgs) Handles sb_anmelden.Click
        If lbc_benutzer.SelectedIndex < 0 Then
            MsgBox("Bitte wählen Sie einen Mitarbeiter aus.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Dim zeile As DataRow = benutzer.Rows(lbc_benutzer.SelectedIndex)
        Dim passwort As String = zeile("Passwort").ToString
        Dim eingabe As String = If(tb_passwort.Text = String.Empty AndAlso passwort = String.Empty, String.Empty, Form1.get_md5(tb_passwort.Text))
        If eingabe <> passwort Then
            MsgBox("Das Passwort ist falsch.", MsgBoxStyle.Exclamation)
            tb_passwort.Text = String.Empty
            tb_passwort.Select()
            Exit Sub
        End If
        erfolg = True
        Mitarbeiter = zeile("ID").ToString
        Me.Close()
    End Sub

    Private Sub sb_abbrechen_Click(sender As Object, e As EventArgs) Handles sb_abbrechen.Click
        erfolg = False
        Me.Close()
    End Sub
End Class
