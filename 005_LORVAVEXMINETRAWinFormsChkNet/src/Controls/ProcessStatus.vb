' Carries one project's processing state as a plain property bag: its position and identity,
' progress, current step and kind of process, outcome status, and separate general and error
' messages.
Namespace Controls

    Public Class ProcessStatus
        Public Property Index As Integer
        Public Property ProjectIndex As Integer
        Public property ProjectId As Integer
        Public property ProjectName As String
        Public property Progress As Decimal

        ''' <summary>
        ''' Step and type use types nested in MigrateProjectsXtraUserControl, so values are set from
        ''' there.
        ''' </summary>
        Public property StepProcess as Global.LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.MigrateProjectsXtraUserControl.StepProcess
        Public property TypeProcess as Global.LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.MigrateProjectsXtraUserControl.TypeProcess
        Public Property Status As Global.LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.Funciones.StatusProcess
        Public Property Message As String
        ''' <summary>
        ''' Errors are kept apart from Message, so both can hold text at once.
        ''' </summary>
        Public Property MessageError As String
    End Class

End Namespace
