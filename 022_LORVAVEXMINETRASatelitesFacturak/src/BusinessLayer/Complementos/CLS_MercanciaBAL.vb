' Describes the book of the goods of a foreign-trade record, laid out directly instead of through
' GetComplementoBookStructure. The folio starts at 1, the current login is recorded as last user,
' and seven header-section fields go into a template of version 1.0.0.0.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer.Complementos
    ''' <summary>Mercancías del complemento de comercio exterior; OperacionId es el registro de comercio exterior al que pertenecen (book ComercioExteriorMercancia, the one CLS_ComercioExteriorDAO names; CLS_OperacionDAO reads and writes it).</summary>
    Public Class CLS_MercanciaBAL
        Public Const BookName As String = "ComercioExteriorMercancia"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim book As New CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login,
                .Name = BookName, .HeaderTableName = BookName, .IsForModule = True, .Description = "Mercancías del complemento de comercio exterior"}
            ' Each row is {FieldName, FieldType, caption}; the numeric ones (OperacionId,
            ' CantidadAduana, ValorUnitarioAduana, ValorDolares) get length 50 and the text ones
            ' 100.
            Dim defs = {({"OperacionId", "NUMERO", "Comercio exterior"}), ({"NoIdentificacion", "TEXTO", "No. de identificación"}), ({"FraccionArancelaria", "TEXTO", "Fracción arancelaria"}), ({"CantidadAduana", "NUMERO", "Cantidad en aduana"}), ({"UnidadAduana", "TEXTO", "Unidad de aduana"}), ({"ValorUnitarioAduana", "NUMERO", "Valor unitario en aduana"}), ({"ValorDolares", "NUMERO", "Valor en dólares"})}
            Dim fields As New CLS_Template_Field_Collection
            For i As Integer = 0 To defs.Length - 1
                ' Y grows by 25 from 5 and the tab index follows the row, so ValorDolares (i = 6)
                ' sits at Y 155 with tab index 6.
                fields.Add(New CLS_Template_Fields With {.FieldName = defs(i)(0), .FieldType = defs(i)(1), .Description = defs(i)(2), .Documentation = defs(i)(2),
                    .Length = If(defs(i)(1) = "TEXTO", 100, 50), .SectionType = "E"c, .Coord_X = 5, .Coord_Y = 5 + 25 * i, .TabIndex = i})
            Next
            Return New CLS_BookStructure(AssemblyName, book, book.Description, New CLS_Template With {.Description = BookName, .Fields = fields, .Version = "1.0.0.0"})
        End Function
    End Class
End Namespace
