' Declares the designer side of a DevExpress ribbon form built around a banded grid. It holds the
' ribbon buttons and groups, the grid bands and columns, the editor repository items, and private
' state for a dataset, check-mark selections, a layout file path, helper controls and a notes
' form. The constructor runs InitializeComponent before any other code can use these fields.
' Dispose releases the designer's component container and then the base form.
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Controls
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.BandedGrid.ViewInfo
Imports System.ComponentModel
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.WinForms.eBook.Forms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCore
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFDLib

Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class xFEC840111
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is disposed only when Dispose(True) is called explicitly. On a finalizer
        ' pass (disposing False), managed objects are left alone. The Nothing check covers a form
        ' whose designer never created a container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs in both cases and after the container, so the form's own resources
        ' are released even when disposing is False.
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these fields. Assigning a new object to a field
    ''' moves the handlers to that object.
    ''' </summary>
    Friend WithEvents ReplaceBarEditItem As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemPopupContainerEdit4 As DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit
    Friend WithEvents RepositoryItemNotaTextEdit As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents Ejecutivo As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents EjecutivoCliente As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents NotasBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents VisualizarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents EstatusBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Estatus As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents FElaboracionGridColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents MunicipioGridColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents EstadoGridColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents ExpedidoEnGridColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents CustomServiceBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup5 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents EmailClienteBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RespuestaBandedGridColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents ActualizarRespuestaBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents UpdateCustomerDataBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup6 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents GridBand1 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gridBand2 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents IDClientBandedGridColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn

    ''' <summary>
    ''' The dataset, the two selection helpers and the two control helpers start as Nothing. Code
    ''' must check or assign them before use.
    ''' </summary>
    Private BookDataset As CLS_BookDataset
    Private CheckMarkGridSelection As GridBandedCheckMarksSelection
    ''' <summary>
    ''' Built from the process's current working directory at construction, not from the
    ''' executable's folder. For example, a current directory of C:\App gives
    ''' C:\App\eFact_Fijas.xml.
    ''' </summary>
    Private LayoutPath As String = $"{System.Environment.CurrentDirectory}\{"eFact_Fijas.xml"}"
    Private Viewid As Integer = 0
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so string operations on it work before a
    ''' value is assigned.
    ''' </summary>
    Private DbDescriptiontext As String = String.Empty
    Private CTRL_FactFija As CTRL_FacFija
    Private CTRL_Replacetext As CTRL_ReemplazarTexto
    Private TableName As String
    ''' <summary>
    ''' Declared Protected, unlike the neighbouring fields, so derived forms can reach the notes
    ''' form.
    ''' </summary>
    Protected frmNotes As LORVAVEX.MINETRA.WinForms.eBook.Forms.xEBN180021
    Private TempGridCheckMarksSelection As GridCheckMarksSelection
#Region "Private Member Variables" '------------------------------------------------------------'

    Private m_RFC As String
    Private m_FolioPedido As Integer
    ''' <summary>
    ''' Starts as False when the form is created.
    ''' </summary>
    Private isExpanded As Boolean = False
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
