' Partial Windows form built on DevExpress controls: it declares the form's editors and layout
' items as WithEvents fields, holds configuration and database-connection info in private fields,
' builds its controls in the constructor through InitializeComponent, and releases the designer's
' component container when disposed.
Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class xFEC640010
    Inherits MinetraGeneralXtraForm

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls, and assigning a new instance to a
    ''' field moves those handlers to it.
    ''' </summary>
    Friend WithEvents TempDirectoryLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents FeedBackProcessComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents FeedBackProcessLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents InputDirectoryButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents InputDirectoryLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents OutputDirectoryButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents OutputDirectoryLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents FeedBackProcessSimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents AutoSaveClientsCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents ComboBoxEdit1 As DevExpress.XtraEditors.ComboBoxEdit

    ''' <summary>
    ''' The constructor does not set these, so they stay Nothing until assigned.
    ''' </summary>
    Private InterfazConfig As CLS_ConfiguracionInfo
    Private GenericSQLConn As CLS_DatabaseConnectionInfo
    Private ImportProcessConn As CLS_DatabaseConnectionInfo

    ''' <summary>
    ''' InitializeComponent must run before any control field is used, because those fields are
    ''' Nothing until it creates them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container can be Nothing, so it is checked first; when disposing is False (the
        ' finalizer path), managed objects are left alone.
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        ' The base call runs in both cases, so the form's own resources are always released.
        MyBase.Dispose(disposing)
    End Sub

End Class
