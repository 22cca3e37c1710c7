' Dialog form that shows an XML string and lets the user accept it. The caller fills the XMLData
' property, shows the form, and checks for an OK result after it closes.
Imports LORVAVEX.MINETRA.Common
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Enumeration.StringValueAttribute
Imports LORVAVEX.MINETRA.enums.TasksDailyStatus

Public Class xFEP130010

    Public Property XMLData As String
        Get
            ' Reads back only the memo editor, so changes made in the rich-text editor are not
            ' returned.
            Return XMLMemoEdit.Text
        End Get
        Set(ByVal value As String)
            XMLMemoEdit.Text = value
            RichEditControl1.Text = value
        End Set
    End Property

    Private Sub AcceptBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AcceptBarLargeButtonItem.ItemClick
        ' Setting DialogResult before Close lets a caller using ShowDialog receive OK.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub xFEP13010_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        ' bStart limits this setup to the first activation. bEnableEvents is cleared while it runs
        ' and restored in Finally, even if an exception occurs.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Text = My.Resources.AssemblyName
                FormNameBarStaticItem.Caption = Me.Name
                Me.Cursor = Cursors.WaitCursor
                Try

                Finally
                    SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True
                End Try

            End If
        End If
    End Sub

End Class
