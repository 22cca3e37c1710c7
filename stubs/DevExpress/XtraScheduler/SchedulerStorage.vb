' Stand-in for DevExpress.XtraScheduler.SchedulerStorage: the appointment store of a scheduler; the screen declares it
' and uses none of it.
Namespace DevExpress.XtraScheduler
    Public Class SchedulerStorage
        Inherits System.ComponentModel.Component
        Implements System.ComponentModel.ISupportInitialize

        ' The designers bracket their settings with BeginInit/EndInit; nothing waits for them here.
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Sub New(container As System.ComponentModel.IContainer)
            container?.Add(Me)
        End Sub
    End Class
End Namespace
