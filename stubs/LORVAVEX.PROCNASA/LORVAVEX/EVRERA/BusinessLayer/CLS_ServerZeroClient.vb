' Stand-in for the maker's LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient: what a host-callable option answers.
Namespace LORVAVEX.EVRERA.BusinessLayer
    Public Class CLS_ServerZeroClient
        Public Class Response
            Public Property OK As Boolean
            Public Property Description As String
            ''' <summary>The result as the XML of a DataSet.</summary>
            Public Property Data As String
        End Class
    End Class
End Namespace
