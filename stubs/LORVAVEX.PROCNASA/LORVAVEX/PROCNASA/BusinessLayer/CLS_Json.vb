' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_Json: JSON through Newtonsoft.Json.
Imports Newtonsoft.Json

Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_Json
        Public Shared Function SerializeObject(Obj As Object) As String
            Return JsonConvert.SerializeObject(Obj)
        End Function

        Public Shared Function DeserializeObject(Json As String, ObjType As Type) As Object
            Return JsonConvert.DeserializeObject(Json, ObjType)
        End Function
    End Class
End Namespace
