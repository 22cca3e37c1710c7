' Holds part of a designer-generated ribbon form: its constructor, its disposal of designer
' components, the grid columns, check editors and ribbon buttons it exposes as WithEvents fields,
' and private state fields. The constructor runs InitializeComponent when the form is created.
' Dispose releases the designer container before handing off to the base form. The state fields
' store a permissions object, an invoice-functions object, string and flag values, and a list of
' payment objects, none of which are used in this part of the class.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Repository
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonFormExtension
Imports DevExpress.XtraGrid.Views
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Core
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.InvoiceFunctions
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Enums
Imports DevExpress.XtraGrid
Imports DevExpress.XtraPrinting
Imports System.Collections.Generic
Imports System.Drawing
Imports DevExpress.XtraLayout
Imports LORVAVEX.MINETRA.Satelites.Facturak.InvoiceFunctions.Common.Modules
Imports CFDLib
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class xFEC540112
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' InitializeComponent runs inside the constructor, so whatever it sets up is done before any
    ''' caller can reach the new form.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is disposed only for an explicit Dispose(True) call, not during
        ' finalization, and only if it was created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form is disposed in every case, after the container, so its own resources are
        ' released even when the container is Nothing.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses bind to these objects, and assigning a new
    ''' object to a field moves those handlers to it.
    ''' </summary>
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
    Friend WithEvents CancelaBajaBarButtonItem As DevExpress.XtraBars.BarButtonItem

#Region "Variables"
    ''' <summary>
    ''' This field and the permissions and invoice-function fields below have no initializer, so
    ''' each is Nothing until something assigns it.
    ''' </summary>
    Private TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection
    Private FacturakPermissions As CLS_PERMISOS
    Private InvoiceFunctions As CLS_Invoices
    ''' <summary>
    ''' These two strings start as empty strings rather than Nothing.
    ''' </summary>
    Private Campos As String = ""
    Private CamposSimples As String = ""
    Private CanceladoEnZalrevik As Boolean = False
    Private seActualizoEnZalrevik As Boolean = False

#End Region
#Region "Variables para Pagar por Porcentaje"
    ''' <summary>
    ''' The list is created when the form is constructed, so items can be added without first
    ''' checking it for Nothing.
    ''' </summary>
    Private PagosTest As New List(Of EntityObjects.Complementos.CLS_Pago)
    Private CargaPxP As Boolean = False
    ''' <summary>
    ''' This field stays Nothing until it is assigned, so any code that reads it must assign it
    ''' first.
    ''' </summary>
    Private ePoliza_Dataset As CLS_BookDataset
    Private m_IsReciboNet As Boolean = False
#End Region
End Class
