' Stand-in for DevExpress.XtraBars.BarManagerCategory: a named group of bar items (for customization; held only).
Namespace DevExpress.XtraBars
    Public Class BarManagerCategory
        Public Property Name As String
        Public Property Guid As Guid
        Public Property Visible As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(name As String, guid As Guid)
            Me.Name = name : Me.Guid = guid
        End Sub
    End Class
End Namespace
