' Shows an XML string in a form with two editors and closes with an OK result when the accept
' button is clicked. On its first activation, the form also sets its title and status-bar caption.
Imports LORVAVEX.EVRERA

Public Class xFEP130010
    Inherits MINETRA.WinForms.eBookGeneralRibbonForm


    Public Property XMLData As String
        Set(value As String)
            XMLMemoEdit.Text = value
            RichEditControl1.Text = value
        End Set
        Get
            ' Only the memo's text is read back, so edits made in the rich-edit control are not
            ' returned.
            Return XMLMemoEdit.Text
        End Get
    End Property

    Private Sub AcceptBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AcceptBarLargeButtonItem.ItemClick
        ' A caller using ShowDialog gets OK back.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


    Private Sub xFEP13010_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        ' Activated fires each time the form regains focus, so clearing bStart keeps this setup to
        ' the first activation.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Text = My.Resources.AssemblyName
                FormNameBarStaticItem.Caption = Me.Name

                Cursor = Cursors.WaitCursor
                Try

                Catch ex As Exception
                    Dim Msg As String = String.Format("xFEP130010_Activated: {0}", ex.Message)
                    BusinessLayer.CLS_EventLog.WriteToEventLog(Msg, My.Resources.AssemblyName, EventLogEntryType.Error, "Application")
                    MessageBox.Show(ex.Message)
                Finally
                    ' The finally block restores the cursor and re-enables events even after a
                    ' caught exception.
                    SetProgramMessage("")
                    Cursor = Cursors.Default
                    bEnableEvents = True
                End Try

            End If
        End If
    End Sub

End Class
