' Stands in for the maker's framework class LORVAVEX.MINETRA.WinForms.eBook.CLS_Report (the members Carta Porte calls to print a
' voucher without asking: the report's answers from given values, and opening its .rpt).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.WinForms.eBook
    Partial Public Class CLS_Report
        ''' <summary>The answers of the report's questions (variables): each question's name with the value at its position in
        ''' values, or its default value when values has none. canContinue turns False when a mandatory question is left without
        ''' a value (the report can't run); owner is the window that would ask the user, unused when every value is given.</summary>
        Public Function LoadReportAnswers(owner As Object, variables As List(Of CLS_ReportQuestionInfo), values As ArrayList, ByRef canContinue As Boolean) As Hashtable
            Dim result As New Hashtable(StringComparer.OrdinalIgnoreCase)
            canContinue = True
            If variables Is Nothing Then Return result
            For i = 0 To variables.Count - 1
                Dim q = variables(i)
                Dim value As Object = If(values IsNot Nothing AndAlso i < values.Count, values(i), q.DefaultValue)
                If (value Is Nothing OrElse Convert.ToString(value) = "") AndAlso String.Equals(q.Obligatorio, "S", StringComparison.OrdinalIgnoreCase) Then canContinue = False
                result(q.FilterName) = value
            Next
            Return result
        End Function
    End Class
End Namespace
