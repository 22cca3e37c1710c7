<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC500110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents bbtnNuevo As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbtnEditar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PrintPreviewBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents AddendaBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbtnCFD As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbtnExcel As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents OpcionesRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroupPrincipal As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents IdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SerieGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn8 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn9 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn10 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn11 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnUsuario As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnNoControl As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents NavBarControl1 As DevExpress.XtraNavBar.NavBarControl
    Friend WithEvents NavBarGroup1 As DevExpress.XtraNavBar.NavBarGroup
    Friend WithEvents NavBarItem1 As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents NavBarGroupControlContainer1 As DevExpress.XtraNavBar.NavBarGroupControlContainer
    Friend WithEvents LabelControlOperation As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmbOperacionType As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControlSerie As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkcmbSerie As DevExpress.XtraEditors.CheckedComboBoxEdit
    Friend WithEvents btnConsultar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControlAvailabeFolios As DevExpress.XtraEditors.LabelControl
    Friend WithEvents XtraProgressControl1 As LORVAVEX.MINETRA.WinForms.XtraProgressControl
    Friend WithEvents GridColumnCurrency As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCash As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PreviewBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents searchBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents NotariosBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents AutosUsadosBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ServiciosBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents sbiComplementos As DevExpress.XtraBars.BarSubItem
    Friend WithEvents iComplementoAutosNuevos As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ComExtBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents INEBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PagosBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RelacionadosBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents EliminarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents sbiRelacionDocumentos As DevExpress.XtraBars.BarSubItem
    Friend WithEvents NotaCreditoBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents AnticipoBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PagoTerceroBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LeyendaBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents AdjuntarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents NotasFacturaBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents IDFacturaFijaGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PeriodicidadGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents NotaGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents EnviarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExportarPDFBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents EmailGridColumn As DevExpress.XtraGrid.Columns.GridColumn
End Class
