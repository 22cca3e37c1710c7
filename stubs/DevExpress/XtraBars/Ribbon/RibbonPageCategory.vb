' Stand-in for DevExpress.XtraBars.Ribbon.RibbonPageCategory: a coloured set of extra ribbon pages.
Namespace DevExpress.XtraBars.Ribbon
    Public Class RibbonPageCategory
        Inherits System.ComponentModel.Component

        Public ReadOnly Property Pages As New RibbonPageCollection()
        Public Property Name As String
        Public Property Text As String
        ''' <summary>
        ''' Unused here; DevExpress colours the category header.
        ''' </summary>
        Public Property Color As Color
        Public Property Visible As Boolean = True
        Public ReadOnly Property Appearance As Object = New OptionBag()
    End Class
End Namespace
