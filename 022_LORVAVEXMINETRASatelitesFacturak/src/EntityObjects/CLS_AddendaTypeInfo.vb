Namespace EntityObjects
    ''' <summary>
    ''' Code and Description start as empty strings, so a new instance never returns Nothing for
    ''' them.
    ''' </summary>
    Public Class CLS_AddendaTypeInfo
        ''' <summary>
        ''' Id
        ''' Contiene el Id .
        ''' </summary>
        Public Property Id As Integer

        ''' <summary>
        ''' Code
        ''' Contiene el Code .
        ''' </summary>
        Public Property Code As String = ""

        ''' <summary>
        ''' Description
        ''' Contiene el Description.
        ''' </summary>
        Public Property Description As String = ""

        Public Class FieldName
            ''' <summary>
            ''' Id reads from column num_doc, in lower case.
            ''' </summary>
            Public Const Id As String = "num_doc"

            Public Const Code As String = "code"

            Public Const Description As String = "description"

        End Class
    End Class
End Namespace
