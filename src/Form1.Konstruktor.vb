' Gives the form's fields their starting values and then builds its controls through
' InitializeComponent, in that order, so any handler raised while the controls are built already
' sees initialized fields rather than defaults.
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraGrid.Views.Grid
Imports Subsembly.FinTS.Core
Imports CodeMeter
Imports System.IO
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports Subsembly.Sepa
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.XtraTab
Imports DevExpress.XtraNavBar
Imports Subsembly.FinTS.Win32
Imports System.ComponentModel

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    ''' <summary>
    ''' Declared WithEvents, so handlers bound with Handles attach only once a GridView is assigned
    ''' to it; the constructor leaves it Nothing.
    ''' </summary>
    Private WithEvents gv_über_offen As DevExpress.XtraGrid.Views.Grid.GridView

    Public Sub New()
        lade_fertig = False
        beenden_nachüb = False
        cmApi = New CodeMeter.Api()
        url_reg = "http://www.banking-vendor.example/banking/Default.aspx"
        ' The roaming application data folder, reused on the next line as the base of the FinTS
        ' folder.
        appData = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        FinTsPfad = Path.Combine(appData, "Subsembly", "FinTS")
        angemeldeter_mitarbeiter = String.Empty
        settings_ordner = Path.Combine(Application.StartupPath, "BankingTools")
        Freischaltung = New clFreischaltung()
        Version = 2022
        michbeenden = False
        anmelden = True
        t = 0
        count = 0
        TextDrucken = New TextBoxDrucken()
        kauszüge_drucken = Nothing
        auszüge_geholt = False
        Global_aMT940 = Nothing
        resum_contactname = String.Empty
        aktion_kholen = False
        debug_test_sql = String.Empty
        global_debug_wo = 0
        l_dateum_test = String.Empty
        geprfueft = False
        mit_my = False
        ' A fresh BackgroundWorker, with bgw_fertig set True before any work has been run on it.
        bgw = New BackgroundWorker()
        bgw_fertig = True
        FORM_AFSADMIN = New SYRINEX_Admin()
        dtaus_command = String.Empty
        only = False
        ini_system = New Ini_System()
        ' This and the lists below are created empty rather than left Nothing, so code can add to
        ' them or loop over them at once.
        m_KontenAutoLaden = New List(Of KontenAutoLaden)()
        ' Per-user settings file, e.g.
        ' C:\Users\<user>\AppData\Roaming\SYRINEX_Banking\Einstellungen.sav. The nested Combine
        ' gives the same result as a three-argument Combine, and the folder is looked up again
        ' rather than taken from appData.
        ini_pfad = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "SYRINEX_Banking"), "Einstellungen.sav")
        loknrbez = New List(Of String)()
        loknr = New List(Of String)()
        lo_checked_konten = New List(Of String)()
        ' Left Nothing here, so code reading it must allow for Nothing until it is assigned.
        my_ini_Einstellungen = Nothing
        boo_einmal = False
        zeichenfolge = String.Empty
        klick = String.Empty
        soll_settings_speichern = True
        lo_Kategorien = New List(Of Struc_Kategorien)()
        lade_kontoauszüge = False
        ergebnis_angezeigt = False
        InitializeComponent()
    End Sub

End Class
