' Declares the notaries' operation-data book through the shared complement builder, passing one
' row per field: column name, template type, length, section and a last flag. The instrument's
' number and date and three amounts sit in the header section. OperacionId and OperacionBookId
' link the row to the operation, and they are the only rows whose last column is "1", as with the
' link fields of the related-CFDI retention book.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' The operation data of the notaries complement (NotariosPublicos 1.0): the notarial instrument,
    ''' its date and the operation's amounts (CLS_DatosOperaciones), linked to the operation.
    ''' </summary>
    Public Class CLS_DatosOperacionBAL
        Public Const BookName As String = "DatosOperNotarios"
        Private Const _Version As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return GetComplementoBookStructure(AssemblyName, BookName, "Datos de la Operación (Notarios)", _Version, New String(,) {
                {CLS_DatosOperaciones.DataBaseFieldName.NumInstrumentoNotarial, "NUMERO", "10", "E", ""},
                {CLS_DatosOperaciones.DataBaseFieldName.FechaInstNotarial, "FECHA", "10", "E", ""},
                {CLS_DatosOperaciones.DataBaseFieldName.MontoOperacion, "NUMERO", "10", "E", ""},
                {CLS_DatosOperaciones.DataBaseFieldName.Subtotal, "NUMERO", "10", "E", ""},
                {CLS_DatosOperaciones.DataBaseFieldName.IVA, "NUMERO", "10", "E", ""},
                {"OperacionId", "NUMERO", "10", "E", "1"}, {"OperacionBookId", "NUMERO", "10", "E", "1"}})
        End Function
    End Class
End Namespace
