' Helper of the LORVAVEX.MINETRA.CoreFoundation stand-in (no framework type): the eBook catalogue tables and the data calls
' of the book classes. Statements without values go through PROCNASA's SqlHelper; statements carrying values use parameters.
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation
    Friend Module BookDb
        Private ReadOnly Checked As New HashSet(Of String)

        Friend Function Cs(connectionString As String) As String
            If String.IsNullOrEmpty(connectionString) Then Return SystemConnectionString()
            Return connectionString
        End Function

        Friend Function SystemConnectionString() As String
            Dim c = LORVAVEX.PROCNASA.GLOBAL.CONFIG
            Return If(c Is Nothing, "", c.SystemConnectionString)
        End Function

        Friend Function Table(sql As String, connectionString As String, ParamArray values() As Object) As DataTable
            If values.Length = 0 Then Return SqlHelper.ExecuteDatatable(sql, Cs(connectionString))
            Return Run(sql, connectionString, values, Function(cmd)
                                                          Dim dt As New DataTable
                                                          Using da As New SqlDataAdapter(cmd)
                                                              da.Fill(dt)
                                                          End Using
                                                          Return dt
                                                      End Function)
        End Function

        Friend Function Exec(sql As String, connectionString As String, ParamArray values() As Object) As Integer
            If values.Length = 0 Then Return SqlHelper.ExecuteNonQuery(sql, Cs(connectionString))
            Return Run(sql, connectionString, values, Function(cmd) cmd.ExecuteNonQuery())
        End Function

        Friend Function Scalar(sql As String, connectionString As String, ParamArray values() As Object) As Object
            If values.Length = 0 Then Return SqlHelper.ExecuteScalar(sql, Cs(connectionString))
            Return Run(sql, connectionString, values, Function(cmd) cmd.ExecuteScalar())
        End Function

        ' Values are bound in order to @p0, @p1, ...; the command joins SqlHelper's shared connection and transaction when one is open.
        Private Function Run(Of T)(sql As String, connectionString As String, values() As Object, work As Func(Of SqlCommand, T)) As T
            Dim c = Cs(connectionString)
            Dim chk = SqlHelper.GetCHKConnections(c)
            Dim cn = If(chk IsNot Nothing, chk.Item1, New SqlConnection(c))
            Try
                If cn.State <> ConnectionState.Open Then cn.Open()
                Using cmd As New SqlCommand(sql, cn, If(chk IsNot Nothing, chk.Item2, Nothing))
                    For i = 0 To values.Length - 1
                        cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
                    Next
                    Return work(cmd)
                End Using
            Finally
                If chk Is Nothing Then cn.Dispose()
            End Try
        End Function

        Friend Function TableExists(name As String, connectionString As String) As Boolean
            Return CInt(Scalar("select count(*) from INFORMATION_SCHEMA.TABLES where TABLE_NAME = @p0", connectionString, name)) > 0
        End Function

        Friend Function Columns(name As String, connectionString As String) As HashSet(Of String)
            Dim r As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each row As DataRow In Table("select COLUMN_NAME from INFORMATION_SCHEMA.COLUMNS where TABLE_NAME = @p0", connectionString, name).Rows
                r.Add(CStr(row(0)))
            Next
            Return r
        End Function

        ' The framework's catalogue: books (dbCONF_BLOQ), their tables (dbMAESTRA), templates (dbCONF_DOC) and
        ' template fields (dbDOC_CVE02), menus, ribbons, reports and helps; the documents' notes (dbNotas).
        Friend Sub EnsureCatalog(connectionString As String)
            Dim c = Cs(connectionString)
            SyncLock Checked
                If Checked.Contains(c) Then Return
            End SyncLock
            Dim ddl() As String = {
                "dbCONF_BLOQ|CVE_BLOQ int not null primary key, DES_BLOQ nvarchar(200), DESCRIPCION nvarchar(400), ESTATUS char(1), FOL_INI int, FOL_ACT int, CVE_DOC int, ENSAMBLADO nvarchar(200), USUARIO nvarchar(100), TIPO int, BLQxMES nvarchar(2)",
                "dbMAESTRA|CVE_BLOQ int not null, TAB_ENC nvarchar(100), TAB_DET nvarchar(100)",
                "dbCONF_DOC|CVE_DOC int not null primary key, DESC_DOC nvarchar(200), VERSION nvarchar(50), PLANTILLAPADRE int",
                "dbDOC_CVE02|ID_CVE02 int not null primary key, CVE_DOC int, TIPO_SEC char(1), CLAVE nvarchar(100), NOM_COL nvarchar(100), NOMBRE nvarchar(200), TIPO nvarchar(30), LONGITUD int, LETRA nvarchar(10), OBLIGATORIO int, SOLO_LECTURA int, COORD_X int, COORD_Y int, ANCHO int, TAB_INDEX int, TAB_ID int, VISIBLE int, CMP_BINDING nvarchar(100), TAB_BNG int, FORMULA nvarchar(200), TOTALIZABLE int",
                "dbDOC_NUM03|CVE_DOC int, TIPO_SEC char(1), DATO_NUM nvarchar(100)",
                "dbDOC_GRL01|CVE_DOC int, DATO_GEN nvarchar(200), O_DATO int, C_DATO int, TIPO int, COORD_X int, COORD_Y int, TIPO_SEC char(1), LONGITUD int, ANCHO int, ANCHO_ETIQ int, NOMBRE nvarchar(100), DOCUMENTACION nvarchar(400), F_OBS nvarchar(400), PLANTILLA int, CMP_BINDING nvarchar(100), LLAVE nvarchar(10), TAB_BNG int, REL_DEF int, OCULTO nvarchar(10), ID_EXT1 int, ID_EXT2 int, SOLO_LECTURA nvarchar(10), ID_EXT3 int, ID_EXT4 int, CMPBASE nvarchar(100), DESCRIPCION nvarchar(400), FORMATO nvarchar(100), MASCARA nvarchar(100), ACTUALIZA_CHECKA nvarchar(10), DEF_VALUE nvarchar(400), ID_EXT5 int, ID_EXT6 int, ID_EXT7 int, ID_EXT8 int, TEXTO1 nvarchar(400), TEXTO2 nvarchar(400), TEXTO3 nvarchar(400), VISIBLE nvarchar(10)",
                "dbTAB_EST|TAB_ID int not null primary key, DESCRIP nvarchar(200), CVE_BLOQ int, CAMPO_CLAVE nvarchar(100), CAMPO_DESC nvarchar(100)",
                "dbMENU|ID_MENU int not null primary key, ENSAMBLADO nvarchar(200), CLAVE nvarchar(50), DESCRIPCION nvarchar(200), PADRE nvarchar(50), PROGRAMA nvarchar(400), PARAMETROS nvarchar(400), ORDEN int",
                "dbCONF_REPORTES|ID_REPORTE int not null primary key, NOMBRE nvarchar(200), DESCRIPCION nvarchar(400), ENSAMBLADO nvarchar(200), CVE_BLOQ int, ARCHIVO nvarchar(400)",
                "dbFILE_ATTACH|ID_ATTACH int not null primary key, PROGRAM_SEC nvarchar(100), ID_SEC int, FILE_NAME nvarchar(400), ATTACH_DATE datetime, FILE_DATA varbinary(max)",
                "dbNotas|tabname nvarchar(100) not null, num_doc int not null, NOTA nvarchar(max)"}
            For Each d In ddl
                Dim p = d.Split("|"c)
                If Not TableExists(p(0), c) Then Exec(String.Format("create table {0} ({1})", p(0), p(1)), c)
            Next
            SyncLock Checked
                Checked.Add(c)
            End SyncLock
        End Sub

        ' What the framework's project creation puts in a project's databases (refused here with the licence), made when the
        ' system database of CONFIG is first used: the catalogue, the general configuration book (eConfigGral), the client
        ' configuration row and the Estuder version row.
        Friend Sub EnsureProject()
            Dim c = LORVAVEX.PROCNASA.GLOBAL.CONFIG
            If c Is Nothing OrElse String.IsNullOrEmpty(c.SystemConnectionString) Then Return
            EnsureCatalog(c.SystemConnectionString)
            eBook.BusinessLayer.Sinf.CLS_GeneralConfigBAL.MakeBook(c.SystemConnectionString)
            If String.IsNullOrEmpty(c.EstuderConnectionString) Then Return
            Dim client As New Estuder.BusinessLayer.CLS_ClientConfiguration With {.ConnectionString = c.EstuderConnectionString}
            If client.GetConfig() Is Nothing Then client.Save(New Estuder.EntityObjects.CLS_EstuderConfigurationInfo)
            Dim product As New Estuder.BusinessLayer.CLS_ProductInfo With {.ConnectionString = c.EstuderConnectionString}
            If product.GetEntityObject() Is Nothing Then product.Save(New Estuder.EntityObjects.CLS_ProductInfo With {.EstuderVersion = "5.2.7.2"})
        End Sub

        ' Next key of a catalogue table (the framework numbers its own rows).
        Friend Function NextId(tableName As String, keyColumn As String, connectionString As String) As Integer
            Dim o = Scalar(String.Format("select max({0}) from {1}", keyColumn, tableName), connectionString)
            Return If(o Is Nothing OrElse IsDBNull(o), 0, CInt(o)) + 1
        End Function
    End Module
End Namespace
