' Stand-in for DevExpress.XtraEditors.LookUpEditBase: a drop-down list over Properties.DataSource showing DisplayMember;
' EditValue is the chosen row's ValueMember (or the row itself when no ValueMember).
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class LookUpEditBase
        Inherits PopupBaseEdit

        Private _binding As Boolean

        Public Sub New()
            Combo.DropDownStyle = ComboBoxStyle.DropDownList
            AddHandler Combo.SelectionChangeCommitted, Sub() UserChanged(ValueOf(Combo.SelectedItem))
            AddHandler Combo.SelectedIndexChanged, Sub() If Not _binding AndAlso Combo.Focused Then UserChanged(ValueOf(Combo.SelectedItem))
            AddHandler Combo.BindingContextChanged, Sub() ShowValue()
        End Sub

        Protected Overrides Function CreateProperties() As RepositoryItem
            Return New RepositoryItemLookUpEditBase()
        End Function

        Private ReadOnly Property LookupProps As RepositoryItemLookUpEditBase
            Get
                Return CType(PropertiesCore, RepositoryItemLookUpEditBase)
            End Get
        End Property

        Private Function ValueOf(row As Object) As Object
            If row Is Nothing Then Return Nothing
            Return RepositoryItemLookUpEditBase.Field(row, LookupProps.ValueMember)
        End Function

        Protected Overrides Sub ApplyProperties()
            _binding = True
            Try
                Dim rows = LookupProps.Rows()
                Combo.DataSource = Nothing
                Combo.Items.Clear()
                Combo.DisplayMember = ""
                For Each r In rows
                    Combo.Items.Add(r)
                Next
                RemoveHandler Combo.Format, AddressOf FormatItem
                AddHandler Combo.Format, AddressOf FormatItem
                Combo.FormattingEnabled = True
                ' Read-only here disables the combo, so it cannot take focus, while a read-only
                ' DevExpress editor stays focusable but cannot be changed.
                Combo.Enabled = Not LookupProps.ReadOnly
            Finally
                _binding = False
            End Try
            MyBase.ApplyProperties()
        End Sub

        Private Sub FormatItem(sender As Object, e As ListControlConvertEventArgs)
            ' Each row shows only its DisplayMember text, whereas DevExpress's look-up lays the
            ' rows out in columns.
            Dim d = RepositoryItemLookUpEditBase.Field(e.ListItem, LookupProps.DisplayMember)
            e.Value = If(d Is Nothing, "", d.ToString())
        End Sub

        Protected Overrides Sub ShowValueCore(value As Object)
            _binding = True
            Try
                If Combo.Items.Count <> LookupProps.Rows().Count Then ApplyProperties()
                Combo.SelectedIndex = If(value Is Nothing OrElse TypeOf value Is DBNull, -1,
                    If(String.IsNullOrEmpty(LookupProps.ValueMember), Combo.Items.IndexOf(value), LookupProps.GetDataSourceRowIndex(LookupProps.ValueMember, value)))
            Finally
                _binding = False
            End Try
        End Sub

        Public Property ItemIndex As Integer
            Get
                Return Combo.SelectedIndex
            End Get
            Set(value As Integer)
                Dim l = LookupProps.Rows()
                EditValue = If(value >= 0 AndAlso value < l.Count, ValueOf(l(value)), Nothing)
            End Set
        End Property

        Public Sub RefreshEditValue()
            ApplyProperties()
        End Sub

        Public Function GetSelectedDataRow() As Object
            Dim l = LookupProps.Rows()
            Dim i = If(EditValue Is Nothing, -1, If(String.IsNullOrEmpty(LookupProps.ValueMember), l.IndexOf(EditValue), LookupProps.GetDataSourceRowIndex(LookupProps.ValueMember, EditValue)))
            Return If(i < 0, Nothing, l(i))
        End Function

        Public Overrides Property Text As String
            Get
                Dim d = RepositoryItemLookUpEditBase.Field(GetSelectedDataRow(), LookupProps.DisplayMember)
                Return If(d Is Nothing, "", d.ToString())
            End Get
            Set(value As String)
                EditValue = LookupProps.GetKeyValueByDisplayValue(value)
            End Set
        End Property
    End Class
End Namespace
