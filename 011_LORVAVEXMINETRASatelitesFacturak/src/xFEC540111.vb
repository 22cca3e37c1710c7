Imports Minetra.Data.SqlClient.ESQLClient
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.Procnasa
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraPrinting
Imports Procnasa.CLS_CFGSistema
Imports Procnasa.CLS_MaestrosPROCNASA
Imports DevExpress.LookAndFeel
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.PROCNASA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class xFEC540111
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is only disposed when disposing is True, meaning Dispose
        ' was called explicitly rather than from the finalizer. It stays Nothing when the
        ' designer added no container-owned components.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form is always disposed, even on the finalizer path, and only after this
        ' form's own components are released.
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer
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
    Friend WithEvents cxcFolioPolizaP As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cxcFolioPolizaCancP As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnEstatusCancelacion As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnECancelacion As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents VerFacturasANIOBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FactPendxPagarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GeneraPolizasBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents USUARIOGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ULTIMOUSRGridColumn As DevExpress.XtraGrid.Columns.GridColumn

#Region "Variables"

    ''' <summary>
    ''' Opciones de selección del grid.
    ''' </summary>
    Dim TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection

    ''' <summary>
    ''' Permisos que puede tener el usuario.
    ''' </summary>
    Private FacturakPermissions As CLS_PERMISOS

    ''' <summary>
    ''' Instancia del objeto que manipula las funciones más comunes de las facturas electronicas.
    ''' </summary>
    Private InvoiceFunctions As CLS_Invoices

    ''' <summary>
    ''' Campos utilizados para hacer la consulta del grid.
    ''' </summary>
    Private Campos As String = ""

    ''' <summary>
    ''' Campos utilizasdos para hacer la consulta simple del grid.
    ''' </summary>
    Private CamposSimples As String = ""

    ''' <summary>
    ''' Se uso este campo o no en Zalrevik se desea desplegar si la factura
    ''' fue cancelada o no de Zalrevik.
    ''' </summary>
    Private CanceladoEnZalrevik As Boolean = False

    ''' <summary>
    ''' This starts as False and only changes if some other member of the class assigns it.
    ''' </summary>
    Private seActualizoEnZalrevik As Boolean = False

    ''' <summary>
    ''' This starts as an empty list rather than Nothing, so it can be enumerated or added to
    ''' before anything assigns it.
    ''' </summary>
    Private PagosTest As List(Of CLS_Pago) = New List(Of CLS_Pago)()

    Private CargaPxP As Boolean = False

    ''' <summary>
    ''' Dim at class level declares a Private field. It is Nothing until assigned, so code must
    ''' assign it before reading it.
    ''' </summary>
    Dim ePoliza_Dataset As CLS_BookDataset

    Private m_IsReciboNet As Boolean = False

#End Region

#Region "Constructores"

    ''' <summary>
    ''' Every designer field is Nothing until InitializeComponent assigns it, so any setup added
    ''' to this constructor must come after that call. The field initializers in the Variables
    ''' region have already run by this point.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

    End Sub

#End Region

End Class
