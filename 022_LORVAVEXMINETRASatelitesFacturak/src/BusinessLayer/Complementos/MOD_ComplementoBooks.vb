Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer.Complementos
    ''' <summary>
    ''' The layout of a complement book with header ("E") and detail ("D") fields, one field per
    ''' definition {FieldName, FieldType, Description, Section}.
    ''' </summary>
    Friend Module MOD_ComplementoBooks

        Friend Function BuildSectionedBook(AssemblyName As String, BookName As String, Description As String, Version As String, ParamArray Defs()() As String) As CLS_BookStructure
            Dim book As New CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login,
                .HeaderTableName = BookName, .IsForModule = True, .Name = BookName, .Description = Description, .Status = CLS_BookInfo.eStatus.Active}
            Dim fields As New CLS_Template_Field_Collection
            For i As Integer = 0 To Defs.Length - 1
                fields.Add(New CLS_Template_Fields With {.BaseField = If(i = 0, "1", ""), .Coord_X = 5, .Coord_Y = 5 + 25 * i, .FieldName = Defs(i)(0),
                    .FieldType = Defs(i)(1), .Description = Defs(i)(2), .Documentation = Defs(i)(2), .Length = If(Defs(i)(1) = "TEXTO", 250, 50),
                    .SectionType = CChar(Defs(i)(3)), .TabIndex = i})
            Next
            Dim template As New CLS_Template With {.Description = BookName, .Fields = fields, .Version = Version}
            Return New CLS_BookStructure(AssemblyName, book, Description, template)
        End Function
    End Module
End Namespace
