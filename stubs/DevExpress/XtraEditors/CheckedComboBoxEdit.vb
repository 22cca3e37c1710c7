' Stand-in for DevExpress.XtraEditors.CheckedComboBoxEdit: a drop-down of check boxes; EditValue is the checked values
' joined by Properties.SeparatorChar.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class CheckedComboBoxEdit
        Inherits ButtonEdit

        Private ReadOnly Host As New ToolStripDropDown With {.Padding = Padding.Empty}

        Protected Overrides Function CreateProperties() As RepositoryItem
            Return New RepositoryItemCheckedComboBoxEdit()
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemCheckedComboBoxEdit
            Get
                Return CType(PropertiesCore, RepositoryItemCheckedComboBoxEdit)
            End Get
        End Property

        Protected Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            CType(Inner, TextBox).ReadOnly = True
        End Sub

        Protected Overrides Sub OnButtonClick(e As ButtonPressedEventArgs)
            MyBase.OnButtonClick(e)
            ' Any button of the editor opens the list here; DevExpress opens it only from the
            ' drop-down button.
            ShowPopup()
        End Sub

        Public Sub ShowPopup()
            Dim list As New CheckedListBox With {.CheckOnClick = True, .Width = Math.Max(Width, 150), .Height = 150}
            For Each it In Properties.Items
                list.Items.Add(it, it.CheckState = CheckState.Checked)
            Next
            AddHandler list.ItemCheck, Sub(s, e)
                                           Properties.Items(e.Index).CheckState = e.NewValue
                                           BeginInvoke(New Action(AddressOf RefreshEditValue))
                                       End Sub
            Host.Items.Clear()
            Host.Items.Add(New ToolStripControlHost(list) With {.AutoSize = False, .Size = list.Size})
            Host.Show(Me, New Point(0, Height))
        End Sub

        Public Sub RefreshEditValue()
            EditValue = String.Join(Properties.SeparatorChar & " ", Properties.Items.Where(Function(i) i.CheckState = CheckState.Checked).Select(Function(i) CStr(i.Value)))
        End Sub


        Protected Overrides Sub ShowValueCore(value As Object)
            MyBase.ShowValueCore(value)
            Dim vals = If(value Is Nothing, New String() {}, value.ToString().Split(Properties.SeparatorChar).Select(Function(v) v.Trim()).ToArray())
            For Each it In Properties.Items
                it.CheckState = If(vals.Contains(CStr(it.Value)), CheckState.Checked, CheckState.Unchecked)
            Next
        End Sub
    End Class
End Namespace
