<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Kategorie_anlegen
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
        Me.te_kategorie = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.pnl_farbe = New System.Windows.Forms.Panel()
        Me.sb_farbe = New DevExpress.XtraEditors.SimpleButton()
        Me.sb_speichern = New DevExpress.XtraEditors.SimpleButton()
        Me.sb_abbrechen = New DevExpress.XtraEditors.SimpleButton()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        CType(Me.te_kategorie.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(12, 15)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(70, 13)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Name:"
        '
        'te_kategorie
        '
        Me.te_kategorie.Location = New System.Drawing.Point(90, 12)
        Me.te_kategorie.Name = "te_kategorie"
        Me.te_kategorie.Size = New System.Drawing.Size(220, 20)
        Me.te_kategorie.TabIndex = 1
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(12, 46)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(70, 13)
        Me.LabelControl2.TabIndex = 2
        Me.LabelControl2.Text = "Farbe:"
        '
        'pnl_farbe
        '
        Me.pnl_farbe.BackColor = System.Drawing.Color.LightSkyBlue
        Me.pnl_farbe.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl_farbe.Location = New System.Drawing.Point(90, 42)
        Me.pnl_farbe.Name = "pnl_farbe"
        Me.pnl_farbe.Size = New System.Drawing.Size(100, 23)
        Me.pnl_farbe.TabIndex = 3
        '
        'sb_farbe
        '
        Me.sb_farbe.Location = New System.Drawing.Point(200, 42)
        Me.sb_farbe.Name = "sb_farbe"
        Me.sb_farbe.Size = New System.Drawing.Size(110, 23)
        Me.sb_farbe.TabIndex = 4
        Me.sb_farbe.Text = "Farbe wählen..."
        '
        'sb_speichern
        '
        Me.sb_speichern.Location = New System.Drawing.Point(90, 80)
        Me.sb_speichern.Name = "sb_speichern"
        Me.sb_speichern.Size = New System.Drawing.Size(105, 23)
        Me.sb_speichern.TabIndex = 5
        Me.sb_speichern.Text = "Anlegen"
        '
        'sb_abbrechen
        '
        Me.sb_abbrechen.Location = New System.Drawing.Point(205, 80)
        Me.sb_abbrechen.Name = "sb_abbrechen"
        Me.sb_abbrechen.Size = New System.Drawing.Size(105, 23)
        Me.sb_abbrechen.TabIndex = 6
        Me.sb_abbrechen.Text = "Abbrechen"
        '
        'ColorDialog1
        '
        Me.ColorDialog1.FullOpen = True
        '
        'Kategorie_anlegen
        '
        Me.AcceptButton = Me.sb_speichern
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.sb_abbrechen
        Me.ClientSize = New System.Drawing.Size(324, 115)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.te_kategorie)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.pnl_farbe)
        Me.Controls.Add(Me.sb_farbe)
        Me.Controls.Add(Me.sb_speichern)
        Me.Controls.Add(Me.sb_abbrechen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Kategorie_anlegen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Kategorie anlegen"
        CType(Me.te_kategorie.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents te_kategorie As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnl_farbe As System.Windows.Forms.Panel
    Friend WithEvents sb_farbe As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sb_speichern As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sb_abbrechen As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
End Class
