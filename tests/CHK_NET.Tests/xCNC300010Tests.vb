' Drives the modal wizard from inside its own message loop. An Application.Idle handler answers
' every open message box with Yes and records the box's text. On its first run after the wizard is
' shown, it moves to the updates page and clicks the wizard's private Cancel button. A FormClosing
' handler records whether a close that was not cancelled happened during that click. If the wizard
' is still open, the handler closes it from the completion page, so ShowDialog returns and the
' asserts run.
Imports System.Reflection
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.WinForms.Chk_Net

Public Class xCNC300010Tests
    ' The first-time wizard xCNC300010, shown as MOD_Main shows it, on its product updates page (the one page after the
    ' database and user steps that offers Cancel): Cancel, answered Yes, closes it.
    <Fact>
    Public Sub CancelConfirmedWithYesClosesTheWizard()
        Dim Boxes As New List(Of String)
        Dim Clicked, Clicking, ClosedByCancel As Boolean
        Using Wizard As New Forms.xCNC300010
            ' OrElse latches the flag once set. A later close from the completion page, made
            ' outside the click window, cannot clear it.
            AddHandler Wizard.FormClosing, Sub(s, e) ClosedByCancel = ClosedByCancel OrElse (Clicking AndAlso Not e.Cancel)
            Dim Answer As EventHandler = Sub(s, e)
                                             For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                                 ' The text is read through reflection from a
                                                 ' non-public field of the message box form. The ?.
                                                 ' yields Nothing if that field is not there.
                                                 Boxes.Add(Convert.ToString(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f)))
                                                 ' Setting DialogResult on a modal form closes it.
                                                 ' This is how the confirmation is answered Yes.
                                                 f.DialogResult = DialogResult.Yes
                                             Next
                                             ' Idle fires many times, including inside the
                                             ' confirmation box's own loop while PerformClick is
                                             ' still running. This guard keeps the page change and
                                             ' the click to one run.
                                             If Clicked OrElse Not Wizard.Visible Then Return
                                             Clicked = True
                                             Wizard.WizardControl.SelectedPage = Wizard.UpdateProductsWizardPage
                                             Clicking = True
                                             ' The confirmation opened by this click runs a nested
                                             ' message loop. Its Idle events re-enter this
                                             ' handler, which answers the box. Only then does
                                             ' PerformClick return.
                                             CType(GetType(DevExpress.XtraWizard.WizardControl).GetField("CancelButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Wizard.WizardControl), Button).PerformClick()
                                             Clicking = False
                                             ' Still open: closed from the completion page, so that the dialog ends.
                                             If Not ClosedByCancel Then
                                                 Wizard.WizardControl.SelectedPage = Wizard.CompletionWizardPage1
                                                 Wizard.Close()
                                             End If
                                         End Sub
            AddHandler Application.Idle, Answer
            Try
                Wizard.ShowDialog()
            Finally
                ' Done in Finally, so a failed dialog does not leave the handler on
                ' Application.Idle for other tests.
                RemoveHandler Application.Idle, Answer
            End Try
        End Using
        Assert.Contains(Boxes, Function(b) b.Contains("¿Desea cerrar el asistente?"))
        Assert.True(ClosedByCancel)
    End Sub
End Class
