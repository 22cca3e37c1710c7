''' <summary>
''' Displays one XML string in two editors and lets the user accept or exit the window.
''' </summary>
Public Class xFEP130010

#Region "EVENTOS"

   Private Sub xFEP130010_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
      ' Setup runs on the first activation only, because bStart is cleared before the rest of the
      ' handler runs.
      If bStart Then
         bStart = False
         If bEnableEvents Then
            bEnableEvents = False

            Me.Text = My.Resources.Resources.AssemblyName
            StatusMinetraXtraStatusBar.FormName = Me.Name

            Me.Cursor = Cursors.WaitCursor
            Try

            Finally
               ' The Finally block always restores the cursor and bEnableEvents, even if setup
               ' throws.
               SetProgramMessage("")
               Me.Cursor = Cursors.Default
               bEnableEvents = True
            End Try
         End If
      End If
   End Sub

   Private Sub ExitBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
      Me.Close()
   End Sub

   Private Sub AcceptBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AcceptBarLargeButtonItem.ItemClick
      ' The OK result is set before closing so a ShowDialog caller can tell Accept from Exit.
      Me.DialogResult = Windows.Forms.DialogResult.OK
      Me.Close()
   End Sub

#End Region

#Region "METODOS"
   Public Property XMLData() As String
      Set(ByVal value As String)
         Me.XMLMemoEdit.Text = value ' Versión estándar
         Me.RichEditControl1.Text = value
      End Set
      Get
         ' Only XMLMemoEdit is read, so edits made in RichEditControl1 are not returned.
         Return Me.XMLMemoEdit.Text
      End Get
   End Property


#End Region

End Class
