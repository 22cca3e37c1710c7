Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

''' <summary>The operation's data of the notarios publicos complement, one per operation (OperationId); see EntityObjects.CLS_DatosOperaciones.</summary>
Public Class CLS_DatosOperacionBAL
    Public Const m_BookName As String = "DatosOperacionNotarios"
    Public Const TemplateVersion As String = "1.0.0.0"

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Return BusinessLayer.MOD_RetencionBooks.BuildBook(AssemblyName, m_BookName, "Datos de la Operación (Notarios Públicos)", TemplateVersion,
            {"OperationId", "NUMERO", "Operación"}, {"NumInstrumentoNotarial", "NUMERO", "Número de instrumento notarial"},
            {"FechaInstNotarial", "FECHA", "Fecha del instrumento notarial"}, {"MontoOperacion", "NUMERO", "Monto de la operación"},
            {"Subtotal", "NUMERO", "Subtotal"}, {"IVA", "NUMERO", "IVA"})
    End Function
End Class
