' Declares the DevExpress ribbon, tab, layout and editor controls of a WinForms form derived from
' eBookGeneralRibbonForm. It also declares private configuration, connection and Boolean fields
' and a license service proxy. Every control field is Friend WithEvents, so a method in any part
' of this partial class can bind to its events with a Handles clause, and reassigning the field
' moves those handlers to the new instance. Each field starts as Nothing, or False for the
' Booleans, so objects must be created and assigned before they are read or can raise events. The
' two Imports spell eBook and eBOOK differently; Visual Basic ignores case, so both resolve under
' the same CoreFoundation.eBook namespace path.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class xFEC670011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' A BarButtonItem only shows on the ribbon through a link added to a RibbonPageGroup, such as
    ''' PrincipalRibbonPageGroup, which in turn sits inside a RibbonPage such as GeneralRibbonPage.
    ''' </summary>
    Friend WithEvents SaveBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GeneralRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents PrincipalRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    ''' <summary>
    ''' LargeImageCollection and SmallImageCollection hold images that items refer to by index, so
    ''' reordering or removing an image changes the picture shown by every item that uses a later
    ''' index.
    ''' </summary>
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    ''' <summary>
    ''' A DefaultLookAndFeel component sets the skin for every DevExpress control in the application
    ''' that uses the default look and feel, not only for the controls on this form.
    ''' </summary>
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
    ''' <summary>
    ''' A LayoutControl positions its controls through a tree of groups and items, and each
    ''' LayoutControlItem wraps exactly one control with its caption. To move or resize an editor,
    ''' change its layout item rather than the control's own bounds.
    ''' </summary>
    Friend WithEvents GeneralLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    ''' <summary>
    ''' ComboBoxEdit choices come from Properties.Items, and with the default TextEditStyle the user
    ''' can also type text that is not in that list.
    ''' </summary>
    Friend WithEvents ImportProcessComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents CFDVersionComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents CFDVersionLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ImportProcessLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' CheckEdit state is read through Checked or EditValue, and it has only two states unless
    ''' AllowGrayed is enabled.
    ''' </summary>
    Friend WithEvents ModoAgenciaAutoCheckEdit As DevExpress.XtraEditors.CheckEdit
    ''' <summary>
    ''' SpinEdit holds a numeric EditValue, Decimal by default, with up and down buttons. Limits
    ''' come from MinValue and MaxValue, and when both are zero the range is unrestricted.
    ''' </summary>
    Friend WithEvents SpinEditNoDecimalesCFD As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents SimpleButtonConfig As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents FhaCFDsCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CheckEditWebService As DevExpress.XtraEditors.CheckEdit
    ''' <summary>
    ''' Numbered items such as LayoutControlItem4 to LayoutControlItem7 each host one editor, but
    ''' their names do not say which one. Check an item's Control property before moving or hiding
    ''' it.
    ''' </summary>
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemNoDecimales As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' EmptySpaceItem, SimpleSeparator and SimpleLabelItem host no editor; they only reserve space,
    ''' draw a dividing line or show caption text inside the layout.
    ''' </summary>
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents SimpleSeparator1 As DevExpress.XtraLayout.SimpleSeparator
    Friend WithEvents SimpleLabelItem1 As DevExpress.XtraLayout.SimpleLabelItem
    ''' <summary>
    ''' These TextEdit fields return the typed text through Text or EditValue. Whether
    ''' PasswordTextEdit masks input depends on its PasswordChar or UseSystemPasswordChar setting,
    ''' not on its type.
    ''' </summary>
    Friend WithEvents IdIntegradorTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents PasswordTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents UserNameTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents EnProduccionCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents PSECFDIComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents SimpleLabelItem2 As DevExpress.XtraLayout.SimpleLabelItem
    Friend WithEvents PSECFDILayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem10 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents UserNameLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PasswordLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents IdIntegradorLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SimpleLabelItem3 As DevExpress.XtraLayout.SimpleLabelItem
    Friend WithEvents ImportCFDIdentityCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents AllowImportUnauthorizedCheckEdit As DevExpress.XtraEditors.CheckEdit
    ''' <summary>
    ''' This SpinEdit also yields a Decimal EditValue by default, so reading it as an Integer needs
    ''' a conversion. For example, CInt(2.5) gives 2 and CInt(3.5) gives 4, because CInt rounds
    ''' halves to the even number.
    ''' </summary>
    Friend WithEvents OldDaysAllowedForImportSpinEdit As DevExpress.XtraEditors.SpinEdit
    ''' <summary>
    ''' A ButtonEdit is a text editor with embedded buttons. A click raises ButtonClick, with the
    ''' pressed button in the event arguments, while the typed text remains the editor's value.
    ''' </summary>
    Friend WithEvents ImportedDirectoryButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents ImportInputDirectoryButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents ImportInputDirectoryLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ImportedDirectoryLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents OldDaysAllowedForImportLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem17 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem18 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem4 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem5 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents ValidateXMLCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents HideExchangeRateCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents HideExchangeRateLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SimpleButtonConfigPAC As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem6 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents CxCContabilizaAutomaticaCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' A LookUpEdit lists rows from Properties.DataSource, and its EditValue is the ValueMember
    ''' field of the chosen row. It stays empty until a row is picked, so code that reads it must
    ''' handle that case.
    ''' </summary>
    Friend WithEvents FacturasFijasLookUpEdit As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SimpleLabelItem4 As DevExpress.XtraLayout.SimpleLabelItem
    ''' <summary>
    ''' The tab control holds two pages, and only the selected page is visible. Editors on the other
    ''' page keep their values and can still be read or set while hidden.
    ''' </summary>
    Friend WithEvents XtraTabControl As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPageGeneral As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPageModulos As DevExpress.XtraTab.XtraTabPage
    ''' <summary>
    ''' A second LayoutControl arranges its own set of items, independently of LayoutControl1.
    ''' </summary>
    Friend WithEvents LayoutControl2 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents chkDigitalizadorValidaNET As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkDigitalizadorFacturak As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ProjectIdButtonEdit1 As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents SimpleLabelItem6 As DevExpress.XtraLayout.SimpleLabelItem
    Friend WithEvents EmptySpaceItem7 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents ProjectIdLayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SimpleLabelItem7 As DevExpress.XtraLayout.SimpleLabelItem
    Friend WithEvents EmptySpaceItem8 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem11 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents Send2ZalrevikCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem12 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents chkAllowExtraData As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents SimpleLabelItem5 As DevExpress.XtraLayout.SimpleLabelItem
    Friend WithEvents LayoutControlItem13 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem9 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents GuardarPDFCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem15 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents FieldsOperationTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem14 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents txtFormatOutputName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents FormatOutputNameLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents FormatNameLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ChkIsAutoSendAcuse As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem16 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents chkImprimirAlGenerar As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkEnviarAlGenerar As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem19 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem20 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem10 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem12 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem11 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem13 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem14 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem15 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents CierresDiariosCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents EmptySpaceItem16 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents SimpleLabelItem8 As DevExpress.XtraLayout.SimpleLabelItem
    Friend WithEvents EmptySpaceItem17 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem21 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' Like ProjectIdButtonEdit1, this ButtonEdit keeps its text as the value, and its buttons only
    ''' raise ButtonClick.
    ''' </summary>
    Friend WithEvents IdProyectoHistrorialButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LayoutControlItem22 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' Two separate CachedRpt_Fctrk_Retencion fields are declared, here and further down. Each
    ''' WithEvents field raises events only to handlers bound to that field.
    ''' </summary>
    Friend WithEvents CachedRpt_Fctrk_Retencion1 As CachedRpt_Fctrk_Retencion
    Friend WithEvents ConservarNombreCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem23 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SeEnviaCCCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents EmptySpaceItem18 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem24 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' Despite its name, this field is a ComboBoxEdit, so it offers a drop-down of Properties.Items
    ''' as well as free text. Code that treats it as a plain TextEdit only sees the selected or
    ''' typed text.
    ''' </summary>
    Friend WithEvents ValInternaTextEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LayoutControlItem25 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ValidarSoloEnSATCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem26 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' SINFIdTextEdit and, further down, RegimenFiscalTextEdit are declared as ButtonEdit, not
    ''' TextEdit. Each therefore carries buttons that raise ButtonClick in addition to holding typed
    ''' text.
    ''' </summary>
    Friend WithEvents SINFIdTextEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents EmptySpaceItem20 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents SimpleLabelItem9 As DevExpress.XtraLayout.SimpleLabelItem
    Friend WithEvents LayoutControlItem27 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' Like FacturasFijasLookUpEdit, this editor's EditValue comes from the ValueMember of the
    ''' selected row of its data source.
    ''' </summary>
    Friend WithEvents CuentaPagoDefaultLookUpEdit As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents CuentaPagoDefaultLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents RegimenFiscalTextEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents RegimenFiscalLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ListaImportTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem28 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents FeedBackProcessSimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ComboRetroalimentacion As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LayoutControlItem29 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem30 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CachedRpt_Fctrk_Retencion2 As CachedRpt_Fctrk_Retencion
    Friend WithEvents SerieNCAnticipoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem31 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents AppendTaxAlwaysCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents EmptySpaceItem21 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem22 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem32 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' SeriesPAGComboBoxEdit and TipoPagoComboBoxEdit only offer choices after items are loaded
    ''' into their Properties.Items.
    ''' </summary>
    Friend WithEvents SeriesPAGComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents PAGLayoutControlItem33 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents TipoPagoComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LayoutControlItemTipoClientePago As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CorreosPagoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem33 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PSECFDIConsultasComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LayoutControlItem34 As DevExpress.XtraLayout.LayoutControlItem

    ''' <summary>
    ''' The configuration and connection objects are plain Private fields, not WithEvents. They
    ''' start as Nothing, so accessing a member on one before it is assigned throws a
    ''' NullReferenceException.
    ''' </summary>
    Private InterfazConfig As CLS_ConfiguracionInfo
    Private GenericSQLConn As CLS_DatabaseConnectionInfo
    Private ImportProcessConn As CLS_DatabaseConnectionInfo
    Private GeneralConfigInfo As CLS_GeneralConfigInfo
    ''' <summary>
    ''' EnProduccionInicial and lContinua are False until assigned.
    ''' </summary>
    Private EnProduccionInicial As Boolean
    Private lContinua As Boolean

    ''' <summary>
    ''' m_IsValidaNet and m_IsReciboNet also default to False, and m_Project defaults to Nothing.
    ''' </summary>
    Private m_IsValidaNet As Boolean
    Private m_IsReciboNet As Boolean
    ''' <summary>
    ''' CHK_NET here and Chk_Net on the next line name the same namespace, because Visual Basic
    ''' ignores case in identifiers.
    ''' </summary>
    Private m_Project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
    ''' <summary>
    ''' Because this proxy is WithEvents, a Handles method for one of its events runs only while the
    ''' field holds an instance. Assigning a new proxy detaches that handler from the old object and
    ''' attaches it to the new one.
    ''' </summary>
    Friend WithEvents LicenseServiceProxy As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy

End Class
