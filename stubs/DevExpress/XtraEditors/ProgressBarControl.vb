' Stand-in for DevExpress.XtraEditors.ProgressBarControl: a progress bar; Position (EditValue) within Properties.Minimum..Maximum.
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class ProgressBarControl
        Inherits BaseEdit

        Public Sub New()
            MyBase.EditValue = 0
        End Sub

        Protected ReadOnly Property Bar As ProgressBar
            Get
                Return CType(Inner, ProgressBar)
            End Get
        End Property

        Protected Overrides Function CreateInner() As Control
            Return New ProgressBar()
        End Function

        Protected Overrides Function CreateProperties() As RepositoryItem
            Return New RepositoryItemProgressBar()
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemProgressBar
            Get
                Return CType(PropertiesCore, RepositoryItemProgressBar)
            End Get
        End Property

        ''' <summary>
        ''' Only Minimum, Maximum and Step reach the WinForms bar; ShowTitle and ProgressViewStyle
        ''' are ignored, so no percentage text is drawn as DevExpress draws it when ShowTitle is
        ''' set.
        ''' </summary>
        Protected Overrides Sub ApplyProperties()
            Bar.Minimum = Properties.Minimum
            Bar.Maximum = Math.Max(Properties.Minimum, Properties.Maximum)
            Bar.Step = Properties.Step
            MyBase.ApplyProperties()
        End Sub

        Protected Overrides Sub ShowValueCore(value As Object)
            If Bar.Maximum <> Properties.Maximum OrElse Bar.Minimum <> Properties.Minimum Then
                Bar.Minimum = Properties.Minimum : Bar.Maximum = Math.Max(Properties.Minimum, Properties.Maximum)
            End If
            Dim v As Integer
            If value IsNot Nothing Then Integer.TryParse(value.ToString(), v)
            Bar.Value = Math.Max(Bar.Minimum, Math.Min(Bar.Maximum, v))
        End Sub

        Public Property Position As Integer
            Get
                Dim v As Integer
                If EditValue IsNot Nothing Then Integer.TryParse(EditValue.ToString(), v)
                Return v
            End Get
            Set(value As Integer)
                EditValue = Math.Max(Properties.Minimum, Math.Min(Properties.Maximum, value))
            End Set
        End Property

        Public Sub PerformStep()
            Position += Properties.Step
        End Sub

        Public Sub Increment(value As Integer)
            Position += value
        End Sub

    End Class
End Namespace
