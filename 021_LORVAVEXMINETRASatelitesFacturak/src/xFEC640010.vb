' Designer-generated partial class for a form built on MinetraGeneralXtraForm, laid out with
' DevExpress editors and layout items for temp, input and output directories, a feedback-process
' choice and an auto-save check. It also holds a configuration object and two database
' connection-info fields. The constructor runs InitializeComponent, and Dispose releases the
' components container before base disposal.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports DevExpress.XtraEditors
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Utils

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class xFEC640010
    Inherits LORVAVEX.MINETRA.WinForms.MinetraGeneralXtraForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each editor field is paired with a LayoutControlItem that places it in the form's layout,
    ''' and WithEvents lets handlers bind to these controls through Handles clauses.
    ''' </summary>
    Friend WithEvents ImportProcessButtonLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents AdditionalConfigurationsLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    ''' <summary>
    ''' The temp, input and output directories are each entered through their own ButtonEdit, which
    ''' pairs a text box with a side button.
    ''' </summary>
    Friend WithEvents TempDirectoryButtonEdit As DevExpress.XtraEditors.ButtonEdit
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

    'Declaraciones Generales
    'Properties
    '**************************************************
    Dim InterfazConfig As CLS_ConfiguracionInfo

    ''' <summary>
    ''' There are two separate connection-info fields, one general-purpose and one for the import
    ''' process, and each stays Nothing until it is assigned.
    ''' </summary>
    Dim GenericSQLConn As CLS_DatabaseConnectionInfo
    Dim ImportProcessConn As CLS_DatabaseConnectionInfo
    'Propiedades Generales 
    'Declaraciones Generales
    'Fecha de Creación: 27/11/2008
    'Fecha de última actualización: 27/11/2008
    'xxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxx

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is released only on an explicit Dispose (disposing True) and
        ' only if one was created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Base disposal runs last, after the owned components have been released.
        MyBase.Dispose(disposing)
    End Sub

End Class
