' Stand-in for DevExpress.XtraReports.UI.XRCheckBox: a check box of a report, printed as [X] or [ ] before its text.
Namespace DevExpress.XtraReports.UI
    Public Class XRCheckBox
        Inherits XRControl

        Public Property Checked As Boolean
        Public Property CheckState As CheckState

        ''' <summary>
        ''' Prints "[X]" or "[ ]" before the text, where DevExpress draws a check glyph.
        ''' </summary>
        Friend Overrides Function PrintText(row As Object) As String
            Dim isChecked = Checked
            Dim b = DataBindings.FirstOrDefault(Function(x) x.PropertyName = "Checked" OrElse x.PropertyName = "CheckState")
            If b IsNot Nothing AndAlso row IsNot Nothing Then
                Dim v = b.Value(row)
                isChecked = v IsNot Nothing AndAlso Not TypeOf v Is DBNull AndAlso (If(TypeOf v Is CheckState, CType(v, CheckState) = CheckState.Checked, CBool(v)))
            End If
            Dim t = MyBase.PrintText(row)
            Return If(isChecked, "[X]", "[ ]") & If(t = "", "", " " & t)
        End Function
    End Class
End Namespace
