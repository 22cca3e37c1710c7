' Stand-in for the maker's LORVAVEX.PROCNASA.Controls.CTRL_LoadingSplash: a wait panel laid over a form or
' control, with caption, description and a progress bar (marquee, or 0-100 for the progress kinds).
Imports DevExpress.Utils

Namespace LORVAVEX.PROCNASA.Controls
    Public Class CTRL_LoadingSplash
        Public Enum eLoadingType
            None
            Normal
            Wait
            GeneralWait
            Spinner
            LoadingIndeterminated
            Progress
            ProgressBar
        End Enum

        Private ReadOnly m_Owner As Control
        Private ReadOnly m_Panel As New Panel With {.BorderStyle = BorderStyle.FixedSingle, .Size = New Size(320, 90), .Visible = False}
        Private ReadOnly m_Caption As New Label With {.Dock = DockStyle.Top, .Height = 24, .Font = New Font(SystemFonts.DefaultFont, FontStyle.Bold)}
        Private ReadOnly m_Description As New Label With {.Dock = DockStyle.Top, .Height = 36}
        Private ReadOnly m_Bar As New ProgressBar With {.Dock = DockStyle.Bottom, .Height = 18, .Minimum = 0, .Maximum = 100}
        Private ReadOnly m_Alignment As HorzAlignment

        Public Sub New(Owner As Control, Optional LoadingType As eLoadingType = eLoadingType.Normal, Optional Alignment As HorzAlignment = HorzAlignment.Center)
            m_Owner = Owner
            m_Alignment = Alignment
            m_Bar.Style = If(LoadingType = eLoadingType.Progress OrElse LoadingType = eLoadingType.ProgressBar, ProgressBarStyle.Blocks, ProgressBarStyle.Marquee)
            m_Bar.Visible = LoadingType <> eLoadingType.None
            m_Panel.Controls.AddRange(New Control() {m_Bar, m_Description, m_Caption})
            Owner.Controls.Add(m_Panel)
        End Sub

        ''' <summary>Runs Work on the owner's UI thread when called from another thread.</summary>
        Private Sub OnUi(Work As Action)
            If m_Owner.IsHandleCreated AndAlso m_Owner.InvokeRequired Then m_Owner.Invoke(Work) Else Work()
        End Sub

        Public Sub Show(Optional Caption As String = Nothing, Optional Description As String = Nothing)
            OnUi(Sub()
                     If Caption IsNot Nothing Then m_Caption.Text = Caption
                     If Description IsNot Nothing Then m_Description.Text = Description
                     Dim room = m_Owner.ClientSize
                     Dim left = If(m_Alignment = HorzAlignment.Near, 8, If(m_Alignment = HorzAlignment.Far, room.Width - m_Panel.Width - 8, (room.Width - m_Panel.Width) \ 2))
                     m_Panel.Location = New Point(Math.Max(0, left), Math.Max(0, (room.Height - m_Panel.Height) \ 2))
                     m_Panel.Visible = True
                     m_Panel.BringToFront()
                 End Sub)
        End Sub

        Public Sub Hide()
            OnUi(Sub() m_Panel.Visible = False)
        End Sub

        Public Sub SetCaption(Caption As String)
            OnUi(Sub() m_Caption.Text = Caption)
        End Sub

        Public Sub SetDescription(Description As String)
            OnUi(Sub() m_Description.Text = Description)
        End Sub

        ' Sets the bar to Value percent (0-100).
        Public Sub SetProgressValue(Value As Integer)
            OnUi(Sub()
                     m_Bar.Style = ProgressBarStyle.Blocks
                     m_Bar.Value = Math.Max(0, Math.Min(100, Value))
                 End Sub)
        End Sub
    End Class
End Namespace
