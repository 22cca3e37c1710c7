' Stands in for the maker's framework form LORVAVEX.MINETRA.CoreFoundation.WaitForm1: the "please wait" form shown through
' SplashScreenManager, with its caption and description.
Namespace LORVAVEX.MINETRA.CoreFoundation
    Public Class WaitForm1
        Inherits DevExpress.XtraWaitForm.WaitForm

        Private ReadOnly CaptionLabel As New Label With {.Dock = DockStyle.Top, .Height = 28, .Text = "Por favor espere...", .Font = New Font(SystemFonts.DefaultFont, FontStyle.Bold)}
        Private ReadOnly DescriptionLabel As New Label With {.Dock = DockStyle.Fill, .Text = "Cargando..."}

        Public Sub New()
            ClientSize = New Size(300, 70)
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(DescriptionLabel)
            Controls.Add(CaptionLabel)
        End Sub

        Public Overrides Sub SetCaption(caption As String)
            MyBase.SetCaption(caption)
            CaptionLabel.Text = caption
        End Sub

        Public Overrides Sub SetDescription(description As String)
            DescriptionLabel.Text = description
        End Sub
    End Class
End Namespace
