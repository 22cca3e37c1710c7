' Stand-in for DevExpress.XtraEditors.TimeEdit: a time picker; EditValue is a Date holding the time.
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class TimeEdit
        Inherits DateEdit

        Public Sub New()
            Picker.Format = DateTimePickerFormat.Time
            Picker.ShowUpDown = True
            Picker.ShowCheckBox = False
            Picker.Checked = True
        End Sub

        Public Property Time As Date
            Get
                Return DateTime
            End Get
            Set(value As Date)
                DateTime = value
            End Set
        End Property
    End Class
End Namespace
