' Stand-in for the maker's LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack: runs work on a thread and
' raises GralCallBack for each FireEvent on the thread that created the object (the UI thread), in order.
Imports System.Threading

Namespace LORVAVEX.PROCNASA.BackgroundTask
    Public Class CLS_BackgroundCallBack
        Private ReadOnly m_Context As SynchronizationContext = SynchronizationContext.Current

        Public Event GralCallBack As EventHandler(Of CLS_BackgroundResponse)

        Public Property ThreadToRun As Thread
        ''' <summary>Set by Abort; the work checks it between its steps and stops.</summary>
        Public Property CancellationPending As Boolean

        Public Sub RunMethod(Work As Thread)
            CancellationPending = False
            ThreadToRun = Work
            Work.IsBackground = True
            Work.Start()
        End Sub

        Public Sub Abort()
            CancellationPending = True
        End Sub

        Public Sub FireEvent(Response As CLS_BackgroundResponseInfo)
            Dim args As New CLS_BackgroundResponse With {.Response = Response}
            If m_Context Is Nothing OrElse SynchronizationContext.Current Is m_Context Then
                RaiseEvent GralCallBack(Me, args)
            Else
                m_Context.Post(Sub(state) RaiseEvent GralCallBack(Me, args), Nothing)
            End If
        End Sub
    End Class
End Namespace
