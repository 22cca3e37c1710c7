' Stand-in for DevExpress.XtraSplashScreen.SplashScreenManager: shows a wait form (an instance of the given form type)
' over its parent while work runs, and passes caption/description to it.
Imports DevExpress.XtraWaitForm

Namespace DevExpress.XtraSplashScreen
    Public Class SplashScreenManager
        Inherits System.ComponentModel.Component

        Private ReadOnly ParentForm As Control
        Private ReadOnly FormType As Type
        Private Form As Form
        Public Shared Property [Default] As SplashScreenManager
        ''' <summary>
        ''' ClosingDelay is held but never read.
        ''' </summary>
        Public Property ClosingDelay As Integer

        Public Sub New()
        End Sub

        ''' <summary>
        ''' useFadeIn, useFadeOut and parentType are ignored, so no fade effects appear, unlike
        ''' DevExpress.
        ''' </summary>
        Public Sub New(parent As Control, formType As Type, useFadeIn As Boolean, useFadeOut As Boolean, Optional parentType As Object = Nothing)
            ParentForm = parent
            Me.FormType = formType
        End Sub

        Public ReadOnly Property IsSplashFormVisible As Boolean
            Get
                Return Form IsNot Nothing AndAlso Not Form.IsDisposed AndAlso Form.Visible
            End Get
        End Property

        Public Sub ShowWaitForm()
            If IsSplashFormVisible OrElse FormType Is Nothing Then Return
            Form = CType(Activator.CreateInstance(FormType), Form)
            ' The form is centred on the screen rather than over the parent and shown on the
            ' calling thread, where DevExpress runs wait forms on their own thread.
            Form.StartPosition = FormStartPosition.CenterScreen
            Form.ShowInTaskbar = False
            Form.Show()
            Form.Refresh()
            If [Default] Is Nothing OrElse Not [Default].IsSplashFormVisible Then [Default] = Me
        End Sub

        Public Sub CloseWaitForm()
            If Form IsNot Nothing AndAlso Not Form.IsDisposed Then Form.Close() : Form.Dispose()
            Form = Nothing
            If [Default] Is Me Then [Default] = Nothing
        End Sub

        Public Sub SetWaitFormCaption(caption As String)
            Dim wf = TryCast(Form, WaitForm)
            If wf IsNot Nothing Then wf.SetCaption(caption) : wf.Refresh()
        End Sub

        Public Sub SetWaitFormDescription(description As String)
            Dim wf = TryCast(Form, WaitForm)
            If wf IsNot Nothing Then wf.SetDescription(description) : wf.Refresh()
        End Sub

        Public Shared Sub ShowForm(parent As Form, formType As Type, useFadeIn As Boolean, useFadeOut As Boolean, Optional throwIfOpen As Boolean = False)
            If [Default] IsNot Nothing AndAlso [Default].IsSplashFormVisible Then
                If throwIfOpen Then Throw New InvalidOperationException("Splash form has already been opened.")
                Return
            End If
            Dim m As New SplashScreenManager(parent, formType, useFadeIn, useFadeOut)
            m.ShowWaitForm()
            [Default] = m
        End Sub

        ''' <summary>Shows a wait form of the given type with no owner form.</summary>
        Public Shared Sub ShowForm(formType As Type)
            ShowForm(Nothing, formType, True, True)
        End Sub

        Public Shared Sub CloseForm(Optional throwIfNotOpen As Boolean = False)
            If [Default] IsNot Nothing Then
                [Default].CloseWaitForm()
            ElseIf throwIfNotOpen Then
                Throw New InvalidOperationException("Splash form is not opened.")
            End If
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then CloseWaitForm()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
