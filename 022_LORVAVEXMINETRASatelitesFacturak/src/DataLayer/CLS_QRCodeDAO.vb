' Stores and retrieves QR code images for invoices in the header table of the "eFact_QRCode" book,
' whose physical name each method looks up through CLS_MAESTRA when it is called. Each row is
' keyed by invoice id, invoice book id and direction. Each row also carries a folio (num_doc)
' taken from the book's counter row in dbconf_bloq. Insert takes the next folio and advances the
' counter inside one transaction, and DeleteQRCode lowers the counter again when the latest folio
' is removed. Reads build a CLS_QRCodeInfo from the first matching row through the private row
' mapper, while AlterTableFieldQRCode and VerifyQRCodeProcedure prepare the schema and can be run
' repeatedly.
Imports System
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer

    Public Class CLS_QRCodeDAO
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Book name passed to CLS_MAESTRA to find the header table; Insert also matches it against
        ''' des_bloq to pick the folio counter row, and the delete batches use the same text as a
        ''' literal.
        ''' </summary>
        Public Const BookName As String = "eFact_QRCode"
        ''' <summary>
        ''' Name of the stored procedure that VerifyQRCodeProcedure creates or alters.
        ''' </summary>
        Public Const SPComprobanteQRCode As String = "usp_RPT_GetComprobanteQRCode"

        ''' <summary>
        ''' Deletes the rows of one invoice and, in the same batch, lowers the book's folio counter by
        ''' one when the deleted rows held the latest folio. An exception is logged, and the caller
        ''' gets 0 instead of 1.
        ''' </summary>
        Public Function DeleteQRCode(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
            Try

                Dim BookMgr As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                ' The header table name is looked up in the book registry on every call rather
                ' than kept in the instance.
                Dim HeaderTableName As String = BookMgr.GetHeaderTableName(BookName)

                Dim Sql As New StringBuilder
                With Sql
                    ' @Num_doc takes the highest folio among the invoice's rows before they are
                    ' deleted; when the invoice has no rows it stays null, @Num_doc + 1 is null
                    ' and the counter update matches nothing. Example: rows with folios 40 and 41
                    ' give @Num_doc = 41, so a counter at 42 drops to 41, while a counter already
                    ' at 43 after a later insert is left alone.
                    .AppendLine(String.Format("declare @Num_doc int; select @Num_doc = max(num_doc) from {0} where ComprobanteId = {1} and comprobanteBookId = {2} ;", HeaderTableName, ComprobanteInfo.Id, ComprobanteInfo.ComprobanteBookId))
                    ' The delete must come after the folio is read, or max(num_doc) would see no
                    ' rows; all three statements go to the server as one batch through a single
                    ' ExecuteNonQuery call.
                    .AppendLine(String.Format("Delete from {0} where ComprobanteId = {1} and comprobanteBookId = {2} ;", HeaderTableName, ComprobanteInfo.Id, ComprobanteInfo.ComprobanteBookId))
                    ' The counter goes down by one only when a deleted row held the latest folio.
                    .AppendLine("Update dbconf_bloq set Fol_Act = (Fol_Act - 1) where des_bloq = 'eFact_QRCode' and Fol_Act = @Num_doc + 1 ")
                End With

                SqlHelper.ExecuteNonQuery(Sql.ToString(), ConnectionString)

                ' 1 only means the batch ran without an exception; it does not tell whether any
                ' row was deleted or the counter changed.
                Return 1
            Catch ex As Exception
                ' After logging, control reaches End Function without a Return, so the function
                ' yields the Integer default 0.
                Console.WriteLine(String.Format("CLS_QRCodeDAO.DeleteQRCode: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Runs the same batch as the overload above but takes the book id and invoice id directly;
        ''' it returns 1 on success and 0 after a logged exception.
        ''' </summary>
        Public Function DeleteQRCode(ByVal BookId As Integer, ByVal Id As Integer) As Integer
            Try

                Dim BookMgr As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                Dim HeaderTableName As String = BookMgr.GetHeaderTableName(BookName)

                Dim Sql As New StringBuilder
                With Sql
                    .AppendLine(String.Format("declare @Num_doc int; select @Num_doc = max(num_doc) from {0} where ComprobanteId = {1} and comprobanteBookId = {2} ;", HeaderTableName, Id, BookId))
                    .AppendLine(String.Format("Delete from {0} where ComprobanteId = {1} and comprobanteBookId = {2} ;", HeaderTableName, Id, BookId))
                    ' The counter row is picked by the literal book name, which is the same text
                    ' as BookName.
                    .AppendLine("Update dbconf_bloq set Fol_Act = (Fol_Act - 1) where des_bloq = 'eFact_QRCode' and Fol_Act = @Num_doc + 1 ")
                End With

                SqlHelper.ExecuteNonQuery(Sql.ToString(), ConnectionString)

                Return 1
            Catch ex As Exception
                Console.WriteLine(String.Format("CLS_QRCodeDAO.DeleteQRCode: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Adds a QR row under the book's next folio and returns that folio. Example: with fol_act
        ''' = 41 the new row gets Num_doc 41, the counter becomes 42, and 41 is returned. Any
        ''' failure, including a Nothing argument or a missing header table, is logged and rethrown
        ''' with the prefix "CLS_QRCodeDAO.Insert:".
        ''' </summary>
        Public Function Insert(ByVal QRCodeInfo As CLS_QRCodeInfo) As Integer

            Dim SQL As New StringBuilder
            Dim cnn As SqlConnection = Nothing
            Dim cmd As SqlCommand = Nothing

            Try

                If (QRCodeInfo Is Nothing) Then Throw New Exception("No recibí el objeto QRCodeInfo")

                Dim BookMgr As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                Dim HeaderTableName As String = BookMgr.GetHeaderTableName(BookName)
                If (String.IsNullOrEmpty(HeaderTableName)) Then Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", BookName))

                ' Rows are stamped with the current user's initials when a global user with
                ' initials exists, otherwise with the fixed name below.
                Dim Usuario As String = "LORVAVEX"
                If (Not [GLOBAL].gUsuario Is Nothing AndAlso _
                   Not String.IsNullOrEmpty([GLOBAL].gUsuario.Iniciales)) Then
                    Usuario = [GLOBAL].gUsuario.Iniciales
                End If

                cnn = New SqlConnection(ConnectionString)
                cnn.Open()

                cmd = New SqlCommand
                With cmd
                    .Connection = cnn
                    .CommandType = CommandType.Text

                    With SQL
                        .AppendLine("declare @NextFolio int;")
                        .AppendLine("declare @Cve_bloq int;")
                        ' With xact_abort on, a runtime error in the batch rolls the whole
                        ' transaction back instead of leaving it open.
                        .AppendLine("set xact_abort on;")
                        .AppendLine("begin tran")
                        ' The updlock hint keeps the counter row locked until commit, so two
                        ' concurrent inserts cannot read the same fol_act and reuse a folio; only
                        ' a counter row with estatus 'A' is read.
                        .AppendLine(String.Format("select @NextFolio = fol_act, @Cve_bloq = cve_bloq from dbconf_bloq with (updlock) where des_bloq = '{0}' and estatus = 'A';", BookName))
                        .AppendLine("if @@error > 0 rollback tran;")
                        ' Column names are formatted into the text while values go in as
                        ' parameters; the folio and block key come from the variables read just
                        ' above.
                        .AppendLine(String.Format("insert into {0} (Cve_bloq, Num_doc, Fha_alta, Usuario, {1}, {2}, {3}, {4}) values (@Cve_bloq, @NextFolio, getdate(), @Usuario, @ComprobanteBookId, @ComprobanteId, @Direction, @QRCode)", HeaderTableName, "ComprobanteBookId", "ComprobanteId", "Direction", "QRCode"))
                        .AppendLine("if @@error > 0 rollback tran;")
                        ' The counter is set by key to one past the folio just used, before commit
                        ' releases the lock.
                        .AppendLine("update dbconf_bloq set fol_act = @NextFolio + 1 where cve_bloq = @Cve_bloq;")
                        .AppendLine("if @@error > 0 rollback tran;")
                        .AppendLine("commit tran")
                        ' The final select returns the assigned folio after commit, and
                        ' ExecuteScalar hands it back as the method's result.
                        .AppendLine("select @NextFolio;")
                    End With

                    .CommandText = SQL.ToString()

                    ' The QR image parameter is VarBinary with maximum size so the whole byte
                    ' array is sent.
                    .Parameters.Add(New SqlParameter("@Usuario", SqlDbType.NVarChar, 50, "Usuario"))
                    .Parameters.Add(New SqlParameter("@ComprobanteBookId", SqlDbType.Float, 50, "ComprobanteBookId"))
                    .Parameters.Add(New SqlParameter("@ComprobanteId", SqlDbType.Float, 50, "ComprobanteId"))
                    .Parameters.Add(New SqlParameter("@Direction", SqlDbType.Float, 50, "Direction"))
                    .Parameters.Add(New SqlParameter("@QRCode", SqlDbType.VarBinary, Integer.MaxValue, "QRCode"))

                    .Parameters("@Usuario").Value = Usuario
                    .Parameters("@ComprobanteBookId").Value = QRCodeInfo.ComprobanteBookId
                    .Parameters("@ComprobanteId").Value = QRCodeInfo.ComprobanteId
                    .Parameters("@Direction").Value = QRCodeInfo.Direction
                    .Parameters("@QRCode").Value = QRCodeInfo.QRCode

                    ' The inner catch adds the full SQL text to the error, and the outer catch
                    ' then prefixes the method name, so the final message carries both.
                    Try
                        Return CInt(.ExecuteScalar())
                    Catch ex As Exception
                        Throw New Exception(String.Format("{2}{1}Al intentar ejecutar: {0}", SQL.ToString(), vbCrLf, ex.Message))
                    End Try

                End With

            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_QRCodeDAO.Insert: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            Finally
                ' The connection is closed and disposed, and the command disposed, whether the
                ' insert returned or threw; the Nothing checks cover failures that happen before
                ' either object exists.
                If cnn IsNot Nothing Then cnn.Close()
                If cmd IsNot Nothing Then cmd.Dispose()
                If cnn IsNot Nothing Then cnn.Dispose()

            End Try

        End Function

        ''' <summary>
        ''' Replaces the QR image and change date of the row matching invoice id, book id and
        ''' direction, then returns that row's folio. When no row matches, the select yields no
        ''' value, ExecuteScalar returns Nothing and CInt turns it into 0. Errors are logged and
        ''' rethrown with the method-name prefix.
        ''' </summary>
        Public Function Update(ByVal QRCodeInfo As CLS_QRCodeInfo) As Integer

            Dim cnn As SqlConnection = Nothing
            Dim cmd As SqlCommand = Nothing

            Try
                Dim BookMgr As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                Dim HeaderTableName As String = BookMgr.GetHeaderTableName(BookName)
                If (String.IsNullOrEmpty(HeaderTableName)) Then Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", BookName))

                cnn = New SqlConnection(ConnectionString)
                cnn.Open()

                cmd = New SqlCommand
                With cmd
                    .Connection = cnn
                    .CommandType = CommandType.Text
                    ' FHA_CAMBIO is passed as a date parameter, so the server's date order does not
                    ' matter. The key columns are set to the same values they are matched on,
                    ' so in effect only the image and date change.
                    .CommandText = String.Format("UPDATE {0} SET FHA_CAMBIO = @FHA_CAMBIO, ComprobanteBookId = @ComprobanteBookId, ComprobanteId = @ComprobanteId, Direction = @Direction, QRCode = @QRCode WHERE ComprobanteId = @ComprobanteId and ComprobanteBookId = @ComprobanteBookId and Direction = @Direction; select num_doc from {0} WHERE ComprobanteId = @ComprobanteId and ComprobanteBookId = @ComprobanteBookId and Direction = @Direction", HeaderTableName)
                    .Parameters.Add(New SqlParameter("@ComprobanteBookId", SqlDbType.Float, 50, "ComprobanteBookId"))
                    .Parameters.Add(New SqlParameter("@ComprobanteId", SqlDbType.Float, 50, "ComprobanteId"))
                    .Parameters.Add(New SqlParameter("@Direction", SqlDbType.Float, 50, "Direction"))
                    .Parameters.Add(New SqlParameter("@QRCode", SqlDbType.VarBinary, Integer.MaxValue, "QRCode"))
                    .Parameters.Add(New SqlParameter("@FHA_CAMBIO", SqlDbType.DateTime))

                    .Parameters("@ComprobanteBookId").Value = QRCodeInfo.ComprobanteBookId
                    .Parameters("@ComprobanteId").Value = QRCodeInfo.ComprobanteId
                    .Parameters("@Direction").Value = QRCodeInfo.Direction
                    .Parameters("@QRCode").Value = QRCodeInfo.QRCode
                    ' Now is the client machine's local time, not the database server's clock.
                    .Parameters("@FHA_CAMBIO").Value = Now

                    Return CInt(.ExecuteScalar())
                End With

            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_QRCodeDAO.Update: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            Finally
                If cnn IsNot Nothing Then cnn.Close()
                If cmd IsNot Nothing Then cmd.Dispose()
                If cnn IsNot Nothing Then cnn.Dispose()

            End Try


        End Function

        ''' <summary>
        ''' Maps one header row to an entity, and each column holding DBNull leaves its property at
        ''' the default. The folio num_doc becomes Id, and the stored integer in Direction is cast
        ''' to the eCFDDirection enum.
        ''' </summary>
        Private Function GetEntityObject(ByVal Row As DataRow) As CLS_QRCodeInfo
            Try

                Dim UnQRCode As New CLS_QRCodeInfo

                If Not IsDBNull(Row("num_doc")) Then UnQRCode.Id = CInt(Row("num_doc"))
                If Not IsDBNull(Row("ComprobanteBookId")) Then UnQRCode.ComprobanteBookId = CInt(Row("ComprobanteBookId"))
                If Not IsDBNull(Row("ComprobanteId")) Then UnQRCode.ComprobanteId = CInt(Row("ComprobanteId"))
                If Not IsDBNull(Row("Direction")) Then UnQRCode.Direction = CType(CInt(Row("Direction")), CLS_ComprobanteInfo.eCFDDirection)
                ' The image column is cast straight to Byte() with no conversion.
                If Not IsDBNull(Row("QRCode")) Then UnQRCode.QRCode = CType(Row("QRCode"), Byte())

                Return UnQRCode

            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Looks a row up by its folio. The query runs through the system connection string, while
        ''' the table name is looked up through this instance's ConnectionString. Returns Nothing
        ''' when no row matches, and when several match only the first is mapped.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_QRCodeInfo
            Try


                Dim BookMgr As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                Dim HeaderTableName As String = BookMgr.GetHeaderTableName(BookName)
                Dim QueryString As String = String.Format("select * from {0} where {1}={2};", HeaderTableName, "num_doc", Id)
                Dim Result As DataTable = SqlHelper.ExecuteDatatable(QueryString, [GLOBAL].CONFIG.SystemConnectionString)
                Dim UnQRCode As CLS_QRCodeInfo = Nothing

                If Not Result Is Nothing Then
                    If Result.Rows.Count > 0 Then
                        Dim Row As DataRow = Result.Rows(0)
                        UnQRCode = Me.GetEntityObject(Row)
                    End If
                End If

                Return UnQRCode

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Finds the row for one invoice and direction, writing the enum into the query as its
        ''' integer value. Returns Nothing when absent and maps only the first row if more exist.
        ''' </summary>
        Public Function GetEntityObject(ByVal ComprobanteId As Integer, _
                                        ByVal ComprobanteBookId As Integer, _
                                        ByVal Direction As CLS_ComprobanteInfo.eCFDDirection) As CLS_QRCodeInfo

            Try

                Dim BookMgr As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                Dim HeaderTableName As String = BookMgr.GetHeaderTableName(BookName)
                Dim QueryString As String = String.Format("select * from {0} where {1}={2} and {3}={4} and {5}={6};", HeaderTableName, "ComprobanteId", ComprobanteId, "ComprobanteBookId", ComprobanteBookId, "Direction", CInt(Direction))
                Dim Result As DataTable = SqlHelper.ExecuteDatatable(QueryString, [GLOBAL].CONFIG.SystemConnectionString)
                Dim UnQRCode As CLS_QRCodeInfo = Nothing

                If Not Result Is Nothing Then
                    If Result.Rows.Count > 0 Then
                        Dim Row As DataRow = Result.Rows(0)
                        UnQRCode = Me.GetEntityObject(Row)
                    End If
                End If

                Return UnQRCode

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' The server answers 1 or 0 from an exists test, so no row data travels back; Direction is
        ''' taken here as a plain Integer, not the enum. Errors are logged and rethrown with the
        ''' method-name prefix.
        ''' </summary>
        Public Function QRCodeExists(ByVal ComprobanteId As Integer, _
                                     ByVal ComprobanteBookId As Integer, _
                                     ByVal Direction As Integer) As Boolean
            Try

                Dim BookMgr As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                Dim HeaderTableName As String = BookMgr.GetHeaderTableName(BookName)

                Dim QueryString As String = String.Format("if exists(select num_doc from {0} where {1}={2} and {3}={4} and {5}={6}) select 1; else select 0;", HeaderTableName, "ComprobanteId", ComprobanteId, "ComprobanteBookId", ComprobanteBookId, "Direction", Direction)
                Dim Result As Integer = CInt(SqlHelper.ExecuteScalar(QueryString, ConnectionString))

                If (Result = 1) Then Return True

                Return False

            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_QRCodeDAO.QRCodeExists: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try

        End Function

        ''' <summary>
        ''' Adds the QRCode column as image type only when INFORMATION_SCHEMA shows no column of
        ''' that name on the header table, so later calls change nothing.
        ''' </summary>
        Public Sub AlterTableFieldQRCode()

            Try
                Dim BookMgr As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                Dim HeaderTableName As String = BookMgr.GetHeaderTableName(BookName)


                Dim Sql As String = String.Format("if (not exists(select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))) begin      ALTER TABLE {0} ADD {1} image end", HeaderTableName, "QRCode")
                SqlHelper.ExecuteNonQuery(Sql, ConnectionString)

            Catch ex As Exception
                Throw ex
            End Try

        End Sub
        ''' <summary>
        ''' Writes the lookup procedure on every run, using ALTER when it already exists and CREATE
        ''' otherwise, so its body follows the current header table name. It returns True on success
        ''' and throws on failure, so it never returns False.
        ''' </summary>
        Public Function VerifyQRCodeProcedure() As Boolean

            Try
                Dim BookMgr As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                Dim HeaderTableName As String = BookMgr.GetHeaderTableName(BookName)

                Dim Operation As String = ""
                If (SqlHelper.StoreProcedureExists(SPComprobanteQRCode)) Then
                    Operation = "ALTER"
                Else
                    Operation = "CREATE"
                End If

                Dim Sql As New StringBuilder
                With Sql
                    ' The procedure takes the three keys as int parameters and returns four
                    ' columns of the matching rows; SET NOCOUNT ON keeps row-count messages out of
                    ' its output.
                    .AppendLine(String.Format("{0} PROCEDURE [dbo].[{1}]", Operation, SPComprobanteQRCode))
                    .AppendLine("@ComprobanteId int, @ComprobanteBookId int, @Direction int" & vbTab)
                    .AppendLine("AS")
                    .AppendLine("BEGIN")
                    .AppendLine("SET NOCOUNT ON;")
                    .AppendLine("")
                    .AppendLine(String.Format("select ComprobanteId, ComprobanteBookId, Direction, QRCode from {0}", HeaderTableName))
                    .AppendLine("where ComprobanteId = @ComprobanteId and ComprobanteBookId = @ComprobanteBookId and Direction = @Direction;")
                    .AppendLine("End")
                End With
                ' The procedure is written through the system connection string, not the instance
                ' ConnectionString.
                SqlHelper.ExecuteNonQuery(Sql.ToString(), [GLOBAL].CONFIG.SystemConnectionString)

                Return True

            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_QRCodeDAO.VerifyQRCodeProcedure: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try


        End Function

    End Class

End Namespace
