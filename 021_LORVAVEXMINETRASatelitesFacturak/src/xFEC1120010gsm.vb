Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Partial Public Class xFEC1120010gsm
    Inherits WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Private CuentaContableCliente As String = ""

    Private ErrorMessage As String = Nothing

    ' The payment-method catalogue the documents grid's MetodoDePagoDR column looks up (loaded on Load).
    Private dtMetodosDePago As DataTable

    ' The invoices CLS_RecepcionPagos sends along with the documents of the payment.
    Public Property OperacionListPropina As List(Of CLS_OperacionInfo)

    Private RecepcionDePagos As CLS_RecepcionPagos

    Private gSinfGeneralConfig As CoreFoundation.eBook.EntityObjects.Sinf.CLS_GeneralConfigInfo

    Public gGeneralConfig As New CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo

    Public GeneraConfigBAL As New CLS_GeneralConfigBAL

    Public Property Pago As New EntityObjects.Complementos.CLS_Pago

    Public Sub New()
        InitializeComponent()
    End Sub

    'Formulario reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block runs the base Dispose even when disposing the components throws.
        Try
            ' When disposing is False the call comes from the finalizer, so managed components are
            ' left untouched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
