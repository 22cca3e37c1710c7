' Stand-in for DevExpress.XtraWaitForm.ProgressPanel: a panel showing a caption, a description and a moving bar.
Namespace DevExpress.XtraWaitForm
    Public Class ProgressPanel
        Inherits Panel

        Private ReadOnly CaptionLabel As New Label With {.Dock = DockStyle.Top, .Height = 22, .Font = New Font(SystemFonts.DefaultFont, FontStyle.Bold)}
        Private ReadOnly DescriptionLabel As New Label With {.Dock = DockStyle.Top, .Height = 20}
        ''' <summary>
        ''' Here a marquee bar below the labels replaces DevExpress's animated indicator.
        ''' </summary>
        Private ReadOnly Bar As New ProgressBar With {.Dock = DockStyle.Bottom, .Height = 10, .Style = ProgressBarStyle.Marquee}
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property AppearanceCaption As Object = New OptionBag()
        Public ReadOnly Property AppearanceDescription As Object = New OptionBag()

        Public Sub New()
            Controls.Add(Bar) : Controls.Add(DescriptionLabel) : Controls.Add(CaptionLabel)
        End Sub

        Public Property Caption As String
            Get
                Return CaptionLabel.Text
            End Get
            Set(value As String)
                CaptionLabel.Text = value
            End Set
        End Property

        Public Property Description As String
            Get
                Return DescriptionLabel.Text
            End Get
            Set(value As String)
                DescriptionLabel.Text = value
            End Set
        End Property
    End Class
End Namespace
