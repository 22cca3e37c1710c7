' Passes the form's load and the button's click on to UpdateProductsXtraUserControl1:
' LoadDataControl runs once on load, then OpenAssistantUpdate runs on each click.
Namespace Forms
Public Class Test
    Private Sub UpdateProductsSimpleButton_Click(sender As System.Object, e As System.EventArgs) Handles UpdateProductsSimpleButton.Click
        UpdateProductsXtraUserControl1.OpenAssistantUpdate()

    End Sub

    Private Sub Test_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        UpdateProductsXtraUserControl1.LoadDataControl()
    End Sub
End Class
End Namespace
