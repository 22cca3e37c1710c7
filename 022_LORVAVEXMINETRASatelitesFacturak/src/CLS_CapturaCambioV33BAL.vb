''' <summary>
''' Passes a captured exchange-rate record straight to a new CLS_CapturaCambioV33DAO and returns its
''' Boolean result.
''' </summary>
Public Class CLS_CapturaCambioV33BAL

    Public Function SendInfo(ByVal CapturaInfo As CLS_CapturaCambioV33INFO) As Boolean
        Dim cap As New CLS_CapturaCambioV33DAO
        Return cap.SendInfo(CapturaInfo)

    End Function
End Class
