' Stand-in for DevExpress.XtraEditors.XtraMessageBox: shows a standard message box.
Namespace DevExpress.XtraEditors
    Public NotInheritable Class XtraMessageBox
        Public Shared Property AllowHtmlText As Boolean

        Public Shared Function Show(text As String, Optional caption As String = "", Optional buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional icon As MessageBoxIcon = MessageBoxIcon.None, Optional defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
            ' Shows a standard MessageBox, so HTML tags in the text appear as typed even when
            ' AllowHtmlText is set, where DevExpress renders them.
            Return MessageBox.Show(text, caption, buttons, icon, defaultButton)
        End Function

        Public Shared Function Show(owner As IWin32Window, text As String, Optional caption As String = "", Optional buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional icon As MessageBoxIcon = MessageBoxIcon.None, Optional defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
            Return MessageBox.Show(owner, text, caption, buttons, icon, defaultButton)
        End Function

        Public Shared Function Show(args As XtraMessageBoxArgs) As DialogResult
            Return XtraMessageDialog.Run(args.Caption, args.Text, Nothing, args.Buttons, args.DefaultButtonIndex, args)
        End Function
    End Class
End Namespace
