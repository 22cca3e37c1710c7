' Builds a small modal input dialog in code and returns how the user closed it, with the typed
' text passed back through the ByRef value. The constructor is private, so Show is the only entry
' point, and each call creates and disposes its own form.
#Region "Imports"
Imports System.Data.SqlClient
Imports DevExpress.Utils
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports MinetraPresentation.UserInterface.Form
Imports MinetraLogic.v5.Utils.Common
#End Region

Public Class CLS_Prompt

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Muestra la ventana para capturar un texto
    ''' </summary>
    ''' <param name="title">Titulo de la ventana</param>
    ''' <param name="promptText">Mensaje para capturar la información</param>
    ''' <param name="value">Valor a capturar (referencia)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Show(ByVal title As String, ByVal promptText As String, ByRef value As String) As DialogResult
        Dim form As New Form()
        Dim label As New Label()
        Dim textBox As New TextBox()
        Dim buttonOk As New Button()
        Dim buttonCancel As New Button()

        form.Text = title
        label.Text = promptText
        textBox.Text = value

        buttonOk.Text = "Aceptar"
        buttonCancel.Text = "Cancel"
        ' With these results set, a button click closes the modal form without any handler, and
        ' ShowDialog returns that button's result.
        buttonOk.DialogResult = DialogResult.OK
        buttonCancel.DialogResult = DialogResult.Cancel

        label.SetBounds(9, 20, 372, 13)
        textBox.SetBounds(12, 36, 372, 20)
        buttonOk.SetBounds(228, 72, 75, 23)
        buttonCancel.SetBounds(309, 72, 75, 23)

        label.AutoSize = True
        textBox.Anchor = textBox.Anchor Or AnchorStyles.Right
        buttonOk.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        buttonCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right

        form.ClientSize = New Size(396, 107)
        form.Controls.AddRange(New Control() {label, textBox, buttonOk, buttonCancel})
        ' The width is recomputed after the auto-sized label is added: the label's right edge plus
        ' 10, but never under 300. A label ending at 250 gives 300, and one ending at 381 gives
        ' 391.
        form.ClientSize = New Size(Math.Max(300, label.Right + 10), form.ClientSize.Height)
        form.FormBorderStyle = FormBorderStyle.FixedDialog
        form.StartPosition = FormStartPosition.CenterScreen
        form.MinimizeBox = False
        form.MaximizeBox = False
        form.AcceptButton = buttonOk
        form.CancelButton = buttonCancel

        Dim result As DialogResult = form.ShowDialog()
        ' The text is copied back even after Cancel, so callers must check the returned result
        ' before using value.
        value = textBox.Text
        form.Dispose()
        Return result
    End Function
End Class
