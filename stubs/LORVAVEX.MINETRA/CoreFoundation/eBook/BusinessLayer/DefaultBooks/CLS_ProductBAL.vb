' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL: the products of
' the default book eProduct.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class CLS_ProductBAL
        Public Const BookName As String = "eProduct"
        Public Property ConnectionString As String = BookDb.SystemConnectionString()
        ''' <summary>The data layer the product inserts go through.</summary>
        Protected m_ProductDAL As New Global.LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_ProductDAO

        ''' <summary>The documents of eProduct matching the filter's given values.</summary>
        Public Function FindBy(filter As CLS_ProductInfo, Optional transaction As Object = Nothing) As List(Of CLS_ProductInfo)
            Return EntityBook.FindBy(BookName, filter, ConnectionString)
        End Function

        Public Function Save(info As CLS_ProductInfo) As Integer
            Return EntityBook.Save(BookName, info, ConnectionString)
        End Function
        ''' <summary>The products whose Code is one of the given codes.</summary>
        Public Function FindByCodes(codes As IEnumerable(Of String)) As List(Of CLS_ProductInfo)
            Dim wanted As New HashSet(Of String)(codes, StringComparer.OrdinalIgnoreCase)
            Return FindBy(New CLS_ProductInfo).Where(Function(p) wanted.Contains(p.Code)).ToList()
        End Function
        ''' <summary>The book (one field per entity property, and the columns the parts read a product by: its key, descriptions,
        ''' unit, price, accounting account and recurring flag) for the assembly to create.</summary>
        Public Function GetBookStructure(assemblyName As String) As CLS_BookStructure
            Return EntityBook.BookStructure(BookName, "Productos", assemblyName, GetType(CLS_ProductInfo),
                                            EntityBook.FieldsOf(GetType(CLS_ProductInfo)).Concat({"Clave", "Descripcion", "DescripcionLarga", "Medida", "ValorUnitario", "CveCtaContable", "Esrecurrente"}))
        End Function

        ''' <summary>The binding a template field bound to this product column takes: the help over eProduct's table keyed by that
        ''' column (the one already made, else a new one; 0 when there is no product book).</summary>
        Public Function GetBindingTable(fieldName As String) As Integer
            Dim tabEst As New Global.LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TAB_EST With {.ConnectionString = ConnectionString}
            Dim tbl = New CLS_Book(ConnectionString).GetBook(BookName)?.HeaderTableName
            If String.IsNullOrEmpty(tbl) Then Return 0
            Dim found = tabEst.FindBy(New Global.LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo With {.TableName = tbl}).FirstOrDefault(Function(h) String.Equals(h.Field1, fieldName, StringComparison.OrdinalIgnoreCase))
            Return If(found?.Id, tabEst.GetBindingId(BookName, fieldName, fieldName))
        End Function
        ''' <summary>Binds the product fields that take a framework catalogue to its help: Moneda to the currencies, Categoria to the
        ''' product categories (fields the template lacks are skipped).</summary>
        Public Sub VerifyHelpinFields()
            CatalogBook.SetFieldHelp(BookName, "Moneda", "", CatalogBook.Help(CLS_Currency.BookName, "Moneda", ConnectionString))
            CatalogBook.SetFieldHelp(BookName, "Categoria", "", CatalogBook.Help(CLS_ProductCategoryBAL.BookName, "Categoría", ConnectionString))
        End Sub

        ''' <summary>Creates the index over the product table's NUM_DOC and Clave when it is missing.</summary>
        Public Sub CreateIndexProductosNUM_DOCAndClave(connectionString As String)
            Dim tbl = New CLS_Book(connectionString).GetBook(BookName)?.HeaderTableName
            If String.IsNullOrEmpty(tbl) OrElse Not Columns(tbl, connectionString).Contains("Clave") Then Return
            Dim name = "IX_" & tbl & "_NUM_DOC_Clave"
            If CInt(Scalar("select count(*) from sys.indexes where name = @p0", connectionString, name)) > 0 Then Return
            Exec(String.Format("create index {0} on {1} (NUM_DOC, Clave)", name, tbl), connectionString)
        End Sub
    End Class
End Namespace
