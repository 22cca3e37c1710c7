' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_MesesBAL (the help listing
' the meses a report filter asks for, over table dbMESES).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_MesesBAL
        ''' <summary>The id of the help over dbMESES (table filled and help created when missing).</summary>
        Public Shared Function GetHelp_Meses() As Integer
            If Not TableExists("dbMESES", "") Then Exec("create table dbMESES (Clave nvarchar(10) not null primary key, Descripcion nvarchar(50))", "")
            Dim have = Table("select Clave from dbMESES", "").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToList()
            For Each r In Rows().Where(Function(x) Not have.Contains(x.Key))
                Exec("insert into dbMESES (Clave, Descripcion) values (@p0, @p1)", "", r.Key, r.Value)
            Next
            Dim help As New eBOOK.BusinessLayer.CLS_HELP
            Dim id = help.GetHelpId("AYUDA-Meses")
            If id > 0 Then Return id
            Return help.Save(New CLS_TabEstInfo With {.Description = "AYUDA-Meses", .Code = "dbMESES", .TableName = "dbMESES", .Field1 = "Clave", .Header1 = "Clave", .Field2 = "Descripcion", .Header2 = "Meses"})
        End Function

        Private Shared Function Rows() As IEnumerable(Of KeyValuePair(Of String, String))
            Dim es = New Globalization.CultureInfo("es-MX").DateTimeFormat
            Return Enumerable.Range(1, 12).Select(Function(m) New KeyValuePair(Of String, String)(CStr(m), es.GetMonthName(m)))
        End Function
    End Class
End Namespace
