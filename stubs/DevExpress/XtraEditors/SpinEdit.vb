' Stand-in for DevExpress.XtraEditors.SpinEdit: a numeric up-down; EditValue and Value are a Decimal.
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class SpinEdit
        Inherits BaseEdit

        Public Sub New()
            AddHandler Spin.ValueChanged, Sub() UserChanged(Spin.Value)
            MyBase.EditValue = 0D
        End Sub

        Private ReadOnly Property Spin As NumericUpDown
            Get
                Return CType(Inner, NumericUpDown)
            End Get
        End Property

        Protected Overrides Function CreateInner() As Control
            Return New NumericUpDown With {.Minimum = Decimal.MinValue, .Maximum = Decimal.MaxValue, .DecimalPlaces = 2}
        End Function

        Protected Overrides Function CreateProperties() As RepositoryItem
            Return New RepositoryItemSpinEdit()
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemSpinEdit
            Get
                Return CType(PropertiesCore, RepositoryItemSpinEdit)
            End Get
        End Property

        Protected Overrides Sub ShowValueCore(value As Object)
            Dim d As Decimal
            If value IsNot Nothing AndAlso Not TypeOf value Is DBNull Then Decimal.TryParse(value.ToString(), d)
            Spin.Value = Math.Max(Spin.Minimum, Math.Min(Spin.Maximum, d))
        End Sub

        Protected Overrides Sub ApplyProperties()
            If Properties.MinValue <> 0 OrElse Properties.MaxValue <> 0 Then
                Spin.Minimum = Properties.MinValue : Spin.Maximum = Math.Max(Properties.MinValue, Properties.MaxValue)
            End If
            Spin.Increment = Properties.Increment
            ' Float editors always show two decimal places here, whatever the item's DisplayFormat
            ' says; DevExpress formats the text from those format settings.
            Spin.DecimalPlaces = If(Properties.IsFloatValue, 2, 0)
            Spin.ReadOnly = Properties.ReadOnly
            MyBase.ApplyProperties()
        End Sub

        Public Property Value As Decimal
            Get
                Dim d As Decimal
                If EditValue IsNot Nothing Then Decimal.TryParse(EditValue.ToString(), d)
                Return d
            End Get
            Set(value As Decimal)
                EditValue = value
            End Set
        End Property
    End Class
End Namespace
