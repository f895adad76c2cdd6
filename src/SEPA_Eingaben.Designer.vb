Imports Subsembly.FinTS

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SEPA_Eingaben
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.tb_bankzugang = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.tb_kontonr = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tb_iban = New System.Windows.Forms.TextBox
        Me.tb_bic = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Bankzugang:"
        '
        'tb_bankzugang
        '
        Me.tb_bankzugang.Location = New System.Drawing.Point(88, 6)
        Me.tb_bankzugang.Name = "tb_bankzugang"
        Me.tb_bankzugang.ReadOnly = True
        Me.tb_bankzugang.Size = New System.Drawing.Size(230, 20)
        Me.tb_bankzugang.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 73)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "IBAN:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 35)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Konto Nr.:"
        '
        'tb_kontonr
        '
        Me.tb_kontonr.Location = New System.Drawing.Point(88, 32)
        Me.tb_kontonr.Name = "tb_kontonr"
        Me.tb_kontonr.ReadOnly = True
        Me.tb_kontonr.Size = New System.Drawing.Size(230, 20)
        Me.tb_kontonr.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 99)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(27, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "BIC:"
        '
        'tb_iban
        '
        Me.tb_iban.Location = New System.Drawing.Point(88, 70)
        Me.tb_iban.Name = "tb_iban"
        Me.tb_iban.Size = New System.Drawing.Size(230, 20)
        Me.tb_iban.TabIndex = 6
        '
        'tb_bic
        '
        Me.tb_bic.Location = New System.Drawing.Point(88, 96)
        Me.tb_bic.Name = "tb_bic"
        Me.tb_bic.Size = New System.Drawing.Size(230, 20)
        Me.tb_bic.TabIndex = 7
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(208, 122)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(110, 23)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "Speichern"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'SEPA_Eingaben
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(325, 150)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.tb_bic)
        Me.Controls.Add(Me.tb_iban)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tb_kontonr)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tb_bankzugang)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SEPA_Eingaben"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SEPA Eingaben vervollständigen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tb_bankzugang As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tb_kontonr As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tb_iban As System.Windows.Forms.TextBox
    Friend WithEvents tb_bic As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
