Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.MINETRA.Core.Common
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Catalogos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Configuraciones
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Extensions
Imports DevExpress.XtraGrid.Views.Base
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasVnWinForms

''' <summary>
''' Clase que implementa una interfaz de usuario para Administrar las Facturas de Salida, y/o Timbrar esta facturas.
''' </summary>
''' <remarks></remarks>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class xFEC540111
    Inherits eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer


    ''' <summary>
    ''' Variable que sirve para almacenar los checks del grid
    ''' </summary>
    ''' <remarks></remarks>
    Dim TempGridCheckMarksSelection As GridCheckMarksSelection
    ''' <summary>
    ''' Permisos de los usuarios para trabajar en Facturak
    ''' </summary>
    ''' <remarks></remarks>
    Dim FacturakPermissions As CLS_PERMISOS

    ''' <summary>
    ''' Has no initializer and stays Nothing until assigned, so calls through it need an instance
    ''' set first.
    ''' </summary>
    Dim InvoiceFunctions As CLS_Invoices

    ''' <summary>
    ''' Variable que almacena los campos de busqueda del Query principal
    ''' </summary>
    ''' <remarks></remarks>
    Dim Campos As String = ""
    Dim CamposSimples As String = ""

    ''' <summary>
    ''' Both flags start False on every new instance of the form; nothing here resets them between
    ''' searches.
    ''' </summary>
    Dim CanceladoEnZalrevik As Boolean = False
    Dim seActualizoEnZalrevik As Boolean = False

    ''' ------------------------------
    ''' Lista de pagos de prueba
    ''' ------------------------------
    Dim PagosTest As New System.Collections.Generic.List(Of CLS_Pago)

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
    Friend WithEvents LiquidadoRepositoryItemCheckEdit As Repository.RepositoryItemCheckEdit
    Friend WithEvents FolioNumberGridColumn As GridColumn
    Friend WithEvents PIsCancelledGridColumn As GridColumn
    Friend WithEvents PIsCancelledRepositoryItemCheckEdit As Repository.RepositoryItemCheckEdit
    Friend WithEvents cxcFolioPolizaP As GridColumn
    Friend WithEvents cxcFolioPolizaCancP As GridColumn
    ''' <summary>
    ''' Starts False for each new form instance.
    ''' </summary>
    Dim CargaPxP As Boolean = False

    ''' <summary>
    ''' Also starts as Nothing; nothing in this declaration creates the dataset.
    ''' </summary>
    Dim ePoliza_Dataset As MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
    Friend WithEvents GridColumnEstatusCancelacion As GridColumn
    Friend WithEvents GridColumnECancelacion As GridColumn
    Friend WithEvents VerFacturasANIOBarButtonItem As BarButtonItem
    ''' <summary>
    ''' Defaults to False for each new form instance.
    ''' </summary>
    Private m_IsReciboNet As Boolean = False
    Friend WithEvents FactPendxPagarBarButtonItem As BarButtonItem
    Friend WithEvents GeneraPolizasBarButtonItem As BarButtonItem
    Friend WithEvents USUARIOGridColumn As GridColumn
    Friend WithEvents ULTIMOUSRGridColumn As GridColumn

    ''' <summary>
    ''' Every Friend WithEvents control below is Nothing until InitializeComponent runs, so any
    ''' logic added to this constructor must come after that call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True. On the finalizer path other
        ' managed objects may already be finalized, so they are not touched there. components
        ' stays Nothing when the designer created nothing that needs the container, hence the
        ' Nothing check.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs whether or not components existed, so the form's own handle and
        ' ribbon resources are still released.
        MyBase.Dispose(disposing)
    End Sub
End Class
