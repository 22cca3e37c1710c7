' Stand-in for DevExpress.XtraEditors.TextEdit: a text box whose EditValue is its text.
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class TextEdit
        Inherits BaseEdit

        Public Sub New()
            AddHandler Inner.TextChanged, Sub()
                                              If Not TypeOf Inner Is ComboBox Then UserChanged(Inner.Text)
                                              OnTextChanged(EventArgs.Empty)
                                          End Sub
        End Sub

        Protected Overrides Function CreateProperties() As RepositoryItem
            Return New RepositoryItemTextEdit()
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemTextEdit
            Get
                Return CType(PropertiesCore, RepositoryItemTextEdit)
            End Get
        End Property

        Protected Overrides Sub ApplyProperties()
            Dim tb = TryCast(Inner, TextBox)
            If tb IsNot Nothing Then
                tb.ReadOnly = Properties.ReadOnly
                If Properties.PasswordChar <> Nothing Then tb.PasswordChar = Properties.PasswordChar
                tb.UseSystemPasswordChar = Properties.UseSystemPasswordChar
                ' A MaxLength of 0 caps input at 32767 characters here, where DevExpress takes 0
                ' to mean no limit.
                tb.MaxLength = If(Properties.MaxLength > 0, Properties.MaxLength, 32767)
                tb.CharacterCasing = Properties.CharacterCasing
            End If
            MyBase.ApplyProperties()
        End Sub

        Public Property SelectionStart As Integer
            Get
                Return CType(Inner, TextBoxBase).SelectionStart
            End Get
            Set(value As Integer)
                CType(Inner, TextBoxBase).SelectionStart = value
            End Set
        End Property

        Public Property SelectionLength As Integer
            Get
                Return CType(Inner, TextBoxBase).SelectionLength
            End Get
            Set(value As Integer)
                CType(Inner, TextBoxBase).SelectionLength = value
            End Set
        End Property
    End Class
End Namespace
