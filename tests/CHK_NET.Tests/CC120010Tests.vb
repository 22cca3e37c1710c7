Imports LORVAVEX.MINETRA.WinForms.Chk_Net

Public Class CC120010Tests
    ' CC120010 sends only a complete (19-character) key to the licence service, saying so in its status bar; the licence
    ' stand-in refuses every key, so no project is listed and the verified mark stays hidden.
    <Fact>
    Public Sub OnlyACompleteKeyIsSentAndTheRefusedKeyListsNoProject()
        Using Form As New CC120010
            Dim Messages As New Collections.Generic.List(Of String)
            For Each Item As Windows.Forms.ToolStripItem In Form.StatusMinetraXtraStatusBar.Items
                AddHandler Item.TextChanged, Sub(s, e) Messages.Add(CType(s, Windows.Forms.ToolStripItem).Text)
            Next

            Form.LicenseTextEdit.Text = "ABCD-EFGH-JKLM-NPQ"
            Assert.DoesNotContain("Validando la licencia seleccionada...", Messages)

            Form.LicenseTextEdit.Text = "ABCD-EFGH-JKLM-NPQR"
            Assert.Contains("Validando la licencia seleccionada...", Messages)
            Assert.Null(Form.ProjectGridControl.DataSource)
            Assert.Equal(DevExpress.XtraLayout.Utils.LayoutVisibility.Never, Form.VerificationLayoutControlItem.Visibility)
        End Using
    End Sub
End Class
