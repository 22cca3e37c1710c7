' Stands in for the maker's framework control LORVAVEX.MINETRA.WinForms.XtraProgressControl: a progress bar with an optional percentage.
Namespace LORVAVEX.MINETRA.WinForms
    Public Class XtraProgressControl
        Inherits UserControl

        Private ReadOnly Bar As New ProgressBar With {.Dock = DockStyle.Fill, .Step = 1}
        Private ReadOnly Percent As New Label With {.Dock = DockStyle.Right, .Width = 45, .TextAlign = ContentAlignment.MiddleRight, .Visible = False}

        Public Sub New()
            Controls.Add(Bar)
            Controls.Add(Percent)
            Height = 22
        End Sub

        Public Property MinValue As Integer
            Get
                Return Bar.Minimum
            End Get
            Set(value As Integer)
                Bar.Minimum = value
            End Set
        End Property

        Public Property MaxValue As Integer
            Get
                Return Bar.Maximum
            End Get
            Set(value As Integer)
                Bar.Maximum = value
            End Set
        End Property

        Public Property Value As Integer
            Get
                Return Bar.Value
            End Get
            Set(value As Integer)
                Bar.Value = Math.Max(Bar.Minimum, Math.Min(Bar.Maximum, value))
                ShowPercent()
            End Set
        End Property

        Public Property [Step] As Integer
            Get
                Return Bar.Step
            End Get
            Set(value As Integer)
                Bar.Step = value
            End Set
        End Property

        Public Property ShowPorcentage As Boolean
            Get
                Return Percent.Visible
            End Get
            Set(value As Boolean)
                Percent.Visible = value
            End Set
        End Property

        Public Sub PerformStep()
            Bar.PerformStep()
            ShowPercent()
            Application.DoEvents()
        End Sub

        Public Sub Reset()
            Bar.Value = Bar.Minimum
            ShowPercent()
        End Sub

        Private Sub ShowPercent()
            Dim range = Bar.Maximum - Bar.Minimum
            Percent.Text = If(range <= 0, "", CInt(100 * (Bar.Value - Bar.Minimum) / range) & " %")
        End Sub
    End Class
End Namespace
