' Widens text columns in payment and pre-invoice tables and sets the order number on a pre-invoice
' header row. AlterObservacionesPagos sends one T-SQL batch that finds the payment operation type,
' walks every active folio series of that type, and turns four observation columns of each series'
' header table into varchar(MAX). UpdatePedidoPreFactura goes from a series name to its book and
' then to that book's header table before updating a single row.
' AlterFieldClaveProductoToPrefacturas widens ClaveProducto on a detail table that the caller
' names. All SQL is built by string formatting, and the methods share only the inherited
' ConnectionString.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Windows.Forms
Imports CFDI33
Imports LORVAVEX.MINETRA.Core.eBOOK.Core
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess.SqlHelper

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject
    ''' <summary>
    ''' Returns the helper's ExecuteNonQuery result; when an exception is caught it shows a message
    ''' box and, because no Return runs, yields 0.
    ''' </summary>
    Public Overridable Function AlterObservacionesPagos() As Integer
        Try
            Dim query As New StringBuilder
            Dim maestraDAO As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            ' Header table of the efact_Folios block, which holds the series rows with BookId,
            ' Series, operationType, active and num_doc.
            Dim opTypeTableName As String = maestraDAO.GetHeaderTableName("efact_Folios")

            query.AppendLine(String.Format("DECLARE @queryOT NVARCHAR(2000)"))
            query.AppendLine(String.Format("DECLARE @BOOKNAME AS NVARCHAR(50)"))
            query.AppendLine(String.Format("DECLARE @OPERTYPE NVARCHAR(50)"))
            query.AppendLine(String.Format("DECLARE @Seriepago nvarchar(20)"))
            query.AppendLine(String.Format("DECLARE @BookIdPago INT"))
            query.AppendLine(String.Format("DECLARE @CHARACTER_MAXIMUM_LENGTH INT"))
            query.AppendLine(String.Format("DECLARE @QUERY AS NVARCHAR(MAX)"))
            ' Finds the table of the active eFact_OperType block, which maps TypeDescription to an
            ' operation type number.
            query.AppendLine(String.Format("SELECT @BOOKNAME=tab_enc from dbMaestra m inner join dbconf_bloq b on m.cve_bloq = b.cve_bloq where b.estatus = 'A' and b.des_bloq = 'eFact_OperType'"))
            ' Dynamic SQL is needed because both table names are only known at run time; the
            ' output parameter carries the operationType back into @OPERTYPE.
            query.AppendLine(String.Format("SET @queryOT = 'SELECT @OPERTYPEOUT = operationType FROM {0} where operationType = (Select NUM_DOC from ' + @BOOKNAME + ' WHERE TypeDescription = ''PAGOS'')' ", opTypeTableName))
            query.AppendLine(String.Format("EXECUTE SP_EXECUTESQL @queryOT,N'@OPERTYPEOUT nvarchar(50) output',@OPERTYPEOUT = @OPERTYPE output"))
            ' Each fetched BookId is a dbMaestra CVE_BLOQ whose tab_enc names that series' header
            ' table, so @BOOKNAME is reused per row.
            query.AppendLine(String.Format("DECLARE #SeriesPagos1 CURSOR LOCAL "))
            query.AppendLine(String.Format("FOR SELECT  F.BookId,F.Series FROM  {0} F   where F.active=1 and F.num_doc>0 and F.operationType=@OPERTYPE", opTypeTableName))
            query.AppendLine(String.Format("OPEN #SeriesPagos1 "))
            query.AppendLine(String.Format("FETCH #SeriesPagos1 INTO @BookIdPago,@Seriepago"))
            query.AppendLine(String.Format("WHILE @@FETCH_STATUS=0  "))
            query.AppendLine(String.Format("BEGIN"))
            query.AppendLine(String.Format("SELECT @BOOKNAME=tab_enc from dbMaestra m WHERE CVE_BLOQ = @BookIdPago"))

            ' CHARACTER_MAXIMUM_LENGTH is -1 for MAX types, so a column that is already widened is
            ' skipped and rerunning the batch changes nothing.
            query.AppendLine(String.Format("SELECT @CHARACTER_MAXIMUM_LENGTH=CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @BOOKNAME AND COLUMN_NAME='Observaciones22'"))
            query.AppendLine(String.Format("IF (@CHARACTER_MAXIMUM_LENGTH<>-1)BEGIN"))
            query.AppendLine(String.Format(vbTab & "SET @QUERY = N'ALTER TABLE '+@BOOKNAME+'"))
            query.AppendLine(String.Format(vbTab & vbTab & vbTab & vbTab & "ALTER COLUMN Observaciones22 varchar(MAX);'"))
            query.AppendLine(String.Format(vbTab & "EXECUTE SP_EXECUTESQL @QUERY"))
            query.AppendLine(String.Format("END"))
            ' The same check-and-alter step repeats for Observaciones23, 24 and 25 in turn, each
            ' reusing @CHARACTER_MAXIMUM_LENGTH and @QUERY.
            query.AppendLine(String.Format("SELECT @CHARACTER_MAXIMUM_LENGTH=CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @BOOKNAME AND COLUMN_NAME='Observaciones23'"))
            query.AppendLine(String.Format("IF (@CHARACTER_MAXIMUM_LENGTH<>-1)BEGIN"))
            query.AppendLine(String.Format(vbTab & "SET @QUERY = N'ALTER TABLE '+@BOOKNAME+'"))
            query.AppendLine(String.Format(vbTab & vbTab & vbTab & vbTab & "ALTER COLUMN Observaciones23 varchar(MAX);'"))
            query.AppendLine(String.Format(vbTab & "EXECUTE SP_EXECUTESQL @QUERY"))
            query.AppendLine(String.Format("END"))
            query.AppendLine(String.Format("SELECT @CHARACTER_MAXIMUM_LENGTH=CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @BOOKNAME AND COLUMN_NAME='Observaciones24'"))
            query.AppendLine(String.Format("IF (@CHARACTER_MAXIMUM_LENGTH<>-1)BEGIN"))
            query.AppendLine(String.Format(vbTab & "SET @QUERY = N'ALTER TABLE '+@BOOKNAME+'"))
            query.AppendLine(String.Format(vbTab & vbTab & vbTab & vbTab & "ALTER COLUMN Observaciones24 varchar(MAX);'"))
            query.AppendLine(String.Format(vbTab & "EXECUTE SP_EXECUTESQL @QUERY"))
            query.AppendLine(String.Format("END"))
            query.AppendLine(String.Format("SELECT @CHARACTER_MAXIMUM_LENGTH=CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @BOOKNAME AND COLUMN_NAME='Observaciones25'"))
            query.AppendLine(String.Format("IF (@CHARACTER_MAXIMUM_LENGTH<>-1)BEGIN"))
            query.AppendLine(String.Format(vbTab & "SET @QUERY = N'ALTER TABLE '+@BOOKNAME+'"))
            query.AppendLine(String.Format(vbTab & vbTab & vbTab & vbTab & "ALTER COLUMN Observaciones25 varchar(MAX);'"))
            query.AppendLine(String.Format(vbTab & "EXECUTE SP_EXECUTESQL @QUERY"))
            query.AppendLine(String.Format("END"))

            ' The loop ends once @@FETCH_STATUS is no longer 0, that is, after the last series
            ' row.
            query.AppendLine(String.Format("FETCH #SeriesPagos1 INTO @BookIdPago,@Seriepago "))
            query.AppendLine(String.Format("END"))
            query.AppendLine(String.Format("CLOSE #SeriesPagos1 "))
            query.AppendLine(String.Format("DEALLOCATE #SeriesPagos1"))

            ' The whole batch, cursor included, goes to the server in one call.
            Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(query.ToString, Me.ConnectionString)
        Catch ex As Exception
            ' The full exception text is shown instead of being rethrown, so callers cannot tell a
            ' failure from a zero result.
            MessageBox.Show(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Example: with series "A" stored in table T, Pedido 15 and OperacionId 42, this runs UPDATE T
    ''' SET Pedido = 15 WHERE NUM_DOC = 42.
    ''' </summary>
    Public Function UpdatePedidoPreFactura(ByVal OperacionId As Integer, ByVal SerieName As String, ByVal Pedido As Integer) As Integer
        Try

            Dim maestraDAO As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim serieBAL As New CLS_SerieBAL
            Dim oInfo As CLS_SerieInfo = serieBAL.GetSeriesBySerie(SerieName)
            Dim bookTableName As String = maestraDAO.GetHeaderTableName(oInfo.BookId)
            Dim query As String = String.Format("UPDATE {0} SET Pedido = {1} WHERE NUM_DOC = {2}", bookTableName, Pedido, OperacionId)
            Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(query, Me.ConnectionString)
        Catch ex As Exception
            ' Only the inner message is kept, prefixed with the method name.
            Throw New Exception(String.Format("UpdatePedidoPrfeFactura: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' The untyped parameter is formatted into the SQL as text, and the statement runs on the
    ''' system connection string, not on Me.ConnectionString.
    ''' </summary>
    Public Sub AlterFieldClaveProductoToPrefacturas(bookDetailName)
        Try
            Dim query As New StringBuilder
            ' AppendFormat adds no line break, so the trailing space keeps this condition apart
            ' from BEGIN; COL_LENGTH returns NULL for a missing table or column, which makes the
            ' test unknown and skips the ALTER.
            query.AppendFormat("IF COL_LENGTH('{0}','{1}') < 100 ", bookDetailName, "ClaveProducto")
            query.AppendLine("BEGIN ")
            ' These two fragments join into one ALTER TABLE ... ALTER COLUMN statement, held
            ' together only by their trailing spaces.
            query.AppendFormat("ALTER TABLE {0} ", bookDetailName)
            query.AppendFormat("ALTER COLUMN {0} VARCHAR(100) ", "ClaveProducto")
            query.AppendLine("END")
            LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(query.ToString, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("AlterFieldClaveProductoToPrefacturas: {0}", ex.Message))
        End Try
    End Sub

End Class
