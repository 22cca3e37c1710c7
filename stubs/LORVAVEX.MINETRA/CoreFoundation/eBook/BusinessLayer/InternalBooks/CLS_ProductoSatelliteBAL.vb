' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProductoSatelliteBAL:
' the add-on catalog, table dbPRODUCTOS_SATELITE (one row a product of a project, by name), in the eBook database and in DbMinetra.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_ProductoSatelliteBAL
        Public Property ConnectionString As String
        Private Const Fields As String = "NAME, DESCRIPTION, EXEFILE, ICON, URL, VERSION, PRODUCTLICENSE, INSTALLATIONDATE, EXPIRATIONDATE"

        Private Function Run(sql As String, Optional cs As String = Nothing, Optional values As Object() = Nothing) As DataTable
            Using cn As New SqlConnection(If(cs, If(ConnectionString, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString))), cmd As New SqlCommand("if object_id('dbPRODUCTOS_SATELITE') is null create table dbPRODUCTOS_SATELITE (NUM_DOC int identity(1,1), PROJECT_ID nvarchar(50), NAME nvarchar(200), DESCRIPTION nvarchar(1000), EXEFILE nvarchar(260), ICON nvarchar(max), URL nvarchar(500), VERSION nvarchar(50), PRODUCTLICENSE nvarchar(100), INSTALLATIONDATE datetime, EXPIRATIONDATE datetime); " & sql, cn), da As New SqlDataAdapter(cmd)
                For i = 0 To If(values, {}).Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
                Next
                Dim t As New DataTable
                da.Fill(t)
                Return t
            End Using
        End Function

        Private Shared Function Info(r As DataRow) As CLS_ProductoSatelliteInfo
            Dim d = Function(c As String) If(r.Table.Columns.Contains(c) AndAlso Not IsDBNull(r(c)) AndAlso r(c).ToString() <> "", CType(CDate(r(c)), Date?), Nothing)
            Dim s = Function(c As String) If(r.Table.Columns.Contains(c), r(c).ToString(), "")
            Return New CLS_ProductoSatelliteInfo With {.Name = s("Name"), .Description = s("Description"), .ExeFile = s("ExeFile"), .Icon = s("Icon"), .URL = s("URL"),
                .Version = s("Version"), .ProductLicense = s("ProductLicense"), .InstallationDate = d("InstallationDate"), .ExpirationDate = d("ExpirationDate")}
        End Function

        Public Function GetProductos() As List(Of CLS_ProductoSatelliteInfo)
            Return GetProductosTable().Rows.Cast(Of DataRow).Select(AddressOf Info).ToList()
        End Function

        Public Function GetProductosTable() As DataTable
            Return Run("select NUM_DOC, PROJECT_ID, " & Fields & " from dbPRODUCTOS_SATELITE order by NAME")
        End Function

        ''' <summary>The product of that name; Nothing when the catalog lacks it.</summary>
        Public Function GetEntityObjectByName(name As String) As CLS_ProductoSatelliteInfo
            Return Run("select " & Fields & " from dbPRODUCTOS_SATELITE where NAME = @p0", values:={name}).Rows.Cast(Of DataRow).Select(AddressOf Info).FirstOrDefault()
        End Function

        ''' <summary>A product from a row whose columns carry the product's field names.</summary>
        Public Function GetEntityObject(row As DataRow) As CLS_ProductoSatelliteInfo
            Return Info(row)
        End Function

        ''' <summary>Sets the version of the product of that name.</summary>
        Public Sub SaveVersionByName(p As CLS_ProductoSatelliteInfo)
            Run("update dbPRODUCTOS_SATELITE set VERSION = @p1 where NAME = @p0", values:={p.Name, p.Version})
        End Sub

        ''' <summary>Updates the current project's (CONFIG.ProjectCode) product of that name, or adds it; returns its NUM_DOC.</summary>
        Public Function SaveByName(p As CLS_ProductoSatelliteInfo) As Integer
            Return Save(p, Nothing)
        End Function

        ''' <summary>SaveByName in the DbMinetra database (CONFIG_CORP).</summary>
        Public Function SaveByNameDbMinetra(p As CLS_ProductoSatelliteInfo) As Integer
            Return Save(p, LORVAVEX.PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString)
        End Function

        Private Function Save(p As CLS_ProductoSatelliteInfo, cs As String) As Integer
            Dim v As Object() = {p.Name, p.Description, p.ExeFile, p.Icon, p.URL, p.Version, p.ProductLicense, p.InstallationDate, p.ExpirationDate, LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode}
            Return CInt(Run("if exists (select 1 from dbPRODUCTOS_SATELITE where NAME = @p0 and PROJECT_ID = @p9) update dbPRODUCTOS_SATELITE set DESCRIPTION = @p1, EXEFILE = @p2, ICON = @p3, URL = @p4, VERSION = @p5, PRODUCTLICENSE = @p6, INSTALLATIONDATE = @p7, EXPIRATIONDATE = @p8 where NAME = @p0 and PROJECT_ID = @p9 " &
                "else insert into dbPRODUCTOS_SATELITE (PROJECT_ID, " & Fields & ") values (@p9, @p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8); " &
                "select NUM_DOC from dbPRODUCTOS_SATELITE where NAME = @p0 and PROJECT_ID = @p9", cs, v).Rows(0)(0))
        End Function
    End Class
End Namespace
