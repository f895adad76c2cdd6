Partial Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    Friend WithEvents bbi_übersicht_auswahlaktualisieren As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbi_übersicht_alleAktualisieren As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage_Kontoauszüge As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPage_EKontoauszüge As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPage_Überweisung As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPage_lastschrift As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents bbi_übersicht_neueLastschrift As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbi_übersicht_kontoauszug As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents gruppe_kontoauszüge As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents bbi_Kontoauszüge_abrufen As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbi_Kontoauszüge_sepa_daueraufträge As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbi_Kontoauszüge_depot As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbi_Kontoauszüge_drucken As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbi_Kontoauszüge_exportieren As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbi_ekonoauszüge_abrufen As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup4 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents BarButtonItem13 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BCI_verwaltung As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents bbi_überwei_ausführen As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbi_überwei_neueÜberw As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbi_überwei_Überw_bearbeiten As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbi_überwei_löschen As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbi_überwei_inOffenkopieren As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BCI_AbgeschÜberw_anzeigen As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents bbi_lastschrift_ausführen As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbi_lastschrift_neu As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbi_lastschrift_bearbeiten As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbi_lastschrift_löschen As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbi_lastschrift_inoffnenekopieren As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem24 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup6 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup5 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup7 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup8 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup9 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup10 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents bbi_übersicht_neueÜberweisung As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents appMenu As DevExpress.XtraBars.Ribbon.ApplicationMenu
    Friend WithEvents BBI_Einstellungen As DevExpress.XtraBars.BarButtonItem
End Class
