Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Repository
Partial Class xFEM100011
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    Friend WithEvents rbbtnSalidaInventarios As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CierreDiarioBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RestriccionesBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DescargarCatalogosCfdi33BarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents rbbtnSeries As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PagosEmitidasFormButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ReconstruirPrefacturaBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents AntPendXEmitBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem2 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem3 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem4 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem5 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem7 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem8 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem9 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem10 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarButtonItem3 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem6 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem11 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents ListadoCertificadoBButtonItm As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ListaSellosFoliosBButtonItm As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ListaFoliosSATBButtonItm As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ReglasImpresionBButtonItm As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ConfigGralValidaNetBButtonItm As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ConfigReciboNetBButtonItm As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents AsistConfigInicialValidanetBButtonItm As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents AsistConfigInicialRecibonetBButtonItm As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImportacionExcelPrefacturasBButtonItm As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FacturasCanceladasBButtonItm As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FacturasRecibidasBButtonItm As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FacturasRecibidas2BButtonItm As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents WelvoNiamicrosBButtonItm As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents NuevaPrefacturaBButtonItm As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SelectEsquemaImportDocumentBButtonItm As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ConfigReglasImpresionBButtonItm As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FormatosImpresionBButtonItm As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FacturasRecibidas3BButtonItm As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FacturasRecibidas4BButtonItm As DevExpress.XtraBars.BarButtonItem
End Class
