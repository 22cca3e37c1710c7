' Stand-in for DevExpress.XtraBars.LinksInfo: the designer-saved links of a bar or sub-menu.
Namespace DevExpress.XtraBars
    Public Class LinksInfo
        Inherits System.Collections.ObjectModel.Collection(Of LinkPersistInfo)

        Public Sub AddRange(items As LinkPersistInfo())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class
End Namespace
