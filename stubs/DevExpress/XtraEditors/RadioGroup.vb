' Stand-in for DevExpress.XtraEditors.RadioGroup: radio buttons for Properties.Items; EditValue is the chosen item's Value.
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class RadioGroup
        Inherits BaseEdit

        Public Event SelectedIndexChanged As EventHandler

        Protected Overrides Function CreateInner() As Control
            Return New FlowLayoutPanel With {.WrapContents = True}
        End Function

        Protected Overrides Function CreateProperties() As RepositoryItem
            Return New RepositoryItemRadioGroup()
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemRadioGroup
            Get
                Return CType(PropertiesCore, RepositoryItemRadioGroup)
            End Get
        End Property

        ''' <summary>
        ''' The buttons wrap in a flow panel by available width; Properties.Columns and
        ''' GlyphAlignment are ignored, while DevExpress arranges the items in the given number of
        ''' columns.
        ''' </summary>
        Protected Overrides Sub ApplyProperties()
            Inner.Controls.Clear()
            For Each it In Properties.Items
                Dim item = it
                Dim rb As New RadioButton With {.Text = it.Description, .AutoSize = True, .Enabled = it.Enabled AndAlso Not Properties.ReadOnly}
                AddHandler rb.CheckedChanged, Sub() If rb.Checked Then UserChanged(item.Value)
                Inner.Controls.Add(rb)
            Next
            MyBase.ApplyProperties()
        End Sub

        Protected Overrides Sub ShowValueCore(value As Object)
            If Inner.Controls.Count <> Properties.Items.Count Then Return
            For i = 0 To Properties.Items.Count - 1
                CType(Inner.Controls(i), RadioButton).Checked = Object.Equals(Properties.Items(i).Value, value)
            Next
        End Sub

        Protected Overrides Sub OnEditValueChanged()
            MyBase.OnEditValueChanged()
            RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
        End Sub

        Public Property SelectedIndex As Integer
            Get
                For i = 0 To Properties.Items.Count - 1
                    If Object.Equals(Properties.Items(i).Value, EditValue) Then Return i
                Next
                Return -1
            End Get
            Set(value As Integer)
                EditValue = If(value >= 0 AndAlso value < Properties.Items.Count, Properties.Items(value).Value, Nothing)
            End Set
        End Property
    End Class
End Namespace
