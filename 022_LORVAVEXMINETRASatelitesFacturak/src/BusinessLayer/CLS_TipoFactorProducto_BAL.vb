' Describes the storage layout of a catalogue that pairs each ClaveProdServ with a TipoImpuesto
' and a TipoFactor. The book name comes from CLS_TipoFactorProducto_DAL, and the caption, version
' and field table are handed to GetComplementoBookStructure.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' The TipoFactorProducto catalogue: the IVA/IEPS factor type (Tasa, Cuota, Exento) each
    ''' ClaveProdServ carries, read by CLS_TipoFactorProducto_DAL.
    ''' </summary>
    Public Class CLS_TipoFactorProducto_BAL
        ''' <summary>
        ''' Passed as the version argument to GetComplementoBookStructure, together with the field
        ''' table.
        ''' </summary>
        Private Const _Version As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Each row is field name, type, length, section and a trailing empty value. All three
            ' fields are TEXTO in section E, with lengths 8, 10 and 10.
            Return GetComplementoBookStructure(AssemblyName, CLS_TipoFactorProducto_DAL.BookName, "Tipo Factor por Producto", _Version, New String(,) {
                {CLS_TipoFactorProducto_Info.FieldNames.ClaveProdServ, "TEXTO", "8", "E", ""},
                {CLS_TipoFactorProducto_Info.FieldNames.TipoImpuesto, "TEXTO", "10", "E", ""},
                {CLS_TipoFactorProducto_Info.FieldNames.TipoFactor, "TEXTO", "10", "E", ""}})
        End Function
    End Class
End Namespace
