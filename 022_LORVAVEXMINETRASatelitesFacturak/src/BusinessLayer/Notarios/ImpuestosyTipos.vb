Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

''' <summary>
''' Catalogue of the kinds of tax of the por cuenta de terceros complement: the RetencionTraslado
''' field of the ImpuestosTerceros book takes "retencion" or "traslado" (CLS_PorCuentadeTercerosDAO
''' reads the withheld and the transferred taxes by it).
''' </summary>
Public Class ImpuestosyTipos
    Public Const m_BookName As String = "ImpuestosyTipos"

    Private Shared ReadOnly Rows As String()() = {New String() {"retencion", "Retención"}, New String() {"traslado", "Traslado"}}

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Return CatalogueBookStructure(AssemblyName, m_BookName, "Tipos de Impuesto (Por Cuenta de Terceros)")
    End Function

    Public Sub FillHelpBook()
        FillCatalogue(m_BookName, Rows)
    End Sub
End Class
