<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class überweisung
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
        Me.lbl_konto = New DevExpress.XtraEditors.LabelControl()
        Me.sb_konto = New DevExpress.XtraEditors.SimpleButton()
        Me.lbl_name = New DevExpress.XtraEditors.LabelControl()
        Me.te_name = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.te_iban = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.te_bic = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.te_betrag = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.te_zweck = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.te_referenz = New DevExpress.XtraEditors.TextEdit()
        Me.lbl_datum = New DevExpress.XtraEditors.LabelControl()
        Me.dtp_ausführung = New System.Windows.Forms.DateTimePicker()
        Me.ce_termin = New DevExpress.XtraEditors.CheckEdit()
        Me.gc_lastschrift = New DevExpress.XtraEditors.GroupControl()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        Me.cb_art = New System.Windows.Forms.ComboBox()
        Me.LabelControl10 = New DevExpress.XtraEditors.LabelControl()
        Me.te_gläubiger = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl11 = New DevExpress.XtraEditors.LabelControl()
        Me.te_mandat = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl12 = New DevExpress.XtraEditors.LabelControl()
        Me.dtp_mandat = New System.Windows.Forms.DateTimePicker()
        Me.LabelControl13 = New DevExpress.XtraEditors.LabelControl()
        Me.cb_lastschriftart = New System.Windows.Forms.ComboBox()
        Me.sb_speichern = New DevExpress.XtraEditors.SimpleButton()
        Me.sb_abbrechen = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.te_name.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.te_iban.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.te_bic.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.te_betrag.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.te_zweck.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.te_referenz.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gc_lastschrift, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gc_lastschrift.SuspendLayout()
        CType(Me.te_gläubiger.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.te_mandat.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(12, 15)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(120, 13)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Auftraggeberkonto:"
        '
        'lbl_konto
        '
        Me.lbl_konto.Location = New System.Drawing.Point(140, 15)
        Me.lbl_konto.Name = "lbl_konto"
        Me.lbl_konto.Size = New System.Drawing.Size(330, 13)
        Me.lbl_konto.TabIndex = 1
        Me.lbl_konto.Text = "(kein Konto gewählt)"
        '
        'sb_konto
        '
        Me.sb_konto.Location = New System.Drawing.Point(476, 10)
        Me.sb_konto.Name = "sb_konto"
        Me.sb_konto.Size = New System.Drawing.Size(110, 23)
        Me.sb_konto.TabIndex = 2
        Me.sb_konto.Text = "Konto wählen..."
        '
        'lbl_name
        '
        Me.lbl_name.Location = New System.Drawing.Point(12, 45)
        Me.lbl_name.Name = "lbl_name"
        Me.lbl_name.Size = New System.Drawing.Size(120, 13)
        Me.lbl_name.TabIndex = 3
        Me.lbl_name.Text = "Empfänger:"
        '
        'te_name
        '
        Me.te_name.Location = New System.Drawing.Point(140, 42)
        Me.te_name.Name = "te_name"
        Me.te_name.Size = New System.Drawing.Size(446, 20)
        Me.te_name.TabIndex = 4
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(12, 71)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(120, 13)
        Me.LabelControl3.TabIndex = 5
        Me.LabelControl3.Text = "IBAN:"
        '
        'te_iban
        '
        Me.te_iban.Location = New System.Drawing.Point(140, 68)
        Me.te_iban.Name = "te_iban"
        Me.te_iban.Size = New System.Drawing.Size(446, 20)
        Me.te_iban.TabIndex = 6
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(12, 97)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(120, 13)
        Me.LabelControl4.TabIndex = 7
        Me.LabelControl4.Text = "BIC:"
        '
        'te_bic
        '
        Me.te_bic.Location = New System.Drawing.Point(140, 94)
        Me.te_bic.Name = "te_bic"
        Me.te_bic.Size = New System.Drawing.Size(150, 20)
        Me.te_bic.TabIndex = 8
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(12, 123)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(120, 13)
        Me.LabelControl5.TabIndex = 9
        Me.LabelControl5.Text = "Betrag (EUR):"
        '
        'te_betrag
        '
        Me.te_betrag.Location = New System.Drawing.Point(140, 120)
        Me.te_betrag.Name = "te_betrag"
        Me.te_betrag.Size = New System.Drawing.Size(150, 20)
        Me.te_betrag.TabIndex = 10
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(12, 149)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(120, 13)
        Me.LabelControl6.TabIndex = 11
        Me.LabelControl6.Text = "Verwendungszweck:"
        '
        'te_zweck
        '
        Me.te_zweck.Location = New System.Drawing.Point(140, 146)
        Me.te_zweck.Name = "te_zweck"
        Me.te_zweck.Size = New System.Drawing.Size(446, 20)
        Me.te_zweck.TabIndex = 12
        '
        'LabelControl7
        '
        Me.LabelControl7.Location = New System.Drawing.Point(12, 175)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(120, 13)
        Me.LabelControl7.TabIndex = 13
        Me.LabelControl7.Text = "End-to-End-Referenz:"
        '
        'te_referenz
        '
        Me.te_referenz.Location = New System.Drawing.Point(140, 172)
        Me.te_referenz.Name = "te_referenz"
        Me.te_referenz.Size = New System.Drawing.Size(446, 20)
        Me.te_referenz.TabIndex = 14
        '
        'lbl_datum
        '
        Me.lbl_datum.Location = New System.Drawing.Point(12, 201)
        Me.lbl_datum.Name = "lbl_datum"
        Me.lbl_datum.Size = New System.Drawing.Size(120, 13)
        Me.lbl_datum.TabIndex = 15
        Me.lbl_datum.Text = "Ausführungsdatum:"
        '
        'dtp_ausführung
        '
        Me.dtp_ausführung.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_ausführung.Location = New System.Drawing.Point(140, 198)
        Me.dtp_ausführung.Name = "dtp_ausführung"
        Me.dtp_ausführung.Size = New System.Drawing.Size(150, 20)
        Me.dtp_ausführung.TabIndex = 16
        '
        'ce_termin
        '
        Me.ce_termin.Location = New System.Drawing.Point(310, 198)
        Me.ce_termin.Name = "ce_termin"
        Me.ce_termin.Size = New System.Drawing.Size(200, 20)
        Me.ce_termin.TabIndex = 17
        Me.ce_termin.Text = "Terminausführung"
        '
        'gc_lastschrift
        '
        Me.gc_lastschrift.Controls.Add(Me.LabelControl9)
        Me.gc_lastschrift.Controls.Add(Me.cb_art)
        Me.gc_lastschrift.Controls.Add(Me.LabelControl10)
        Me.gc_lastschrift.Controls.Add(Me.te_gläubiger)
        Me.gc_lastschrift.Controls.Add(Me.LabelControl11)
        Me.gc_lastschrift.Controls.Add(Me.te_mandat)
        Me.gc_lastschrift.Controls.Add(Me.LabelControl12)
        Me.gc_lastschrift.Controls.Add(Me.dtp_mandat)
        Me.gc_lastschrift.Controls.Add(Me.LabelControl13)
        Me.gc_lastschrift.Controls.Add(Me.cb_lastschriftart)
        Me.gc_lastschrift.Location = New System.Drawing.Point(12, 230)
        Me.gc_lastschrift.Name = "gc_lastschrift"
        Me.gc_lastschrift.Size = New System.Drawing.Size(574, 165)
        Me.gc_lastschrift.TabIndex = 18
        Me.gc_lastschrift.Text = "Lastschrift"
        '
        'LabelControl9
        '
        Me.LabelControl9.Location = New System.Drawing.Point(10, 30)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(110, 13)
        Me.LabelControl9.TabIndex = 0
        Me.LabelControl9.Text = "Verfahren:"
        '
        'cb_art
        '
        Me.cb_art.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_art.Items.AddRange(New Object() {"CORE (Basislastschrift)", "B2B (Firmenlastschrift)"})
        Me.cb_art.Location = New System.Drawing.Point(128, 27)
        Me.cb_art.Name = "cb_art"
        Me.cb_art.Size = New System.Drawing.Size(200, 21)
        Me.cb_art.TabIndex = 1
        '
        'LabelControl10
        '
        Me.LabelControl10.Location = New System.Drawing.Point(10, 56)
        Me.LabelControl10.Name = "LabelControl10"
        Me.LabelControl10.Size = New System.Drawing.Size(110, 13)
        Me.LabelControl10.TabIndex = 2
        Me.LabelControl10.Text = "Gläubiger-ID:"
        '
        'te_gläubiger
        '
        Me.te_gläubiger.Location = New System.Drawing.Point(128, 53)
        Me.te_gläubiger.Name = "te_gläubiger"
        Me.te_gläubiger.Size = New System.Drawing.Size(436, 20)
        Me.te_gläubiger.TabIndex = 3
        '
        'LabelControl11
        '
        Me.LabelControl11.Location = New System.Drawing.Point(10, 82)
        Me.LabelControl11.Name = "LabelControl11"
        Me.LabelControl11.Size = New System.Drawing.Size(110, 13)
        Me.LabelControl11.TabIndex = 4
        Me.LabelControl11.Text = "Mandatsreferenz:"
        '
        'te_mandat
        '
        Me.te_mandat.Location = New System.Drawing.Point(128, 79)
        Me.te_mandat.Name = "te_mandat"
        Me.te_mandat.Size = New System.Drawing.Size(436, 20)
        Me.te_mandat.TabIndex = 5
        '
        'LabelControl12
        '
        Me.LabelControl12.Location = New System.Drawing.Point(10, 108)
        Me.LabelControl12.Name = "LabelControl12"
        Me.LabelControl12.Size = New System.Drawing.Size(110, 13)
        Me.LabelControl12.TabIndex = 6
        Me.LabelControl12.Text = "Mandatsdatum:"
        '
        'dtp_mandat
        '
        Me.dtp_mandat.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_mandat.Location = New System.Drawing.Point(128, 105)
        Me.dtp_mandat.Name = "dtp_mandat"
        Me.dtp_mandat.Size = New System.Drawing.Size(150, 20)
        Me.dtp_mandat.TabIndex = 7
        '
        'LabelControl13
        '
        Me.LabelControl13.Location = New System.Drawing.Point(10, 134)
        Me.LabelControl13.Name = "LabelControl13"
        Me.LabelControl13.Size = New System.Drawing.Size(110, 13)
        Me.LabelControl13.TabIndex = 8
        Me.LabelControl13.Text = "Lastschriftart:"
        '
        'cb_lastschriftart
        '
        Me.cb_lastschriftart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_lastschriftart.Items.AddRange(New Object() {"Einmal- Lastschrift", "Serien - Erstlastschrift", "Serien - Folgelastschrift", "Serien - Letztlastschrift"})
        Me.cb_lastschriftart.Location = New System.Drawing.Point(128, 131)
        Me.cb_lastschriftart.Name = "cb_lastschriftart"
        Me.cb_lastschriftart.Size = New System.Drawing.Size(200, 21)
        Me.cb_lastschriftart.TabIndex = 9
        '
        'sb_speichern
        '
        Me.sb_speichern.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sb_speichern.Location = New System.Drawing.Point(360, 405)
        Me.sb_speichern.Name = "sb_speichern"
        Me.sb_speichern.Size = New System.Drawing.Size(110, 23)
        Me.sb_speichern.TabIndex = 19
        Me.sb_speichern.Text = "Speichern"
        '
        'sb_abbrechen
        '
        Me.sb_abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sb_abbrechen.Location = New System.Drawing.Point(476, 405)
        Me.sb_abbrechen.Name = "sb_abbrechen"
        Me.sb_abbrechen.Size = New System.Drawing.Size(110, 23)
        Me.sb_abbrechen.TabIndex = 20
        Me.sb_abbrechen.Text = "Abbrechen"
        '
        'überweisung
        '
        Me.AcceptButton = Me.sb_speichern
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.sb_abbrechen
        Me.ClientSize = New System.Drawing.Size(598, 440)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.lbl_konto)
        Me.Controls.Add(Me.sb_konto)
        Me.Controls.Add(Me.lbl_name)
        Me.Controls.Add(Me.te_name)
        Me.Controls.Add(Me.LabelControl3)
        Me.Controls.Add(Me.te_iban)
        Me.Controls.Add(Me.LabelControl4)
        Me.Controls.Add(Me.te_bic)
        Me.Controls.Add(Me.LabelControl5)
        Me.Controls.Add(Me.te_betrag)
        Me.Controls.Add(Me.LabelControl6)
        Me.Controls.Add(Me.te_zweck)
        Me.Controls.Add(Me.LabelControl7)
        Me.Controls.Add(Me.te_referenz)
        Me.Controls.Add(Me.lbl_datum)
        Me.Controls.Add(Me.dtp_ausführung)
        Me.Controls.Add(Me.ce_termin)
        Me.Controls.Add(Me.gc_lastschrift)
        Me.Controls.Add(Me.sb_speichern)
        Me.Controls.Add(Me.sb_abbrechen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "überweisung"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SEPA-Überweisung"
        CType(Me.te_name.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.te_iban.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.te_bic.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.te_betrag.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.te_zweck.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.te_referenz.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gc_lastschrift, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gc_lastschrift.ResumeLayout(False)
        CType(Me.te_gläubiger.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.te_mandat.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbl_konto As DevExpress.XtraEditors.LabelControl
    Friend WithEvents sb_konto As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbl_name As DevExpress.XtraEditors.LabelControl
    Friend WithEvents te_name As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents te_iban As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents te_bic As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents te_betrag As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents te_zweck As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents te_referenz As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lbl_datum As DevExpress.XtraEditors.LabelControl
    Friend WithEvents dtp_ausführung As System.Windows.Forms.DateTimePicker
    Friend WithEvents ce_termin As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents gc_lastschrift As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cb_art As System.Windows.Forms.ComboBox
    Friend WithEvents LabelControl10 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents te_gläubiger As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl11 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents te_mandat As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl12 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents dtp_mandat As System.Windows.Forms.DateTimePicker
    Friend WithEvents LabelControl13 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cb_lastschriftart As System.Windows.Forms.ComboBox
    Friend WithEvents sb_speichern As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sb_abbrechen As DevExpress.XtraEditors.SimpleButton
End Class
