<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class konto_Details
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
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.te_inhaber = New DevExpress.XtraEditors.TextEdit()
        Me.te_blz = New DevExpress.XtraEditors.TextEdit()
        Me.te_bic = New DevExpress.XtraEditors.TextEdit()
        Me.te_iban = New DevExpress.XtraEditors.TextEdit()
        Me.te_knr = New DevExpress.XtraEditors.TextEdit()
        Me.te_zugangsname = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.te_inhaber.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.te_blz.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.te_bic.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.te_iban.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.te_knr.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.te_zugangsname.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.SimpleButton1)
        Me.LayoutControl1.Controls.Add(Me.te_inhaber)
        Me.LayoutControl1.Controls.Add(Me.te_blz)
        Me.LayoutControl1.Controls.Add(Me.te_bic)
        Me.LayoutControl1.Controls.Add(Me.te_iban)
        Me.LayoutControl1.Controls.Add(Me.te_knr)
        Me.LayoutControl1.Controls.Add(Me.te_zugangsname)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(271, 191)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'SimpleButton1
        '
        Me.SimpleButton1.Location = New System.Drawing.Point(12, 156)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(247, 22)
        Me.SimpleButton1.StyleController = Me.LayoutControl1
        Me.SimpleButton1.TabIndex = 10
        Me.SimpleButton1.Text = "Beenden"
        '
        'te_inhaber
        '
        Me.te_inhaber.Location = New System.Drawing.Point(86, 108)
        Me.te_inhaber.Name = "te_inhaber"
        Me.te_inhaber.Size = New System.Drawing.Size(173, 20)
        Me.te_inhaber.StyleController = Me.LayoutControl1
        Me.te_inhaber.TabIndex = 9
        '
        'te_blz
        '
        Me.te_blz.Location = New System.Drawing.Point(86, 84)
        Me.te_blz.Name = "te_blz"
        Me.te_blz.Size = New System.Drawing.Size(173, 20)
        Me.te_blz.StyleController = Me.LayoutControl1
        Me.te_blz.TabIndex = 8
        '
        'te_bic
        '
        Me.te_bic.Location = New System.Drawing.Point(86, 60)
        Me.te_bic.Name = "te_bic"
        Me.te_bic.Size = New System.Drawing.Size(173, 20)
        Me.te_bic.StyleController = Me.LayoutControl1
        Me.te_bic.TabIndex = 7
        '
        'te_iban
        '
        Me.te_iban.Location = New System.Drawing.Point(86, 36)
        Me.te_iban.Name = "te_iban"
        Me.te_iban.Size = New System.Drawing.Size(173, 20)
        Me.te_iban.StyleController = Me.LayoutControl1
        Me.te_iban.TabIndex = 6
        '
        'te_knr
        '
        Me.te_knr.Location = New System.Drawing.Point(86, 12)
        Me.te_knr.Name = "te_knr"
        Me.te_knr.Size = New System.Drawing.Size(173, 20)
        Me.te_knr.StyleController = Me.LayoutControl1
        Me.te_knr.TabIndex = 5
        '
        'te_zugangsname
        '
        Me.te_zugangsname.Location = New System.Drawing.Point(86, 132)
        Me.te_zugangsname.Name = "te_zugangsname"
        Me.te_zugangsname.Size = New System.Drawing.Size(173, 20)
        Me.te_zugangsname.StyleController = Me.LayoutControl1
        Me.te_zugangsname.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem4, Me.LayoutControlItem5, Me.LayoutControlItem6, Me.LayoutControlItem7})
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(271, 191)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.te_zugangsname
        Me.LayoutControlItem1.CustomizationFormText = "Zugangsname:"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 120)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(251, 24)
        Me.LayoutControlItem1.Text = "Zugangsname:"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(71, 13)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.te_knr
        Me.LayoutControlItem2.CustomizationFormText = "Knr.:"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(251, 24)
        Me.LayoutControlItem2.Text = "Knr.:"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(71, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.te_iban
        Me.LayoutControlItem3.CustomizationFormText = "IBAN:"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(251, 24)
        Me.LayoutControlItem3.Text = "IBAN:"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(71, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.te_bic
        Me.LayoutControlItem4.CustomizationFormText = "BIC:"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(251, 24)
        Me.LayoutControlItem4.Text = "BIC:"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(71, 13)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.te_blz
        Me.LayoutControlItem5.CustomizationFormText = "BLZ:"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(251, 24)
        Me.LayoutControlItem5.Text = "BLZ:"
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(71, 13)
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.te_inhaber
        Me.LayoutControlItem6.CustomizationFormText = "Inhaber"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 96)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(251, 24)
        Me.LayoutControlItem6.Text = "Inhaber"
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(71, 13)
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.SimpleButton1
        Me.LayoutControlItem7.CustomizationFormText = "LayoutControlItem7"
        Me.LayoutControlItem7.Location = New System.Drawing.Point(0, 144)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(251, 27)
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem7.TextVisible = False
        '
        'konto_Details
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(271, 191)
        Me.Controls.Add(Me.LayoutControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "konto_Details"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Konto Nr.:"
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.te_inhaber.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.te_blz.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.te_bic.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.te_iban.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.te_knr.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.te_zugangsname.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LayoutControl1 As Global.DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As Global.DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents SimpleButton1 As Global.DevExpress.XtraEditors.SimpleButton
    Friend WithEvents te_inhaber As Global.DevExpress.XtraEditors.TextEdit
    Friend WithEvents te_blz As Global.DevExpress.XtraEditors.TextEdit
    Friend WithEvents te_bic As Global.DevExpress.XtraEditors.TextEdit
    Friend WithEvents te_iban As Global.DevExpress.XtraEditors.TextEdit
    Friend WithEvents te_knr As Global.DevExpress.XtraEditors.TextEdit
    Friend WithEvents te_zugangsname As Global.DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem1 As Global.DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As Global.DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As Global.DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As Global.DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem5 As Global.DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem6 As Global.DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem7 As Global.DevExpress.XtraLayout.LayoutControlItem
End Class
