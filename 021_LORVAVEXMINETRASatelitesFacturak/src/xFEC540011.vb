Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.CFDI
Imports LORVAVEX.MINETRA.WinForms

''' <summary>
''' Esta es la forma que lista facturas.
''' </summary>
''' <remarks></remarks>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class xFEC540011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The check runs only on an explicit Dispose call, not from a finalizer, because managed
        ' objects must not be touched on the finalizer thread. Components is Nothing when the
        ' designer added no components, so it is tested before use.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' This call stays outside the If so that the base form always releases its own resources,
        ' even when disposing is False. Keep it last so the components are gone before the form
        ' itself is torn down.
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BarButtonItemHEB As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PreviewBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GridColumnCancelledOnSAT As DevExpress.XtraGrid.Columns.GridColumn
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
    ''' This view is declared separately from InvoicesGridView. Its columns are the P-prefixed
    ''' fields and the two cxcFolioPoliza fields below, so renaming the view or those columns has to
    ''' be done together.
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
    Friend WithEvents cxcFolioPolizaP As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cxcFolioPolizaCancP As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnEstatusCancelacion As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnECancelacion As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents BarButtonItemFactoraje As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CancelacionesPendientesBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RefacturacionBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents MotivoSATGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FolioSustitucionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MotivoSATRepositoryItemLookUpEdit As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents DetalleSaldoBarButtonItem As DevExpress.XtraBars.BarButtonItem

#Region "Variables privadas"
    ''' <summary>
    ''' Variable temporal que almacena el grid de control seleccionado.
    ''' </summary>
    ''' <remarks></remarks>
    Private TempGridCheckMarksSelection As Common.GridCheckMarksSelection

    ''' <summary>
    ''' Esta propiedad almacena los permisos del usuario.
    ''' </summary>
    ''' <remarks></remarks>
    Private FacturakPermissions As PROCNASA.Classes.CLS_PERMISOS

    ''' <summary>
    ''' Almacena las funcionces que desempeña la factura.
    ''' </summary>
    ''' <remarks></remarks>
    Private InvoiceFunctions As CLS_Invoices

    ''' <summary>
    ''' Almacena la lista de campos que se enviaran a DataViewer.
    ''' </summary>
    ''' <remarks></remarks>
    Dim Campos As String = ""
    ''' <summary>
    ''' Almacena la lista de campos que se enviaran a DataViewer.
    ''' </summary>
    ''' <remarks></remarks>
    Dim CamposSimples As String = ""

    ''' <summary>
    ''' Indica si el usuario procuro cancelar la factura en Zalrevik.
    ''' </summary>
    ''' <remarks></remarks>
    Private CanceladoEnZalrevik As Boolean = False

    ''' <summary>
    ''' Indica si el usuario procuro actualizar la factura en Zalrevik.
    ''' </summary>
    ''' <remarks></remarks>
    Private seActualizoEnZalrevik As Boolean = False
    ''' <summary>
    ''' Almacena los pagos que se hicieron para la factura con metodo PPD
    ''' </summary>
    ''' <remarks></remarks>
    Private PagosTest As List(Of EntityObjects.Complementos.CLS_Pago) = New List(Of EntityObjects.Complementos.CLS_Pago)

    ''' <summary>
    ''' Indica si se trata de un recibo emitido a empleados de Lorvavex Network.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_IsReciboNet As Boolean = False


#End Region
    ''' <summary>
    ''' Almacena las series que están en vista en la forma.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
' ViewSeries is declared Public in xFEC540011.Properties.vb; built once there.
#If False Then
    Private Property ViewSeries As String
#End If

    ''' <summary>
    ''' Almacena el tipo de consulta que se realiza.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
' FieldOperation is declared Public in xFEC540011.Properties.vb; built once there.
#If False Then
    Private Property FieldOperation As String
#End If

    ''' <summary>
    ''' This field starts at 0 and the constructor does not change it. Any read before it is
    ''' assigned sees 0, so code that uses it must not treat 0 as a real project.
    ''' </summary>
    Private IdZalrevikProject As Integer = 0

    ''' <summary>
    ''' This flag starts as False and is not set during construction, so it only turns True once the
    ''' class assigns it.
    ''' </summary>
    Private IsZalrevikActivate As Boolean = False

    'Almacena la cadena oficial de conexión configurada para EF
    Private ConnectionString As String = String.Empty

    ''' <summary>
    ''' InitializeComponent must run before any control field is used, since every WithEvents field
    ''' above is Nothing until then. Field initializers run before this body, so afterwards
    ''' ConnectionString is empty, PagosTest is an empty list, Campos and CamposSimples are empty,
    ''' and every Boolean flag is False.
    ''' </summary>
    Public Sub New()
        'Llamada necesaria para el diseñador.
        InitializeComponent()
    End Sub
End Class
