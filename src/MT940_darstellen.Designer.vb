<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MT940_darstellen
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
        Me.tb_auszug = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'tb_auszug
        '
        Me.tb_auszug.BackColor = System.Drawing.Color.White
        Me.tb_auszug.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_auszug.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_auszug.Location = New System.Drawing.Point(0, 0)
        Me.tb_auszug.Multiline = True
        Me.tb_auszug.Name = "tb_auszug"
        Me.tb_auszug.ReadOnly = True
        Me.tb_auszug.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tb_auszug.Size = New System.Drawing.Size(620, 500)
        Me.tb_auszug.TabIndex = 0
        Me.tb_auszug.WordWrap = False
        '
        'MT940_darstellen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(620, 500)
        Me.Controls.Add(Me.tb_auszug)
        Me.Name = "MT940_darstellen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Kontoauszug (MT940)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tb_auszug As System.Windows.Forms.TextBox
End Class
