' Stand-in for DevExpress.Utils.SuperToolTip: a tool tip of several lines; its text is the lines joined.
Namespace DevExpress.Utils
    Public Class SuperToolTip
        Public ReadOnly Property Items As New List(Of BaseToolTipItem)
        Public Property AllowHtmlText As DefaultBoolean
        Public Property MaxWidth As Integer

        Public Overrides Function ToString() As String
            Return String.Join(vbCrLf, Items.Where(Function(i) Not TypeOf i Is ToolTipSeparatorItem).Select(Function(i) i.Text))
        End Function
    End Class
End Namespace
