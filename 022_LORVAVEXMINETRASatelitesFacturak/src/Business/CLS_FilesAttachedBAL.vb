' Declares the attached-files book, passing the Campos type to BuildBook as the description of its
' columns. Campos.DataBaseFieldName holds the same column names as constants for use in queries,
' so each constant must match its property when a column is added.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business
    ''' <summary>Zalrevik book gFilesAttached: the files attached to an imported CFDI (its gMaestra record and UUID), kept in the framework's file attachments.</summary>
    Public Class CLS_FilesAttachedBAL
        Public Const BookName As String = "gFilesAttached"
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Campos, nested below, is the type handed over as the column description.
            Return BuildBook(AssemblyName, BookName, "Archivos anexos de los comprobantes", TemplateVersion, GetType(CLS_FilesAttachedBAL.Campos))
        End Function

        ''' <summary>The book's columns.</summary>
        Public Class Campos
            ''' <summary>
            ''' Each constant spells the property of the same name below, so code can name columns
            ''' without separate literals.
            ''' </summary>
            Public Class DataBaseFieldName
                Public Const IdMaestra As String = "IdMaestra"
                Public Const UUID As String = "UUID"
                Public Const FileName As String = "FileName"
                Public Const ContentType As String = "ContentType"
                Public Const IdAttach As String = "IdAttach"
                Public Const FechaAlta As String = "FechaAlta"
            End Class
            Public Property IdMaestra As Integer
            Public Property UUID As String
            Public Property FileName As String
            Public Property ContentType As String
            Public Property IdAttach As Integer
            Public Property FechaAlta As Date
        End Class
    End Class
End Namespace
