' Declares a DevExpress ribbon form: its disposal logic, its designer controls, and its state for
' payments, operations and branches. The constructor builds the controls through
' InitializeComponent. Most state fields are created empty when the form is constructed, while a
' few start as Nothing or as fixed defaults.
Imports CHK_NETWinForms.CLS_ChecksumMAIN
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.Presentation.ClientLogic
Imports LORVAVEX.MINETRA.Presentation.Utility
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class xFEC1130011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Base disposal sits in Finally, so it still runs if disposing the component container
        ' throws.
        Try
            ' The container is disposed only on an explicit Dispose call, never from a finalizer,
            ' and only if the designer created one.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls' events; each one is Nothing until
    ''' InitializeComponent assigns it.
    ''' </summary>
    Friend WithEvents DelComplementoBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents IDGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LayoutControl3 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LugarExpedicionButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LayoutControlGroup3 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LugarExpedicionLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem

    Dim Campos As String = String.Empty
    Dim CamposSimples As String = String.Empty
    Protected PredefinedFilter As String = ""
    Dim TempGridCheckMarksSelection As GridCheckMarksSelection
    Dim TempGridCheckMarksSelectionComplemento As GridCheckMarksSelection
    ''' <summary>
    ''' Both tables are created with the form, so they are never Nothing, but they have no columns
    ''' or rows until filled.
    ''' </summary>
    Public DtComplementos As New DataTable
    Public DtDocRelacionados As New DataTable
    ''' <summary>
    ''' Unlike Auto_OperacionList, these start as Nothing and must be assigned before use.
    ''' </summary>
    Public OperacionPago As CLS_OperacionInfo
    Public OperacionList As List(Of CLS_OperacionInfo)
    Dim RecepcionPagosBAL As New CLS_RecepcionPagosBAL
    Dim PagoList As New List(Of CLS_Pago)
    Dim SucursalInfo As New CLS_SurcursalInfo
    Dim SucursalBAL As New CLS_SucursalBAL
    Dim SucursalesInfo As New List(Of CLS_SurcursalInfo)

    Public PagoInfoExtra As New List(Of String)
    Dim PagoComplementoIds As New List(Of Integer)
    Dim Extra As String = String.Empty
    Dim Contador As Integer = 0
    ''' <summary>
    ''' The data set is created empty under the name "Comp".
    ''' </summary>
    Dim ds As New DataSet("Comp")
    Dim ComplementoId As Integer
    Public InitialPag As New CLS_Pago

    Public Auto_OperacionList As New List(Of CLS_OperacionInfo)
    Private DeletedOperacionList As New List(Of CLS_OperacionInfo)

    Public PF_SucursalInfo As CLS_SurcursalInfo = Nothing

    Dim ID As Integer = 0


    Public SucursalIDAux As String = ""
    ''' <summary>
    ''' Auto starts True on every new instance.
    ''' </summary>
    Private Auto As Boolean = True

    ''' <summary>
    ''' InitializeComponent has to run before any control field is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
