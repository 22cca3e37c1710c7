' Declares the designer-side half of a ribbon form: banded grid columns, grid bands, ribbon
' buttons and a page group exposed as WithEvents fields, plus private state such as a book
' dataset, check-mark selection helpers, a grid layout file path, two controller objects and a
' notes form. Dispose releases the components container and then hands off to the base ribbon
' form. The constructor only calls InitializeComponent.
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.eBook.Forms
Imports DevExpress.XtraBars.Docking2010
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Entities


Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class xFEC840111
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is checked for Nothing because the container may never have been created.
        ' disposing is False when the call comes from the finalizer, and managed objects must not
        ' be touched then.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs whether disposing is True or False, so the base ribbon form always
        ' gets to release its own resources.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses in the class bind to events on these columns and buttons.
    ''' </summary>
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
    Friend WithEvents GridBand1 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gridBand2 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents RespuestaBandedGridColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents ActualizarRespuestaBarButtonItem As DevExpress.XtraBars.BarButtonItem

    Private BookDataset As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
    Private CheckMarkGridSelection As LORVAVEX.MINETRA.WinForms.Common.GridBandedCheckMarksSelection
    ''' <summary>
    ''' The path is fixed when the form is constructed, using the working directory at that moment.
    ''' For example, C:\App gives C:\App\eFact_Fijas.xml, so a later directory change does not move
    ''' it.
    ''' </summary>
    Private LayoutPath As String = String.Format("{0}\{1}", System.Environment.CurrentDirectory, "eFact_Fijas.xml")
    Private Viewid As Integer = 0
    Private DbDescriptiontext As String = String.Empty

    Private CTRL_FactFija As CTRL_FacFija
    Private CTRL_Replacetext As CTRL_ReemplazarTexto
    Private TableName As String
    Protected frmNotes As xEBN180021
    Private TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection

    Private m_RFC As String
    Private m_FolioPedido As Integer

    Private isExpanded As Boolean = False

    ''' <summary>
    ''' Until an assignment runs, every WithEvents field still holds Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
End Namespace
