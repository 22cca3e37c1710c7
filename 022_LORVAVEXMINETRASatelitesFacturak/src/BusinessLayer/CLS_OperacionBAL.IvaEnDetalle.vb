Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    Partial Public Class CLS_OperacionBAL
        ''' <summary>
        ''' The structure of the operation book BookId (a series' book) with the per-line IVA fields of its detail
        ''' (IvaPorcientoDET, rate; IvaImporteDET, amount), so that VerifyBookStruct adds them where the book lacks them.
        ''' </summary>
        Public Function GetConfigurationIvaEnDetalle(ByVal BookId As Integer) As CLS_BookStructure
            Dim book = New CLS_Book With {.ConnectionString = ConnectionString}.GetBook(BookId)
            If book Is Nothing Then Throw New Exception(String.Format("GetConfigurationIvaEnDetalle: No existe el book {0}.", BookId))
            Dim fields As New CLS_Template_Field_Collection From {
                New CLS_Template_Fields With {.FieldName = "IvaPorcientoDET", .Description = "IvaPorciento", .FieldType = "NUMERO", .DefaultValue = "0",
                    .Documentation = "Se almacena el porcentaje de impuesto IVA.", .Letter = "CD", .SectionType = "D"c, .TabIndex = 32, .Length = 18},
                New CLS_Template_Fields With {.FieldName = "IvaImporteDET", .Description = "IvaImporte", .FieldType = "NUMERO", .DefaultValue = "0",
                    .Documentation = "Se almacena el importe de impuesto IVA.", .Formula = "(D-CM)*CD/100", .Letter = "CE", .SectionType = "D"c, .TabIndex = 36, .Length = 18}}
            Return New CLS_BookStructure(book.ModuleName, book, book.Description, New CLS_Template With {.Description = book.Name, .Fields = fields})
        End Function
    End Class
End Namespace
