<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSYRINEXLizenzen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSYRINEXLizenzen))
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.teFreischaltcode = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.sb = New DevExpress.XtraEditors.SimpleButton()
        Me.te_kundennummer = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.teFirmenname = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.teFreischaltcode.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.te_kundennummer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.teFirmenname.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.teFreischaltcode)
        Me.GroupControl1.Controls.Add(Me.LabelControl4)
        Me.GroupControl1.Controls.Add(Me.sb)
        Me.GroupControl1.Controls.Add(Me.te_kundennummer)
        Me.GroupControl1.Controls.Add(Me.LabelControl1)
        Me.GroupControl1.Controls.Add(Me.teFirmenname)
        Me.GroupControl1.Controls.Add(Me.LabelControl2)
        Me.GroupControl1.Location = New System.Drawing.Point(12, 63)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(245, 238)
        Me.GroupControl1.TabIndex = 6
        Me.GroupControl1.Text = "Aktivierungsdaten"
        '
        'teFreischaltcode
        '
        Me.teFreischaltcode.Location = New System.Drawing.Point(15, 157)
        Me.teFreischaltcode.Name = "teFreischaltcode"
        Me.teFreischaltcode.Size = New System.Drawing.Size(211, 28)
        Me.teFreischaltcode.TabIndex = 6
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(15, 138)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(73, 13)
        Me.LabelControl4.TabIndex = 5
        Me.LabelControl4.Text = "Freischaltcode:"
        '
        'sb
        '
        Me.sb.ImageOptions.Image = CType(resources.GetObject("sb.ImageOptions.Image"), System.Drawing.Image)
        Me.sb.Location = New System.Drawing.Point(15, 191)
        Me.sb.Name = "sb"
        Me.sb.Size = New System.Drawing.Size(211, 37)
        Me.sb.TabIndex = 4
        Me.sb.Text = "Lizenz aktivieren"
        '
        'te_kundennummer
        '
        Me.te_kundennummer.Location = New System.Drawing.Point(15, 51)
        Me.te_kundennummer.Name = "te_kundennummer"
        Me.te_kundennummer.Size = New System.Drawing.Size(211, 28)
        Me.te_kundennummer.TabIndex = 2
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(15, 32)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(140, 13)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Ihre Kundennummer bei SYRINEX:"
        '
        'teFirmenname
        '
        Me.teFirmenname.Location = New System.Drawing.Point(15, 104)
        Me.teFirmenname.Name = "teFirmenname"
        Me.teFirmenname.Size = New System.Drawing.Size(211, 28)
        Me.teFirmenname.TabIndex = 3
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(15, 85)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(62, 13)
        Me.LabelControl2.TabIndex = 1
        Me.LabelControl2.Text = "Firmenname:"
        '
        'LabelControl3
        '
        Me.LabelControl3.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl3.Appearance.Options.UseFont = True
        Me.LabelControl3.Location = New System.Drawing.Point(12, 12)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(245, 38)
        Me.LabelControl3.TabIndex = 7
        Me.LabelControl3.Text = "SYRINEX-Banking muss zur Aktivierung " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "registriert werden."
        '
        'frmSYRINEXLizenzen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(269, 312)
        Me.Controls.Add(Me.LabelControl3)
        Me.Controls.Add(Me.GroupControl1)
        Me.IconOptions.Icon = CType(resources.GetObject("frmSYRINEXLizenzen.IconOptions.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSYRINEXLizenzen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Programmregistrierung"
        Me.TopMost = True
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.GroupControl1.PerformLayout()
        CType(Me.teFreischaltcode.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.te_kundennummer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.teFirmenname.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents te_kundennummer As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents teFirmenname As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents sb As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents teFreischaltcode As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
End Class
