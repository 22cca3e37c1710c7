' Declares part of a ribbon form built on eBookGeneralRibbonForm, holding the state fields its
' other members use and a constructor that only calls InitializeComponent.
Imports System.ServiceModel
Imports ClientFac4.com.sat.cfdi
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.cls_Operacion
Imports LORVAVEX.MINETRA.Reporteador
Imports LORVAVEX.MINETRA.WinForms.Common
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.XtraPrinting.BarCode
Imports LORVAVEX.MINETRA.xml
Imports System.Web
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.XtraEditors.Repository
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Excel_de_Errores_Documentos_CFDIs

Partial Public Class xFEC500110
    Inherits eBookGeneralRibbonForm


    Private TempGridCheckMarksSelection As GridCheckMarksSelection

    Private dtOperationTable As DataTable

    Dim FacturakPermissions As LORVAVEX.PROCNASA.Classes.CLS_PERMISOS

    ''' <summary>
    ''' Each form instance creates its own CLS_Invoices object.
    ''' </summary>
    Private InvoiceFunctions As New CLS_Invoices

    Private _ViewOperation As String

    Private _ViewSeries As String

    Private _FieldOperation As String

    Private _Pedido As Integer

    Private Campos As String = "" 'Campos extra dados de alta

    Private RecepcionDePagos As CLS_RecepcionPagos

    ''' <summary>
    ''' Read from the system clock once, when the form is created. A form created in month 3 keeps 3
    ''' here even if it stays open past the month's end.
    ''' </summary>
    Private MesProceso As Integer = Now.Month

    Private AnioProceso As Integer = Now.Year

    ''' <summary>
    ''' Field initializers run before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
