' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL: the
' company's document of the book eFact_CompanyInfo.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class CLS_CompaniaBAL
        Public Const BookName As String = "eFact_CompanyInfo"
        Public Property ConnectionString As String = ""

        ''' <summary>The company's documents (NUM_DOC > 0); Nothing when the book is missing.</summary>
        Public Function GetCompaniaInfoAsTable() As DataTable
            Dim book = New CLS_Book(ConnectionString).GetBook(BookName)
            If book Is Nothing Then Return Nothing
            Return Table(String.Format("select * from {0} where NUM_DOC > 0 order by NUM_DOC", book.HeaderTableName), ConnectionString)
        End Function

        ''' <summary>The company (first document), Nothing when there is none.</summary>
        Public Function GetCompaniaInfo() As CLS_CompaniaInfo
            Dim t = GetCompaniaInfoAsTable()
            If t Is Nothing OrElse t.Rows.Count = 0 Then Return Nothing
            Dim r = t.Rows(0)
            Dim v = Function(c As String) If(t.Columns.Contains(c) AndAlso Not IsDBNull(r(c)), r(c).ToString().Trim(), "")
            Dim address As New CLS_DomicilioFiscalInfo With {.Calle = v("calle"), .noExterior = v("noExterior"), .noInterior = v("noInterior"), .Colonia = v("colonia"),
                .Localidad = v("localidad"), .Referencia = v("referencia"), .Municipio = v("municipio"), .Estado = v("estado"), .Pais = v("pais"), .CodigoPostal = v("codigoPostal")}
            Return New CLS_CompaniaInfo With {.Id = CInt(r("NUM_DOC")), .Rfc = v("rfc"), .RazonSocial = v("razonSocial"), .NombreComercial = v("NombreComercial"),
                                             .Telefono = v("telefono"), .DomicilioFical = address}
        End Function

        ''' <summary>NUM_DOC of the company's document, 0 when there is none.</summary>
        Public Function GetDocumentNumber() As Integer
            Dim c = GetCompaniaInfo()
            Return If(c Is Nothing, 0, c.Id)
        End Function
        ''' <summary>The help listing the companies by RFC (with their business name); made when missing.</summary>
        Public Function GetHelpCompany() As Integer
            Return New eBOOK.DataLayer.CLS_TAB_EST With {.ConnectionString = ConnectionString}.GetBindingId(BookName, "rfc", "razonSocial")
        End Function
        ''' <summary>The structure of the book eFact_CompanyInfo: the company's RFC, name, fiscal address and phone.</summary>
        Public Function GetCompanyInfoBookStructure(assemblyName As String) As CLS_BookStructure
            Return EntityBook.BookStructure(BookName, "Datos de la empresa", assemblyName, GetType(CLS_CompaniaInfo),
                                        {"rfc", "razonSocial", "NombreComercial", "calle", "noExterior", "noInterior", "colonia", "localidad", "municipio", "estado", "pais", "codigoPostal", "referencia", "telefono"})
        End Function
    End Class
End Namespace
