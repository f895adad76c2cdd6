<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Anmeldung
    Inherits DevExpress.XtraEditors.XtraForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.lbc_benutzer = New DevExpress.XtraEditors.ListBoxControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.tb_passwort = New System.Windows.Forms.TextBox()
        Me.sb_anmelden = New DevExpress.XtraEditors.SimpleButton()
        Me.sb_abbrechen = New DevExpress.XtraEditors.SimpleButton()
        Me.SuspendLayout()
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(12, 12)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(200, 13)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Mitarbeiter:"
        '
        'lbc_benutzer
        '
        Me.lbc_benutzer.Location = New System.Drawing.Point(12, 31)
        Me.lbc_benutzer.Name = "lbc_benutzer"
        Me.lbc_benutzer.Size = New System.Drawing.Size(260, 130)
        Me.lbc_benutzer.TabIndex = 1
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(12, 172)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(200, 13)
        Me.LabelControl2.TabIndex = 2
        Me.LabelControl2.Text = "Passwort:"
        '
        'tb_passwort
        '
        Me.tb_passwort.Location = New System.Drawing.Point(12, 191)
        Me.tb_passwort.Name = "tb_passwort"
        Me.tb_passwort.Size = New System.Drawing.Size(260, 20)
        Me.tb_passwort.TabIndex = 3
        Me.tb_passwort.UseSystemPasswordChar = True
        '
        'sb_anmelden
        '
        Me.sb_anmelden.Location = New System.Drawing.Point(12, 224)
        Me.sb_anmelden.Name = "sb_anmelden"
        Me.sb_anmelden.Size = New System.Drawing.Size(125, 23)
        Me.sb_anmelden.TabIndex = 4
        Me.sb_anmelden.Text = "Anmelden"
        '
        'sb_abbrechen
        '
        Me.sb_abbrechen.Location = New System.Drawing.Point(147, 224)
        Me.sb_abbrechen.Name = "sb_abbrechen"
        Me.sb_abbrechen.Size = New System.Drawing.Size(125, 23)
        Me.sb_abbrechen.TabIndex = 5
        Me.sb_abbrechen.Text = "Abbrechen"
        '
        'Anmeldung
        '
        Me.AcceptButton = Me.sb_anmelden
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.sb_abbrechen
        Me.ClientSize = New System.Drawing.Size(284, 259)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.lbc_benutzer)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.tb_passwort)
        Me.Controls.Add(Me.sb_anmelden)
        Me.Controls.Add(Me.sb_abbrechen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Anmeldung"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Anmeldung"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbc_benutzer As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tb_passwort As System.Windows.Forms.TextBox
    Friend WithEvents sb_anmelden As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sb_abbrechen As DevExpress.XtraEditors.SimpleButton
End Class
