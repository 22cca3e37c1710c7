' Describes the buyers' book of the notarios publicos complement and ties one of its fields to a
' catalogue. GetBookStructure hands the eight fields to the withholding books' BuildBook.
' VerifyHelpInFieldCoproSocConyugalE puts the EnajenanteYAdquirientes help on CoproSocConyugalE
' and returns whatever SetCatalogueHelp reports.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

''' <summary>The adquirientes (compradores) of the notarios publicos complement, one or more per operation (OperationId); see EntityObjects.CLS_DatosAdquiriente.</summary>
Public Class CLS_DatosAdquirientesBAL
    Public Const m_BookName As String = "DatosAdquirientesNotarios"
    Public Const TemplateVersion As String = "1.0.0.0"

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        ' The layout matches the sellers' book field for field. The numeric OperationId ties each
        ' buyer row to its operation.
        Return BusinessLayer.MOD_RetencionBooks.BuildBook(AssemblyName, m_BookName, "Datos de Adquirientes (Notarios Públicos)", TemplateVersion,
            {"OperationId", "NUMERO", "Operación"}, {"CoproSocConyugalE", "TEXTO", "Copropiedad o sociedad conyugal"},
            {"Nombre", "TEXTO", "Nombre"}, {"ApellidoPaterno", "TEXTO", "Apellido paterno"}, {"ApellidoMaterno", "TEXTO", "Apellido materno"},
            {"RFC", "TEXTO", "RFC"}, {"CURP", "TEXTO", "CURP"}, {"Porcentaje", "NUMERO", "Porcentaje"})
    End Function

    Public Function VerifyHelpInFieldCoproSocConyugalE() As Boolean
        Return SetCatalogueHelp(m_BookName, "CoproSocConyugalE", EnajenanteYAdquirientes.m_BookName)
    End Function
End Class
