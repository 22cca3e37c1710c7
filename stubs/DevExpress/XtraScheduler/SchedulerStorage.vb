' Stand-in for DevExpress.XtraScheduler.SchedulerStorage: the appointment store of a scheduler; the screen declares it
' and uses none of it.
Namespace DevExpress.XtraScheduler
    Public Class SchedulerStorage
        Inherits System.ComponentModel.Component

        Public Sub New(container As System.ComponentModel.IContainer)
            container?.Add(Me)
        End Sub
    End Class
End Namespace
