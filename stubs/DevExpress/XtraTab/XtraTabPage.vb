' Stand-in for DevExpress.XtraTab.XtraTabPage: a page of a tab control.
Namespace DevExpress.XtraTab
    Public Class XtraTabPage
        Inherits TabPage

        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property ImageOptions As Object = New OptionBag()
        ''' <summary>
        ''' Only stored here, unlike DevExpress, which hides the page's tab when this is False.
        ''' </summary>
        Public Property PageVisible As Boolean = True
        Public Property PageEnabled As Boolean = True
        Public Property Image As Image
        Public Property Tooltip As String
    End Class
End Namespace
