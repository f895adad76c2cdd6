<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Sepadoc_anzeigen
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
        Me.lbl_dokument = New DevExpress.XtraEditors.LabelControl()
        Me.lbl_konto = New DevExpress.XtraEditors.LabelControl()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.lbl_summe = New DevExpress.XtraEditors.LabelControl()
        Me.sb_ausführen = New DevExpress.XtraEditors.SimpleButton()
        Me.sb_abbrechen = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbl_dokument
        '
        Me.lbl_dokument.Location = New System.Drawing.Point(12, 12)
        Me.lbl_dokument.Name = "lbl_dokument"
        Me.lbl_dokument.Size = New System.Drawing.Size(676, 13)
        Me.lbl_dokument.TabIndex = 0
        Me.lbl_dokument.Text = "SEPA-Auftrag"
        '
        'lbl_konto
        '
        Me.lbl_konto.Location = New System.Drawing.Point(12, 31)
        Me.lbl_konto.Name = "lbl_konto"
        Me.lbl_konto.Size = New System.Drawing.Size(676, 13)
        Me.lbl_konto.TabIndex = 1
        Me.lbl_konto.Text = "Auftraggeberkonto:"
        '
        'GridControl1
        '
        Me.GridControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridControl1.Location = New System.Drawing.Point(12, 52)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(676, 260)
        Me.GridControl1.TabIndex = 2
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsBehavior.ReadOnly = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'lbl_summe
        '
        Me.lbl_summe.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_summe.Location = New System.Drawing.Point(12, 325)
        Me.lbl_summe.Name = "lbl_summe"
        Me.lbl_summe.Size = New System.Drawing.Size(420, 13)
        Me.lbl_summe.TabIndex = 3
        Me.lbl_summe.Text = "Summe:"
        '
        'sb_ausführen
        '
        Me.sb_ausführen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sb_ausführen.Location = New System.Drawing.Point(462, 320)
        Me.sb_ausführen.Name = "sb_ausführen"
        Me.sb_ausführen.Size = New System.Drawing.Size(110, 23)
        Me.sb_ausführen.TabIndex = 4
        Me.sb_ausführen.Text = "Ausführen"
        '
        'sb_abbrechen
        '
        Me.sb_abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sb_abbrechen.Location = New System.Drawing.Point(578, 320)
        Me.sb_abbrechen.Name = "sb_abbrechen"
        Me.sb_abbrechen.Size = New System.Drawing.Size(110, 23)
        Me.sb_abbrechen.TabIndex = 5
        Me.sb_abbrechen.Text = "Abbrechen"
        '
        'frm_Sepadoc_anzeigen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.sb_abbrechen
        Me.ClientSize = New System.Drawing.Size(700, 355)
        Me.Controls.Add(Me.lbl_dokument)
        Me.Controls.Add(Me.lbl_konto)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.lbl_summe)
        Me.Controls.Add(Me.sb_ausführen)
        Me.Controls.Add(Me.sb_abbrechen)
        Me.MinimizeBox = False
        Me.Name = "frm_Sepadoc_anzeigen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SEPA-Auftrag prüfen"
        Me.TopMost = True
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbl_dokument As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbl_konto As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents lbl_summe As DevExpress.XtraEditors.LabelControl
    Friend WithEvents sb_ausführen As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sb_abbrechen As DevExpress.XtraEditors.SimpleButton
End Class
