' Declares the controls and the working state of a DevExpress ribbon form that is based on
' eBookGeneralRibbonForm. The form has two grid views: one with payment-level columns and one with
' related-document columns. It also holds the data tables, lists and business-layer objects that
' the rest of the class shares. The constructor builds the controls through InitializeComponent.
' Dispose releases the designer's component container before the base form is disposed.
Imports System.ServiceModel
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.Satelites.Facturak.BlobStorageService
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.ModelObjectsFF
Imports LORVAVEX.MINETRA.WinForms.Common
Imports Procnasa.LORVAVEX.Common
Imports LORVAVEX.MINETRABindingSources
Imports LORVAVEX.Core.xFExpress.BindingSources
Imports LORVAVEX.MINETRA.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.ModelObjects
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class xFEC1130011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' InitializeComponent assigns these WithEvents fields. Because they are WithEvents, Handles
    ''' clauses in the class attach to whatever object a field holds at the time, so replacing a
    ''' field's object moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SimpleButtonComplemento As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButtonfactura As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage2 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage3 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents SimpleButton3 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GridControlComplementos As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridViewDocRel As DevExpress.XtraGrid.Views.Grid.GridView
    ''' <summary>
    ''' Only the grid column fields are declared here. Which view each column belongs to, and which
    ''' data field it binds, is set where the controls are built, not by the order of these
    ''' declarations.
    ''' </summary>
    Friend WithEvents GridColumnIdDocumento As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSerie As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnMonedaDR As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTipoCambioDR As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnMetodoDePagoDR As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnNumParcialidad As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnImpSaldoAnt As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnImpPagado As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnImpSaldoInsoluto As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridViewComplementos As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCompl As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCuentaPago As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFormaDePagoP As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnMonedaP As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTipoCambioP As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnMonto As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnNumOperacion As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRfcEmisorCtaOrd As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnNomBancoOrdExt As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCtaOrdenante As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRfcEmisorCtaBen As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCtaBeneficiario As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTipoCadPago As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCertPago As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCadPago As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSelloPago As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRFC As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFechaPago As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GurdarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents LayoutControl4 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents SimpleButtonVistaPrevia As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlGroup4 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents RepositoryItemCheckEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents DeleteButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EditComplementoBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents NewCompBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DelComplementoBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents IDGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LayoutControl3 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LugarExpedicionButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LayoutControlGroup3 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LugarExpedicionLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem

    ''' <summary>
    ''' Both selection helpers are declared without New. They hold Nothing until other code of the
    ''' class assigns them, so using either one earlier throws a NullReferenceException.
    ''' </summary>
    Private TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection
    Private TempGridCheckMarksSelectionComplemento As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection

    ''' <summary>
    ''' Campos and CamposSimples start as empty strings rather than Nothing, so concatenating them
    ''' or reading their Length works before anything is stored in them.
    ''' </summary>
    Dim Campos As String = String.Empty
    Dim CamposSimples As String = String.Empty

    ''' <summary>
    ''' PredefinedFilter is Protected, so a form derived from this one can read or replace it. It
    ''' starts empty.
    ''' </summary>
    Protected PredefinedFilter As String = ""

    ''' <summary>
    ''' Both tables are public and are created along with the form, so outside code can fill or read
    ''' them at once. They start with no columns or rows until something defines them.
    ''' </summary>
    Public DtComplementos As New DataTable
    Public DtDocRelacionados As New DataTable

    ''' <summary>
    ''' OperacionPago and OperacionList have no initializer, so they stay Nothing until assigned.
    ''' Auto_OperacionList, by contrast, exists from construction.
    ''' </summary>
    Public OperacionPago As CLS_OperacionInfo
    Public OperacionList As List(Of CLS_OperacionInfo)

    ''' <summary>
    ''' These business-layer objects are field initializers. Each form instance gets its own, and
    ''' they are created before the constructor body runs.
    ''' </summary>
    Dim RecepcionPagosBAL As New Complementos.CLS_RecepcionPagosBAL
    Dim PagoList As New List(Of CLS_Pago)

    ''' <summary>
    ''' SucursalInfo starts as an empty instance, while PF_SucursalInfo further down starts as
    ''' Nothing. Only the latter needs a null check before its members are read.
    ''' </summary>
    Dim SucursalInfo As New CLS_SurcursalInfo
    Dim SucursalBAL As New CLS_SucursalBAL
    Dim SucursalesInfo As New List(Of CLS_SurcursalInfo)

    Public PagoInfoExtra As New List(Of String)
    ''' <summary>
    ''' PagoComplementoIds is private and starts empty, unlike the public PagoInfoExtra list above
    ''' it.
    ''' </summary>
    Dim PagoComplementoIds As New List(Of Integer)

    Dim Extra As String = String.Empty
    ''' <summary>
    ''' Contador, ComplementoId and ID all start at zero as plain Integer fields. A zero value
    ''' cannot tell "never set" apart from an actual zero.
    ''' </summary>
    Dim Contador As Integer = 0
    ''' <summary>
    ''' The DataSet is named "Comp". That name becomes the root element when the DataSet is written
    ''' with WriteXml, and it is used when XML is read back with ReadXml.
    ''' </summary>
    Dim ds As New DataSet("Comp")
    Dim ComplementoId As Integer
    Public InitialPag As New CLS_Pago

    Public Auto_OperacionList As New List(Of CLS_OperacionInfo)
    ''' <summary>
    ''' DeletedOperacionList is private and created empty, whereas Auto_OperacionList is public.
    ''' Outside code can reach only the latter.
    ''' </summary>
    Private DeletedOperacionList As New List(Of CLS_OperacionInfo)
    Public PF_SucursalInfo As CLS_SurcursalInfo = Nothing
    Dim ID As Integer = 0
    ''' <summary>
    ''' SucursalIDAux holds its identifier as a string and starts empty, not Nothing.
    ''' </summary>
    Public SucursalIDAux As String = ""
    ''' <summary>
    ''' Auto starts as True, so any check on it passes until code sets it to False.
    ''' </summary>
    Dim Auto As Boolean = True

    ''' <summary>
    ''' Every field initializer above runs before InitializeComponent is called here. So the tables,
    ''' lists and business objects already exist when the designer code, and any event it raises,
    ''' first runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes MyBase.Dispose run even if disposing the component container
        ' throws.
        Try
            ' The container is disposed only on an explicit Dispose call (disposing is True), and
            ' only if the designer created it. During finalization, managed objects are left
            ' alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form.Dispose releases the window handle and the child controls. It must run
            ' on every path, which is why it sits in the Finally block.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
