' Describes the property book of the notarios publicos complement: twelve fields keyed by
' OperationId. Two of its text fields are linked to catalogues: TipoInmueble to
' TipoInmuebleEnajenante and Pais to NotariosPaises. Each VerifyHelp method makes its own
' SetCatalogueHelp call and returns that result, so one link's outcome does not affect the other.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

''' <summary>
''' The property descriptions of the notarios publicos complement (one or more per operation,
''' OperationId), book DescInmNotarios of CLS_DescInmueblesDAL.
''' </summary>
Public Class CLS_DescInmueblesBAL
    ''' <summary>
    ''' The name is taken from CLS_DescInmueblesDAL rather than written here, so the business and
    ''' data layers always name the same book.
    ''' </summary>
    Public Const m_BookName As String = DataLayer.CLS_DescInmueblesDAL.m_BookName
    Public Const TemplateVersion As String = "1.0.0.0"

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Return BusinessLayer.MOD_RetencionBooks.BuildBook(AssemblyName, m_BookName, "Descripción de Inmuebles (Notarios Públicos)", TemplateVersion,
            {"OperationId", "NUMERO", "Operación"}, {"TipoInmueble", "TEXTO", "Tipo de inmueble"}, {"Calle", "TEXTO", "Calle"},
            {"NoExterior", "TEXTO", "No. exterior"}, {"NoInterior", "TEXTO", "No. interior"}, {"Colonia", "TEXTO", "Colonia"},
            {"Localidad", "TEXTO", "Localidad"}, {"Referencia", "TEXTO", "Referencia"}, {"Municipio", "TEXTO", "Municipio"},
            {"Estado", "TEXTO", "Estado"}, {"Pais", "TEXTO", "País"}, {"CodigoPostal", "TEXTO", "Código postal"})
    End Function

    Public Function VerifyHelpInFieldTipoInmueble() As Boolean
        Return SetCatalogueHelp(m_BookName, "TipoInmueble", TipoInmuebleEnajenante.m_BookName)
    End Function

    Public Function VerifyHelpInFieldPais() As Boolean
        Return SetCatalogueHelp(m_BookName, "Pais", NotariosPaises.m_BookName)
    End Function
End Class
