' Lets the user confirm or enter the IBAN and BIC of one bank account and stores them as
' "IBAN;BIC" in a per-account file under the application data folder. Infos_ergänzen fills the
' form from the contact's account data, then replaces those values with previously saved ones if
' the file exists. Button1 writes the file and closes the form, so Infos_ergänzen must run first
' to build the file path.
Imports System.IO
Imports Subsembly.FinTS

Public Class SEPA_Eingaben

    ''' <summary>
    ''' Starts as the folder only; Infos_ergänzen appends the per-account file name, so it must run
    ''' before saving.
    ''' </summary>
    Private pfad As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "SYRINEX_Banking")
   

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim inhalt As String

        ' Saving needs both fields filled; otherwise the form stays open with a message.
        If tb_iban.Text <> String.Empty And tb_bic.Text <> String.Empty Then
            inhalt = tb_iban.Text & ";" & tb_bic.Text
            Dim ostream As FileStream
            Dim writer As StreamWriter
            ' FileMode.Create replaces any earlier file, so only the latest pair is kept.
            ostream = New FileStream(pfad, FileMode.Create)
            writer = New StreamWriter(ostream)
            writer.Write(inhalt)
            writer.Close()
            Me.Close()
        Else
            MsgBox("Daten unvollständig")

        End If


    End Sub

    Public Sub Infos_ergänzen(ByVal acontact As FinContact, ByVal cn As String)

        tb_bankzugang.Text = acontact.ContactName
        tb_kontonr.Text = cn
        Dim infos As FinAcctInfo = acontact.UPD.FindAccount(cn)
        tb_iban.Text = infos.IBAN
        tb_bic.Text = infos.BIC

        ' Appends on every call, so call once per instance. Example: contact "Bank", account "123"
        ' gives SYRINEX_Banking\Bank_123.
        pfad = System.IO.Path.Combine(pfad, acontact.ContactName & "_" & cn)

        ' Saved values take precedence over the ones just read from the account data.
        If File.Exists(pfad) Then

            Dim fstream As New FileStream(pfad, FileMode.Open)
            Dim sreader As New StreamReader(fstream)
            Dim inhalt As String = String.Empty
            inhalt = sreader.ReadToEnd
            sreader.Close()

            ' Text before the first ';' is the IBAN and the next part the BIC, e.g. "AAA;BBB"
            ' gives "AAA" and "BBB".
            tb_iban.Text = inhalt.Split(";"c)(0)
            tb_bic.Text = inhalt.Split(";"c)(1)

        End If


    End Sub
End Class
