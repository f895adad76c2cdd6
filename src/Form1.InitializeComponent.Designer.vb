Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Die Felder sind in Form1.vb, Form1.Textansicht.vb, Form1.Konstruktor.vb und den Form1.*.Designer.vb deklariert;
    'bgw legt der Konstruktor an.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.NavBarGroup1 = New DevExpress.XtraNavBar.NavBarGroup()
        Me.XtraTabControlme = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabPage1 = New DevExpress.XtraTab.XtraTabPage()
        Me.XtraTabPage2 = New DevExpress.XtraTab.XtraTabPage()
        Me.XtraTabPage3 = New DevExpress.XtraTab.XtraTabPage()
        Me.XtraTabPage4 = New DevExpress.XtraTab.XtraTabPage()
        Me.XtraTabPage5 = New DevExpress.XtraTab.XtraTabPage()
        Me.XtraTabPage6 = New DevExpress.XtraTab.XtraTabPage()
        Me.tlp3 = New System.Windows.Forms.TableLayoutPanel()
        Me.GridControl6 = New DevExpress.XtraGrid.GridControl()
        Me.GridView10 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridView11 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.GridControl5 = New DevExpress.XtraGrid.GridControl()
        Me.GridView8 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridView9 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.XtraTabPage7 = New DevExpress.XtraTab.XtraTabPage()
        Me.GridControl7 = New DevExpress.XtraGrid.GridControl()
        Me.GridView12 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.XtraTabPage8 = New DevExpress.XtraTab.XtraTabPage()
        Me.GridControl8 = New DevExpress.XtraGrid.GridControl()
        Me.GridView13 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.XtraTabPage9 = New DevExpress.XtraTab.XtraTabPage()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.t_dongle = New System.Windows.Forms.Timer(Me.components)
        Me.XtraTabPage13 = New DevExpress.XtraTab.XtraTabPage()
        Me.XtraTabPage14 = New DevExpress.XtraTab.XtraTabPage()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabPage10 = New DevExpress.XtraTab.XtraTabPage()
        Me.XtraTabPage11 = New DevExpress.XtraTab.XtraTabPage()
        Me.XtraTabPage12 = New DevExpress.XtraTab.XtraTabPage()
        Me.GridControl11 = New DevExpress.XtraGrid.GridControl()
        Me.GridView15 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.xtpKonto = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabPage16 = New DevExpress.XtraTab.XtraTabPage()
        Me.gcKontouebersicht = New DevExpress.XtraGrid.GridControl()
        Me.gvKontouebersicht = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.Bankzugang = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Kontonummer = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Kontotyp = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Kontoinhaber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Guthaben = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Saldo_vom = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemDateEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
        Me.XtraTabPage17 = New DevExpress.XtraTab.XtraTabPage()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.SimpleButton8 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton5 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton4 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton3 = New DevExpress.XtraEditors.SimpleButton()
        Me.tb_ergebnis = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SimpleButton29 = New DevExpress.XtraEditors.SimpleButton()
        Me.BarCheckItem1 = New DevExpress.XtraBars.BarCheckItem()
        Me.SimpleButton30 = New DevExpress.XtraEditors.SimpleButton()
        Me.te_zins_zinssatz = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.te_zins_kapital = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.rb_zins_einMonat = New System.Windows.Forms.RadioButton()
        Me.rb_zins_einJahr = New System.Windows.Forms.RadioButton()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.te_zins_ergebnis = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.SimpleButton31 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton32 = New DevExpress.XtraEditors.SimpleButton()
        Me.ce_recht_lastschrift_ausführen = New DevExpress.XtraEditors.CheckEdit()
        Me.ce_recht_überwei_ausführen = New DevExpress.XtraEditors.CheckEdit()
        Me.timer_close = New System.Windows.Forms.Timer(Me.components)
        Me.XtraTabControl3 = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabPage18 = New DevExpress.XtraTab.XtraTabPage()
        Me.XtraTabPage19 = New DevExpress.XtraTab.XtraTabPage()
        Me.GridControl12 = New DevExpress.XtraGrid.GridControl()
        Me.GridView7 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.RepositoryItemDateEdit7 = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GroupControl11 = New DevExpress.XtraEditors.GroupControl()
        Me.SimpleButton33 = New DevExpress.XtraEditors.SimpleButton()
        Me.BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup14 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.bbiAlleKontenEinerBank = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem7 = New DevExpress.XtraBars.BarButtonItem()
        Me.GroupControl12 = New DevExpress.XtraEditors.GroupControl()
        Me.SimpleButton34 = New DevExpress.XtraEditors.SimpleButton()
        Me.BarButtonItem8 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem9 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup15 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.statementTextBox = New System.Windows.Forms.TextBox()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.dtp_diagramm_bis = New System.Windows.Forms.DateTimePicker()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.clb_konten = New DevExpress.XtraEditors.CheckedListBoxControl()
        Me.dtp_diagramm_von = New System.Windows.Forms.DateTimePicker()
        Me.ChartControl1 = New DevExpress.XtraCharts.ChartControl()
        Me.GroupControl8 = New DevExpress.XtraEditors.GroupControl()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl10 = New DevExpress.XtraEditors.GroupControl()
        Me.ce_recht_lastschrift_erstellen = New DevExpress.XtraEditors.CheckEdit()
        Me.ce_recht_überwei_erstellen = New DevExpress.XtraEditors.CheckEdit()
        Me.GroupControl9 = New DevExpress.XtraEditors.GroupControl()
        Me.te_passwort2 = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.te_passwort1 = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.te_name = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.lbc_mitarbeiter = New DevExpress.XtraEditors.ListBoxControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.ce_recht_einstellung_öffnen = New DevExpress.XtraEditors.CheckEdit()
        Me.ce_recht_b_starten = New DevExpress.XtraEditors.CheckEdit()
        Me.ce_recht_kontoauszüge_einsehen = New DevExpress.XtraEditors.CheckEdit()
        Me.ce_recht_kontostand_einsehen = New DevExpress.XtraEditors.CheckEdit()
        Me.t_geh = New System.Windows.Forms.Timer(Me.components)
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.SimpleButton6 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton2 = New DevExpress.XtraEditors.SimpleButton()
        Me.CheckEdit7 = New DevExpress.XtraEditors.CheckEdit()
        Me.anmelden_nach_start = New System.Windows.Forms.Timer(Me.components)
        Me.XtraTabPage15 = New DevExpress.XtraTab.XtraTabPage()
        Me.gc_e_auszüge = New DevExpress.XtraGrid.GridControl()
        Me.gv_e_auszüge = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.RepositoryItemDateEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
        Me.cms_e_auszüge = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ÖffnenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NummerÄndernToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.gc_über_offen = New DevExpress.XtraGrid.GridControl()
        Me.GridControl2 = New DevExpress.XtraGrid.GridControl()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridControl3 = New DevExpress.XtraGrid.GridControl()
        Me.GridView4 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridControl4 = New DevExpress.XtraGrid.GridControl()
        Me.GridView6 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.skinsRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ce_recht_ekontoauszüge = New DevExpress.XtraEditors.CheckEdit()
        Me.GridControl9 = New DevExpress.XtraGrid.GridControl()
        Me.GridView3 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.cl_Buchung = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemDateEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
        Me.cl_Wertstellung = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cl_Aktion = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cl_Kontonummer = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cl_BLZ = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cl_Name = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cl_Verwendungszweck = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.repositoryItemMemoEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.cl_Betrag_plus = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCalcEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCalcEdit()
        Me.cl_Betrag_minus = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridControl10 = New DevExpress.XtraGrid.GridControl()
        Me.GridView5 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn9 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemDateEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
        Me.GridColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn15 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemMemoEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.GridColumn16 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCalcEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemCalcEdit()
        Me.PopupMenu1 = New DevExpress.XtraBars.PopupMenu()
        Me.NavBarControl2 = New DevExpress.XtraNavBar.NavBarControl()
        Me.NavBarGroup2 = New DevExpress.XtraNavBar.NavBarGroup()
        Me.NavBarGroupControlContainer1 = New DevExpress.XtraNavBar.NavBarGroupControlContainer()
        Me.NavBarGroupControlContainer2 = New DevExpress.XtraNavBar.NavBarGroupControlContainer()
        Me.NavBarGroupControlContainer3 = New DevExpress.XtraNavBar.NavBarGroupControlContainer()
        Me.NavBarGroup3 = New DevExpress.XtraNavBar.NavBarGroup()
        Me.NavBarGroup4 = New DevExpress.XtraNavBar.NavBarGroup()
        Me.SimpleButton13 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton7 = New DevExpress.XtraEditors.SimpleButton()
        Me.lbc_kategorien = New DevExpress.XtraEditors.ListBoxControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.GridColumn11 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cl_Kategorie = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.tb_kategorie = New System.Windows.Forms.TextBox()
        Me.SimpleButton14 = New DevExpress.XtraEditors.SimpleButton()
        Me.clbc_Spalten = New DevExpress.XtraEditors.CheckedListBoxControl()
        Me.cl_Betrag = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SimpleButton15 = New DevExpress.XtraEditors.SimpleButton()
        Me.NavBarGroupControlContainer4 = New DevExpress.XtraNavBar.NavBarGroupControlContainer()
        Me.cb_kontoauszüge_gruppieren = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.NavBarGroupControlContainer5 = New DevExpress.XtraNavBar.NavBarGroupControlContainer()
        Me.NavBarGroup5 = New DevExpress.XtraNavBar.NavBarGroup()
        Me.NavBarGroup6 = New DevExpress.XtraNavBar.NavBarGroup()
        Me.CheckButton1 = New DevExpress.XtraEditors.CheckButton()
        Me.SimpleButton17 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton16 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton18 = New DevExpress.XtraEditors.SimpleButton()
        Me.cb_auszüge_fußzeile = New DevExpress.XtraEditors.CheckButton()
        Me.NavBarGroupControlContainer6 = New DevExpress.XtraNavBar.NavBarGroupControlContainer()
        Me.SimpleButton20 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton19 = New DevExpress.XtraEditors.SimpleButton()
        Me.NavBarGroup7 = New DevExpress.XtraNavBar.NavBarGroup()
        Me.RibbonControl1 = New DevExpress.XtraBars.Ribbon.RibbonControl()
        Me.RibbonPage_übersicht = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonStatusBar1 = New DevExpress.XtraBars.Ribbon.RibbonStatusBar()
        Me.bbi_übersicht_auswahlaktualisieren = New DevExpress.XtraBars.BarButtonItem()
        Me.bbi_übersicht_alleAktualisieren = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPage_Kontoauszüge = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPage_EKontoauszüge = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPage_Überweisung = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPage_lastschrift = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.bbi_übersicht_neueLastschrift = New DevExpress.XtraBars.BarButtonItem()
        Me.bbi_übersicht_kontoauszug = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.gruppe_kontoauszüge = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.bbi_Kontoauszüge_abrufen = New DevExpress.XtraBars.BarButtonItem()
        Me.bbi_Kontoauszüge_sepa_daueraufträge = New DevExpress.XtraBars.BarButtonItem()
        Me.bbi_Kontoauszüge_depot = New DevExpress.XtraBars.BarButtonItem()
        Me.bbi_Kontoauszüge_drucken = New DevExpress.XtraBars.BarButtonItem()
        Me.bbi_Kontoauszüge_exportieren = New DevExpress.XtraBars.BarButtonItem()
        Me.bbi_ekonoauszüge_abrufen = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup4 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItem13 = New DevExpress.XtraBars.BarButtonItem()
        Me.BCI_verwaltung = New DevExpress.XtraBars.BarCheckItem()
        Me.bbi_überwei_ausführen = New DevExpress.XtraBars.BarButtonItem()
        Me.bbi_überwei_neueÜberw = New DevExpress.XtraBars.BarButtonItem()
        Me.bbi_überwei_Überw_bearbeiten = New DevExpress.XtraBars.BarButtonItem()
        Me.bbi_überwei_löschen = New DevExpress.XtraBars.BarButtonItem()
        Me.bbi_überwei_inOffenkopieren = New DevExpress.XtraBars.BarButtonItem()
        Me.BCI_AbgeschÜberw_anzeigen = New DevExpress.XtraBars.BarCheckItem()
        Me.bbi_lastschrift_ausführen = New DevExpress.XtraBars.BarButtonItem()
        Me.bbi_lastschrift_neu = New DevExpress.XtraBars.BarButtonItem()
        Me.bbi_lastschrift_bearbeiten = New DevExpress.XtraBars.BarButtonItem()
        Me.bbi_lastschrift_löschen = New DevExpress.XtraBars.BarButtonItem()
        Me.bbi_lastschrift_inoffnenekopieren = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem24 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup6 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup5 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup7 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup8 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup9 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup10 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.bbi_übersicht_neueÜberweisung = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.appMenu = New DevExpress.XtraBars.Ribbon.ApplicationMenu()
        Me.BBI_Einstellungen = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem3 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem4 = New DevExpress.XtraBars.BarButtonItem()
        Me.BSI_Status = New DevExpress.XtraBars.BarStaticItem()
        Me.timer_fehler = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.RepositoryItemButtonEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.bsi_ekonoauszüge_bank_wählen = New DevExpress.XtraBars.BarSubItem()
        Me.bsi_ekonoauszüge_Kontowählen = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonGroup1 = New DevExpress.XtraBars.BarButtonGroup()
        Me.bei_ekonoauszüge_bankwählen = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.bei_ekonoauszüge_Kontowählen = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemComboBox2 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.BarEditItem1 = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemComboBox3 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.te_kauszug_nr = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.te_eauszug_jahr = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemTextEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.bbi_ekonoauszug_nummer_abrufen = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem5 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarEditItem4 = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemComboBox4 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.RibbonPageGroup11 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup12 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.bei_kontoauszüge_datum_start = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemDateEdit5 = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
        Me.bei_kontoauszüge_datum_ende = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemDateEdit6 = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
        Me.bci_kontoauszüge_zeitraum = New DevExpress.XtraBars.BarCheckItem()
        Me.BarEditItem5 = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RibbonPageGroup13 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.NavBarControl1 = New DevExpress.XtraNavBar.NavBarControl()
        Me.NavBarGroup8 = New DevExpress.XtraNavBar.NavBarGroup()
        Me.NavBarGroupControlContainer7 = New DevExpress.XtraNavBar.NavBarGroupControlContainer()
        Me.lbl_rechnung = New System.Windows.Forms.Label()
        Me.NavBarGroupControlContainer8 = New DevExpress.XtraNavBar.NavBarGroupControlContainer()
        Me.NavBarGroupControlContainer9 = New DevExpress.XtraNavBar.NavBarGroupControlContainer()
        Me.NavBarGroup9 = New DevExpress.XtraNavBar.NavBarGroup()
        Me.NavBarGroup10 = New DevExpress.XtraNavBar.NavBarGroup()
        Me.SimpleButton28 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton27 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton26 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton25 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton24 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton23 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton22 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton21 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton11 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton9 = New DevExpress.XtraEditors.SimpleButton()
        Me.gv_über_offen = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.SuspendLayout()
        '
        'RibbonControl1 mit Anwendungsmenü, Seiten, Gruppen und Elementen
        '
        Me.RibbonControl1.ApplicationButtonDropDownControl = Me.appMenu
        Me.RibbonControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.RibbonControl1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbi_übersicht_auswahlaktualisieren, Me.bbi_übersicht_alleAktualisieren, Me.bbiAlleKontenEinerBank, Me.bbi_übersicht_neueÜberweisung, Me.bbi_übersicht_neueLastschrift, Me.bbi_übersicht_kontoauszug, Me.BarButtonItem2, Me.bbi_Kontoauszüge_abrufen, Me.bbi_Kontoauszüge_sepa_daueraufträge, Me.bbi_Kontoauszüge_depot, Me.bbi_Kontoauszüge_drucken, Me.bbi_Kontoauszüge_exportieren, Me.BarButtonItem7, Me.bei_ekonoauszüge_bankwählen, Me.bei_ekonoauszüge_Kontowählen, Me.bei_kontoauszüge_datum_start, Me.bei_kontoauszüge_datum_ende, Me.bci_kontoauszüge_zeitraum, Me.BCI_verwaltung, Me.bbi_ekonoauszüge_abrufen, Me.te_kauszug_nr, Me.te_eauszug_jahr, Me.bbi_ekonoauszug_nummer_abrufen, Me.BarButtonItem5, Me.BarEditItem4, Me.bbi_überwei_ausführen, Me.bbi_überwei_neueÜberw, Me.bbi_überwei_Überw_bearbeiten, Me.bbi_überwei_löschen, Me.bbi_überwei_inOffenkopieren, Me.BCI_AbgeschÜberw_anzeigen, Me.BarButtonItem8, Me.bbi_lastschrift_ausführen, Me.bbi_lastschrift_neu, Me.bbi_lastschrift_bearbeiten, Me.bbi_lastschrift_löschen, Me.bbi_lastschrift_inoffnenekopieren, Me.BarButtonItem9, Me.BBI_Einstellungen, Me.BarButtonItem3, Me.BarCheckItem1, Me.BarButtonItem4, Me.BSI_Status})
        Me.RibbonControl1.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage_übersicht, Me.RibbonPage_Kontoauszüge, Me.RibbonPage_EKontoauszüge, Me.RibbonPage_Überweisung, Me.RibbonPage_lastschrift})
        Me.RibbonControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemComboBox1, Me.RepositoryItemComboBox2, Me.RepositoryItemDateEdit5, Me.RepositoryItemDateEdit6, Me.RepositoryItemTextEdit1, Me.RepositoryItemTextEdit2, Me.RepositoryItemComboBox4})
        Me.RibbonControl1.StatusBar = Me.RibbonStatusBar1
        '
        'appMenu
        '
        Me.appMenu.ItemLinks.Add(Me.BBI_Einstellungen)
        Me.appMenu.ItemLinks.Add(Me.BarButtonItem3)
        Me.appMenu.ItemLinks.Add(Me.BarCheckItem1)
        Me.appMenu.ItemLinks.Add(Me.BarButtonItem4)
        Me.appMenu.Ribbon = Me.RibbonControl1
        Me.BBI_Einstellungen.Caption = "Einstellungen"
        Me.BarButtonItem3.Caption = "Bankzugänge verwalten"
        Me.BarCheckItem1.Caption = "Bonusleiste anzeigen"
        Me.BarButtonItem4.Caption = "Beenden"
        '
        'RibbonPage_übersicht
        '
        Me.RibbonPage_übersicht.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.RibbonPageGroup2, Me.RibbonPageGroup14})
        Me.RibbonPage_übersicht.Name = "RibbonPage_übersicht"
        Me.RibbonPage_übersicht.Text = "Übersicht"
        Me.RibbonPageGroup1.ItemLinks.Add(Me.bbi_übersicht_auswahlaktualisieren)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.bbi_übersicht_alleAktualisieren)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.bbiAlleKontenEinerBank)
        Me.RibbonPageGroup1.Text = "Kontostände"
        Me.RibbonPageGroup2.ItemLinks.Add(Me.bbi_übersicht_neueÜberweisung)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.bbi_übersicht_neueLastschrift)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.bbi_übersicht_kontoauszug)
        Me.RibbonPageGroup2.Text = "Schnellzugriff"
        Me.RibbonPageGroup14.ItemLinks.Add(Me.BarButtonItem2)
        Me.RibbonPageGroup14.Text = "Depot"
        Me.bbi_übersicht_auswahlaktualisieren.Caption = "Ausgewähltes Konto aktualisieren"
        Me.bbi_übersicht_alleAktualisieren.Caption = "Alle Konten aktualisieren"
        Me.bbiAlleKontenEinerBank.Caption = "Alle Konten dieser Bank aktualisieren"
        Me.bbi_übersicht_neueÜberweisung.Caption = "Neue Überweisung"
        Me.bbi_übersicht_neueLastschrift.Caption = "Neue Lastschrift"
        Me.bbi_übersicht_kontoauszug.Caption = "Kontoauszüge"
        Me.BarButtonItem2.Caption = "Depotauszug abrufen"
        '
        'RibbonPage_Kontoauszüge
        '
        Me.RibbonPage_Kontoauszüge.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.gruppe_kontoauszüge, Me.RibbonPageGroup3, Me.RibbonPageGroup12, Me.RibbonPageGroup13})
        Me.RibbonPage_Kontoauszüge.Name = "RibbonPage_Kontoauszüge"
        Me.RibbonPage_Kontoauszüge.Text = "Kontoauszüge"
        Me.gruppe_kontoauszüge.ItemLinks.Add(Me.bbi_Kontoauszüge_abrufen)
        Me.gruppe_kontoauszüge.ItemLinks.Add(Me.bbi_Kontoauszüge_sepa_daueraufträge)
        Me.gruppe_kontoauszüge.ItemLinks.Add(Me.bbi_Kontoauszüge_depot)
        Me.gruppe_kontoauszüge.ItemLinks.Add(Me.bbi_Kontoauszüge_drucken)
        Me.gruppe_kontoauszüge.ItemLinks.Add(Me.bbi_Kontoauszüge_exportieren)
        Me.gruppe_kontoauszüge.ItemLinks.Add(Me.BarButtonItem7)
        Me.gruppe_kontoauszüge.Text = "Kontoauszüge"
        Me.RibbonPageGroup3.ItemLinks.Add(Me.bei_ekonoauszüge_bankwählen)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.bei_ekonoauszüge_Kontowählen)
        Me.RibbonPageGroup3.Text = "Konto"
        Me.RibbonPageGroup12.ItemLinks.Add(Me.bei_kontoauszüge_datum_start)
        Me.RibbonPageGroup12.ItemLinks.Add(Me.bei_kontoauszüge_datum_ende)
        Me.RibbonPageGroup12.ItemLinks.Add(Me.bci_kontoauszüge_zeitraum)
        Me.RibbonPageGroup12.Text = "Zeitraum"
        Me.RibbonPageGroup13.ItemLinks.Add(Me.BCI_verwaltung)
        Me.RibbonPageGroup13.Text = "Kontoauszug plus"
        Me.bbi_Kontoauszüge_abrufen.Caption = "Kontoauszüge abrufen"
        Me.bbi_Kontoauszüge_sepa_daueraufträge.Caption = "SEPA-Daueraufträge"
        Me.bbi_Kontoauszüge_depot.Caption = "Depotauszug"
        Me.bbi_Kontoauszüge_drucken.Caption = "Drucken"
        Me.bbi_Kontoauszüge_exportieren.Caption = "Exportieren"
        Me.BarButtonItem7.Caption = "Exportieren (Textansicht als MT940)"
        Me.bei_ekonoauszüge_bankwählen.Caption = "Bank"
        Me.bei_ekonoauszüge_bankwählen.Edit = Me.RepositoryItemComboBox1
        Me.bei_ekonoauszüge_bankwählen.EditWidth = 160
        Me.bei_ekonoauszüge_Kontowählen.Caption = "Konto"
        Me.bei_ekonoauszüge_Kontowählen.Edit = Me.RepositoryItemComboBox2
        Me.bei_ekonoauszüge_Kontowählen.EditWidth = 160
        Me.bei_kontoauszüge_datum_start.Caption = "Von"
        Me.bei_kontoauszüge_datum_start.Edit = Me.RepositoryItemDateEdit5
        Me.bei_kontoauszüge_datum_start.EditWidth = 100
        Me.bei_kontoauszüge_datum_ende.Caption = "Bis"
        Me.bei_kontoauszüge_datum_ende.Edit = Me.RepositoryItemDateEdit6
        Me.bei_kontoauszüge_datum_ende.EditWidth = 100
        Me.bci_kontoauszüge_zeitraum.Caption = "Nur Zeitraum anzeigen"
        Me.BCI_verwaltung.Caption = "Kontoauszug plus"
        Me.RepositoryItemComboBox1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.RepositoryItemComboBox2.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'RibbonPage_EKontoauszüge
        '
        Me.RibbonPage_EKontoauszüge.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup4, Me.RibbonPageGroup9, Me.RibbonPageGroup11, Me.RibbonPageGroup10})
        Me.RibbonPage_EKontoauszüge.Name = "RibbonPage_EKontoauszüge"
        Me.RibbonPage_EKontoauszüge.Text = "E-Kontoauszüge"
        Me.RibbonPageGroup4.ItemLinks.Add(Me.bbi_ekonoauszüge_abrufen)
        Me.RibbonPageGroup4.Text = "Elektronische Kontoauszüge"
        Me.RibbonPageGroup9.ItemLinks.Add(Me.bei_ekonoauszüge_bankwählen)
        Me.RibbonPageGroup9.ItemLinks.Add(Me.bei_ekonoauszüge_Kontowählen)
        Me.RibbonPageGroup9.Text = "Konto"
        Me.RibbonPageGroup11.ItemLinks.Add(Me.te_kauszug_nr)
        Me.RibbonPageGroup11.ItemLinks.Add(Me.te_eauszug_jahr)
        Me.RibbonPageGroup11.ItemLinks.Add(Me.bbi_ekonoauszug_nummer_abrufen)
        Me.RibbonPageGroup11.Text = "Einzelner Kontoauszug"
        Me.RibbonPageGroup10.ItemLinks.Add(Me.BarButtonItem5)
        Me.RibbonPageGroup10.ItemLinks.Add(Me.BarEditItem4)
        Me.RibbonPageGroup10.Text = "Ablage"
        Me.bbi_ekonoauszüge_abrufen.Caption = "E-Kontoauszüge abrufen"
        Me.te_kauszug_nr.Caption = "Nummer"
        Me.te_kauszug_nr.Edit = Me.RepositoryItemTextEdit1
        Me.te_kauszug_nr.EditWidth = 60
        Me.te_eauszug_jahr.Caption = "Jahr"
        Me.te_eauszug_jahr.Edit = Me.RepositoryItemTextEdit2
        Me.te_eauszug_jahr.EditWidth = 60
        Me.bbi_ekonoauszug_nummer_abrufen.Caption = "Kontoauszug abrufen"
        Me.BarButtonItem5.Caption = "Speichern unter: …"
        Me.BarEditItem4.Caption = "Format"
        Me.BarEditItem4.Edit = Me.RepositoryItemComboBox4
        Me.BarEditItem4.EditWidth = 80
        Me.RepositoryItemComboBox4.Items.AddRange(New Object() {"PDF", "MT940", "ISO8583"})
        Me.RepositoryItemComboBox4.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'RibbonPage_Überweisung
        '
        Me.RibbonPage_Überweisung.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup5, Me.RibbonPageGroup6})
        Me.RibbonPage_Überweisung.Name = "RibbonPage_Überweisung"
        Me.RibbonPage_Überweisung.Text = "Überweisung"
        Me.RibbonPageGroup5.ItemLinks.Add(Me.bbi_überwei_ausführen)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.bbi_überwei_neueÜberw)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.bbi_überwei_Überw_bearbeiten)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.bbi_überwei_löschen)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.bbi_überwei_inOffenkopieren)
        Me.RibbonPageGroup5.Text = "Überweisungen"
        Me.RibbonPageGroup6.ItemLinks.Add(Me.BCI_AbgeschÜberw_anzeigen)
        Me.RibbonPageGroup6.ItemLinks.Add(Me.BarButtonItem8)
        Me.RibbonPageGroup6.Text = "Ansicht"
        Me.bbi_überwei_ausführen.Caption = "Ausführen"
        Me.bbi_überwei_neueÜberw.Caption = "Neue Überweisung"
        Me.bbi_überwei_Überw_bearbeiten.Caption = "Bearbeiten"
        Me.bbi_überwei_löschen.Caption = "Löschen"
        Me.bbi_überwei_inOffenkopieren.Caption = "In offene kopieren"
        Me.BCI_AbgeschÜberw_anzeigen.Caption = "Abgeschlossene anzeigen"
        Me.BarButtonItem8.Caption = "Überweisungen in Datei exportieren"
        '
        'RibbonPage_lastschrift
        '
        Me.RibbonPage_lastschrift.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup7, Me.RibbonPageGroup8})
        Me.RibbonPage_lastschrift.Name = "RibbonPage_lastschrift"
        Me.RibbonPage_lastschrift.Text = "Lastschrift"
        Me.RibbonPageGroup7.ItemLinks.Add(Me.bbi_lastschrift_ausführen)
        Me.RibbonPageGroup7.ItemLinks.Add(Me.bbi_lastschrift_neu)
        Me.RibbonPageGroup7.ItemLinks.Add(Me.bbi_lastschrift_bearbeiten)
        Me.RibbonPageGroup7.ItemLinks.Add(Me.bbi_lastschrift_löschen)
        Me.RibbonPageGroup7.ItemLinks.Add(Me.bbi_lastschrift_inoffnenekopieren)
        Me.RibbonPageGroup7.Text = "Lastschriften"
        Me.RibbonPageGroup8.ItemLinks.Add(Me.BCI_AbgeschÜberw_anzeigen)
        Me.RibbonPageGroup8.ItemLinks.Add(Me.BarButtonItem9)
        Me.RibbonPageGroup8.Text = "Ansicht"
        Me.bbi_lastschrift_ausführen.Caption = "Ausführen"
        Me.bbi_lastschrift_neu.Caption = "Neue Lastschrift"
        Me.bbi_lastschrift_bearbeiten.Caption = "Bearbeiten"
        Me.bbi_lastschrift_löschen.Caption = "Löschen"
        Me.bbi_lastschrift_inoffnenekopieren.Caption = "In offene kopieren"
        Me.BarButtonItem9.Caption = "Lastschriften in Datei exportieren"
        '
        'RibbonStatusBar1 (erscheint nur, solange ms_fehler eine Meldung zeigt)
        '
        Me.RibbonStatusBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RibbonStatusBar1.ItemLinks.Add(Me.BSI_Status)
        Me.RibbonStatusBar1.Ribbon = Me.RibbonControl1
        Me.RibbonStatusBar1.Visible = False
        '
        'Timer, Druck und Dialoge
        '
        Me.timer_close.Interval = 100
        Me.timer_fehler.Interval = 5000
        Me.Timer2.Interval = 500
        Me.t_geh.Interval = 1000
        Me.t_dongle.Interval = 60000
        Me.anmelden_nach_start.Interval = 100
        Me.PrintDialog1.Document = Me.PrintDocument1
        Me.PrintDialog1.UseEXDialog = True
        '
        'cms_e_auszüge
        '
        Me.cms_e_auszüge.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ÖffnenToolStripMenuItem, Me.NummerÄndernToolStripMenuItem})
        Me.ÖffnenToolStripMenuItem.Text = "Öffnen"
        Me.NummerÄndernToolStripMenuItem.Text = "Nummer ändern"
        '
        'XtraTabControlme (Kopfzeile wird in Form1_Load ausgeblendet, sichtbar erst nach der Anmeldung)
        '
        Me.XtraTabControlme.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraTabControlme.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage1, Me.XtraTabPage2, Me.XtraTabPage3, Me.XtraTabPage4, Me.XtraTabPage5, Me.XtraTabPage6, Me.XtraTabPage7, Me.XtraTabPage8, Me.XtraTabPage9, Me.XtraTabPage13, Me.XtraTabPage14, Me.XtraTabPage15})
        Me.XtraTabControlme.Visible = False
        Me.XtraTabPage1.Controls.Add(Me.gc_über_offen)
        Me.XtraTabPage1.Name = "XtraTabPage1"
        Me.XtraTabPage1.Text = "Offene Überweisungen"
        Me.XtraTabPage2.Controls.Add(Me.GridControl2)
        Me.XtraTabPage2.Name = "XtraTabPage2"
        Me.XtraTabPage2.Text = "Abgeschlossene Überweisungen"
        Me.XtraTabPage3.Controls.Add(Me.TableLayoutPanel1)
        Me.XtraTabPage3.Name = "XtraTabPage3"
        Me.XtraTabPage3.Text = "Kontoauszüge"
        Me.XtraTabPage4.Controls.Add(Me.GridControl3)
        Me.XtraTabPage4.Name = "XtraTabPage4"
        Me.XtraTabPage4.Text = "Offene Lastschriften"
        Me.XtraTabPage5.Controls.Add(Me.GridControl4)
        Me.XtraTabPage5.Name = "XtraTabPage5"
        Me.XtraTabPage5.Text = "Abgeschlossene Lastschriften"
        Me.XtraTabPage6.Controls.Add(Me.tlp3)
        Me.XtraTabPage6.Name = "XtraTabPage6"
        Me.XtraTabPage6.Text = "Export"
        Me.XtraTabPage7.Controls.Add(Me.GridControl7)
        Me.XtraTabPage7.Name = "XtraTabPage7"
        Me.XtraTabPage7.Text = "SEPA offen"
        Me.XtraTabPage8.Controls.Add(Me.GridControl8)
        Me.XtraTabPage8.Name = "XtraTabPage8"
        Me.XtraTabPage8.Text = "SEPA erledigt"
        Me.XtraTabPage9.Controls.Add(Me.Panel11)
        Me.XtraTabPage9.Name = "XtraTabPage9"
        Me.XtraTabPage9.Text = "Einstellungen"
        Me.XtraTabPage13.Controls.Add(Me.GridControl11)
        Me.XtraTabPage13.Name = "XtraTabPage13"
        Me.XtraTabPage13.Text = "Leer"
        Me.XtraTabPage14.Controls.Add(Me.xtpKonto)
        Me.XtraTabPage14.Name = "XtraTabPage14"
        Me.XtraTabPage14.Text = "Übersicht"
        Me.XtraTabPage15.Controls.Add(Me.gc_e_auszüge)
        Me.XtraTabPage15.Name = "XtraTabPage15"
        Me.XtraTabPage15.Text = "E-Kontoauszüge"
        '
        'Seiten 0, 1, 3, 4, 6, 7, 9 und 11: je ein Grid; mehrere offene Aufträge gehen als Sammelauftrag
        '
        Me.gc_über_offen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gc_über_offen.MainView = Me.gv_über_offen
        Me.gv_über_offen.OptionsSelection.MultiSelect = True
        Me.GridControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl2.MainView = Me.GridView2
        Me.GridControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl3.MainView = Me.GridView4
        Me.GridView4.OptionsSelection.MultiSelect = True
        Me.GridControl4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl4.MainView = Me.GridView6
        Me.GridControl7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl7.MainView = Me.GridView12
        Me.GridControl8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl8.MainView = Me.GridView13
        Me.GridControl11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl11.MainView = Me.GridView15
        Me.gc_e_auszüge.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gc_e_auszüge.MainView = Me.gv_e_auszüge
        Me.gc_e_auszüge.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemDateEdit4})
        '
        'TableLayoutPanel1 (Seite 2): Spalte 0 "Kontoauszug plus"-Werkzeuge (Breite 0 oder 200), Spalte 1 die Ansichten
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.NavBarControl2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.XtraTabControl1, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.XtraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage10, Me.XtraTabPage11, Me.XtraTabPage12})
        Me.XtraTabPage10.Controls.Add(Me.statementTextBox)
        Me.XtraTabPage10.Name = "XtraTabPage10"
        Me.XtraTabPage10.Text = "Kontoauszug"
        Me.XtraTabPage11.Controls.Add(Me.GridControl10)
        Me.XtraTabPage11.Name = "XtraTabPage11"
        Me.XtraTabPage11.Text = "Tabelle"
        Me.XtraTabPage12.Controls.Add(Me.GridControl9)
        Me.XtraTabPage12.Name = "XtraTabPage12"
        Me.XtraTabPage12.Text = "Kontoauszug plus"
        Me.statementTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.statementTextBox.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.statementTextBox.Multiline = True
        Me.statementTextBox.ReadOnly = True
        Me.statementTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.statementTextBox.WordWrap = False
        '
        'GridControl10 / GridView5 (Tabelle)
        '
        Me.GridControl10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl10.MainView = Me.GridView5
        Me.GridControl10.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemDateEdit3, Me.RepositoryItemMemoEdit2, Me.RepositoryItemCalcEdit2})
        Me.GridView5.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn9, Me.GridColumn10, Me.GridColumn15, Me.GridColumn16})
        Me.GridColumn9.Caption = "Datum"
        Me.GridColumn9.ColumnEdit = Me.RepositoryItemDateEdit3
        Me.GridColumn9.FieldName = "Eintragsdatum"
        Me.GridColumn9.Visible = True
        Me.GridColumn10.Caption = "Name"
        Me.GridColumn10.FieldName = "Name"
        Me.GridColumn10.Visible = True
        Me.GridColumn15.Caption = "Verwendungszweck"
        Me.GridColumn15.ColumnEdit = Me.RepositoryItemMemoEdit2
        Me.GridColumn15.FieldName = "Verwendungszweck"
        Me.GridColumn15.Visible = True
        Me.GridColumn16.Caption = "Betrag"
        Me.GridColumn16.ColumnEdit = Me.RepositoryItemCalcEdit2
        Me.GridColumn16.FieldName = "Betrag"
        Me.GridColumn16.Visible = True
        '
        'GridControl9 / GridView3 (Kontoauszug plus)
        '
        Me.GridControl9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl9.MainView = Me.GridView3
        Me.GridControl9.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemDateEdit1, Me.repositoryItemMemoEdit1, Me.RepositoryItemCalcEdit1})
        Me.GridView3.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.cl_Buchung, Me.cl_Wertstellung, Me.cl_Aktion, Me.cl_Kontonummer, Me.cl_BLZ, Me.cl_Name, Me.cl_Verwendungszweck, Me.cl_Betrag_plus, Me.cl_Betrag_minus, Me.cl_Betrag, Me.GridColumn11, Me.cl_Kategorie})
        Me.cl_Buchung.Caption = "Buchung"
        Me.cl_Buchung.ColumnEdit = Me.RepositoryItemDateEdit1
        Me.cl_Buchung.FieldName = "Eintragsdatum"
        Me.cl_Buchung.Visible = True
        Me.cl_Wertstellung.Caption = "Wertstellung"
        Me.cl_Wertstellung.FieldName = "Ausführdatum"
        Me.cl_Wertstellung.Visible = True
        Me.cl_Aktion.Caption = "Aktion"
        Me.cl_Aktion.FieldName = "Aktion"
        Me.cl_Aktion.Visible = True
        Me.cl_Kontonummer.Caption = "Kontonummer"
        Me.cl_Kontonummer.FieldName = "Kontonummer"
        Me.cl_BLZ.Caption = "BLZ"
        Me.cl_BLZ.FieldName = "BLZ"
        Me.cl_Name.Caption = "Name"
        Me.cl_Name.FieldName = "Name"
        Me.cl_Name.Visible = True
        Me.cl_Verwendungszweck.Caption = "Verwendungszweck"
        Me.cl_Verwendungszweck.ColumnEdit = Me.repositoryItemMemoEdit1
        Me.cl_Verwendungszweck.FieldName = "Verwendungszweck"
        Me.cl_Verwendungszweck.Visible = True
        Me.cl_Betrag_plus.Caption = "Einnahmen"
        Me.cl_Betrag_plus.ColumnEdit = Me.RepositoryItemCalcEdit1
        Me.cl_Betrag_plus.FieldName = "Betrag '+'"
        Me.cl_Betrag_minus.Caption = "Ausgaben"
        Me.cl_Betrag_minus.FieldName = "Betrag '-'"
        Me.cl_Betrag.Caption = "Betrag"
        Me.cl_Betrag.FieldName = "Betrag"
        Me.cl_Betrag.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
        Me.cl_Betrag.SummaryItem.DisplayFormat = "Summe {0:c2}"
        Me.cl_Betrag.Visible = True
        Me.GridColumn11.Caption = "ID"
        Me.GridColumn11.FieldName = "ID"
        Me.GridColumn11.Name = "ID"
        Me.cl_Kategorie.Caption = "Kategorie"
        Me.cl_Kategorie.FieldName = "Kategorie"
        Me.cl_Kategorie.Visible = True
        '
        'NavBarControl2: Werkzeuge von "Kontoauszug plus"
        '
        Me.NavBarControl2.Controls.Add(Me.NavBarGroupControlContainer1)
        Me.NavBarControl2.Controls.Add(Me.NavBarGroupControlContainer2)
        Me.NavBarControl2.Controls.Add(Me.NavBarGroupControlContainer3)
        Me.NavBarControl2.Controls.Add(Me.NavBarGroupControlContainer4)
        Me.NavBarControl2.Controls.Add(Me.NavBarGroupControlContainer5)
        Me.NavBarControl2.Controls.Add(Me.NavBarGroupControlContainer6)
        Me.NavBarControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NavBarControl2.Groups.AddRange(New DevExpress.XtraNavBar.NavBarGroup() {Me.NavBarGroup2, Me.NavBarGroup3, Me.NavBarGroup4, Me.NavBarGroup5, Me.NavBarGroup6, Me.NavBarGroup7})
        Me.NavBarGroup2.Caption = "Kategorien"
        Me.NavBarGroup2.ControlContainer = Me.NavBarGroupControlContainer1
        Me.NavBarGroup2.Expanded = True
        Me.NavBarGroup3.Caption = "Kategorie zuordnen"
        Me.NavBarGroup3.ControlContainer = Me.NavBarGroupControlContainer2
        Me.NavBarGroup3.Expanded = True
        Me.NavBarGroup4.Caption = "Spalten"
        Me.NavBarGroup4.ControlContainer = Me.NavBarGroupControlContainer3
        Me.NavBarGroup4.GroupClientHeight = 160
        Me.NavBarGroup5.Caption = "Gruppieren"
        Me.NavBarGroup5.ControlContainer = Me.NavBarGroupControlContainer4
        Me.NavBarGroup6.Caption = "Ansicht"
        Me.NavBarGroup6.ControlContainer = Me.NavBarGroupControlContainer5
        Me.NavBarGroup7.Caption = "Zurücksetzen"
        Me.NavBarGroup7.ControlContainer = Me.NavBarGroupControlContainer6
        Me.NavBarGroupControlContainer1.Controls.Add(Me.lbc_kategorien)
        Me.NavBarGroupControlContainer1.Controls.Add(Me.SimpleButton7)
        Me.NavBarGroupControlContainer1.Controls.Add(Me.SimpleButton13)
        Me.lbc_kategorien.Location = New System.Drawing.Point(4, 4)
        Me.lbc_kategorien.Size = New System.Drawing.Size(150, 120)
        Me.SimpleButton7.Location = New System.Drawing.Point(4, 128)
        Me.SimpleButton7.Size = New System.Drawing.Size(150, 24)
        Me.SimpleButton7.Text = "Neue Kategorie"
        Me.SimpleButton13.Location = New System.Drawing.Point(4, 156)
        Me.SimpleButton13.Size = New System.Drawing.Size(150, 24)
        Me.SimpleButton13.Text = "Kategorie löschen"
        Me.NavBarGroupControlContainer2.Controls.Add(Me.LabelControl5)
        Me.NavBarGroupControlContainer2.Controls.Add(Me.tb_kategorie)
        Me.NavBarGroupControlContainer2.Controls.Add(Me.SimpleButton14)
        Me.NavBarGroupControlContainer2.Controls.Add(Me.SimpleButton15)
        Me.LabelControl5.Location = New System.Drawing.Point(4, 4)
        Me.LabelControl5.Text = "Kategorie der Buchung (Enter):"
        Me.tb_kategorie.Location = New System.Drawing.Point(4, 22)
        Me.tb_kategorie.Size = New System.Drawing.Size(150, 20)
        Me.SimpleButton14.Location = New System.Drawing.Point(4, 46)
        Me.SimpleButton14.Size = New System.Drawing.Size(150, 24)
        Me.SimpleButton14.Text = "Kategorie entfernen"
        Me.SimpleButton15.Location = New System.Drawing.Point(4, 74)
        Me.SimpleButton15.Size = New System.Drawing.Size(150, 24)
        Me.SimpleButton15.Text = "Automatisch zuordnen"
        Me.NavBarGroupControlContainer3.Controls.Add(Me.clbc_Spalten)
        Me.clbc_Spalten.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NavBarGroupControlContainer4.Controls.Add(Me.Label21)
        Me.NavBarGroupControlContainer4.Controls.Add(Me.cb_kontoauszüge_gruppieren)
        Me.NavBarGroupControlContainer4.Controls.Add(Me.SimpleButton18)
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(4, 4)
        Me.Label21.Text = "Gruppieren nach:"
        Me.cb_kontoauszüge_gruppieren.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_kontoauszüge_gruppieren.Location = New System.Drawing.Point(4, 22)
        Me.cb_kontoauszüge_gruppieren.Size = New System.Drawing.Size(150, 21)
        Me.SimpleButton18.Location = New System.Drawing.Point(4, 50)
        Me.SimpleButton18.Size = New System.Drawing.Size(150, 24)
        Me.SimpleButton18.Text = "Gruppierung aufheben"
        Me.NavBarGroupControlContainer5.Controls.Add(Me.CheckButton1)
        Me.NavBarGroupControlContainer5.Controls.Add(Me.SimpleButton16)
        Me.NavBarGroupControlContainer5.Controls.Add(Me.SimpleButton17)
        Me.NavBarGroupControlContainer5.Controls.Add(Me.cb_auszüge_fußzeile)
        Me.CheckButton1.Location = New System.Drawing.Point(4, 4)
        Me.CheckButton1.Size = New System.Drawing.Size(150, 24)
        Me.CheckButton1.Text = "Gruppierfeld anzeigen"
        Me.SimpleButton16.Location = New System.Drawing.Point(4, 30)
        Me.SimpleButton16.Size = New System.Drawing.Size(150, 24)
        Me.SimpleButton16.Text = "Suchen"
        Me.SimpleButton17.Location = New System.Drawing.Point(4, 56)
        Me.SimpleButton17.Size = New System.Drawing.Size(150, 24)
        Me.SimpleButton17.Text = "Filtern"
        Me.cb_auszüge_fußzeile.Location = New System.Drawing.Point(4, 82)
        Me.cb_auszüge_fußzeile.Size = New System.Drawing.Size(150, 24)
        Me.cb_auszüge_fußzeile.Text = "Summenzeile anzeigen"
        Me.NavBarGroupControlContainer6.Controls.Add(Me.SimpleButton20)
        Me.NavBarGroupControlContainer6.Controls.Add(Me.SimpleButton19)
        Me.SimpleButton20.Location = New System.Drawing.Point(4, 4)
        Me.SimpleButton20.Size = New System.Drawing.Size(150, 24)
        Me.SimpleButton20.Text = "Kategorien zurücksetzen"
        Me.SimpleButton19.Location = New System.Drawing.Point(4, 30)
        Me.SimpleButton19.Size = New System.Drawing.Size(150, 24)
        Me.SimpleButton19.Text = "Ansicht zurücksetzen"
        '
        'tlp3 (Seite 5): Auswahl für die Exportdatei, links die Aufträge, rechts die Auswahl
        '
        Me.tlp3.ColumnCount = 3
        Me.tlp3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 140.0!))
        Me.tlp3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp3.Controls.Add(Me.GridControl5, 0, 0)
        Me.tlp3.Controls.Add(Me.Panel7, 1, 0)
        Me.tlp3.Controls.Add(Me.GridControl6, 2, 0)
        Me.tlp3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp3.RowCount = 1
        Me.tlp3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.GridControl5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl5.MainView = Me.GridView8
        Me.GridControl5.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView8, Me.GridView9})
        Me.GridControl6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl6.MainView = Me.GridView10
        Me.GridControl6.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView10, Me.GridView11})
        Me.Panel7.Controls.Add(Me.Button12)
        Me.Panel7.Controls.Add(Me.Button11)
        Me.Panel7.Controls.Add(Me.Button13)
        Me.Panel7.Controls.Add(Me.Button10)
        Me.Panel7.Controls.Add(Me.PictureBox6)
        Me.Panel7.Controls.Add(Me.PictureBox7)
        Me.Panel7.Controls.Add(Me.PictureBox8)
        Me.Panel7.Controls.Add(Me.PictureBox9)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button12.Location = New System.Drawing.Point(6, 40)
        Me.Button12.Size = New System.Drawing.Size(126, 28)
        Me.Button12.Text = "Hinzufügen >"
        Me.Button11.Location = New System.Drawing.Point(6, 74)
        Me.Button11.Size = New System.Drawing.Size(126, 28)
        Me.Button11.Text = "< Entfernen"
        Me.Button13.Location = New System.Drawing.Point(6, 130)
        Me.Button13.Size = New System.Drawing.Size(126, 28)
        Me.Button13.Text = "Datei speichern"
        Me.Button10.Location = New System.Drawing.Point(6, 164)
        Me.Button10.Size = New System.Drawing.Size(126, 28)
        Me.Button10.Text = "Abbrechen"
        Me.PictureBox6.Visible = False
        Me.PictureBox7.Visible = False
        Me.PictureBox8.Visible = False
        Me.PictureBox9.Visible = False
        '
        'Panel11 (Seite 8): Rechteverwaltung, Autostart, Kontoverknüpfungen
        '
        Me.Panel11.AutoScroll = True
        Me.Panel11.Controls.Add(Me.GroupControl8)
        Me.Panel11.Controls.Add(Me.GroupControl11)
        Me.Panel11.Controls.Add(Me.GroupControl12)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl8.Controls.Add(Me.CheckEdit7)
        Me.GroupControl8.Controls.Add(Me.LabelControl1)
        Me.GroupControl8.Controls.Add(Me.lbc_mitarbeiter)
        Me.GroupControl8.Controls.Add(Me.Panel6)
        Me.GroupControl8.Controls.Add(Me.GroupControl9)
        Me.GroupControl8.Controls.Add(Me.GroupControl10)
        Me.GroupControl8.Controls.Add(Me.SimpleButton1)
        Me.GroupControl8.Location = New System.Drawing.Point(10, 10)
        Me.GroupControl8.Size = New System.Drawing.Size(650, 420)
        Me.GroupControl8.Text = "Rechteverwaltung"
        Me.CheckEdit7.Location = New System.Drawing.Point(10, 28)
        Me.CheckEdit7.Size = New System.Drawing.Size(300, 20)
        Me.CheckEdit7.Text = "Rechteverwaltung aktivieren"
        Me.LabelControl1.Location = New System.Drawing.Point(10, 58)
        Me.LabelControl1.Text = "Mitarbeiter:"
        Me.lbc_mitarbeiter.Location = New System.Drawing.Point(10, 76)
        Me.lbc_mitarbeiter.Size = New System.Drawing.Size(190, 290)
        Me.Panel6.Controls.Add(Me.SimpleButton6)
        Me.Panel6.Controls.Add(Me.SimpleButton2)
        Me.Panel6.Location = New System.Drawing.Point(10, 372)
        Me.Panel6.Size = New System.Drawing.Size(190, 30)
        Me.SimpleButton6.Location = New System.Drawing.Point(0, 2)
        Me.SimpleButton6.Size = New System.Drawing.Size(92, 26)
        Me.SimpleButton6.Text = "Neu"
        Me.SimpleButton2.Location = New System.Drawing.Point(98, 2)
        Me.SimpleButton2.Size = New System.Drawing.Size(92, 26)
        Me.SimpleButton2.Text = "Löschen"
        Me.GroupControl9.Controls.Add(Me.LabelControl2)
        Me.GroupControl9.Controls.Add(Me.te_name)
        Me.GroupControl9.Controls.Add(Me.LabelControl3)
        Me.GroupControl9.Controls.Add(Me.te_passwort1)
        Me.GroupControl9.Controls.Add(Me.LabelControl4)
        Me.GroupControl9.Controls.Add(Me.te_passwort2)
        Me.GroupControl9.Location = New System.Drawing.Point(210, 58)
        Me.GroupControl9.Size = New System.Drawing.Size(430, 110)
        Me.GroupControl9.Text = "Anmeldung"
        Me.LabelControl2.Location = New System.Drawing.Point(10, 30)
        Me.LabelControl2.Text = "Anmeldename:"
        Me.te_name.Location = New System.Drawing.Point(150, 26)
        Me.te_name.Size = New System.Drawing.Size(270, 20)
        Me.LabelControl3.Location = New System.Drawing.Point(10, 56)
        Me.LabelControl3.Text = "Passwort:"
        Me.te_passwort1.Location = New System.Drawing.Point(150, 52)
        Me.te_passwort1.PasswordChar = "*"c
        Me.te_passwort1.Size = New System.Drawing.Size(270, 20)
        Me.LabelControl4.Location = New System.Drawing.Point(10, 82)
        Me.LabelControl4.Text = "Passwort wiederholen:"
        Me.te_passwort2.Location = New System.Drawing.Point(150, 78)
        Me.te_passwort2.PasswordChar = "*"c
        Me.te_passwort2.Size = New System.Drawing.Size(270, 20)
        Me.GroupControl10.Controls.Add(Me.ce_recht_b_starten)
        Me.GroupControl10.Controls.Add(Me.ce_recht_einstellung_öffnen)
        Me.GroupControl10.Controls.Add(Me.ce_recht_kontostand_einsehen)
        Me.GroupControl10.Controls.Add(Me.ce_recht_kontoauszüge_einsehen)
        Me.GroupControl10.Controls.Add(Me.ce_recht_ekontoauszüge)
        Me.GroupControl10.Controls.Add(Me.ce_recht_überwei_erstellen)
        Me.GroupControl10.Controls.Add(Me.ce_recht_überwei_ausführen)
        Me.GroupControl10.Controls.Add(Me.ce_recht_lastschrift_erstellen)
        Me.GroupControl10.Controls.Add(Me.ce_recht_lastschrift_ausführen)
        Me.GroupControl10.Location = New System.Drawing.Point(210, 176)
        Me.GroupControl10.Size = New System.Drawing.Size(430, 190)
        Me.GroupControl10.Text = "Rechte"
        Me.ce_recht_b_starten.Location = New System.Drawing.Point(10, 28)
        Me.ce_recht_b_starten.Size = New System.Drawing.Size(200, 20)
        Me.ce_recht_b_starten.Text = "Banking starten"
        Me.ce_recht_einstellung_öffnen.Location = New System.Drawing.Point(10, 58)
        Me.ce_recht_einstellung_öffnen.Size = New System.Drawing.Size(200, 20)
        Me.ce_recht_einstellung_öffnen.Text = "Einstellungen öffnen"
        Me.ce_recht_kontostand_einsehen.Location = New System.Drawing.Point(10, 88)
        Me.ce_recht_kontostand_einsehen.Size = New System.Drawing.Size(200, 20)
        Me.ce_recht_kontostand_einsehen.Text = "Kontostand einsehen"
        Me.ce_recht_kontoauszüge_einsehen.Location = New System.Drawing.Point(10, 118)
        Me.ce_recht_kontoauszüge_einsehen.Size = New System.Drawing.Size(200, 20)
        Me.ce_recht_kontoauszüge_einsehen.Text = "Kontoauszüge einsehen"
        Me.ce_recht_ekontoauszüge.Location = New System.Drawing.Point(10, 148)
        Me.ce_recht_ekontoauszüge.Size = New System.Drawing.Size(200, 20)
        Me.ce_recht_ekontoauszüge.Text = "E-Kontoauszüge"
        Me.ce_recht_überwei_erstellen.Location = New System.Drawing.Point(220, 28)
        Me.ce_recht_überwei_erstellen.Size = New System.Drawing.Size(200, 20)
        Me.ce_recht_überwei_erstellen.Text = "Überweisungen bearbeiten"
        Me.ce_recht_überwei_ausführen.Location = New System.Drawing.Point(220, 58)
        Me.ce_recht_überwei_ausführen.Size = New System.Drawing.Size(200, 20)
        Me.ce_recht_überwei_ausführen.Text = "Überweisungen ausführen"
        Me.ce_recht_lastschrift_erstellen.Location = New System.Drawing.Point(220, 88)
        Me.ce_recht_lastschrift_erstellen.Size = New System.Drawing.Size(200, 20)
        Me.ce_recht_lastschrift_erstellen.Text = "Lastschriften bearbeiten"
        Me.ce_recht_lastschrift_ausführen.Location = New System.Drawing.Point(220, 118)
        Me.ce_recht_lastschrift_ausführen.Size = New System.Drawing.Size(200, 20)
        Me.ce_recht_lastschrift_ausführen.Text = "Lastschriften ausführen"
        Me.SimpleButton1.Location = New System.Drawing.Point(210, 374)
        Me.SimpleButton1.Size = New System.Drawing.Size(430, 28)
        Me.SimpleButton1.Text = "Speichern"
        Me.GroupControl11.Controls.Add(Me.SimpleButton33)
        Me.GroupControl11.Location = New System.Drawing.Point(670, 10)
        Me.GroupControl11.Size = New System.Drawing.Size(230, 90)
        Me.GroupControl11.Text = "Autostart"
        Me.SimpleButton33.Location = New System.Drawing.Point(10, 30)
        Me.SimpleButton33.Size = New System.Drawing.Size(210, 48)
        Me.SimpleButton33.Text = "Programm in " & vbCrLf & "Autostart aufnehmen"
        Me.GroupControl12.Controls.Add(Me.SimpleButton34)
        Me.GroupControl12.Location = New System.Drawing.Point(670, 110)
        Me.GroupControl12.Size = New System.Drawing.Size(230, 90)
        Me.GroupControl12.Text = "Kontoverknüpfungen"
        Me.SimpleButton34.Location = New System.Drawing.Point(10, 30)
        Me.SimpleButton34.Size = New System.Drawing.Size(210, 48)
        Me.SimpleButton34.Text = "Gespeicherte Kontoauswahl " & vbCrLf & "zurücksetzen"
        '
        'xtpKonto (Seite 10): Kontenübersicht und Verlauf
        '
        Me.xtpKonto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xtpKonto.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage16, Me.XtraTabPage17})
        Me.XtraTabPage16.Controls.Add(Me.gcKontouebersicht)
        Me.XtraTabPage16.Name = "XtraTabPage16"
        Me.XtraTabPage16.Text = "Kontenübersicht"
        Me.XtraTabPage17.Controls.Add(Me.TableLayoutPanel7)
        Me.XtraTabPage17.Name = "XtraTabPage17"
        Me.XtraTabPage17.Text = "Verlauf"
        Me.gcKontouebersicht.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcKontouebersicht.MainView = Me.gvKontouebersicht
        Me.gcKontouebersicht.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemDateEdit2})
        Me.gvKontouebersicht.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.Bankzugang, Me.Kontonummer, Me.Kontotyp, Me.Kontoinhaber, Me.Guthaben, Me.Saldo_vom})
        Me.Bankzugang.Caption = "Bankzugang"
        Me.Bankzugang.FieldName = "Bankzugang"
        Me.Bankzugang.Visible = True
        Me.Kontonummer.Caption = "Kontonummer"
        Me.Kontonummer.FieldName = "Kontonummer"
        Me.Kontonummer.Visible = True
        Me.Kontotyp.Caption = "Kontotyp"
        Me.Kontotyp.FieldName = "Kontotyp"
        Me.Kontotyp.Visible = True
        Me.Kontoinhaber.Caption = "Kontoinhaber"
        Me.Kontoinhaber.FieldName = "Kontoinhaber"
        Me.Kontoinhaber.Visible = True
        Me.Guthaben.Caption = "Guthaben"
        Me.Guthaben.FieldName = "Guthaben"
        Me.Guthaben.Visible = True
        Me.Saldo_vom.Caption = "Saldo vom"
        Me.Saldo_vom.ColumnEdit = Me.RepositoryItemDateEdit2
        Me.Saldo_vom.FieldName = "Saldo vom"
        Me.Saldo_vom.Visible = True
        Me.TableLayoutPanel7.ColumnCount = 2
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 250.0!))
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel7.Controls.Add(Me.GroupBox3, 0, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.GroupBox4, 0, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.XtraTabControl3, 1, 0)
        Me.TableLayoutPanel7.SetRowSpan(Me.XtraTabControl3, 2)
        Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel7.RowCount = 2
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.dtp_diagramm_von)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.dtp_diagramm_bis)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Text = "Zeitraum"
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(8, 25)
        Me.Label14.Text = "Von:"
        Me.dtp_diagramm_von.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtp_diagramm_von.Location = New System.Drawing.Point(45, 21)
        Me.dtp_diagramm_von.Size = New System.Drawing.Size(140, 20)
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(8, 55)
        Me.Label15.Text = "Bis:"
        Me.dtp_diagramm_bis.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtp_diagramm_bis.Location = New System.Drawing.Point(45, 51)
        Me.dtp_diagramm_bis.Size = New System.Drawing.Size(140, 20)
        Me.GroupBox4.Controls.Add(Me.clb_konten)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.Text = "Konten"
        Me.clb_konten.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraTabControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraTabControl3.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage18, Me.XtraTabPage19})
        Me.XtraTabPage18.Controls.Add(Me.ChartControl1)
        Me.XtraTabPage18.Name = "XtraTabPage18"
        Me.XtraTabPage18.Text = "Diagramm"
        Me.XtraTabPage19.Controls.Add(Me.GridControl12)
        Me.XtraTabPage19.Name = "XtraTabPage19"
        Me.XtraTabPage19.Text = "Werte"
        Me.ChartControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl12.MainView = Me.GridView7
        Me.GridControl12.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemDateEdit7})
        Me.GridView7.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3})
        Me.GridColumn1.Caption = "Konto"
        Me.GridColumn1.FieldName = "Konto"
        Me.GridColumn1.Visible = True
        Me.GridColumn2.Caption = "Datum"
        Me.GridColumn2.ColumnEdit = Me.RepositoryItemDateEdit7
        Me.GridColumn2.FieldName = "Datum"
        Me.GridColumn2.Visible = True
        Me.GridColumn3.Caption = "Kontostand"
        Me.GridColumn3.FieldName = "ks"
        Me.GridColumn3.Visible = True
        '
        'NavBarControl1, die Bonusleiste: Taschenrechner, Zinsrechner, Kontenschaltflächen
        '
        Me.NavBarControl1.Controls.Add(Me.NavBarGroupControlContainer7)
        Me.NavBarControl1.Controls.Add(Me.NavBarGroupControlContainer8)
        Me.NavBarControl1.Controls.Add(Me.NavBarGroupControlContainer9)
        Me.NavBarControl1.Dock = System.Windows.Forms.DockStyle.Right
        Me.NavBarControl1.Groups.AddRange(New DevExpress.XtraNavBar.NavBarGroup() {Me.NavBarGroup8, Me.NavBarGroup9, Me.NavBarGroup10})
        Me.NavBarControl1.Size = New System.Drawing.Size(236, 600)
        Me.NavBarGroup8.Caption = "Taschenrechner"
        Me.NavBarGroup8.ControlContainer = Me.NavBarGroupControlContainer7
        Me.NavBarGroup8.Expanded = True
        Me.NavBarGroup9.Caption = "Zinsrechner"
        Me.NavBarGroup9.ControlContainer = Me.NavBarGroupControlContainer8
        Me.NavBarGroup9.Expanded = True
        Me.NavBarGroup10.Caption = "Konten"
        Me.NavBarGroup10.ControlContainer = Me.NavBarGroupControlContainer9
        Me.NavBarGroup10.Expanded = True
        Me.NavBarGroup10.GroupClientHeight = 220
        Me.NavBarGroupControlContainer7.Controls.Add(Me.lbl_rechnung)
        Me.NavBarGroupControlContainer7.Controls.Add(Me.Label3)
        Me.NavBarGroupControlContainer7.Controls.Add(Me.tb_ergebnis)
        Me.NavBarGroupControlContainer7.Controls.Add(Me.TableLayoutPanel6)
        Me.lbl_rechnung.Location = New System.Drawing.Point(4, 4)
        Me.lbl_rechnung.Size = New System.Drawing.Size(214, 18)
        Me.lbl_rechnung.Text = "Rechnung:"
        Me.lbl_rechnung.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 26)
        Me.Label3.Text = "Eingabe:"
        Me.tb_ergebnis.Location = New System.Drawing.Point(4, 42)
        Me.tb_ergebnis.Multiline = True
        Me.tb_ergebnis.ReadOnly = True
        Me.tb_ergebnis.Size = New System.Drawing.Size(214, 36)
        Me.tb_ergebnis.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TableLayoutPanel6.ColumnCount = 4
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.SimpleButton21, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.SimpleButton22, 1, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.SimpleButton23, 2, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.SimpleButton27, 3, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.SimpleButton8, 0, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.SimpleButton9, 1, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.SimpleButton11, 2, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.SimpleButton26, 3, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.SimpleButton3, 0, 2)
        Me.TableLayoutPanel6.Controls.Add(Me.SimpleButton4, 1, 2)
        Me.TableLayoutPanel6.Controls.Add(Me.SimpleButton5, 2, 2)
        Me.TableLayoutPanel6.Controls.Add(Me.SimpleButton25, 3, 2)
        Me.TableLayoutPanel6.Controls.Add(Me.SimpleButton31, 0, 3)
        Me.TableLayoutPanel6.Controls.Add(Me.SimpleButton32, 1, 3)
        Me.TableLayoutPanel6.Controls.Add(Me.SimpleButton29, 2, 3)
        Me.TableLayoutPanel6.Controls.Add(Me.SimpleButton24, 3, 3)
        Me.TableLayoutPanel6.Controls.Add(Me.SimpleButton28, 0, 4)
        Me.TableLayoutPanel6.SetColumnSpan(Me.SimpleButton28, 4)
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(4, 82)
        Me.TableLayoutPanel6.RowCount = 5
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(214, 176)
        Me.SimpleButton21.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton21.Text = "7"
        Me.SimpleButton22.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton22.Text = "8"
        Me.SimpleButton23.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton23.Text = "9"
        Me.SimpleButton27.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton27.Text = "/"
        Me.SimpleButton8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton8.Text = "4"
        Me.SimpleButton9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton9.Text = "5"
        Me.SimpleButton11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton11.Text = "6"
        Me.SimpleButton26.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton26.Text = "*"
        Me.SimpleButton3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton3.Text = "1"
        Me.SimpleButton4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton4.Text = "2"
        Me.SimpleButton5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton5.Text = "3"
        Me.SimpleButton25.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton25.Text = "-"
        Me.SimpleButton31.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton31.Text = "0"
        Me.SimpleButton32.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton32.Text = ","
        Me.SimpleButton29.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton29.Text = "C"
        Me.SimpleButton24.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton24.Text = "+"
        Me.SimpleButton28.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton28.Text = "="
        Me.NavBarGroupControlContainer8.Controls.Add(Me.LabelControl6)
        Me.NavBarGroupControlContainer8.Controls.Add(Me.te_zins_kapital)
        Me.NavBarGroupControlContainer8.Controls.Add(Me.LabelControl7)
        Me.NavBarGroupControlContainer8.Controls.Add(Me.te_zins_zinssatz)
        Me.NavBarGroupControlContainer8.Controls.Add(Me.rb_zins_einJahr)
        Me.NavBarGroupControlContainer8.Controls.Add(Me.rb_zins_einMonat)
        Me.NavBarGroupControlContainer8.Controls.Add(Me.SimpleButton30)
        Me.NavBarGroupControlContainer8.Controls.Add(Me.LabelControl8)
        Me.NavBarGroupControlContainer8.Controls.Add(Me.te_zins_ergebnis)
        Me.LabelControl6.Location = New System.Drawing.Point(4, 8)
        Me.LabelControl6.Text = "Kapital:"
        Me.te_zins_kapital.Location = New System.Drawing.Point(92, 4)
        Me.te_zins_kapital.Size = New System.Drawing.Size(126, 20)
        Me.LabelControl7.Location = New System.Drawing.Point(4, 34)
        Me.LabelControl7.Text = "Zinssatz (%):"
        Me.te_zins_zinssatz.Location = New System.Drawing.Point(92, 30)
        Me.te_zins_zinssatz.Size = New System.Drawing.Size(126, 20)
        Me.rb_zins_einJahr.AutoSize = True
        Me.rb_zins_einJahr.Checked = True
        Me.rb_zins_einJahr.Location = New System.Drawing.Point(4, 56)
        Me.rb_zins_einJahr.Text = "ein Jahr"
        Me.rb_zins_einMonat.AutoSize = True
        Me.rb_zins_einMonat.Location = New System.Drawing.Point(110, 56)
        Me.rb_zins_einMonat.Text = "ein Monat"
        Me.SimpleButton30.Location = New System.Drawing.Point(4, 82)
        Me.SimpleButton30.Size = New System.Drawing.Size(214, 26)
        Me.SimpleButton30.Text = "Zinsen berechnen"
        Me.LabelControl8.Location = New System.Drawing.Point(4, 120)
        Me.LabelControl8.Text = "Zinsen:"
        Me.te_zins_ergebnis.Location = New System.Drawing.Point(92, 116)
        Me.te_zins_ergebnis.ReadOnly = True
        Me.te_zins_ergebnis.Size = New System.Drawing.Size(126, 20)
        Me.NavBarGroupControlContainer9.Controls.Add(Me.LayoutControl1)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.TextVisible = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1000, 680)
        Me.Controls.Add(Me.XtraTabControlme)
        Me.Controls.Add(Me.NavBarControl1)
        Me.Controls.Add(Me.RibbonStatusBar1)
        Me.Controls.Add(Me.RibbonControl1)
        Me.Name = "Form1"
        Me.Ribbon = Me.RibbonControl1
        Me.StatusBar = Me.RibbonStatusBar1
        Me.Text = "Banking"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
