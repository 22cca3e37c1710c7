' Declares the controls and settings fields of a designer-marked ribbon form that inherits
' eBookGeneralRibbonForm, pairing each editor with a DevExpress layout item and holding a
' configuration object plus two database connection descriptors for the form's code to use.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.Functions.General
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Functions.General
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Functions

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class xFEC640110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These fields are declared WithEvents, so any method bound with a Handles clause follows the
    ''' field: assigning a different control instance moves the handlers to it, and setting the
    ''' field to Nothing detaches them. Friend lets other code in the same assembly reach the
    ''' controls directly.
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
    ''' Unlike its neighbours, this grid is the standard Windows Forms DataGridView rather than a
    ''' DevExpress control, so it is driven through the WinForms grid API.
    ''' </summary>
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents AutoPrintPreInvoiceCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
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
    ''' The SpinEdit's Value is a Decimal, so code that needs a whole count must convert it.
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

    ''' <summary>
    ''' A class-level Dim makes these fields Private. They are not WithEvents and stay Nothing until
    ''' some code assigns them, so nothing should read them before that.
    ''' </summary>
    Dim InterfazConfig As CLS_ConfiguracionInfo
    Dim GenericSQLConn As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo

    ''' <summary>
    ''' This field has the same type as GenericSQLConn but is a separate field, so each can hold its
    ''' own connection settings.
    ''' </summary>
    Dim ImportProcessConn As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo

End Class
