' Stand-in helper for DevExpress styling/option sub-objects (Appearance, Options*, ImageOptions, Mask, LookAndFeel):
' holds whatever value is set under any name and does nothing else.
Imports System.Dynamic

Namespace DevExpress
    Friend Class OptionBag
        Inherits DynamicObject
        Private ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Default Public Property Item(name As String) As Object
            Get
                Dim v As Object = Nothing
                Values.TryGetValue(name, v)
                Return v
            End Get
            Set(value As Object)
                Values(name) = value
            End Set
        End Property

        Public Overrides Function TryGetMember(binder As GetMemberBinder, ByRef result As Object) As Boolean
            If Not Values.TryGetValue(binder.Name, result) Then result = New OptionBag() : Values(binder.Name) = result
            Return True
        End Function

        Public Overrides Function TrySetMember(binder As SetMemberBinder, value As Object) As Boolean
            Values(binder.Name) = value
            Return True
        End Function

        Public Overrides Function TryInvokeMember(binder As InvokeMemberBinder, args() As Object, ByRef result As Object) As Boolean
            result = Nothing
            Return True
        End Function
    End Class
End Namespace
