' Declares the designer-managed part of a DevExpress form: toolbar buttons, grid columns and six
' cached report components, together with private state fields. Controls are created by
' InitializeComponent in the constructor. They are released through the components container when
' the form is disposed.
Imports System.Data.SqlClient
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraLayout.Utils
Imports LORVAVEX.MINETRA.WinForms.Common
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.Satelites.EntityObjects.Interfaces
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPrinting
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class xFEC500210
  Inherits DevExpress.XtraEditors.XtraForm

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()>
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    ' Only the managed disposal path (disposing True) releases the container. The check also
    ' covers a form whose designer added no components, leaving the field Nothing.
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    ' The base form is disposed on both paths, whether or not the container existed.
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  ''' <summary>
  ''' WithEvents lets other parts of this partial class handle these buttons' clicks with Handles
  ''' clauses.
  ''' </summary>
  Friend WithEvents bbtnImportNavision As DevExpress.XtraBars.BarLargeButtonItem
  Friend WithEvents SalirBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
  ''' <summary>
  ''' Six separate instances of the same cached report type are declared, each one its own field.
  ''' </summary>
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

  ''' <summary>
  ''' Flag that starts True, so events are enabled from construction until code sets it otherwise.
  ''' </summary>
  Private bEnableEvents As Boolean = True
  Private TempGridCheckMarksSelection As GridCheckMarksSelection
  Private dtOperationTable As DataTable
  Private FacturakPermissions As LORVAVEX.EVRERA.Classes.CLS_PERMISOS
  Private dtCatalagoProductos As DataTable
  Private bStart As Boolean

  ''' <summary>
  ''' Created by a field initializer, so each form instance gets its own business-layer object
  ''' before InitializeComponent runs.
  ''' </summary>
  Private GeneralConfigBAL As New Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
  Private GeneralConfig As CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
  Private RenvovikOnQConfigInfo As Interfaces.CLS_GalbedexOnQInfo

  ''' <summary>
  ''' Starts True for every new form instance.
  ''' </summary>
  Private PreFacturasPorUsuario As Boolean = True

  'FacturaK 4.0: Se actualiza vista cuando se editla un registro
  Public ViewOperation As String
  ''' <summary>
  ''' Public fields, so callers can assign the view values directly before or after showing the
  ''' form.
  ''' </summary>
  Public ViewSeries As String

  ''' <summary>
  ''' Field initializers run before this body, so the fields above are already set when
  ''' InitializeComponent builds the controls.
  ''' </summary>
  Public Sub New()
    InitializeComponent()
  End Sub

#Region " Eventos de la Forma "

#End Region

  ''' <summary>
  ''' Has no initializer, so it stays Nothing until assigned.
  ''' </summary>
  Dim _FieldOperation As String

  Private Campos As String = ""

#Region " Obtener nombres de campos de la GridView"
#End Region

#Region " Filtro en GridView "
#End Region
End Class
