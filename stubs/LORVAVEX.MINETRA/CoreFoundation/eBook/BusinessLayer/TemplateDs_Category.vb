' Stand-in for the maker's framework enum LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.TemplateDs_Category: the
' kind of template a CLS_BookDataset is opened on (a book).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Enum TemplateDs_Category
        Book
    End Enum
End Namespace
