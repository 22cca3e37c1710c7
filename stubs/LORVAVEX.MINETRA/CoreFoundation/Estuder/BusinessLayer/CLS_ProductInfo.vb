' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo: the product
' version stored in the Estuder database (table PRODUCT_INFO).
Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
    Public Class CLS_ProductInfo
        Public Property ConnectionString As String

        Private Function Cs() As String
            Dim c = LORVAVEX.PROCNASA.GLOBAL.CONFIG
            If Not String.IsNullOrEmpty(ConnectionString) Then Return ConnectionString
            Return If(c Is Nothing, "", c.EstuderConnectionString)
        End Function

        Friend Shared Sub Ensure(connectionString As String)
            If Not TableExists("PRODUCT_INFO", connectionString) Then Exec("create table PRODUCT_INFO (ESTUDER_VERSION nvarchar(50))", connectionString)
        End Sub

        Public Function GetEntityObject() As EntityObjects.CLS_ProductInfo
            Ensure(Cs())
            Dim t = Table("select ESTUDER_VERSION from PRODUCT_INFO", Cs())
            If t.Rows.Count = 0 Then Return Nothing
            Return New EntityObjects.CLS_ProductInfo With {.Id = 1, .EstuderVersion = Convert.ToString(t.Rows(0)(0))}
        End Function

        ''' <summary>Stores the given version, or keeps the stored one (a row is written either way).</summary>
        Public Sub Save(Optional info As EntityObjects.CLS_ProductInfo = Nothing)
            If info Is Nothing Then info = If(GetEntityObject(), New EntityObjects.CLS_ProductInfo)
            Ensure(Cs())
            Exec("delete from PRODUCT_INFO", Cs())
            Exec("insert into PRODUCT_INFO (ESTUDER_VERSION) values (@p0)", Cs(), info.EstuderVersion)
        End Sub
    End Class
End Namespace
