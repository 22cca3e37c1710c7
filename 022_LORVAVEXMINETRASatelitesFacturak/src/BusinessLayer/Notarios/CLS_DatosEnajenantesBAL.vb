' Describes the sellers' book of the notarios publicos complement through the withholding books'
' BuildBook. The co-ownership answer CoproSocConyugalE is linked to the EnajenanteYAdquirientes
' catalogue, the same one the buyers' book uses. The help method returns SetCatalogueHelp's result
' unchanged.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

''' <summary>The enajenantes (vendedores) of the notarios publicos complement, one or more per operation (OperationId); see EntityObjects.CLS_DatosEnajenantes.</summary>
Public Class CLS_DatosEnajenantesBAL
    Public Const m_BookName As String = "DatosEnajenantesNotarios"
    Public Const TemplateVersion As String = "1.0.0.0"

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        ' The field keys and kinds are identical to the buyers' book. Code that reads either book
        ' can use the same names: OperationId, RFC, CURP, Porcentaje and the rest.
        Return BusinessLayer.MOD_RetencionBooks.BuildBook(AssemblyName, m_BookName, "Datos de Enajenantes (Notarios Públicos)", TemplateVersion,
            {"OperationId", "NUMERO", "Operación"}, {"CoproSocConyugalE", "TEXTO", "Copropiedad o sociedad conyugal"},
            {"Nombre", "TEXTO", "Nombre"}, {"ApellidoPaterno", "TEXTO", "Apellido paterno"}, {"ApellidoMaterno", "TEXTO", "Apellido materno"},
            {"RFC", "TEXTO", "RFC"}, {"CURP", "TEXTO", "CURP"}, {"Porcentaje", "NUMERO", "Porcentaje"})
    End Function

    Public Function VerifyHelpInFieldCoproSocConyugalE() As Boolean
        Return SetCatalogueHelp(m_BookName, "CoproSocConyugalE", EnajenanteYAdquirientes.m_BookName)
    End Function
End Class
