' Declares the designer half of a DevExpress ribbon form, with its layout controls and the fields
' that hold its working state. Those fields include data tables, payment and operation lists,
' branch records and business-layer objects, all created when the form is instantiated. The
' constructor builds the controls, and Dispose releases the components container before the base
' form cleans up.
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Repository
Imports LORVAVEX.MINETRA.Wapp
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.Comercio_Exterior
Imports LORVAVEX.MINETRA.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Comercio_Exterior
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CatalogosSAT
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class xFEC1130012
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers attach to these controls through Handles clauses.
    ''' </summary>
    Friend WithEvents CodigoPostalTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem4 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem

    Private TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection
    Private TempGridCheckMarksSelectionComplemento As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection
    Private Campos As String = String.Empty
    Private CamposSimples As String = String.Empty
    Protected PredefinedFilter As String = ""
    ''' <summary>
    ''' Both tables are created at field initialization, so they are never Nothing after
    ''' construction, and they are public so callers can fill or read them.
    ''' </summary>
    Public DtComplementos As New System.Data.DataTable()
    Public DtDocRelacionados As New System.Data.DataTable()
    ''' <summary>
    ''' OperacionPago and OperacionList start as Nothing, unlike Auto_OperacionList, so code reading
    ''' them must check for Nothing first.
    ''' </summary>
    Public OperacionPago As CLS_OperacionInfo
    Public OperacionList As List(Of CLS_OperacionInfo)
    Private RecepcionPagosBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL()
    Private PagoList As New List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago)()
    Private SucursalInfo As New CLS_SurcursalInfo()
    Private SucursalBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SucursalBAL()
    Private SucursalesInfo As New List(Of CLS_SurcursalInfo)()
    Public PagoInfoExtra As New List(Of String)()
    Private Extra As String = String.Empty
    Private Contador As Integer = 0
    Private ds As New System.Data.DataSet("Comp")
    Private ComplementoId As Integer
    Public InitialPag As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago()
    Public Auto_OperacionList As New List(Of CLS_OperacionInfo)()
    Private DeletedOperacionList As New List(Of CLS_OperacionInfo)()
    Public PF_SucursalInfo As CLS_SurcursalInfo = Nothing
    Private ID As Integer = 0
    Public SucursalIDAux As String = ""
    Private Auto As Boolean = True

    ''' <summary>
    ''' InitializeComponent must run before any control field is used, because every control is
    ''' Nothing until it runs.
    ''' </summary>
    Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally ensures the base Dispose still runs if disposing the container throws.
        Try
            ' Managed components are released only on explicit disposal (disposing True) and only
            ' if the container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
