' Declares the controls and working state of a DevExpress ribbon form, derived from
' eBookGeneralRibbonForm, for editing settings: interface type, a prefix, input, output and
' temporary directories, automatic print and mail switches, printer names and copy counts, retry
' attempts and database connections. The settings are spread over tab pages, each laid out by a
' LayoutControl. Every control sits in a Friend WithEvents field, so other code in the assembly
' can reach it, and Handles-clause handlers attach whenever the field is assigned. The constructor
' builds the control tree first, Dispose tears it down, and three private fields hold the
' configuration and connection objects the form edits.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Utils
Imports LORVAVEX.MINETRA.WinForms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class xFEC640110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' An ImageCollection only stores images and shows nothing until a control's image property
    ''' points at it, while DefaultLookAndFeel sets the default skin for every DevExpress control in
    ''' the application, not just this form.
    ''' </summary>
    Friend WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents SaveBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GeneralRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents PrincipalRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    ''' <summary>
    ''' An XtraTabPage shows its contents only while it is the selected page of an XtraTabControl,
    ''' so controls on an unselected page still exist and keep their values.
    ''' </summary>
    Friend WithEvents GeneralXtraTabControl As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents GeneralXtraTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents GenericSQLXtraTabPage As DevExpress.XtraTab.XtraTabPage
    ''' <summary>
    ''' A LayoutControlItem places exactly one control inside a LayoutControl under its root
    ''' LayoutControlGroup, and SimpleSeparator and SimpleLabelItem fields are layout-only items
    ''' with no editor behind them.
    ''' </summary>
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    ''' <summary>
    ''' A ComboBoxEdit takes its choices from Properties.Items, and its EditValue is Nothing until
    ''' something is chosen or assigned, so code that reads it must handle that case.
    ''' </summary>
    Friend WithEvents InterfaseTypeComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents InterfaseTypeLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents DefaultMailTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents AutomaticSendToMailFacturaCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents AutoSaveClientsCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents AutoStartCheckEdit As DevExpress.XtraEditors.CheckEdit
    ''' <summary>
    ''' A ButtonEdit raises ButtonClick, not Click, when its embedded button is pressed, so a
    ''' handler for that button must use the ButtonClick event.
    ''' </summary>
    Friend WithEvents TempDirectoryButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents OutputDirectoryButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents InputDirectoryButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents AutomaticSendToPrinterFacturaCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents SucursalPrefixTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents AutomaticSendToPrinterNotaCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents SucursalPrefixLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents InputDirectoryLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents OutputDirectoryLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents TempDirectoryLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents DefaultMailLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem11 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem10 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' SpinEdit.Value is a Decimal, so a copy count read from it needs converting to Integer. Its
    ''' range is enforced only when Properties.MinValue and MaxValue differ; when both are equal,
    ''' any value is accepted.
    ''' </summary>
    Friend WithEvents NumberOfCopiesNotasSpinEdit As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents NumberOfCopiesFacturaSpinEdit As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents PrinterNameNotasTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents PrinterNameFacturaTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents PrinterNameFacturaLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PrinterNameNotasLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents NumberOfCopiesFacturaLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents NumberOfCopiesNotasLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControl2 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ValidateDatabaseSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents CreateDatabaseSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem17 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem18 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SimpleLabelItem2 As DevExpress.XtraLayout.SimpleLabelItem
    Friend WithEvents FeedBackProcessSimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents FeedBackProcessComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ImportProcessConfigSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ImportProcessComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ImportProcessLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem24 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents FeedBackProcessLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem26 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents InstructionsLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LayoutControlItem16 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' This connection editor comes from the program's own WinForms library rather than DevExpress,
    ''' and the layout item declared after it places it in a LayoutControl like any other control.
    ''' </summary>
    Friend WithEvents InterfaseCtrL_SQLDatabaseConnectionXtraUserControl As LORVAVEX.MINETRA.WinForms.CTRL_SQLDatabaseConnectionXtraUserControl
    Friend WithEvents LayoutControlItem27 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SimpleSeparator1 As DevExpress.XtraLayout.SimpleSeparator
    Friend WithEvents SimpleSeparator2 As DevExpress.XtraLayout.SimpleSeparator
    Friend WithEvents SimpleSeparator5 As DevExpress.XtraLayout.SimpleSeparator
    Friend WithEvents SimpleSeparator6 As DevExpress.XtraLayout.SimpleSeparator
    Friend WithEvents SimpleSeparator7 As DevExpress.XtraLayout.SimpleSeparator
    Friend WithEvents SimpleSeparator3 As DevExpress.XtraLayout.SimpleSeparator
    Friend WithEvents SimpleSeparator4 As DevExpress.XtraLayout.SimpleSeparator
    Friend WithEvents AutoSaveProductsCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ConfiguracionesXtraTabPage As DevExpress.XtraTab.XtraTabPage
    ''' <summary>
    ''' DataGridView1 and ConfigMultiEButton are standard WinForms controls mixed in with the
    ''' DevExpress editors, so they expose WinForms events and properties rather than EditValue.
    ''' </summary>
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents AutoPrintPreInvoiceCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' The type has no namespace qualifier, so it resolves through the imported namespaces or the
    ''' project's root namespace.
    ''' </summary>
    Friend WithEvents CachedRpt_Fctrk_CFDsListado1 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents ComboBoxEdit1 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents VerifyCFDI33SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents AutomaticSendToMailNotaCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents GenericSQLPagoXtraTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents LayoutControl3 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup3 As DevExpress.XtraLayout.LayoutControlGroup
    ''' <summary>
    ''' This retry count is a Decimal like the other SpinEdit values and needs the same conversion
    ''' before it is used as a number of attempts.
    ''' </summary>
    Friend WithEvents AttempsSpinEdit As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem12 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents AutomaticSendToMailPagosCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents AutomaticSendToPrinterPagosCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem13 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem14 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CheckEditPrepago As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem15 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ConfigMultiEButton As System.Windows.Forms.Button
    Friend WithEvents LayoutControlItem19 As DevExpress.XtraLayout.LayoutControlItem

#Region "Declaraciones"
    ''' <summary>
    ''' Has no initializer and is not set in the constructor here, so it holds Nothing until
    ''' assigned; any code that reads it before then gets a null reference.
    ''' </summary>
    Private InterfazConfig As CLS_ConfiguracionInfo

    ''' <summary>
    ''' The two connection fields are separate objects, so changing one does not affect the other,
    ''' and like InterfazConfig both start as Nothing.
    ''' </summary>
    Private GenericSQLConn As CLS_DatabaseConnectionInfo
    Private ImportProcessConn As CLS_DatabaseConnectionInfo

#End Region '/Declaraciones

    ''' <summary>
    ''' InitializeComponent must run before any code touches the WithEvents fields, because until it
    ''' assigns them they are Nothing and no handlers are attached.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is False on the finalizer path, where managed objects must not be touched, and
        ' components is Nothing when no component was ever registered in the container, so both
        ' checks are needed to avoid a null dereference.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both paths so the base ribbon form always releases its own controls and window
        ' handle, whatever this override did.
        MyBase.Dispose(disposing)
    End Sub

End Class
