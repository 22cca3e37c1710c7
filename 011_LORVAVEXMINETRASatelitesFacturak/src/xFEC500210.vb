' Declares the fields and lifecycle plumbing of a DevExpress XtraForm: bar buttons, grid columns
' and several cached report instances wired WithEvents, plus form-level state such as tables,
' permissions and configuration objects. Construction builds the controls, and Dispose releases
' the components container before handing off to the base form. The public ViewOperation,
' ViewSeries and FieldOperation members are the only state here that outside callers can set.
Imports LORVAVEX.MINETRA.CoreFoundation.Utilities
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class xFEC500210
    Inherits DevExpress.XtraEditors.XtraForm

#Region " Windows Form Designer generated code "

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Creating the form runs InitializeComponent first, so the WithEvents controls declared below
    ''' are populated once construction returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only when disposing is True and it exists, so a finalizer-path
        ' call with disposing False skips it.
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        ' The base form is disposed on every path, including when components is Nothing.
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region " Componentes del XtraForm "

    Friend WithEvents SalirBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents CachedRpt_Fctrk_CFDsListado1 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents CachedRpt_Fctrk_CFDsListado2 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents CachedRpt_Fctrk_CFDsListado3 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents bbtnPublicoGeneral As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents bbtnBoletos As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents bbtnConsumos As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents CachedRpt_Fctrk_CFDsListado4 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents CachedRpt_Fctrk_CFDsListado5 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents GridColumnHuesped As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnHabitacion As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnReferencia As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents bbtnReFacturar As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents GridColumnNameFile As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CachedRpt_Fctrk_CFDsListado6 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarLargeButtonItem2 As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents DividirBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents AgruparBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents BarLargeButtonItem3 As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
#End Region

#Region "FormProperties"

    Dim bEnableEvents As Boolean = True

#End Region

    Private TempGridCheckMarksSelection As MINETRA.WinForms.Common.GridCheckMarksSelection

    Dim dtOperationTable As DataTable
    Dim FacturakPermissions As LORVAVEX.PROCNASA.Classes.CLS_PERMISOS
    Dim dtCatalagoProductos As DataTable


    Dim bStart As Boolean


    ''' <summary>
    ''' The field initializer creates one BAL instance per form before the constructor body runs,
    ''' while GeneralConfig and RenvovikOnQConfigInfo stay Nothing until something assigns them.
    ''' </summary>
    Dim GeneralConfigBAL As New BusinessLayer.CLS_GeneralConfigBAL
    Dim GeneralConfig As CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo

    Dim RenvovikOnQConfigInfo As EntityObjects.Interfaces.CLS_GalbedexOnQInfo

    ''' <summary>
    ''' Defaults to True on every new form instance until other code changes it.
    ''' </summary>
    Dim PreFacturasPorUsuario As Boolean = True

    ''' <summary>
    ''' Unlike the Dim fields, these are public, so a caller can set them on the form instance;
    ''' FieldOperation is an auto-implemented property.
    ''' </summary>
    Public ViewOperation As String
    Public ViewSeries As String
    Public Property FieldOperation As String

    Dim Campos As String = ""


End Class
