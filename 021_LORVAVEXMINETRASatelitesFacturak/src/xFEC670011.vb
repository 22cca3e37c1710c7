' Declares the designer-side half of a ribbon form built on eBookGeneralRibbonForm: DevExpress
' editors, buttons, combo boxes, the layout items that place them, a ribbon button and group, and
' a report object, followed by private configuration, connection, project and flag fields. Because
' the class is Partial, these declarations merge at compile time with every other partial
' declaration of xFEC670011, so logic and event handlers elsewhere in the class can use these
' fields directly. The DesignerGenerated attribute marks the class as generated for the Windows
' Forms designer.
Imports System.Security
Imports Microsoft.VisualBasic.CompilerServices
Imports LORVAVEX.MINETRA.CoreFoundation.CFD
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Logic.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Presentation
Imports LORVAVEX.MINETRA.Logic
Imports DevExpress.XtraEditors
Imports LORVAVEX.Servicios.MinetraServiceOperations.v4.CoreFoundation.Extensions
Imports LORVAVEX.Servicios.MinetraServiceOperations.v4.CoreFoundation.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalReports
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCore.v4._0._4._1.Rpt_Fctrk
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class xFEC670011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requrida por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared WithEvents so methods in any part of the class can handle its
    ''' events through a Handles clause, and Friend lets code in the same assembly reach it;
    ''' renaming or removing one of these fields breaks every Handles clause that names it.
    ''' </summary>
    Friend WithEvents ValidarSoloEnSATCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem26 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SINFIdTextEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents EmptySpaceItem20 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents SimpleLabelItem9 As DevExpress.XtraLayout.SimpleLabelItem
    Friend WithEvents LayoutControlItem27 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents RegimenFiscalTextEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents RegimenFiscalLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ListaImportTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem28 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents FeedBackProcessSimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ComboRetroalimentacion As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LayoutControlItem29 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem30 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' The report object is declared WithEvents like the controls, so its events can also be
    ''' handled by name from other parts of the class.
    ''' </summary>
    Friend WithEvents CachedRpt_Fctrk_Retencion2 As CachedRpt_Fctrk_Retencion
    Friend WithEvents SerieNCAnticipoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem31 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents AppendTaxAlwaysCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents EmptySpaceItem21 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem22 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem32 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SeriesPAGComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents PAGLayoutControlItem33 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents TipoPagoComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LayoutControlItemTipoClientePago As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CorreosPagoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem33 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PSECFDIConsultasComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LayoutControlItem34 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' As a BarButtonItem, this ribbon button raises ItemClick when pressed, and any handler for
    ''' that event attaches through a Handles clause on this field.
    ''' </summary>
    Friend WithEvents VerificarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents CuentaPagoButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LayoutControlItem35 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents VerifyPACSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem36 As DevExpress.XtraLayout.LayoutControlItem

    ''' <summary>
    ''' These private fields are not WithEvents, so none of their events can be bound by Handles; as
    ''' reference-type fields they hold Nothing until code assigns them, so any code that reads them
    ''' must run after they are set.
    ''' </summary>
    Private InterfazConfig As CLS_ConfiguracionInfo
    Private GenericSQLConn As CLS_DatabaseConnectionInfo
    ''' <summary>
    ''' Two separate CLS_DatabaseConnectionInfo fields let the form keep two sets of connection
    ''' settings at the same time.
    ''' </summary>
    Private ImportProcessConn As CLS_DatabaseConnectionInfo
    Private GeneralConfigInfo As CLS_GeneralConfigInfo

    ''' <summary>
    ''' These Boolean fields start as False until code assigns them.
    ''' </summary>
    Private EnProduccionInicial As Boolean
    Private lContinua As Boolean
    Private m_IsValidaNet As Boolean
    Private m_IsReciboNet As Boolean
    Private m_Project As CLS_ProjectInfo

    ''' <summary>
    ''' The proxy field also starts as Nothing and must be assigned before any call goes through it.
    ''' </summary>
    Private _LicenseServiceProxy As CLS_LicenseServiceProxy

End Class
