' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit: settings of an editor with buttons.
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemButtonEdit
        Inherits RepositoryItemTextEdit

        Public ReadOnly Property Buttons As New EditorButtonCollection()
        Public Property TextEditStyle As TextEditStyles
        Public Event ButtonClick As EventHandler(Of ButtonPressedEventArgs)
        Public Event ButtonPressed As EventHandler(Of ButtonPressedEventArgs)

        Public Sub New()
            Buttons.Add(New EditorButton())
        End Sub

        ''' <summary>
        ''' Both events fire together on one click here, while DevExpress raises ButtonPressed on
        ''' the press itself.
        ''' </summary>
        Friend Sub RaiseButtonClick(sender As Object, e As ButtonPressedEventArgs)
            RaiseEvent ButtonPressed(sender, e)
            RaiseEvent ButtonClick(sender, e)
        End Sub
    End Class
End Namespace
