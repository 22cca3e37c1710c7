Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    ''' <summary>Complemento Premios de una retención (NoRetencin).</summary>
    Public Class CLS_PremiosBAL
        Public Const BookName As String = DataLayer.CLS_Premios_DAL.BookName
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Premios", TemplateVersion,
                {"NoRetencin", "NUMERO", "Retención"}, {"Version", "TEXTO", "Versión"}, {"EntidadFederati", "TEXTO", "Entidad federativa"}, {"Montopagado", "NUMERO", "Monto total pagado"}, {"Montogravado", "NUMERO", "Monto gravado"}, {"Montoexcento", "NUMERO", "Monto exento"})
        End Function

        ''' <summary>Links the catalogue helps to the fields that take their keys; False when a field or its help is missing.</summary>
        Public Function VerifyHelpInFields() As Boolean
            Dim ok As Boolean = True
            ok = SetFieldHelp(BookName, "EntidadFederati", (New CLS_Estado_BAL).GetOrCreateHelp()) AndAlso ok
            Return ok
        End Function
    End Class
End Namespace
