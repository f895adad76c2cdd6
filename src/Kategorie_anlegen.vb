Imports System.IO

' Creates a category of the "Kontoauszug plus" view: the file
' settings_ordner\<Anmeldename>\Kategorien\<Name> holding the colour's ARGB integer
' as text, which Form1.erw_kontoauszüge_laden reads.
Public Class Kategorie_anlegen

    ''' <summary>
    ''' Seeding the dialog with the panel's current colour means cancelling leaves it unchanged; the
    ''' panel's BackColor is the only place the chosen colour is kept until saving.
    ''' </summary>
    Private Sub sb_farbe_Click(sender As Object, e As EventArgs) Handles sb_farbe.Click
        ColorDialog1.Color = pnl_farbe.BackColor
        If ColorDialog1.ShowDialog() = DialogResult.OK Then pnl_farbe.BackColor = ColorDialog1.Color
    End Sub

    Private Sub sb_speichern_Click(sender As Object, e As EventArgs) Handles sb_speichern.Click
        Dim name As String = te_kategorie.Text.Trim
        ' The name becomes a file name, so empty names and names with path or reserved characters
        ' are refused; the explicit list also rejects \ : * ? " < > | where the platform's own
        ' list is shorter.
        If name = String.Empty OrElse name.IndexOfAny(Path.GetInvalidFileNameChars) >= 0 OrElse name.IndexOfAny("\/:*?""<>|".ToCharArray) >= 0 Then
            MsgBox("Bitte geben Sie einen gültigen Namen für die Kategorie ein.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' Each user has their own folder, named after Anmeldename in the first row of
        ' dt_rechte_angemeldet.
        Dim ordner As String = Path.Combine(Form1.settings_ordner, Form1.dt_rechte_angemeldet.Rows(0)("Anmeldename"), "Kategorien")
        ' An existing category file is never overwritten; the dialog stays open so the name can be
        ' changed.
        If File.Exists(Path.Combine(ordner, name)) Then
            MsgBox("Die Kategorie " & name & " gibt es bereits.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' CreateDirectory does nothing if the folder exists, so the first category of a user also
        ' works.
        Directory.CreateDirectory(ordner)
        ' Opaque red, for example, is stored as the text "-65536".
        File.WriteAllText(Path.Combine(ordner, name), pnl_farbe.BackColor.ToArgb.ToString)
        Me.Close()
    End Sub

    Private Sub sb_abbrechen_Click(sender As Object, e As EventArgs) Handles sb_abbrechen.Click
        Me.Close()
    End Sub
End Class
