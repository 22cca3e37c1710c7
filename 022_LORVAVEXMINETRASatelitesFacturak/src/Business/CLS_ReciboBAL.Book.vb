' Supplies the gRecibos book definition for this partial class. It combines m_BookName, m_Version
' and GetTemplateFieldCollection of CLS_ReciboBAL. The method is Overridable, so a derived class
' can return a different structure.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace Business
    Partial Public Class CLS_ReciboBAL
        ''' <summary>The gRecibos book (payroll receipts), its template the fields of GetTemplateFieldCollection, stamped with m_Version.</summary>
        Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Try
                Dim book As New CLS_BookInfo With {.Description = "Recibos de nómina de zalrevik", .IsForModule = True, .Name = m_BookName}
                Dim TemplateInfo As New CLS_Template With {.Description = m_BookName, .Fields = Me.GetTemplateFieldCollection, .Version = m_Version}
                Return New CLS_BookStructure(AssemblyName, book, book.Description, TemplateInfo)
            Catch Ex As Exception
                ' Wraps the failure with the method name and keeps the original as InnerException.
                Throw New Exception(String.Format("GetBookStructure: {0}", Ex.Message), Ex)
            End Try
        End Function
    End Class
End Namespace
