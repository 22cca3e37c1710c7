' Stands in for the status bar control of the maker's framework base forms (field StatusMinetraXtraStatusBar): form name,
' user, version and the program message.
Namespace LORVAVEX.MINETRA.WinForms
    Public Class MinetraXtraStatusBar
        Inherits StatusStrip

        Private ReadOnly FormNameLabel As New ToolStripStatusLabel
        Private ReadOnly UserNameLabel As New ToolStripStatusLabel
        Private ReadOnly MessageLabel As New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly VersionLabel As New ToolStripStatusLabel

        Public Sub New()
            Items.AddRange(New ToolStripItem() {FormNameLabel, UserNameLabel, MessageLabel, VersionLabel})
            UserName = CoreFoundation.Common.CurrentUser.Name()
        End Sub

        Public Property FormName As String
            Get
                Return FormNameLabel.Text
            End Get
            Set(value As String)
                FormNameLabel.Text = value
            End Set
        End Property

        Public Property UserName As String
            Get
                Return UserNameLabel.Text
            End Get
            Set(value As String)
                UserNameLabel.Text = value
            End Set
        End Property

        Public Property ProgramMessage As String
            Get
                Return MessageLabel.Text
            End Get
            Set(value As String)
                MessageLabel.Text = value
            End Set
        End Property

        Public Property Version As String
            Get
                Return VersionLabel.Text
            End Get
            Set(value As String)
                VersionLabel.Text = value
            End Set
        End Property
    End Class
End Namespace
