' Declares the DevExpress controls of the xFEC1120110 ribbon form: grid columns for a per-document
' grid, in-place repository editors, text, spin and button editors, and the layout items that
' place them. Every control field is Friend WithEvents, so handlers in any part of the partial
' class can attach to it with Handles clauses. The class also exposes the public Monedas list.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects


Partial Public Class xFEC1120110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' A LayoutControlItem holds the caption, size and position of one control inside a DevExpress
    ''' LayoutControl, so moving or relabeling a field means changing its layout item as well as the
    ''' control.
    ''' </summary>
    Friend WithEvents LayoutControlItem182 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' Each GridColumn describes one column of a grid view; because the field is WithEvents,
    ''' assigning a new column to it detaches Handles-bound handlers from the old column and
    ''' attaches them to the new one.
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
    ''' Repository items are editor templates rather than live controls, so one instance can be
    ''' shared by several grid columns or controls and a settings change affects all of them.
    ''' </summary>
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit4 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit5 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit6 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RFCTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem183 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    ''' <summary>
    ''' A SpinEdit keeps a numeric EditValue, unlike the TextEdit fields around it, so amounts
    ''' entered here need no parsing from text.
    ''' </summary>
    Friend WithEvents MontoSpinEdit As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents MontoLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents RazonSocialTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents RazonSocialLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' A ButtonEdit pairs a text box with buttons whose clicks raise ButtonClick, the usual place
    ''' to open a selection dialog and write the chosen value back.
    ''' </summary>
    Friend WithEvents FormaPagoButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents FormaPagoLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents MonedaButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents MonedaLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' Spin-edit repository items give numeric in-place editing for grid cells.
    ''' </summary>
    Friend WithEvents SaldoAntRepositoryItemSpinEdit As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents ImpPagadoRepositoryItemSpinEdit As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents SaldoInsolutoRepositoryItemSpinEdit As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents MetodoDePagoDRRepositoryItemLookUpEdit As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents MetodoDePagoDRGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MonedaRepositoryItemLookUpEdit As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents CuentaPagoButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents CuentaPagoLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ResidenciaFiscalButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents ResidenciaFiscalLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents NumRegIdTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' These four columns lack the GridColumn suffix used above, so search for these exact names
    ''' when tracing their handlers.
    ''' </summary>
    Friend WithEvents PropinaPagada As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PropinaInsoluto As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PropinaAnt As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GranTotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TotalPropinaSpinEdit As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents GranTotalSpinEdit As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LayoutControlItemGrantotal As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemTotalpropinas As DevExpress.XtraLayout.LayoutControlItem

#Region "Entidades del documento"

    ''' <summary>
    ''' Entidad principal: Pago
    ''' </summary>
' Pago is declared in xFEC1120110.vb; built once there.
#If False Then
    ''' <summary>
    ''' With the constant False, the compiler skips everything until End If, so this Pago
    ''' declaration is absent from the built class and cannot clash with another partial file.
    ''' </summary>
    Public Property Pago As EntityObjects.Complementos.CLS_Pago
#End If

    ''' <summary>
    ''' Repositorio de monedas
    ''' </summary>
    Public Property Monedas As List(Of CLS_CFDIMonedaInfo)
#End Region

End Class
