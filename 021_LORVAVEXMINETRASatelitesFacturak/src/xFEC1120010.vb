Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns

Partial Public Class xFEC1120010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Private CuentaContableCliente As String = ""


    Private ErrorMessage As String = Nothing

    ' The payment-method catalogue the documents grid's MetodoDePagoDR column looks up (loaded on Load).
    Private dtMetodosDePago As DataTable

    ' The invoices CLS_RecepcionPagos sends along with the documents of the payment.
    Public Property OperacionListPropina As List(Of CLS_OperacionInfo)


    Protected PredefinedFilter As String = ""

    Public gGeneralConfig As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo

    Public GeneraConfigBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL

    Private SucursalBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SucursalBAL

    Private SucursalesInfo As New List(Of CLS_SurcursalInfo)


    Public TipoRelacion As String = ""
    Public UUIDRelacionado As String = ""
    Public SucursalIDAux As String = ""
    Public CodigoPostalSucursal As String = ""
    Public NombreSucursal As String = ""

    ''' <summary>
    ''' Stays Nothing until a branch is assigned, so callers must check before use.
    ''' </summary>
    Public S_SucursalInfo As CLS_SurcursalInfo = Nothing


    ''' <summary>
    ''' Starts as a new instance, so Pago is never Nothing unless a caller assigns it.
    ''' </summary>
    Public Property Pago As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago()

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from the finalizer, so managed components are
            ' left alone. The null check covers forms whose designer created no container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base form's cleanup sits in Finally so it still runs if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
