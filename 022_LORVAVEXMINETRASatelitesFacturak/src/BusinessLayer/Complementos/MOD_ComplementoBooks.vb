Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer.Complementos
    ''' <summary>
    ''' Builds the data-entry book of a complement or catalogue from its field list, the way the
    ''' complement BALs lay out their templates: one column at X 5, 20 units apart, in tab order.
    ''' Each row of Fields is {FieldName, FieldType (TEXTO, NUMERO, FECHA), Length, Section ("E" or
    ''' "D"), Hidden ("1" or "")}. Hidden fields are the links to the operation (OperacionId, ...).
    ''' </summary>
    Friend Module MOD_ComplementoBooks
        Friend Function GetComplementoBookStructure(ByVal AssemblyName As String, ByVal BookName As String, ByVal Description As String, ByVal Version As String, ByVal Fields As String(,)) As CLS_BookStructure
            Dim _BookInfo As New CLS_BookInfo With {.Name = BookName, .Description = Description, .IsForModule = True, .ModuleName = My.Resources.AssemblyName}
            Dim _Template As New CLS_Template With {.Description = BookName, .Version = Version}
            Dim Letters As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            Dim NumberFields As Integer = 0
            For i As Integer = 0 To Fields.GetUpperBound(0)
                Dim _Field As New CLS_Template_Fields
                With _Field
                    .FieldName = Fields(i, 0)
                    .Description = Fields(i, 0)
                    .FieldType = Fields(i, 1)
                    .Length = CInt(Fields(i, 2))
                    .SectionType = CChar(Fields(i, 3))
                    .Hide = Fields(i, 4) = "1"
                    .Coord_X = 5
                    .Coord_Y = 20 * (i + 1)
                    .Width = 112
                    .TabIndex = i + 1
                    ' Only the numeric fields take a letter, A, B, C, ... in their order.
                    If .FieldType = "NUMERO" AndAlso NumberFields < Letters.Length Then
                        .Letter = Letters(NumberFields).ToString()
                        NumberFields += 1
                    End If
                End With
                _Template.Fields.Add(_Field)
            Next
            Return New CLS_BookStructure(AssemblyName, _BookInfo, Description, _Template)
        End Function
    End Module
End Namespace
