' Declares the grid columns, cell editors, header editors and layout items that the rest of this
' partial ribbon form works with, plus two public properties that callers fill in. The fields are
' Friend WithEvents, so code anywhere in the assembly can reach them and methods with Handles
' clauses can react to their events. Nothing here creates an object, so every field and property
' stays Nothing until initialization code assigns it.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.Logic
Imports BlobStorage
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports CHK3.NETClientDesignWCF
Imports CHK3.NETComunes
Imports DevExpress.XtraRichEdit.Layout
Imports DevExpress.Data
Imports DevExpress.XtraGrid.Views.Grid

Partial Public Class xFEC1120010gsm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Each LayoutControlItem positions one control inside the DevExpress layout, which is why most
    ''' editor fields below come paired with a layout item.
    ''' </summary>
    Friend WithEvents LayoutControlItem182 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' These grid columns form one row per related document; a column shows data only once its
    ''' FieldName is bound to a member of the row type.
    ''' </summary>
    Friend WithEvents IdDocumentoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SerieGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FolioGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MonedaDRGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TipoCambioDRGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents NumParcialidadGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ImpSaldoAntGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ImpPagadoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ImpSaldoInsolutoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents IdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' Repository items are editor templates that a grid hands to cells, so one item can serve
    ''' every row of a column, or several columns.
    ''' </summary>
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit4 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit5 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit6 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    ''' <summary>
    ''' Reassigning a WithEvents field detaches Handles-bound handlers from the old control and
    ''' attaches them to the new one.
    ''' </summary>
    Friend WithEvents RFCTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem183 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents MontoSpinEdit As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents MontoLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents RazonSocialTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents RazonSocialLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' Both the payment method and currency fields are ButtonEdits rather than plain text boxes, so
    ''' a value can be chosen through a button-click handler.
    ''' </summary>
    Friend WithEvents FormaPagoButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents FormaPagoLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents MonedaButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents MonedaLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' Spin-edit repository items give the three balance columns numeric, step-adjustable cell
    ''' editing.
    ''' </summary>
    Friend WithEvents SaldoAntRepositoryItemSpinEdit As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents ImpPagadoRepositoryItemSpinEdit As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents SaldoInsolutoRepositoryItemSpinEdit As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    ''' <summary>
    ''' Lookup repository items show a drop-down list whose data source must be set before the list
    ''' holds choices.
    ''' </summary>
    Friend WithEvents MetodoDePagoDRRepositoryItemLookUpEdit As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents MetodoDePagoDRGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MonedaRepositoryItemLookUpEdit As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents CuentaPagoButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents CuentaPagoLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ResidenciaFiscalButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents ResidenciaFiscalLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents NumRegIdTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EliminarGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemButtonEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    ''' <summary>
    ''' Both a button editor and a check editor are declared for cells, and either can be assigned
    ''' to the delete column.
    ''' </summary>
    Friend WithEvents DeleteRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    ''' <summary>
    ''' Unlike the later SplashScreenManager3 property, this field is Private, so only this class
    ''' can use it.
    ''' </summary>
    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager
    Friend WithEvents TipoCambioHOYGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MontoPagoMXNgridColumn As DevExpress.XtraGrid.Columns.GridColumn

#Region "Constructor"
#End Region

#Region "VARIABLES GLOBALES"

    ''' <summary>
    ''' This auto-property stays Nothing until a caller assigns it, so any code that reads it before
    ''' then gets Nothing.
    ''' </summary>
' Pago is declared in xFEC1120010gsm.vb; built once there.
#If False Then
    Public Property Pago As CLS_Pago
#End If
    ''' <summary>
    ''' Enumerating Monedas before a caller assigns a list throws a NullReferenceException.
    ''' </summary>
    Public Property Monedas As List(Of CLS_CFDIMonedaInfo)
    ''' <summary>
    ''' As an auto-property rather than a WithEvents field, it cannot be the target of Handles
    ''' clauses.
    ''' </summary>
    Public Property SplashScreenManager3 As DevExpress.XtraSplashScreen.SplashScreenManager

#End Region

End Class
