Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business
    ''' <summary>Zalrevik book gConfiguracionWS: the web services the module calls (user, password, address, signature, option).</summary>
    Public Class CLS_gConfiguracionWS_BAL
        Public Const BookName As String = "gConfiguracionWS"
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Configuración de servicios web", TemplateVersion, GetType(Entities.Zalrevik.CLS_gConfiguracionWS_Info))
        End Function

        ''' <summary>Adds the first (empty) service row when the book has none; its address is the user's to fill in.</summary>
        Public Sub InsertDefaultRegisters()
            If Rows(BookName, Nothing, Nothing).Rows.Count > 0 Then Return
            Dim u = Entities.Zalrevik.CLS_gConfiguracionWS_Info.FieldName.UserName
            InsertMissing(BookName, u, {u, "", Entities.Zalrevik.CLS_gConfiguracionWS_Info.FieldName.URL, ""})
        End Sub
    End Class
End Namespace
