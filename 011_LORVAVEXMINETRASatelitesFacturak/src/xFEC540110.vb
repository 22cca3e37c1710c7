' Declares the designer-managed members of a ribbon form derived from eBookGeneralRibbonForm:
' cached report instances, ribbon page groups and bar buttons, grid columns, a second grid view
' and check-box repository editors. It also holds a grid check-mark selection helper, a
' permissions object, an invoice-functions object and two string properties. Declaring controls
' WithEvents lets event handlers attach to them through Handles clauses rather than AddHandler
' calls.
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCore.Classes.Clases
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class xFEC540110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Seven separate CachedRpt_Fctrk_CFDsListado instances are declared. Each is its own object,
    ''' so a Handles clause must name the specific instance whose events it should receive.
    ''' </summary>
    Friend WithEvents CachedRpt_Fctrk_CFDsListado1 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ZalrevikRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ZalrevikBarButtonItem As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' A repository check editor shows Boolean cells as check boxes. One repository item can be
    ''' assigned to several columns, so changing its settings affects every column that uses it.
    ''' </summary>
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents CachedRpt_Fctrk_CFDsListado2 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents IsInZalrevikGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DigitalizacionBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DigitalizadorRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents CachedRpt_Fctrk_CFDsListado3 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents CachedRpt_Fctrk_CFDsListado4 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents CachedRpt_Fctrk_CFDsListado5 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents CachedRpt_Fctrk_CFDsListado6 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents GridColumnUltimoUSR As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents IsCancelledInZalrevikGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents VerPDFFileBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CachedRpt_Fctrk_CFDsListado7 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents BuscarXFolioBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents VerAcuseBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExportarAcuseBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ValidarVsSATBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PagarFacturaBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SaldoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LiquidadoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' A GridView separate from any other view on the form. A GridColumn field declared here is
    ''' displayed only after it has been added to some view's Columns collection.
    ''' </summary>
    Friend WithEvents PagosGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents PUUIDGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RelGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PIdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PFolioSeriesGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PBookIdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PImporteGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PFechaGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents OperacionIdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents OperationBookIdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LiquidadoRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents FolioNumberGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PIsCancelledGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PIsCancelledRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    ''' <summary>
    ''' Two distinct CachedRpt_Fctrk_Retencion instances, declared WithEvents like the listing
    ''' reports above.
    ''' </summary>
    Friend WithEvents CachedRpt_Fctrk_Retencion1 As CachedRpt_Fctrk_Retencion
    Friend WithEvents CachedRpt_Fctrk_Retencion2 As CachedRpt_Fctrk_Retencion
    Friend WithEvents cxcFolioPolizaP As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cxcFolioPolizaCancP As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnPropina As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnGranTotal As DevExpress.XtraGrid.Columns.GridColumn

    ''' <summary>
    ''' Has no initializer, so it stays Nothing until assigned. Any code that reads it before then
    ''' gets a null reference.
    ''' </summary>
    Private TempGridCheckMarksSelection As GridCheckMarksSelection
    ''' <summary>
    ''' Also starts as Nothing, so permission checks are valid only after an instance of
    ''' CLS_PERMISOS has been assigned.
    ''' </summary>
    Private FacturakPermissions As CLS_PERMISOS
    ''' <summary>
    ''' Starts as Nothing, so invoice operations through it must run after an instance of
    ''' CLS_Invoices has been assigned.
    ''' </summary>
    Private InvoiceFunctions As CLS_Invoices
    ''' <summary>
    ''' Auto-implemented private String properties. They default to Nothing, not to an empty string,
    ''' until they are set.
    ''' </summary>
    Private Property ViewSeries As String
    Private Property FieldOperation As String

End Class
