' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProductoSatelliteBAL:
' the add-on catalog in the eBook database, table dbPRODUCTOS_SATELITE (one row a product, by name).
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_ProductoSatelliteBAL
        Public Property ConnectionString As String
        Private Const Fields As String = "NAME, DESCRIPTION, EXEFILE, ICON, URL, VERSION"

        Private Function Run(sql As String, ParamArray values As Object()) As DataTable
            Using cn As New SqlConnection(If(ConnectionString, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)), cmd As New SqlCommand("if object_id('dbPRODUCTOS_SATELITE') is null create table dbPRODUCTOS_SATELITE (NAME nvarchar(200) primary key, DESCRIPTION nvarchar(1000), EXEFILE nvarchar(260), ICON nvarchar(max), URL nvarchar(500), VERSION nvarchar(50)); " & sql, cn), da As New SqlDataAdapter(cmd)
                For i = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
                Next
                Dim t As New DataTable
                da.Fill(t)
                Return t
            End Using
        End Function

        Public Function GetProductos() As List(Of CLS_ProductoSatelliteInfo)
            Return GetProductosTable().Rows.Cast(Of DataRow).Select(Function(r) New CLS_ProductoSatelliteInfo With {
                .Name = r(0).ToString(), .Description = r(1).ToString(), .ExeFile = r(2).ToString(), .Icon = r(3).ToString(), .URL = r(4).ToString(), .Version = r(5).ToString()}).ToList()
        End Function

        Public Function GetProductosTable() As DataTable
            Return Run("select " & Fields & " from dbPRODUCTOS_SATELITE order by NAME")
        End Function

        ''' <summary>Sets the version of the product of that name.</summary>
        Public Sub SaveVersionByName(p As CLS_ProductoSatelliteInfo)
            Run("update dbPRODUCTOS_SATELITE set VERSION = @p1 where NAME = @p0", p.Name, p.Version)
        End Sub

        ''' <summary>Updates the product of that name, or adds it.</summary>
        Public Sub SaveByName(p As CLS_ProductoSatelliteInfo)
            Run("delete from dbPRODUCTOS_SATELITE where NAME = @p0; insert into dbPRODUCTOS_SATELITE (" & Fields & ") values (@p0, @p1, @p2, @p3, @p4, @p5)", p.Name, p.Description, p.ExeFile, p.Icon, p.URL, p.Version)
        End Sub
    End Class
End Namespace
