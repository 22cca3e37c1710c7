Partial Class xFEC640010
    Inherits LORVAVEX.MINETRA.WinForms.MinetraGeneralXtraForm


    Friend WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection

    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection

    Friend WithEvents GeneralBarManager As DevExpress.XtraBars.BarManager

    Friend WithEvents TitleBar As DevExpress.XtraBars.Bar

    Friend WithEvents FormTitleBarStaticItem As DevExpress.XtraBars.BarStaticItem

    Friend WithEvents ToolsBar As DevExpress.XtraBars.Bar

    Friend WithEvents ExitBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem

    Friend WithEvents YearBarEditItem As DevExpress.XtraBars.BarEditItem

    Friend WithEvents YearRepositoryItemSpinEdit As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit

    Friend WithEvents MonthBarEditItem As DevExpress.XtraBars.BarEditItem

    Friend WithEvents MonthRepositoryItemComboBox As DevExpress.XtraEditors.Repository.RepositoryItemComboBox

    Friend WithEvents SearchBarButtonItem As DevExpress.XtraBars.BarButtonItem

    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl

    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl

    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl

    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl

    Friend WithEvents TitleBarStaticItem As DevExpress.XtraBars.BarStaticItem

    Friend WithEvents BarLargeButtonItem1 As DevExpress.XtraBars.BarLargeButtonItem

    Friend WithEvents ReportNameRepositoryItemTextEdit As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit

    Friend WithEvents GeneralXtraTabControl As DevExpress.XtraTab.XtraTabControl

    Friend WithEvents GeneralXtraTabPage As DevExpress.XtraTab.XtraTabPage

    Friend WithEvents GeneralLayoutControl As DevExpress.XtraLayout.LayoutControl

    Friend WithEvents SucursalPrefixTextEdit As DevExpress.XtraEditors.TextEdit

    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup

    Friend WithEvents SucursalPrefixLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem

    Friend WithEvents InterfaseTypeComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit

    Friend WithEvents InterfaseTypeLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem

    Friend WithEvents DefaultMailTextEdit As DevExpress.XtraEditors.TextEdit

    Friend WithEvents DefaultMailLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem

    Friend WithEvents PrinterNameFacturaTextEdit As DevExpress.XtraEditors.TextEdit

    Friend WithEvents PrinterNameFacturaLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem

    Friend WithEvents NumberOfCopiesFacturaSpinEdit As DevExpress.XtraEditors.SpinEdit

    Friend WithEvents NumberOfCopiesFacturaLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem

    Friend WithEvents PrinterNameNotasTextEdit As DevExpress.XtraEditors.TextEdit

    Friend WithEvents PrinterNameNotasLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem

    Friend WithEvents NumberOfCopiesNotasSpinEdit As DevExpress.XtraEditors.SpinEdit

    Friend WithEvents NumberOfCopiesNotasLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem

    Friend WithEvents SaveBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem

    Friend WithEvents AutoStartCheckEdit As DevExpress.XtraEditors.CheckEdit

    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem

    Friend WithEvents AutomaticSendToMailFacturaCheckEdit As DevExpress.XtraEditors.CheckEdit

    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem

    Friend WithEvents AutomaticSendToPrinterFacturaCheckEdit As DevExpress.XtraEditors.CheckEdit

    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem

    Friend WithEvents AutomaticSendToPrinterNotaCheckEdit As DevExpress.XtraEditors.CheckEdit

    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem

    Friend WithEvents GenericSQLXtraTabPage As DevExpress.XtraTab.XtraTabPage

    Friend WithEvents InterfaseGenericSQLLayoutControl As DevExpress.XtraLayout.LayoutControl

    Friend WithEvents ImportProcessComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit

    Friend WithEvents LayoutControlGroup3 As DevExpress.XtraLayout.LayoutControlGroup

    Friend WithEvents ImportProcessLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem

    Friend WithEvents GenericSQLPanelControl As DevExpress.XtraEditors.PanelControl

    Friend WithEvents InterfaseCtrL_SQLDatabaseConnectionXtraUserControl As LORVAVEX.MINETRA.WinForms.CTRL_SQLDatabaseConnectionXtraUserControl

    Friend WithEvents ValidateDatabaseSimpleButton As DevExpress.XtraEditors.SimpleButton

    Friend WithEvents InstructionsLabelControl As DevExpress.XtraEditors.LabelControl

    Friend WithEvents CreateDatabaseSimpleButton As DevExpress.XtraEditors.SimpleButton

    Friend WithEvents ImportProcessConfigSimpleButton As DevExpress.XtraEditors.SimpleButton

End Class
