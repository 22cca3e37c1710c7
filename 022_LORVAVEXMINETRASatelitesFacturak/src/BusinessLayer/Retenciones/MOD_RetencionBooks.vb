Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' The withholding (Retenciones) complement and catalogue books: their layout (one header field per
    ''' definition {FieldName, FieldType, Description}), their lookup helps and the fields those helps serve.
    ''' </summary>
    Friend Module MOD_RetencionBooks

        Friend Function BuildBook(AssemblyName As String, BookName As String, Description As String, Version As String, ParamArray Defs()() As String) As CLS_BookStructure
            Dim book As New CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login,
                .HeaderTableName = BookName, .IsForModule = True, .Name = BookName, .Description = Description, .Status = CLS_BookInfo.eStatus.Active}
            Dim fields As New CLS_Template_Field_Collection
            For i As Integer = 0 To Defs.Length - 1
                fields.Add(New CLS_Template_Fields With {.BaseField = If(i = 0, "1", ""), .Coord_X = 5, .Coord_Y = 5 + 25 * i, .FieldName = Defs(i)(0),
                    .FieldType = Defs(i)(1), .Description = Defs(i)(2), .Documentation = Defs(i)(2), .Length = If(Defs(i)(1) = "TEXTO", 250, 50),
                    .SectionType = "E"c, .TabIndex = i})
            Next
            Dim template As New CLS_Template With {.Description = BookName, .Fields = fields, .Version = Version}
            Return New CLS_BookStructure(AssemblyName, book, Description, template)
        End Function

        ''' <summary>The help named Description over the book's Clave/Descripcion columns; created when missing. 0 while the book does not exist.</summary>
        Friend Function GetOrCreateHelp(BookName As String, Description As String, Header2 As String, Optional Field1 As String = "Clave", Optional Field2 As String = "Descripcion") As Integer
            Dim bookId = (New CLS_Book).GetId(BookName)
            If bookId <= 0 Then Return 0
            Dim helpDAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_HELP
            Dim help As New CLS_TabEstInfo With {.Description = Description}
            Dim found = helpDAL.FindBy(help)
            If found IsNot Nothing AndAlso found.Count > 0 Then Return found(0).Id
            With help
                .Field1 = Field1
                .Header1 = Field1
                If Not String.IsNullOrEmpty(Field2) Then .Field2 = Field2 : .Header2 = Header2
                .Code = String.Format("{0}-{1}", "AF4", bookId)
                .TableName = (New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA).GetHeaderTableName(BookName)
            End With
            Return helpDAL.Insert(help)
        End Function

        ''' <summary>Puts help HelpId on header field FieldName of the book's template; False when the book or the field is missing.</summary>
        Friend Function SetFieldHelp(BookName As String, FieldName As String, HelpId As Integer) As Boolean
            Dim book = (New CLS_Book).GetBook(BookName)
            If book Is Nothing OrElse HelpId <= 0 Then Return False
            Dim found = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = FieldName, .SectionType = "E"c, .TemplateId = book.TemplateId})
            If found Is Nothing OrElse found.Count = 0 Then Return False
            found(0).HelpId = HelpId
            found(0).Save()
            Return True
        End Function

        ''' <summary>
        ''' Fills an empty catalogue book from a spreadsheet resource: column 0 goes to Clave, column 1 to Descripcion.
        ''' A catalogue that already holds rows is left as it is.
        ''' </summary>
        Friend Sub LoadCatalogue(BookName As String, FileName As String, Content As Byte())
            Dim ds As New CLS_BookDataset(BookName, "num_doc > 0")
            If ds.HeaderTable.Rows.Count > 0 Then Return
            Dim folder = IO.Path.Combine(Environment.CurrentDirectory, "Temp")
            IO.Directory.CreateDirectory(folder)
            Dim file = IO.Path.Combine(folder, FileName)
            LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(file, Content)
            Try
                Dim dt = LORVAVEX.PROCNASA.BusinessLayer.CLS_Excel.GetExcelData(file).Tables(0)
                For Each row As DataRow In dt.Rows
                    Dim r = ds.HeaderTable.NewRow
                    r("Clave") = row(0).ToString.Trim
                    r("Descripcion") = row(1).ToString.Trim
                    ds.HeaderTable.Rows.Add(r)
                Next
                ds.Update()
            Finally
                Try
                    IO.File.Delete(file)
                Catch
                End Try
            End Try
        End Sub
    End Module
End Namespace
