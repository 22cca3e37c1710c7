' Stand-in for the maker's dialog LORVAVEX.PROCNASA.Forms.Generic.xFrmSimpleComboSelector: pick one item of a list.
Imports DevExpress.XtraEditors

Namespace LORVAVEX.PROCNASA.Forms.Generic
    Public Class xFrmSimpleComboSelector
        Inherits xFrmSimpleSelectorBase

        Public ReadOnly Property ComboBoxEdit As ComboBoxEdit
        ''' <summary>When True, Aceptar is refused while no item is chosen.</summary>
        Public Property IsMandatory As Boolean

        Public Sub New()
            Me.New(New ComboBoxEdit())
        End Sub

        Private Sub New(Editor As ComboBoxEdit)
            MyBase.New(Editor, 26)
            _ComboBoxEdit = Editor
        End Sub

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            If IsMandatory AndAlso DialogResult = DialogResult.OK AndAlso ComboBoxEdit.SelectedIndex < 0 Then
                MessageBox.Show("Seleccione un elemento de la lista.", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True
            End If
            MyBase.OnFormClosing(e)
        End Sub
    End Class
End Namespace
