Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business
    ''' <summary>Zalrevik book gOrigen: the origins of the CFDI (Clientes, Proveedores, Recibos de Nómina), the help of the reports' origin question.</summary>
    Public Class CLS_gOrigen
        Public Const BookName As String = "gOrigen"
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Origen de los comprobantes", TemplateVersion, GetType(CLS_gOrigen.Campos))
        End Function

        ''' <summary>The book's columns.</summary>
        Public Class Campos
            Public Class DataBaseFieldName
                Public Const Nombre As String = "Nombre"
                Public Const Descripcion As String = "Descripcion"
            End Class
            Public Property Nombre As String
            Public Property Descripcion As String
        End Class

        ''' <summary>Adds the origins the book lacks.</summary>
        Public Sub FillDefaulDataBase()
            Dim n = Campos.DataBaseFieldName.Nombre, d = Campos.DataBaseFieldName.Descripcion
            InsertMissing(BookName, n, {n, CLS_gMaestraInfo.OrigenDatos.Facturak, d, "Comprobantes emitidos a clientes"},
                          {n, CLS_gMaestraInfo.OrigenDatos.ValidaNET, d, "Comprobantes recibidos de proveedores"},
                          {n, CLS_gMaestraInfo.OrigenDatos.ReciboNET, d, "Recibos de nómina"})
        End Sub

        ''' <summary>The help over the origins (the one CLS_gMaestraBAL's reports ask the origin with).</summary>
        Public Function GetOrCreateHelp() As Integer
            Return MOD_ZalrevikBooks.GetOrCreateHelp(BookName, "AYUDA-OrigenComprobante", Campos.DataBaseFieldName.Nombre, Campos.DataBaseFieldName.Descripcion)
        End Function
    End Class
End Namespace
