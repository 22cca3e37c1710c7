' Helper of the LORVAVEX.MINETRA.CoreFoundation stand-in (no framework type): what the foreign-trade help books (BookDeAyudas.cce*)
' share: a book of Clave/Descripcion rows and the help (dbTAB_EST) that looks them up.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas
    Public MustInherit Class HelpBook
        Protected MustOverride ReadOnly Property BookName As String
        Protected MustOverride ReadOnly Property Description As String

        ''' <summary>Whether the book is registered in the catalogue.</summary>
        Public Function BookIsCreated() As Boolean
            Return New CLS_Book().GetId(BookName) > 0
        End Function

        ''' <summary>The book (Clave, Descripcion) for the assembly to create.</summary>
        Public Function GetBookStructure(assemblyName As String) As CLS_BookStructure
            Dim tpl As New CLS_Template With {.Description = BookName, .Version = "1"}
            tpl.Fields.Add(New CLS_Template_Fields With {.FieldName = "Clave", .Description = "Clave", .Length = 50, .Letter = "A", .isMandatory = True, .isKeyField = True})
            tpl.Fields.Add(New CLS_Template_Fields With {.FieldName = "Descripcion", .Description = "Descripción", .Length = 500, .Letter = "B", .TabIndex = 1})
            Return New CLS_BookStructure(assemblyName, New CLS_BookInfo With {.Name = BookName, .Description = Description}, Description, tpl)
        End Function

        ''' <summary>The id of the help over the book's table (created when missing); 0 while the book isn't created.</summary>
        Public Function GetorCreateHelp() As Integer
            Dim bookId = New CLS_Book().GetId(BookName)
            If bookId <= 0 Then Return 0
            Dim dal As New DataLayer.CLS_HELP
            Dim info As New CLS_TabEstInfo With {.Description = "AYUDA-" & BookName}
            Dim found = dal.FindBy(info)
            If found IsNot Nothing AndAlso found.Count > 0 Then Return found(0).Id
            info.Field1 = "Clave" : info.Header1 = "Clave" : info.Field2 = "Descripcion" : info.Header2 = Description
            info.Code = "CCE-" & bookId
            info.TableName = New DataLayer.CLS_MAESTRA().GetHeaderTableName(BookName)
            Return dal.Insert(info)
        End Function
        ''' <summary>Fills the empty book from the SAT catalogue file of its name beside the program (Catalogos\{BookName}.csv, one
        ''' "Clave;Descripcion" a line); a book that already holds rows, or a missing file, is left as it is. Returns the rows added.</summary>
        Public Function FillHelpBook() As Integer
            Dim file = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Catalogos", BookName & ".csv")
            Dim tbl = New CLS_Book().GetBook(BookName)?.HeaderTableName
            If String.IsNullOrEmpty(tbl) OrElse Not IO.File.Exists(file) Then Return 0
            If CInt(Scalar(String.Format("select count(*) from {0} where NUM_DOC > 0", tbl), "")) > 0 Then Return 0
            Dim lines = IO.File.ReadAllLines(file).Where(Function(l) l.Trim() <> "").Select(Function(l) l.Split(";"c)).ToList()
            Dim rows(lines.Count - 1, 1) As String
            For i = 0 To lines.Count - 1
                rows(i, 0) = lines(i)(0).Trim()
                rows(i, 1) = If(lines(i).Length > 1, lines(i)(1).Trim(), "")
            Next
            Return If(lines.Count = 0, 0, CatalogBook.VerifyRows(BookName, rows, ""))
        End Function
    End Class
End Namespace
