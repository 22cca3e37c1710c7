Namespace MinetraToolService
    ''' <summary>Completion data of an asynchronous SendEmail2 call (the argument type its handler in Reference.vb names).</summary>
    Public Class SendEmail2CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
End Namespace
