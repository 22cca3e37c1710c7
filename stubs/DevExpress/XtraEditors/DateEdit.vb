' Stand-in for DevExpress.XtraEditors.DateEdit: a date picker; EditValue is a Date, or Nothing when cleared (unchecked).
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class DateEdit
        Inherits BaseEdit

        Public Sub New()
            AddHandler Picker.ValueChanged, Sub() UserChanged(If(Picker.Checked, CObj(Picker.Value), Nothing))
        End Sub

        Protected ReadOnly Property Picker As DateTimePicker
            Get
                Return CType(Inner, DateTimePicker)
            End Get
        End Property

        Protected Overrides Function CreateInner() As Control
            ' An empty value shows as the picker's unchecked box; DevExpress's DateEdit has no box
            ' and shows empty text.
            Return New DateTimePicker With {.ShowCheckBox = True, .Checked = False, .Format = DateTimePickerFormat.Short}
        End Function

        Protected Overrides Function CreateProperties() As RepositoryItem
            Return New RepositoryItemDateEdit()
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemDateEdit
            Get
                Return CType(PropertiesCore, RepositoryItemDateEdit)
            End Get
        End Property

        Protected Overrides Sub ShowValueCore(value As Object)
            If value Is Nothing OrElse TypeOf value Is DBNull OrElse (TypeOf value Is String AndAlso Not IsDate(value)) Then
                Picker.Checked = False
            Else
                Picker.Value = CDate(value)
                Picker.Checked = True
            End If
        End Sub

        Protected Overrides Sub ApplyProperties()
            Picker.MinDate = Properties.MinValue
            Picker.MaxDate = Properties.MaxValue
            ' Read-only disables the picker, unlike DevExpress, where a read-only editor stays
            ' focusable.
            Picker.Enabled = Not Properties.ReadOnly
            Dim mask = CStr(CType(Properties.Mask, OptionBag).Value("EditMask"))
            If Not String.IsNullOrEmpty(mask) AndAlso mask.Length > 1 Then Picker.Format = DateTimePickerFormat.Custom : Picker.CustomFormat = mask
            MyBase.ApplyProperties()
        End Sub

        Public Property DateTime As Date
            Get
                Return If(EditValue Is Nothing OrElse TypeOf EditValue Is DBNull, Date.MinValue, CDate(EditValue))
            End Get
            Set(value As Date)
                EditValue = If(value = Date.MinValue, Nothing, CObj(value))
            End Set
        End Property

    End Class
End Namespace
