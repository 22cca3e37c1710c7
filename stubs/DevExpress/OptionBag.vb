' Stand-in helper for DevExpress styling/option sub-objects (Appearance, Options*, ImageOptions, Mask, LookAndFeel):
' holds whatever value is set under any name and does nothing else.
Imports System.Dynamic

Namespace DevExpress
    Friend Class OptionBag
        Inherits DynamicObject
        Implements System.ComponentModel.ISupportInitialize
        Private ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>The value held under a name (Nothing when never set).</summary>
        Friend Function Value(name As String) As Object
            Dim v As Object = Nothing
            Values.TryGetValue(name, v)
            Return If(TypeOf v Is OptionBag, Nothing, v)
        End Function

        Public Overrides Function TryGetMember(binder As GetMemberBinder, ByRef result As Object) As Boolean
            result = GetOrAdd(binder.Name)
            Return True
        End Function

        ' An unset name gives a new bag, so that chains like Appearance.Options.UseFont = True can be set.
        Private Function GetOrAdd(name As String) As Object
            Dim v As Object = Nothing
            If Not Values.TryGetValue(name, v) Then v = New OptionBag() : Values(name) = v
            Return v
        End Function

        Public Overrides Function TrySetMember(binder As SetMemberBinder, value As Object) As Boolean
            Values(binder.Name) = value
            Return True
        End Function

        ' Visual Basic reads a late-bound member without arguments through this call; calls with arguments
        ' (AddRange, Add...) are held as nothing.
        Public Overrides Function TryInvokeMember(binder As InvokeMemberBinder, args() As Object, ByRef result As Object) As Boolean
            result = If(args.Length = 0, GetOrAdd(binder.Name), Nothing)
            Return True
        End Function

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
