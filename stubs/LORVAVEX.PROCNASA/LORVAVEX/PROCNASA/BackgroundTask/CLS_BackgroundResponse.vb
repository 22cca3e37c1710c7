' Stand-in for the maker's LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponse: the GralCallBack event arguments.
Namespace LORVAVEX.PROCNASA.BackgroundTask
    Public Class CLS_BackgroundResponse
        Inherits EventArgs
        Public Property Response As CLS_BackgroundResponseInfo
    End Class
End Namespace
