Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace Business
    Partial Public Class CLS_ReciboBAL
        ''' <summary>The book gRecibos with the template of GetTemplateFieldCollection (header fields only).</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim book As New CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login,
                .Name = m_BookName, .HeaderTableName = m_BookName, .IsForModule = True, .Description = "Recibos de nómina"}
            Return New CLS_BookStructure(AssemblyName, book, book.Description, New CLS_Template With {.Description = m_BookName, .Fields = GetTemplateFieldCollection(), .Version = m_Version})
        End Function
    End Class
End Namespace
