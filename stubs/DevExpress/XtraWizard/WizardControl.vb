' Stand-in for DevExpress.XtraWizard.WizardControl: shows one page at a time with its title and description, and
' Back / Next (Finish) / Cancel buttons; Next validates and commits the page before moving on.
Namespace DevExpress.XtraWizard
    Public Class WizardControl
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly Header As New Panel With {.Dock = DockStyle.Top, .Height = 56, .BackColor = SystemColors.Window}
        Private ReadOnly TitleLabel As New Label With {.Dock = DockStyle.Top, .Height = 24, .Font = New Font(SystemFonts.DefaultFont.FontFamily, 11, FontStyle.Bold)}
        Private ReadOnly DescriptionLabel As New Label With {.Dock = DockStyle.Fill}
        Private ReadOnly Buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
        Private ReadOnly CancelButton As New Button With {.Text = "Cancel"}
        Private ReadOnly NextButton As New Button With {.Text = "Next >"}
        Private ReadOnly BackButton As New Button With {.Text = "< Back"}
        Private _selected As BaseWizardPage
        ''' <summary>
        ''' A plain list here: a page is laid out and shown only once it is also added to Controls,
        ''' while adding a page to DevExpress's Pages makes it a child control.
        ''' </summary>
        Public ReadOnly Property Pages As New WizardPageCollection()
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property LookAndFeel As Object = New OptionBag()
        ''' <summary>
        ''' Only stored, and the look stays the same, unlike DevExpress, which draws Wizard97 and
        ''' Aero wizards differently.
        ''' </summary>
        Public Property WizardStyle As WizardStyle
        ''' <summary>
        ''' Image, HeaderImage, TitleImage, ImageLayout, ShowHeaderImage and ImageWidth are only
        ''' stored and nothing draws them, while DevExpress shows these images on the pages and the
        ''' header.
        ''' </summary>
        Public Property Image As Image
        Public Property HeaderImage As Image
        Public Property TitleImage As Image
        ' Whether Esc clicks Cancel (DevExpress); the Cancel button shows either way.
        Public Property UseCancelButton As Boolean = True
        Public Property ImageLayout As ImageLayout
        Public Property ShowHeaderImage As Boolean
        Public Property ImageWidth As Integer
        Public Property NextText As String = "Next >"
        Public Property PreviousText As String = "< Back"
        Public Property FinishText As String = "Finish"
        Public Property CancelText As String = "Cancel"
        Public Property HelpText As String = "Help"
        Public Event SelectedPageChanging As EventHandler(Of WizardPageChangingEventArgs)
        Public Event SelectedPageChanged As EventHandler(Of WizardPageChangedEventArgs)
        Public Event CancelClick As System.ComponentModel.CancelEventHandler
        Public Event FinishClick As System.ComponentModel.CancelEventHandler

        Public Sub New()
            Size = New Size(500, 350)
            Header.Controls.Add(DescriptionLabel)
            Header.Controls.Add(TitleLabel)
            Buttons.Controls.AddRange({CancelButton, NextButton, BackButton})
            Controls.Add(Header)
            Controls.Add(Buttons)
            AddHandler NextButton.Click, Sub() MoveNext()
            AddHandler BackButton.Click, Sub() MovePrev()
            AddHandler CancelButton.Click, Sub()
                                               Dim e As New System.ComponentModel.CancelEventArgs()
                                               RaiseEvent CancelClick(Me, e)
                                               ' With UseCancelButton off, the handler's e.Cancel decides whether the modal form closes.
                                               If CancelClickEvent Is Nothing OrElse Not (UseCancelButton OrElse e.Cancel) Then CloseModal()
                                           End Sub
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is BaseWizardPage Then
                e.Control.Dock = DockStyle.Fill
                e.Control.BringToFront()
                CType(e.Control, BaseWizardPage).Display(e.Control Is SelectedPage)
            End If
        End Sub

        Private ReadOnly Property Steps As List(Of BaseWizardPage)
            Get
                Return Pages.Where(Function(p) p.Visible).ToList()
            End Get
        End Property

        Public Property SelectedPage As BaseWizardPage
            Get
                If _selected Is Nothing Then _selected = Steps.FirstOrDefault()
                Return _selected
            End Get
            Set(value As BaseWizardPage)
                GoTo_(value, If(Steps.IndexOf(value) >= Steps.IndexOf(_selected), Direction.Forward, Direction.Backward))
            End Set
        End Property

        Public Property SelectedPageIndex As Integer
            Get
                Return Pages.IndexOf(SelectedPage)
            End Get
            Set(value As Integer)
                SelectedPage = Pages(value)
            End Set
        End Property

        Private Sub GoTo_(page As BaseWizardPage, direction As Direction)
            Dim prev = _selected
            If page Is Nothing OrElse page Is prev Then UpdateButtons() : Return
            Dim e As New WizardPageChangingEventArgs(prev, page, direction)
            RaiseEvent SelectedPageChanging(Me, e)
            If e.Cancel Then Return
            _selected = e.Page
            For Each p In Pages
                p.Display(p Is _selected)
            Next
            If direction = Direction.Forward Then _selected.Init()
            UpdateButtons()
            RaiseEvent SelectedPageChanged(Me, New WizardPageChangedEventArgs(prev, _selected, direction))
        End Sub

        Friend Sub UpdateButtons()
            Dim s = Steps
            Dim p = SelectedPage
            Dim i = s.IndexOf(p)
            TitleLabel.Text = If(p?.Text, "")
            DescriptionLabel.Text = If(TypeOf p Is WizardPage, CType(p, WizardPage).DescriptionText, If(TypeOf p Is WelcomeWizardPage, CType(p, WelcomeWizardPage).IntroductionText, If(TypeOf p Is CompletionWizardPage, CType(p, CompletionWizardPage).FinishText, "")))
            BackButton.Text = PreviousText : CancelButton.Text = CancelText
            NextButton.Text = If(i = s.Count - 1, FinishText, NextText)
            BackButton.Enabled = i > 0 AndAlso (p Is Nothing OrElse p.AllowBack)
            NextButton.Enabled = p Is Nothing OrElse If(i = s.Count - 1, p.AllowFinish, p.AllowNext)
            CancelButton.Enabled = p Is Nothing OrElse p.AllowCancel
        End Sub

        Private Function Leave(direction As Direction) As Boolean
            Dim p = SelectedPage
            If p Is Nothing Then Return True
            Dim v = p.Validate(direction)
            If Not v.Valid Then
                If Not String.IsNullOrEmpty(v.ErrorText) Then MessageBox.Show(v.ErrorText, Text, MessageBoxButtons.OK, v.ErrorIconType)
                Return False
            End If
            If direction = Direction.Forward Then p.Commit() Else p.Rollback()
            Return True
        End Function

        ''' <summary>Moves on as the Next button does.</summary>
        ' A wizard on a modal form with no handler of its own for Cancel or Finish closes that form.
        Private Sub CloseModal()
            Dim f = FindForm()
            If f IsNot Nothing AndAlso f.Modal Then f.Close()
        End Sub

        Public Sub SetNextPage()
            MoveNext()
        End Sub

        Private Sub MoveNext()
            Dim s = Steps
            Dim i = s.IndexOf(SelectedPage)
            If Not Leave(Direction.Forward) Then Return
            If i >= s.Count - 1 Then
                RaiseEvent FinishClick(Me, New System.ComponentModel.CancelEventArgs())
                If FinishClickEvent Is Nothing Then CloseModal()
            Else
                GoTo_(s(i + 1), Direction.Forward)
            End If
        End Sub

        Private Sub MovePrev()
            Dim s = Steps
            Dim i = s.IndexOf(SelectedPage)
            If i <= 0 Then Return
            If Not Leave(Direction.Backward) Then Return
            GoTo_(s(i - 1), Direction.Backward)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            For Each p In Pages
                p.Display(p Is SelectedPage)
            Next
            UpdateButtons()
        End Sub
    End Class
End Namespace
