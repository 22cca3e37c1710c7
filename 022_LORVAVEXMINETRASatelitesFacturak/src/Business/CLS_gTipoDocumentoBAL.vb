Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business
    ''' <summary>Zalrevik book gTipoDocumento: the kinds of document (the CFDI kinds by their SAT letter) and two values of each.</summary>
    Public Class CLS_gTipoDocumentoBAL
        Public Const BookName As String = "gTipoDocumento"
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Tipos de documento", TemplateVersion, GetType(Entities.Zalrevik.CLS_gTipoDocumentoInfo))
        End Function

        ''' <summary>Adds the CFDI kinds the book lacks.</summary>
        Public Sub InsertDefaultRegisters()
            Dim t = Entities.Zalrevik.CLS_gTipoDocumentoInfo.FieldName.TypeDocument, d = Entities.Zalrevik.CLS_gTipoDocumentoInfo.FieldName.Description
            Dim v = Entities.Zalrevik.CLS_gTipoDocumentoInfo.FieldName.Value1
            InsertMissing(BookName, t, {t, "I", d, "Ingreso", v, "ingreso"}, {t, "E", d, "Egreso", v, "egreso"}, {t, "T", d, "Traslado", v, "traslado"},
                          {t, "N", d, "Nómina", v, "nomina"}, {t, "P", d, "Pago", v, "pago"})
        End Sub
    End Class
End Namespace
