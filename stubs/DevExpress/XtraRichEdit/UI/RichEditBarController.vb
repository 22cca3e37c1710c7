' Stand-in for DevExpress.XtraRichEdit.UI.RichEditBarController: ties rich-edit bar items to the RichEditControl they act on.
Namespace DevExpress.XtraRichEdit.UI
    Public Class RichEditBarController
        Inherits System.ComponentModel.Component
        Implements System.ComponentModel.ISupportInitialize

        ''' <summary>
        ''' Bar items receive this control only in EndInit here, so setting it later reaches none of
        ''' them.
        ''' </summary>
        Public Property Control As RichEditControl
        Public ReadOnly Property BarItems As New List(Of DevExpress.XtraBars.BarItem)

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            For Each i In BarItems.OfType(Of RichEditCommandItem)()
                i.Control = Control
            Next
        End Sub
    End Class
End Namespace
