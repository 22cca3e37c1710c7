' Stand-in for the maker's LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo: what a background step reports.
Namespace LORVAVEX.PROCNASA.BackgroundTask
    Public Class CLS_BackgroundResponseInfo
        ''' <summary>The step's kind: SHOWLOADING, PROGRESS, ERROR, FINISHED, ...</summary>
        Public Property StepCustom As String
        Public Property MssgGral As String
        Public Property MssgDet As String
        Public Property MssgError As String
        Public Property StrValue As String
        Public Property IntValue As Integer
        Public Property BoolValue As Boolean
        Public Property TableValue As DataTable
        Public Property Obj As Object
    End Class
End Namespace
