Imports Subsembly.FinTS
Imports System.Threading
Imports System.Drawing.Printing
Imports System.Windows.Forms

Imports CodeMeter
Imports System.Net.Mail
Imports DevExpress.LookAndFeel
Imports DevExpress.Utils
Imports Subsembly.Swift
Imports System.Data.SqlClient
Imports DevExpress.XtraNavBar
Imports System.ComponentModel
Imports DevExpress.Data.Extensions
Imports Subsembly
Imports Subsembly.FinTS.Segments
Imports DevExpress.XtraEditors

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend makes each control reachable from other code in the same assembly. WithEvents lets
    ''' any method with a Handles clause on the field receive that control's events. Assigning a new
    ''' instance to the field detaches those handlers from the old object and attaches them to the
    ''' new one, so replacing a control at run time keeps its handlers.
    ''' </summary>
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents NavBarGroup1 As DevExpress.XtraNavBar.NavBarGroup
    Friend WithEvents XtraTabControlme As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage2 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage3 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage4 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage5 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage6 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents tlp3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GridControl6 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView10 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridView11 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents GridControl5 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView8 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridView9 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents XtraTabPage7 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents GridControl7 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView12 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents XtraTabPage8 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents GridControl8 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView13 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents XtraTabPage9 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    ''' <summary>
    ''' A System.Windows.Forms.Timer raises Tick on the UI thread that owns the form, so its handler
    ''' can touch controls directly without Invoke. Ticks stop while that thread is busy.
    ''' </summary>
    Friend WithEvents t_dongle As System.Windows.Forms.Timer
    Friend WithEvents XtraTabPage13 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage14 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage10 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage11 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage12 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents GridControl11 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView15 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents xtpKonto As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage16 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents gcKontouebersicht As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvKontouebersicht As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents Bankzugang As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Kontonummer As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Kontotyp As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Kontoinhaber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Guthaben As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Saldo_vom As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' A DevExpress repository item is a template that the grid uses to create in-place editors.
    ''' One instance can be assigned to several columns, so changing its properties affects every
    ''' column that uses it.
    ''' </summary>
    Friend WithEvents RepositoryItemDateEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Friend WithEvents XtraTabPage17 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SimpleButton8 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton5 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton4 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton3 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tb_ergebnis As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents SimpleButton29 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents BarCheckItem1 As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents SimpleButton30 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents te_zins_zinssatz As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents te_zins_kapital As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents rb_zins_einMonat As System.Windows.Forms.RadioButton
    Friend WithEvents rb_zins_einJahr As System.Windows.Forms.RadioButton
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents te_zins_ergebnis As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents SimpleButton31 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton32 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ce_recht_lastschrift_ausführen As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ce_recht_überwei_ausführen As DevExpress.XtraEditors.CheckEdit
    ''' <summary>
    ''' Like t_dongle, this Windows Forms timer raises Tick on the form's UI thread, so closing the
    ''' form from its handler runs on the correct thread.
    ''' </summary>
    Friend WithEvents timer_close As System.Windows.Forms.Timer
    Friend WithEvents XtraTabControl3 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage18 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage19 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents GridControl12 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView7 As DevExpress.XtraGrid.Views.Grid.GridView
    ''' <summary>
    ''' A second date-editor template, separate from RepositoryItemDateEdit2, so the two grids can
    ''' have different date settings without affecting each other.
    ''' </summary>
    Friend WithEvents RepositoryItemDateEdit7 As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GroupControl11 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents SimpleButton33 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup14 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents bbiAlleKontenEinerBank As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem7 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GroupControl12 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents SimpleButton34 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents BarButtonItem8 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem9 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup15 As DevExpress.XtraBars.Ribbon.RibbonPageGroup

    ''' <summary>
    ''' Public, so code outside the form can read or set it. As a Boolean field it starts as False
    ''' until something assigns it.
    ''' </summary>
    Public lade_fertig As Boolean
    Private beenden_nachüb As Boolean
    ''' <summary>
    ''' Class-level Dim fields are Private. Both fields use types from the imported CodeMeter
    ''' namespace, and each stays Nothing until an instance is assigned.
    ''' </summary>
    Dim hcmse2 As HCMSysEntry
    Dim cmApi As Api
    Dim dd As Dongle_Daten

    ''' <summary>
    ''' Public String fields start as Nothing, not as an empty string. Code that calls string
    ''' methods on them before assignment gets a NullReferenceException.
    ''' </summary>
    Public url_reg As String
    Dim appData As String

    Dim FinTsPfad As String
    Public fcf As FinContactFolder


    Dim angemeldeter_mitarbeiter As String

    Public settings_ordner As String
    ''' <summary>
    ''' Private reference field that stays Nothing until it is assigned, so calling members on it
    ''' earlier throws.
    ''' </summary>
    Private Freischaltung As clFreischaltung
    ''' <summary>
    ''' Integer field that starts at 0 until it is assigned.
    ''' </summary>
    Dim Version As Integer

    ''' <summary>
    ''' Public DataTable that stays Nothing until a table is assigned. Outside code can replace the
    ''' whole table, not only its rows.
    ''' </summary>
    Public dt_rechte_angemeldet As DataTable

    ''' <summary>
    ''' Both flags start as False when the form is constructed.
    ''' </summary>
    Private michbeenden As Boolean
    Private anmelden As Boolean

    'Zählen durch Timer für Erfolg_meldung Routine
    Dim t As Integer
    ''' <summary>
    ''' Both counters start at 0 with each new Form1 instance. They are not shared between forms.
    ''' </summary>
    Dim count As Integer

    'Drucken TextBox
    Dim TextDrucken As ElviLia.TextBoxDrucken
    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until one is assigned. Reading Length or
    ''' running For Each on it before then throws a NullReferenceException.
    ''' </summary>
    Dim kauszüge_drucken() As Swift.Swift9xxBase
    ''' <summary>
    ''' Starts as False, so it reads False until the flag is explicitly set.
    ''' </summary>
    Dim auszüge_geholt As Boolean
    ''' <summary>
    ''' An array of the same element type as kauszüge_drucken. Both arrays are Nothing until
    ''' assigned, and assigning one array to the other field shares it rather than copying its
    ''' elements.
    ''' </summary>
    Dim Global_aMT940 As Swift.Swift9xxBase()


    Public resum_contactname As String

    Private aktion_kholen As Boolean

    Dim debug_test_sql As String
    ''' <summary>
    ''' Integer that starts at 0 until it is assigned.
    ''' </summary>
    Dim global_debug_wo As Integer

    Dim l_dateum_test As String
    ''' <summary>
    ''' Both flags start as False with each new form instance.
    ''' </summary>
    Dim geprfueft As Boolean
    Dim mit_my As Boolean

    Dim db As datenbank

    Dim exportart As String
    Dim dt_auswahl As DataTable
    Dim dt_export As DataTable
    ''' <summary>
    ''' WithEvents on a BackgroundWorker means its Handles methods are wired only after an instance
    ''' is assigned here. DoWork runs on a thread-pool thread. ProgressChanged and
    ''' RunWorkerCompleted are raised on the UI thread when RunWorkerAsync is called from that
    ''' thread.
    ''' </summary>
    Private WithEvents bgw As BackgroundWorker
    ''' <summary>
    ''' Starts as False. As a plain Boolean it has no synchronization, so it adds no memory barrier
    ''' between the worker thread and the UI thread.
    ''' </summary>
    Private bgw_fertig As Boolean
    Private FORM_AFSADMIN As SYRINEX_Admin

    Dim dtaus_command As String
    Dim only As Boolean

    Dim ini_system As Ini_System

    ''' <summary>
    ''' Each generic list is Nothing until a New List is assigned, so Add or Count before that
    ''' throws.
    ''' </summary>
    Dim m_KontenAutoLaden As List(Of KontenAutoLaden)
    Dim ini_pfad As String

    Dim loknrbez As List(Of String)
    Dim loknr As List(Of String)
    Dim lo_checked_konten As List(Of String)
    Dim my_ini_Einstellungen As ini_Einstellungen
    Dim boo_einmal As Boolean
    ''' <summary>
    ''' A Date field defaults to Date.MinValue, not Nothing. Comparisons against it succeed before
    ''' any real value is stored.
    ''' </summary>
    Dim d_last As Date
    Dim zeichenfolge As String
    Dim klick As String
    Dim db_accounts As DataTable
    ''' <summary>
    ''' Starts as False until it is set.
    ''' </summary>
    Dim soll_settings_speichern As Boolean

    ''' <summary>
    ''' Nothing until a list instance is assigned.
    ''' </summary>
    Dim lo_Kategorien As List(Of Struc_Kategorien)
    Dim lade_kontoauszüge As Boolean

    ''' <summary>
    ''' Starts as False with each new form instance.
    ''' </summary>
    Dim ergebnis_angezeigt As Boolean
End Class
