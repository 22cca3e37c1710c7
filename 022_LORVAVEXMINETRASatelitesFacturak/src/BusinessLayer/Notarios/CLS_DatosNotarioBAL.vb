' Describes the notary's book of the notarios publicos complement: GetBookStructure builds five
' fields through BuildBook. VerifyHelpInFieldEntidadFederativa links EntidadFederativa to the
' EntidadesFederativas catalogue, whose keys run from "01" to "32".
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

''' <summary>The notary's data of the notarios publicos complement, one per operation (OperationId); see EntityObjects.CLS_DatosNotario.</summary>
Public Class CLS_DatosNotarioBAL
    Public Const m_BookName As String = "DatosNotarioNotarios"
    Public Const TemplateVersion As String = "1.0.0.0"

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        ' NumNotaria is numeric, but EntidadFederativa is text, so the catalogue's two-digit keys
        ' keep their leading zero.
        Return BusinessLayer.MOD_RetencionBooks.BuildBook(AssemblyName, m_BookName, "Datos del Notario (Notarios Públicos)", TemplateVersion,
            {"OperationId", "NUMERO", "Operación"}, {"CURP", "TEXTO", "CURP"}, {"NumNotaria", "NUMERO", "Número de notaría"},
            {"EntidadFederativa", "TEXTO", "Entidad federativa"}, {"Adscripcion", "TEXTO", "Adscripción"})
    End Function

    Public Function VerifyHelpInFieldEntidadFederativa() As Boolean
        Return SetCatalogueHelp(m_BookName, "EntidadFederativa", EntidadesFederativas.m_BookName)
    End Function
End Class
