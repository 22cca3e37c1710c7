' Declares the designer-managed half of a ribbon form derived from eBookGeneralRibbonForm. It
' holds ribbon buttons and groups, grid columns and check-box editors for an invoice listing and a
' payments view, and several cached report components. It also holds the form's working state:
' permission and invoice helper objects, field-list strings and Zalrevik flags, which start empty,
' zero or False. The constructor runs InitializeComponent before anything else, and Dispose
' releases the component container before handing off to the base form.
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.MINETRA.CORE.EFacturas
Imports DevExpress.XtraRichEdit
Imports LORVAVEX.MINETRA.WinForms.Common
Imports DevExpress.XtraEditors.Repository
Imports LORVAVEX.MINETRA.WinForms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class xFEC540110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents so any part of this partial class can attach handlers with Handles
    ''' clauses. Friend keeps these fields reachable from other code in the same assembly.
    ''' </summary>
    Friend WithEvents BarButtonItemBRIDATO As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PreviewBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GridColumnCancelledOnSAT As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' Repository check edits are editor templates that grid columns reference to draw Boolean
    ''' cells as check boxes, so one instance can serve every row of a column.
    ''' </summary>
    Friend WithEvents IsCancelledSATRepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    ''' <summary>
    ''' Seven numbered CachedRpt_Fctrk_CFDsListado fields and two CachedRpt_Fctrk_Retencion fields
    ''' are declared, each a separate component instance.
    ''' </summary>
    Friend WithEvents CachedRpt_Fctrk_CFDsListado1 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ZalrevikRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ZalrevikBarButtonItem As DevExpress.XtraBars.BarButtonItem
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
    Friend WithEvents CachedRpt_Fctrk_Retencion1 As CachedRpt_Fctrk_Retencion
    Friend WithEvents CachedRpt_Fctrk_Retencion2 As CachedRpt_Fctrk_Retencion
    Friend WithEvents cxcFolioPolizaP As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cxcFolioPolizaCancP As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnPropina As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnGranTotal As DevExpress.XtraGrid.Columns.GridColumn

    ''' <summary>
    ''' Starts as Nothing until some code assigns it.
    ''' </summary>
    Private TempGridCheckMarksSelection As GridCheckMarksSelection

    ''' <summary>
    ''' Both helper objects start as Nothing, so any code that reads them must assign them first or
    ''' a NullReferenceException follows.
    ''' </summary>
    Dim FacturakPermissions As CLS_PERMISOS
    Dim InvoiceFunctions As CLS_Invoices
    ''' <summary>
    ''' Both field-list strings start as "" rather than Nothing, so concatenation or Length checks
    ''' on them work before any value is set.
    ''' </summary>
    Dim Campos As String = ""
    Dim CamposSimples As String = ""
    ''' <summary>
    ''' These three flags start False and change only when code assigns them.
    ''' </summary>
    Dim CanceladoEnZalrevik As Boolean = False
    Dim seActualizoEnZalrevik As Boolean = False
    Dim m_IsReciboNet As Boolean = False
    ''' <summary>
    ''' Auto-implemented public properties let a caller set ViewSeries and FieldOperation after
    ''' construction. Both are Nothing until assigned.
    ''' </summary>
    Public Property ViewSeries As String
    Public Property FieldOperation As String
    ''' <summary>
    ''' Declares two fields on one Dim line: the project id starts at 0 and the activation flag at
    ''' False.
    ''' </summary>
    Dim IdZalrevikProject As Integer = 0, IsZalrevikActivate As Boolean = False
    ''' <summary>
    ''' Starts as String.Empty, not Nothing.
    ''' </summary>
    Dim ConnectionString As String = String.Empty

    ''' <summary>
    ''' InitializeComponent comes first so the controls exist before any other code touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are disposed only when disposing is True, that is, on an explicit Dispose
        ' call. On the finalizer path the managed objects are left alone. The IsNot Nothing check
        ' covers a form whose container was never created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both paths, after the container is released, so the base ribbon form frees its
        ' own resources last.
        MyBase.Dispose(disposing)
    End Sub

End Class
