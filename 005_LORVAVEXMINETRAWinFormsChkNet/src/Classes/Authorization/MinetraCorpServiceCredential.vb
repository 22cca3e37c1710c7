Namespace Classes.Authorization
''' <summary>
''' The central service's AuthHeader credentials. Their values are not in the code that came with the
''' program, so they stay empty and the service answers as it does to an unknown caller.
''' </summary>
Public Class MinetraCorpServiceCredential
    Public ReadOnly Property Username As String = ""
    Public ReadOnly Property Password As String = ""
End Class
End Namespace
