Imports System.Data.SqlClient
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFDi

Partial Public Class xFEC1120110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Dim CuentaContableCliente As String = ""
    Dim ErrorMessage As String = Nothing

    ' The payment-method catalogue the documents grid's MetodoDePagoDR column looks up (loaded on Load).
    Private dtMetodosDePago As DataTable

    ' The invoices CLS_RecepcionPagos sends along with the documents of the payment.
    Public Property OperacionListPropina As List(Of CLS_OperacionInfo)
    Public gGeneralConfig As New CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
    Public GeneraConfigBAL As New CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL
    ''' <summary>
    ''' The initializer creates a payment on construction, so Pago starts non-Nothing.
    ''' </summary>
    Public Property Pago As New Satelites.Facturak.EntityObjects.Complementos.CLS_Pago

    Public Sub New()
        InitializeComponent()
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base form release its own resources even if disposing the components
        ' container throws.
        Try
            ' Components are disposed only on explicit disposal, never during finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
