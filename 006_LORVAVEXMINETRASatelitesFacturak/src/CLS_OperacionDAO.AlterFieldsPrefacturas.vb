' Widens text columns in the document tables that the dbMaestra catalog maps to each book, and
' sets the order number on a prefactura header row. Each method builds SQL text in memory,
' resolves table names through CLS_MAESTRA or the catalog, and runs the text with
' SqlHelper.ExecuteNonQuery. The first two methods use the inherited ConnectionString. The third
' uses CONFIG.SystemConnectionString.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Partial Public Class CLS_OperacionDAO : Inherits CLS_BaseDataObject

#Region "OLD MODULE"
    ''' <summary>
    ''' Returns what ExecuteNonQuery reports for the whole batch. On any exception it shows the full
    ''' exception text in a message box and returns 0 instead of throwing.
    ''' </summary>
    Public Overridable Function AlterObservacionesPagos() As Integer
        Try

            Dim queryCreate = New Text.StringBuilder
            ' The folio table name is resolved on the client and spliced into the batch with
            ' String.Format.
            Dim tableFolios As String = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName("efact_Folios")
            queryCreate.AppendLine(String.Format("DECLARE @queryOT NVARCHAR(2000)"))
            queryCreate.AppendLine(String.Format("DECLARE @BOOKNAME AS NVARCHAR(50)"))
            queryCreate.AppendLine(String.Format("DECLARE @OPERTYPE NVARCHAR(50)"))
            queryCreate.AppendLine(String.Format("DECLARE @Seriepago nvarchar(20)"))
            queryCreate.AppendLine(String.Format("DECLARE @BookIdPago INT"))
            queryCreate.AppendLine(String.Format("DECLARE @CHARACTER_MAXIMUM_LENGTH INT"))
            queryCreate.AppendLine(String.Format("DECLARE @QUERY AS NVARCHAR(MAX)"))




            ' Table names cannot be parameters, so the book table registered for the active
            ' 'eFact_OperType' block is read into @BOOKNAME and concatenated into dynamic SQL.
            queryCreate.AppendLine(String.Format("SELECT @BOOKNAME=tab_enc from dbMaestra m inner join dbconf_bloq b on m.cve_bloq = b.cve_bloq where b.estatus = 'A' and b.des_bloq = 'eFact_OperType'"))
            queryCreate.AppendLine(String.Format("SET @queryOT = 'SELECT @OPERTYPEOUT = operationType FROM {0} where operationType = (Select NUM_DOC from ' + @BOOKNAME + ' WHERE TypeDescription = ''PAGOS'')' ", tableFolios))
            ' The payment operation type comes back through the output parameter. If no folio
            ' matches, @OPERTYPE stays NULL, operationType=@OPERTYPE matches no row, and the loop
            ' body never runs.
            queryCreate.AppendLine(String.Format("EXECUTE SP_EXECUTESQL @queryOT,N'@OPERTYPEOUT nvarchar(50) output',@OPERTYPEOUT = @OPERTYPE output"))

            ' Each active folio with num_doc greater than 0 and the payment operation type yields
            ' one BookId, which is processed once per fetch.
            queryCreate.AppendLine(String.Format("DECLARE #SeriesPagos1 CURSOR LOCAL "))
            queryCreate.AppendLine(String.Format("FOR SELECT  F.BookId,F.Series FROM  {0} F   where F.active=1 and F.num_doc>0 and F.operationType=@OPERTYPE", tableFolios))

            queryCreate.AppendLine(String.Format("OPEN #SeriesPagos1 "))

            queryCreate.AppendLine(String.Format("FETCH #SeriesPagos1 INTO @BookIdPago,@Seriepago"))
            queryCreate.AppendLine(String.Format("WHILE @@FETCH_STATUS=0  "))
            queryCreate.AppendLine(String.Format("BEGIN"))

            ' @BOOKNAME is reused. If no dbMaestra row has this CVE_BLOQ, the SELECT assigns
            ' nothing and the previous table name is kept.
            queryCreate.AppendLine(String.Format("SELECT @BOOKNAME=tab_enc from dbMaestra m WHERE CVE_BLOQ = @BookIdPago"))
            queryCreate.AppendLine(String.Format("SELECT @CHARACTER_MAXIMUM_LENGTH=CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @BOOKNAME AND COLUMN_NAME='Observaciones22'"))
            ' INFORMATION_SCHEMA reports -1 for varchar(MAX), so columns that are already MAX are
            ' skipped and the batch can run again. If the column is missing, the variable keeps
            ' its earlier value, and an initial NULL makes the test false.
            queryCreate.AppendLine(String.Format("IF (@CHARACTER_MAXIMUM_LENGTH<>-1)BEGIN"))
            queryCreate.AppendLine(String.Format("	SET @QUERY = N'ALTER TABLE '+@BOOKNAME+'"))
            queryCreate.AppendLine(String.Format("				ALTER COLUMN Observaciones22 varchar(MAX);'"))
            queryCreate.AppendLine(String.Format("	EXECUTE SP_EXECUTESQL @QUERY"))
            queryCreate.AppendLine(String.Format("END"))

            ' This is the same length check and widening, repeated for Observaciones23, 24 and 25
            ' on the same table.
            queryCreate.AppendLine(String.Format("SELECT @CHARACTER_MAXIMUM_LENGTH=CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @BOOKNAME AND COLUMN_NAME='Observaciones23'"))
            queryCreate.AppendLine(String.Format("IF (@CHARACTER_MAXIMUM_LENGTH<>-1)BEGIN"))
            queryCreate.AppendLine(String.Format("	SET @QUERY = N'ALTER TABLE '+@BOOKNAME+'"))
            queryCreate.AppendLine(String.Format("				ALTER COLUMN Observaciones23 varchar(MAX);'"))
            queryCreate.AppendLine(String.Format("	EXECUTE SP_EXECUTESQL @QUERY"))
            queryCreate.AppendLine(String.Format("END"))

            queryCreate.AppendLine(String.Format("SELECT @CHARACTER_MAXIMUM_LENGTH=CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @BOOKNAME AND COLUMN_NAME='Observaciones24'"))
            queryCreate.AppendLine(String.Format("IF (@CHARACTER_MAXIMUM_LENGTH<>-1)BEGIN"))
            queryCreate.AppendLine(String.Format("	SET @QUERY = N'ALTER TABLE '+@BOOKNAME+'"))
            queryCreate.AppendLine(String.Format("				ALTER COLUMN Observaciones24 varchar(MAX);'"))
            queryCreate.AppendLine(String.Format("	EXECUTE SP_EXECUTESQL @QUERY"))
            queryCreate.AppendLine(String.Format("END"))

            queryCreate.AppendLine(String.Format("SELECT @CHARACTER_MAXIMUM_LENGTH=CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @BOOKNAME AND COLUMN_NAME='Observaciones25'"))
            queryCreate.AppendLine(String.Format("IF (@CHARACTER_MAXIMUM_LENGTH<>-1)BEGIN"))
            queryCreate.AppendLine(String.Format("	SET @QUERY = N'ALTER TABLE '+@BOOKNAME+'"))
            queryCreate.AppendLine(String.Format("				ALTER COLUMN Observaciones25 varchar(MAX);'"))
            queryCreate.AppendLine(String.Format("	EXECUTE SP_EXECUTESQL @QUERY"))
            queryCreate.AppendLine(String.Format("END"))

            ' Fetching the next folio at the end of the body is what advances the WHILE loop.
            ' Without it, @@FETCH_STATUS would stay 0 forever.
            queryCreate.AppendLine(String.Format("FETCH #SeriesPagos1 INTO @BookIdPago,@Seriepago "))
            queryCreate.AppendLine(String.Format("END"))
            ' The cursor is LOCAL, so closing and deallocating here releases it before the batch
            ' ends.
            queryCreate.AppendLine(String.Format("CLOSE #SeriesPagos1 "))
            queryCreate.AppendLine(String.Format("DEALLOCATE #SeriesPagos1"))



            Return SqlHelper.ExecuteNonQuery(queryCreate.ToString, ConnectionString)
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Maps the series name to its BookId through CLS_SerieBAL, then maps that BookId to the header
    ''' table, and updates one row by NUM_DOC. Errors are rethrown with only the original message
    ''' prefixed, so the inner exception is not kept.
    ''' </summary>
    Public Function UpdatePedidoPreFactura(OperacionId As Integer, SerieName As String, Pedido As Integer) As Integer
        Dim result As Integer
        Try
            'BOOK NAME BASE ON SERIES
            Dim catalog As New CLS_MAESTRA()
            catalog.ConnectionString = ConnectionString
            Dim serieBAL As New BusinessLayer.CLS_SerieBAL()
            Dim oSerieInfo As CLS_SerieInfo = serieBAL.GetSeriesBySerie(SerieName)
            Dim bookname As String = catalog.GetHeaderTableName(oSerieInfo.BookId)

            ' Both values are Integers, so only digits are formatted in. For example, Pedido 15
            ' and OperacionId 7 give "UPDATE <book> SET Pedido = 15 WHERE NUM_DOC = 7".
            Dim query As String = String.Format("UPDATE {0} SET Pedido = {1} WHERE NUM_DOC = {2}",
                                                      bookname,
                                                      Pedido,
                                                      OperacionId)
            result = SqlHelper.ExecuteNonQuery(query, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("UpdatePedidoPrfeFactura: {0}", ex.Message))
        End Try
        Return result
    End Function

    ''' <summary>
    ''' bookDetailName is typed Object and enters the SQL through its string form.
    ''' </summary>
    Public Sub AlterFieldClaveProductoToPrefacturas(bookDetailName As Object)
        Try
            Dim query As New Text.StringBuilder
            ' COL_LENGTH returns the size in bytes. A varchar(50) column gives 50, which is less
            ' than 100, so it becomes VARCHAR(100). A missing table or column gives NULL, and the
            ' comparison then skips the change.
            query.AppendFormat("IF COL_LENGTH('{0}','{1}') < 100 ", bookDetailName, "ClaveProducto")
            query.AppendLine("BEGIN ")
            query.AppendFormat("ALTER TABLE {0} ", bookDetailName)
            query.AppendFormat("ALTER COLUMN {0} VARCHAR(100) ", "ClaveProducto")
            query.AppendLine("END")
            ' Unlike the other methods, this one runs against CONFIG.SystemConnectionString, not
            ' the instance's ConnectionString.
            SqlHelper.ExecuteNonQuery(query.ToString, CONFIG.SystemConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("AlterFieldClaveProductoToPrefacturas: {0}", ex.Message))
        End Try
    End Sub
#End Region

End Class
