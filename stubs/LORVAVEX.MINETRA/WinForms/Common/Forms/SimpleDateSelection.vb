' Stands in for the maker's framework form LORVAVEX.MINETRA.WinForms.Common.Forms.SimpleDateSelection: asks for one date
' (SelectedDate); Aceptar keeps the chosen date, closing otherwise leaves it as it was given.
Namespace LORVAVEX.MINETRA.WinForms.Common.Forms
    Public Class SimpleDateSelection
        Inherits Form

        Private ReadOnly Picker As New DateTimePicker With {.Dock = DockStyle.Top, .Format = DateTimePickerFormat.Long}
        Private m_Date As Date = Today

        Public Sub New()
            Text = "Seleccione la fecha"
            StartPosition = FormStartPosition.CenterParent
            FormBorderStyle = FormBorderStyle.FixedDialog
            Size = New Size(320, 120)
            Dim ok As New Button With {.Text = "Aceptar", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            AddHandler ok.Click, Sub() m_Date = Picker.Value
            Controls.AddRange({Picker, ok})
            AcceptButton = ok
        End Sub

        Public Property SelectedDate As Date
            Get
                Return m_Date
            End Get
            Set(value As Date)
                m_Date = value
                If value >= Picker.MinDate AndAlso value <= Picker.MaxDate Then Picker.Value = value
            End Set
        End Property
    End Class
End Namespace
