' Holds one settable string, ErrorFolder, in a private backing field, with no checks on
' assignment.
Namespace Dto
    Public Class WebFolderDto
        Private _ErrorFolder As String
        Property ErrorFolder() As String
            Get
                Return _ErrorFolder
            End Get
            Set(ByVal value As String)
                _ErrorFolder = value
            End Set
        End Property

    End Class
End Namespace
