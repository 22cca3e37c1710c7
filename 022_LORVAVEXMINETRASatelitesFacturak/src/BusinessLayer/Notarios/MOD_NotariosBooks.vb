Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

''' <summary>
''' What the books of the notarios publicos complement share: the catalogue books (Clave,
''' Descripcion) are filled once with the SAT rows, and the complement books' fields get the
''' catalogues' helps. Book layouts and helps go through the withholding books' helpers.
''' </summary>
Friend Module MOD_NotariosBooks

    ''' <summary>Layout of a catalogue book: Clave and Descripcion.</summary>
    Friend Function CatalogueBookStructure(AssemblyName As String, BookName As String, Description As String) As CLS_BookStructure
        Return BusinessLayer.MOD_RetencionBooks.BuildBook(AssemblyName, BookName, Description, "1.0.0.0",
            {"Clave", "TEXTO", "Clave"}, {"Descripcion", "TEXTO", "Descripción"})
    End Function

    ''' <summary>Fills an empty catalogue book with Rows ({Clave, Descripcion}); one that holds rows is left as it is.</summary>
    Friend Sub FillCatalogue(BookName As String, Rows As String()())
        Dim ds As New CLS_BookDataset(BookName, "num_doc > 0")
        If ds.HeaderTable.Rows.Count > 0 Then Return
        For Each row As String() In Rows
            Dim r As DataRow = ds.HeaderTable.NewRow
            r("Clave") = row(0)
            r("Descripcion") = row(1)
            ds.HeaderTable.Rows.Add(r)
        Next
        ds.Update()
    End Sub

    ''' <summary>Puts the help over CatalogueBook (Clave, Descripcion) on header field FieldName of BookName; False when a book or the field is missing.</summary>
    Friend Function SetCatalogueHelp(BookName As String, FieldName As String, CatalogueBook As String) As Boolean
        Dim helpId As Integer = BusinessLayer.MOD_RetencionBooks.GetOrCreateHelp(CatalogueBook, "AYUDA-" & CatalogueBook, "Descripción")
        Return BusinessLayer.MOD_RetencionBooks.SetFieldHelp(BookName, FieldName, helpId)
    End Function
End Module
