' Stand-in for DevExpress.XtraEditors.CheckEdit: a check box; EditValue is Properties.ValueChecked/ValueUnchecked.
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class CheckEdit
        Inherits BaseEdit

        Public Event CheckedChanged As EventHandler
        Public Event CheckStateChanged As EventHandler

        Public Sub New()
            AddHandler Box.CheckStateChanged, Sub() UserChanged(If(Box.CheckState = CheckState.Checked, Properties.ValueChecked, If(Box.CheckState = CheckState.Unchecked, Properties.ValueUnchecked, Properties.ValueGrayed)))
            MyBase.EditValue = False
        End Sub

        Private ReadOnly Property Box As CheckBox
            Get
                Return CType(Inner, CheckBox)
            End Get
        End Property

        Protected Overrides Function CreateInner() As Control
            Return New CheckBox()
        End Function

        Protected Overrides Function CreateProperties() As RepositoryItem
            Return New RepositoryItemCheckEdit()
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemCheckEdit
            Get
                Return CType(PropertiesCore, RepositoryItemCheckEdit)
            End Get
        End Property

        Protected Overrides Sub ShowValueCore(value As Object)
            Box.CheckState = If(Object.Equals(value, Properties.ValueChecked) OrElse (TypeOf value Is Boolean AndAlso CBool(value)), CheckState.Checked,
                                If(value Is Nothing OrElse TypeOf value Is DBNull, If(Properties.AllowGrayed, CheckState.Indeterminate, CheckState.Unchecked), CheckState.Unchecked))
        End Sub

        Protected Overrides Sub OnEditValueChanged()
            MyBase.OnEditValueChanged()
            ' CheckedChanged and CheckStateChanged both fire on every EditValue change here, even
            ' when the check state stays the same, whereas DevExpress raises each only when its
            ' own state changes.
            RaiseEvent CheckedChanged(Me, EventArgs.Empty)
            RaiseEvent CheckStateChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub ApplyProperties()
            Box.Text = Properties.Caption
            Box.AutoCheck = Not Properties.ReadOnly
            Box.ThreeState = Properties.AllowGrayed
            MyBase.ApplyProperties()
        End Sub

        Public Property Checked As Boolean
            Get
                Return Box.CheckState = CheckState.Checked
            End Get
            Set(value As Boolean)
                EditValue = If(value, Properties.ValueChecked, Properties.ValueUnchecked)
            End Set
        End Property

        Public Property CheckState As CheckState
            Get
                Return Box.CheckState
            End Get
            Set(value As CheckState)
                EditValue = If(value = CheckState.Checked, Properties.ValueChecked, If(value = CheckState.Unchecked, Properties.ValueUnchecked, Properties.ValueGrayed))
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return Properties.Caption
            End Get
            Set(value As String)
                Properties.Caption = value
                Box.Text = value
            End Set
        End Property
    End Class
End Namespace
