' Reads the daily-close date stored in the project variable FechaDelDia under Facturak and
' CierreDiario, returning it only when that record exists with a positive Id.
Namespace BusinessLayer
Public Class CLS_CIerreDiarioBAL

    Dim ProgramName As String = "Facturak"
    Sub New()

    End Sub

    Public Function ObtenFechaDelDia() As Date

        Dim eProjectVariable As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProjectVariableInfo

        eProjectVariable = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL().GetProjectVariable("Facturak", "CierreDiario", "FechaDelDia")
        If Not eProjectVariable Is Nothing AndAlso eProjectVariable.Id > 0 Then
            Return eProjectVariable.FechaValue
        End If

    End Function

End Class
End Namespace
