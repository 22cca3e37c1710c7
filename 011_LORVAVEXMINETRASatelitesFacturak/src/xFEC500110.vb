' Holds the form's state fields and properties, builds its controls through InitializeComponent in
' the constructor, and frees the designer component container on disposal before handing off to
' the base form.
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCore
Imports LORVAVEX.MINETRA.Logic
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.PROCNASA.Logic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class xFEC500110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region "Fields"
    Dim TempGridCheckMarksSelection As GridCheckMarksSelection
    Dim dtOperationTable As DataTable
    Private FacturakPermissions As CLS_PERMISOS
    ''' <summary>
    ''' Created by its field initializer, so an instance exists before the constructor body runs
    ''' InitializeComponent.
    ''' </summary>
    Private InvoiceFunctions As New CLS_Invoices

#End Region
#Region "Properties"
    Private Property ViewOperation As String
    Private Property ViewSeries As String
    Private Property FieldOperation As String
    Private Property Pedido As Integer

#End Region

    Private Campos As String = ""
    Private RecepcionDePagos As CLS_RecepcionPagos

    ''' <summary>
    ''' Read from the clock once, at construction: a form built in March starts with MesProceso = 3.
    ''' </summary>
    Private MesProceso As Integer = Now.Month
    Private AnioProceso As Integer = Now.Year

#Region "CTORs"
    Public Sub New()
        InitializeComponent()

    End Sub

#End Region

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit dispose; the base call below runs either
        ' way.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
