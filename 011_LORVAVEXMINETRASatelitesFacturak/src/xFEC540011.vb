' Declares the controls of one part of a partial ribbon form derived from eBookGeneralRibbonForm:
' ribbon buttons and page groups, grid columns, a payments grid view, check-box and look-up
' repository editors, and three private helper objects. Every control field is Friend WithEvents,
' so Handles clauses in this class follow whichever instance the field holds. All fields stay
' Nothing until something assigns them.
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.EVRERA
Imports DevExpress.XtraGrid
Imports LORVAVEX.MINETRA.Common
Imports LORVAVEX.MINETRA.WinForms.Common

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class xFEC540011
	Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' Because this field is WithEvents, assigning a new button detaches handlers from the old
	''' instance and attaches them to the new one; assigning Nothing leaves the handlers attached to
	''' nothing.
	''' </summary>
	Friend WithEvents BarButtonItemHEB As DevExpress.XtraBars.BarButtonItem
	''' <summary>
	''' A repository item is an editor template that grid columns reference through ColumnEdit, so
	''' one instance can shape how several columns display and edit their cells.
	''' </summary>
	Friend WithEvents IsCancelledSATRepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
	Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
	Friend WithEvents ZalrevikRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
	Friend WithEvents ZalrevikBarButtonItem As DevExpress.XtraBars.BarButtonItem
	Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
	Friend WithEvents IsInZalrevikGridColumn As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents DigitalizacionBarButtonItem As DevExpress.XtraBars.BarButtonItem
	Friend WithEvents DigitalizadorRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
	Friend WithEvents GridColumnUltimoUSR As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents IsCancelledInZalrevikGridColumn As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents VerPDFFileBarButtonItem As DevExpress.XtraBars.BarButtonItem
	Friend WithEvents BuscarXFolioBarButtonItem As DevExpress.XtraBars.BarButtonItem
	Friend WithEvents VerAcuseBarButtonItem As DevExpress.XtraBars.BarButtonItem
	Friend WithEvents ExportarAcuseBarButtonItem As DevExpress.XtraBars.BarButtonItem
	Friend WithEvents ValidarVsSATBarButtonItem As DevExpress.XtraBars.BarButtonItem
	Friend WithEvents PagarFacturaBarButtonItem As DevExpress.XtraBars.BarButtonItem
	Friend WithEvents SaldoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents LiquidadoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
	''' <summary>
	''' A second GridView beside the form's other grid fields; whether it acts as a main or a detail
	''' view depends on how a GridControl registers it.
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
	''' <summary>
	''' Check-box editor intended for a boolean column; only the column that references it through
	''' ColumnEdit changes its display.
	''' </summary>
	Friend WithEvents LiquidadoRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
	Friend WithEvents FolioNumberGridColumn As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents PIsCancelledGridColumn As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents PIsCancelledRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
	Friend WithEvents cxcFolioPolizaP As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents cxcFolioPolizaCancP As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents GridColumnEstatusCancelacion As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents GridColumnECancelacion As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents BarButtonItemFactoraje As DevExpress.XtraBars.BarButtonItem
	Friend WithEvents CancelacionesPendientesBarButtonItem As DevExpress.XtraBars.BarButtonItem
	Friend WithEvents RefacturacionBarButtonItem As DevExpress.XtraBars.BarButtonItem
	Friend WithEvents MotivoSATGridColumn As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents FolioSustitucionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
	''' <summary>
	''' A look-up editor keeps the key value in the cell and shows the matching display text from
	''' its data source; a key with no match shows no text.
	''' </summary>
	Friend WithEvents MotivoSATRepositoryItemLookUpEdit As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit

	''' <summary>
	''' Kept as a field rather than a local, so one selection object lasts as long as the form.
	''' </summary>
	Private TempGridCheckMarksSelection As GridCheckMarksSelection
	''' <summary>
	''' Private and not WithEvents, so no Handles clause can bind to it; it is Nothing until
	''' assigned.
	''' </summary>
	Private FacturakPermissions As Classes.CLS_PERMISOS

	''' <summary>
	''' Like the permissions field, it is Nothing until assigned, so any use before then fails with
	''' a null reference.
	''' </summary>
	Private InvoiceFunctions As CLS_Invoices

	'Variables del proyecto Zalrevik

End Class
