' Stands in for the address object the maker's framework CLS_CompaniaInfo.DomicilioFical holds (the company's fiscal address); its callers
' read these parts of it.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
    Public Class CLS_DomicilioFiscalInfo
        Public Property Calle As String = ""
        Public Property noExterior As String = ""
        Public Property noInterior As String = ""
        Public Property Colonia As String = ""
        Public Property Localidad As String = ""
        Public Property Referencia As String = ""
        Public Property Municipio As String = ""
        Public Property Estado As String = ""
        Public Property Pais As String = ""
        Public Property CodigoPostal As String = ""
    End Class
End Namespace
