' Holds part of a DevExpress ribbon form that the Windows Forms designer maintains, declaring
' typed fields for submenus, buttons, a ribbon page and a page group so that other code of the
' class can reach them by name. Each field is declared WithEvents, so any method with a matching
' Handles clause receives that control's events.
Imports System.Data.SqlClient
Imports DevExpress.Utils
Imports ValidaNetWinFormControls
Imports System.Data.Common
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class xFEM100011
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These submenu items can group other bar items. Reassigning a WithEvents field detaches
    ''' Handles-based handlers from the old object and attaches them to the new one.
    ''' </summary>
    Friend WithEvents BarSubItem25 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem26 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem27 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem28 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem29 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem30 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem31 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem32 As DevExpress.XtraBars.BarSubItem
    ''' <summary>
    ''' Each button raises ItemClick when pressed, which a Handles clause can bind to.
    ''' </summary>
    Friend WithEvents ParametrosUsoBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem4 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem5 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem6 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem7 As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' A ribbon page is one tab, and a page group is a titled section within a tab.
    ''' </summary>
    Friend WithEvents RibbonPage5 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup10 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents BarButtonItemConf_Fac_rec As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItemReTimbrado As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents MonitorCancelacionesBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItemPrePagos As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents UsuariosAgrupacionBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ReconstruccionTablasBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem8 As DevExpress.XtraBars.BarButtonItem

#Region " Variables Globales "
#End Region

End Class
