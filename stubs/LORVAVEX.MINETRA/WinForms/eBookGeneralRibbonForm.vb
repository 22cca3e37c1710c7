' Stands in for the maker's framework base form LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm: a working ribbon form with the
' framework's ribbon, client panel and status bar, the flags bStart/bEnableEvents and SetProgramMessage.
Imports DevExpress.XtraBars

Namespace LORVAVEX.MINETRA.WinForms
    Public Class eBookGeneralRibbonForm
        Inherits DevExpress.XtraBars.Ribbon.RibbonForm

        ''' <summary>True while the form is still starting (the screens load their data once).</summary>
        Public bStart As Boolean = True
        ''' <summary>The screens' own handlers act only while this is True.</summary>
        Public bEnableEvents As Boolean = True

        Public Property FechaCreacionFormulario As Date
        Public Property FechaModificacionFormulario As Date
        Public Property ProgramadorAutor As String = ""
        Public Property ProgramadorUltimaModificación As String = ""
        Public Property DescripcionFormulario As String = ""
        Public Property UrlDocumentation As String = ""

        Protected Friend WithEvents RibbonControl As DevExpress.XtraBars.Ribbon.RibbonControl
        Protected Friend WithEvents ClientPanel As DevExpress.XtraEditors.PanelControl
        Protected Friend WithEvents GeneralSmallImageCollection As DevExpress.Utils.ImageCollection
        Protected Friend WithEvents RepositoryItemProgressBar1 As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
        Public WithEvents StatusMinetraXtraStatusBar As MinetraXtraStatusBar
        Public WithEvents FormNameBarStaticItem As BarStaticItem
        Public WithEvents ProgramMessageBarStaticItem As BarStaticItem
        Public WithEvents UserNameBarStaticItem As BarStaticItem
        Public WithEvents VersionBarStaticItem As BarStaticItem
        Public WithEvents ProgressBarEditItem As BarEditItem
        Public WithEvents ExitBarButtonItem As BarButtonItem
        Public WithEvents UserBarButtonItem As BarButtonItem
        Public WithEvents ChangeSkinBarButtonItem As BarButtonItem
        Public WithEvents HelpBarButtonItem As BarButtonItem

        Public Sub New()
            RibbonControl = New DevExpress.XtraBars.Ribbon.RibbonControl With {.Dock = DockStyle.Top, .Height = 120}
            ClientPanel = New DevExpress.XtraEditors.PanelControl With {.Dock = DockStyle.Fill}
            GeneralSmallImageCollection = New DevExpress.Utils.ImageCollection
            RepositoryItemProgressBar1 = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
            StatusMinetraXtraStatusBar = New MinetraXtraStatusBar With {.Dock = DockStyle.Bottom}
            FormNameBarStaticItem = New BarStaticItem
            ProgramMessageBarStaticItem = New BarStaticItem
            UserNameBarStaticItem = New BarStaticItem With {.Caption = CoreFoundation.Common.CurrentUser.Name()}
            VersionBarStaticItem = New BarStaticItem
            ProgressBarEditItem = New BarEditItem With {.Edit = RepositoryItemProgressBar1}
            ExitBarButtonItem = New BarButtonItem With {.Caption = "Salir"}
            UserBarButtonItem = New BarButtonItem
            ChangeSkinBarButtonItem = New BarButtonItem
            HelpBarButtonItem = New BarButtonItem
            RibbonControl.Items.AddRange(New BarItem() {FormNameBarStaticItem, ProgramMessageBarStaticItem, UserNameBarStaticItem, VersionBarStaticItem, ProgressBarEditItem, ExitBarButtonItem, UserBarButtonItem, ChangeSkinBarButtonItem, HelpBarButtonItem})
            Ribbon = RibbonControl
            Controls.Add(ClientPanel)
            Controls.Add(RibbonControl)
            Controls.Add(StatusMinetraXtraStatusBar)
        End Sub

        ''' <summary>Shows a message in the form's status bar.</summary>
        Public Sub SetProgramMessage(message As String)
            ProgramMessageBarStaticItem.Caption = message
            StatusMinetraXtraStatusBar.ProgramMessage = message
            StatusMinetraXtraStatusBar.Refresh()
        End Sub

        ''' <summary>Clears the form's status bar message.</summary>
        Public Sub SetProgramMessage()
            SetProgramMessage("")
        End Sub

        Private Sub ExitBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExitBarButtonItem.ItemClick
            Close()
        End Sub

        Private Sub Form_Shown(sender As Object, e As EventArgs) Handles Me.Shown
            If StatusMinetraXtraStatusBar.FormName = "" Then StatusMinetraXtraStatusBar.FormName = Name
            FormNameBarStaticItem.Caption = Text
        End Sub
    End Class
End Namespace
