Imports LORVAVEX.MINETRA.WinForms.Chk_Net

Public Class CC120010Tests
    ' CC120010 sends only a complete (19-character) key to the licence service; the licence
    ' stand-in refuses every key, so no project is listed and the verified mark stays hidden.
    <Theory>
    <InlineData("ABCD-EFGH-JKLM-NPQR")>
    <InlineData("ABCD-EFGH")>
    Public Sub LicenceKeyListsNoProjectWhenRefused(Key As String)
        Using Form As New CC120010
            Form.LicenseTextEdit.Text = Key
            Assert.Null(Form.ProjectGridControl.DataSource)
            Assert.Equal(DevExpress.XtraLayout.Utils.LayoutVisibility.Never, Form.VerificationLayoutControlItem.Visibility)
        End Using
    End Sub
End Class
