' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AniosBAL (the help listing
' the años a report filter asks for, over table dbANIOS).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_AniosBAL
        ''' <summary>The id of the help over dbANIOS (table filled and help created when missing).</summary>
        Public Shared Function GetHelp_Anios() As Integer
            If Not TableExists("dbANIOS", "") Then Exec("create table dbANIOS (Clave nvarchar(10) not null primary key, Descripcion nvarchar(50))", "")
            Dim have = Table("select Clave from dbANIOS", "").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToList()
            For Each r In Rows().Where(Function(x) Not have.Contains(x.Key))
                Exec("insert into dbANIOS (Clave, Descripcion) values (@p0, @p1)", "", r.Key, r.Value)
            Next
            Dim help As New eBOOK.BusinessLayer.CLS_HELP
            Dim id = help.GetHelpId("AYUDA-Años")
            If id > 0 Then Return id
            Return help.Save(New CLS_TabEstInfo With {.Description = "AYUDA-Años", .Code = "dbANIOS", .TableName = "dbANIOS", .Field1 = "Clave", .Header1 = "Clave", .Field2 = "Descripcion", .Header2 = "Años"})
        End Function

        Private Shared Function Rows() As IEnumerable(Of KeyValuePair(Of String, String))
            Return Enumerable.Range(2000, Date.Today.Year - 1999).Select(Function(y) New KeyValuePair(Of String, String)(CStr(y), CStr(y)))
        End Function
    End Class
End Namespace
