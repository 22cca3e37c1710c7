' Stand-in for DevExpress.Utils.Behaviors.BehaviorManager: attaches behaviours (drag-drop etc.) to controls; held only.
Namespace DevExpress.Utils.Behaviors
    Public Class BehaviorManager
        Inherits System.ComponentModel.Component

        Public Sub New()
        End Sub

        Public Sub New(container As System.ComponentModel.IContainer)
            container.Add(Me)
        End Sub
    End Class
End Namespace
