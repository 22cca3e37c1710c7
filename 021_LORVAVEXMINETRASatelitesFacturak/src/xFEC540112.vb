' A ribbon form whose designer half declares the controls for a payments grid, ribbon buttons and
' per-instance working state. WithEvents fields let handlers bind to these columns, views and
' buttons. Construction runs InitializeComponent, and Dispose releases the component container
' before handing off to the base form.
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Base
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.SystemFunctions
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class xFEC540112
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LiquidadoGridColumn As GridColumn
    Friend WithEvents PagosGridView As GridView
    Friend WithEvents PUUIDGridColumn As GridColumn
    Friend WithEvents RelGridColumn As GridColumn
    Friend WithEvents PIdGridColumn As GridColumn
    Friend WithEvents PFolioSeriesGridColumn As GridColumn
    Friend WithEvents PBookIdGridColumn As GridColumn
    Friend WithEvents PImporteGridColumn As GridColumn
    Friend WithEvents PFechaGridColumn As GridColumn
    Friend WithEvents OperacionIdGridColumn As GridColumn
    Friend WithEvents OperationBookIdGridColumn As GridColumn
    ''' <summary>
    ''' A repository item is an editor template that grid columns can use for their cells, so one
    ''' check-edit instance can serve several Boolean columns.
    ''' </summary>
    Friend WithEvents LiquidadoRepositoryItemCheckEdit As RepositoryItemCheckEdit
    Friend WithEvents FolioNumberGridColumn As GridColumn
    Friend WithEvents PIsCancelledGridColumn As GridColumn
    Friend WithEvents PIsCancelledRepositoryItemCheckEdit As RepositoryItemCheckEdit
    Friend WithEvents cxcFolioPolizaP As GridColumn
    Friend WithEvents cxcFolioPolizaCancP As GridColumn
    Friend WithEvents GridColumnEstatusCancelacion As GridColumn
    Friend WithEvents GridColumnECancelacion As GridColumn
    Friend WithEvents VerFacturasANIOBarButtonItem As BarButtonItem
    Friend WithEvents FactPendxPagarBarButtonItem As BarButtonItem
    Friend WithEvents GeneraPolizasBarButtonItem As BarButtonItem
    Friend WithEvents USUARIOGridColumn As GridColumn
    Friend WithEvents ULTIMOUSRGridColumn As GridColumn
    Friend WithEvents CancelaBajaBarButtonItem As BarButtonItem

    ''' <summary>
    ''' These fields have no initializer and stay Nothing until code assigns them, so each use must
    ''' follow that assignment.
    ''' </summary>
    Private TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection
    Private FacturakPermissions As LORVAVEX.PROCNASA.Classes.CLS_PERMISOS
    Private InvoiceFunctions As CLS_Invoices
    Private Campos As String = ""
    Private CamposSimples As String = ""
    Private CanceladoEnZalrevik As Boolean = False
    Private seActualizoEnZalrevik As Boolean = False
    ''' <summary>
    ''' Created together with the form, so items can be added to this list without checking it for
    ''' Nothing first.
    ''' </summary>
    Private PagosTest As List(Of Complementos.CLS_Pago) = New List(Of Complementos.CLS_Pago)
    'Pagos por Pagar
    Private CargaPxP As Boolean = False
    ''' <summary>
    ''' Stays Nothing until assigned, like the permission and invoice helpers above.
    ''' </summary>
    Private ePoliza_Dataset As CLS_BookDataset
    Private m_IsReciboNet As Boolean = False

    ''' <summary>
    ''' InitializeComponent must run first so the WithEvents fields hold controls before any handler
    ''' fires.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only on an explicit Dispose call (disposing True), not from
        ' finalization, and the Nothing check covers a form that never created one.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Called in every case so the base form still frees its own resources.
        MyBase.Dispose(disposing)
    End Sub

End Class
