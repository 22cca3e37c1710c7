' Helper of the LORVAVEX.MINETRA stand-in (no framework type): what the framework's small default catalogue books (eCountry,
' eState, eCurrency, eProductCategory) share: a book of Clave/Descripcion rows, its default rows and the help that looks them up.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Friend Module CatalogBook
        ''' <summary>The book (Clave, Descripcion) for the assembly to create.</summary>
        Friend Function BookStructure(bookName As String, description As String, assemblyName As String) As CLS_BookStructure
            Dim tpl As New CLS_Template With {.Description = bookName, .Version = "1"}
            tpl.Fields.Add(New CLS_Template_Fields With {.FieldName = "Clave", .Description = "Clave", .Length = 50, .Letter = "A", .isMandatory = True, .isKeyField = True})
            tpl.Fields.Add(New CLS_Template_Fields With {.FieldName = "Descripcion", .Description = "Descripción", .Length = 250, .Letter = "B", .TabIndex = 1})
            Return New CLS_BookStructure(assemblyName, New CLS_BookInfo With {.Name = bookName, .Description = description}, description, tpl)
        End Function

        ''' <summary>Adds the (Clave, Descripcion) rows the book lacks; returns the rows added (0 while the book isn't created).</summary>
        Friend Function VerifyRows(bookName As String, rows As String(,), connectionString As String) As Integer
            Dim tbl = New CLS_Book(connectionString).GetBook(bookName)?.HeaderTableName
            If String.IsNullOrEmpty(tbl) Then Return 0
            Dim added = 0
            For i = 0 To rows.GetUpperBound(0)
                If CInt(Scalar(String.Format("select count(*) from {0} where NUM_DOC > 0 and Clave = @p0", tbl), connectionString, rows(i, 0))) > 0 Then Continue For
                eBOOK.DataLayer.Functions.InsertinBook(bookName, New List(Of CLS_FieldValues) From {New CLS_FieldValues("Clave", rows(i, 0)), New CLS_FieldValues("Descripcion", rows(i, 1))}, Nothing, connectionString)
                added += 1
            Next
            Return added
        End Function

        ''' <summary>The id of the help AYUDA-bookName over the book's Clave and Descripcion; made when missing (0 while the book isn't created).</summary>
        Friend Function Help(bookName As String, description As String, connectionString As String) As Integer
            Dim bookId = New CLS_Book(connectionString).GetId(bookName)
            If bookId <= 0 Then Return 0
            Dim dal As New eBOOK.DataLayer.CLS_HELP With {.ConnectionString = connectionString}
            Dim info As New CLS_TabEstInfo With {.Description = "AYUDA-" & bookName}
            Dim found = dal.FindBy(info)
            If found IsNot Nothing AndAlso found.Count > 0 Then Return found(0).Id
            info.Field1 = "Clave" : info.Header1 = "Clave" : info.Field2 = "Descripcion" : info.Header2 = description
            info.Code = bookName
            info.TableName = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = connectionString}.GetHeaderTableName(bookName)
            Return dal.Insert(info)
        End Function

        ''' <summary>Gives the book's header field (section "E") the help of this description (or helpId when given); nothing when
        ''' the book, the field or the help is missing.</summary>
        Friend Sub SetFieldHelp(bookName As String, fieldName As String, helpDescription As String, Optional helpId As Integer = 0)
            Dim book = New CLS_Book().GetBook(bookName)
            If book Is Nothing Then Return
            If helpId <= 0 Then helpId = New eBOOK.BusinessLayer.CLS_HELP().GetHelpId(helpDescription)
            If helpId <= 0 Then Return
            Dim found = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = fieldName, .SectionType = "E"c, .TemplateId = book.TemplateId})
            If found Is Nothing OrElse found.Count = 0 Then Return
            found(0).HelpId = helpId
            found(0).Hide = False
            found(0).Save()
        End Sub
    End Module
End Namespace
