' Stand-in for the maker's LORVAVEX.PROCNASA.Classes.CLS_ELEMENTO: base of the security elements (users), with their permission flags.
Namespace LORVAVEX.PROCNASA.Classes
    Public Class CLS_ELEMENTO
        Public Property ID As Integer
        Public Property Nombre As String

        ''' <summary>The flags as a string of '1'/'0', one character per permission index.</summary>
        Public Property PermisosString As String = ""

        Public ReadOnly Property Permisos(Index As Integer) As Boolean
            Get
                Return Index >= 0 AndAlso Index < PermisosString.Length AndAlso PermisosString(Index) = "1"c
            End Get
        End Property
    End Class
End Namespace
