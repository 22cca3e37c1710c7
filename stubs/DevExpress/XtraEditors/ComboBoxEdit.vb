' Stand-in for DevExpress.XtraEditors.ComboBoxEdit: a combo box over Properties.Items; EditValue is the chosen item or typed text.
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class ComboBoxEdit
        Inherits PopupBaseEdit

        Public Event SelectedIndexChanged As EventHandler
        Public Event SelectedValueChanged As EventHandler

        Public Sub New()
            AddHandler Combo.SelectedIndexChanged, Sub()
                                                       If Combo.SelectedIndex >= 0 Then UserChanged(Combo.SelectedItem)
                                                       RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
                                                       RaiseEvent SelectedValueChanged(Me, EventArgs.Empty)
                                                       Properties.RaiseSelectedIndexChanged(Me)
                                                   End Sub
            AddHandler Combo.TextChanged, Sub() If Combo.SelectedIndex < 0 AndAlso Combo.DropDownStyle = ComboBoxStyle.DropDown Then UserChanged(Combo.Text)
        End Sub

        Protected Overrides Function CreateProperties() As RepositoryItem
            Return New RepositoryItemComboBox()
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemComboBox
            Get
                Return CType(PropertiesCore, RepositoryItemComboBox)
            End Get
        End Property

        Protected Overrides Sub ApplyProperties()
            Combo.BeginUpdate()
            Combo.Items.Clear()
            For Each i In Properties.Items
                Combo.Items.Add(i)
            Next
            Combo.EndUpdate()
            Combo.DropDownStyle = If(Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
            ' ReadOnly disables the inner combo here, so it greys out and takes no focus;
            ' DevExpress keeps a read-only editor enabled and only blocks edits.
            Combo.Enabled = Not Properties.ReadOnly
            MyBase.ApplyProperties()
        End Sub

        Protected Overrides Sub ShowValueCore(value As Object)
            Dim i = If(value Is Nothing, -1, Properties.Items.IndexOf(value))
            If i < 0 AndAlso value IsNot Nothing Then i = Properties.Items.Cast(Of Object).ToList().FindIndex(Function(x) Object.Equals(x?.ToString(), value.ToString()))
            If Combo.Items.Count <> Properties.Items.Count Then ApplyProperties() : Return
            Combo.SelectedIndex = i
            If i < 0 AndAlso Combo.DropDownStyle = ComboBoxStyle.DropDown Then Combo.Text = FormatValue(value)
        End Sub

        Public Property SelectedIndex As Integer
            Get
                Return Properties.Items.IndexOf(EditValue)
            End Get
            Set(value As Integer)
                EditValue = If(value >= 0 AndAlso value < Properties.Items.Count, Properties.Items(value), Nothing)
            End Set
        End Property

        Public Property SelectedText As String
            Get
                Return Combo.SelectedText
            End Get
            Set(value As String)
                Combo.SelectedText = value
            End Set
        End Property

        Public Property SelectedItem As Object
            Get
                Return If(SelectedIndex >= 0, EditValue, Nothing)
            End Get
            Set(value As Object)
                EditValue = value
            End Set
        End Property
    End Class
End Namespace
