' Stores QR code images linked to a comprobante and reads them back, in a header table whose name
' each method looks up through CLS_MAESTRA from the book "eFact_QRCode". Insert takes the next
' document number from the Fol_Act counter in dbconf_bloq under an update lock and advances it in
' the same transaction. DeleteQRCode lowers that counter again when the deleted row held the
' latest number. Rows are found by ComprobanteId, ComprobanteBookId and Direction, and the private
' row mapper turns a selected row into a CLS_QRCodeInfo. AlterTableFieldQRCode and
' VerifyQRCodeProcedure prepare the schema: the QRCode column and a stored procedure that reads by
' the same three keys.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports System.Data.SqlClient

Namespace DataLayer
Public Class CLS_QRCodeDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' The book name has two uses: it resolves the header table through CLS_MAESTRA, and it is the
    ''' des_bloq value of the dbconf_bloq row that holds the document counter.
    ''' </summary>
    Public Const BookName As String = "eFact_QRCode"
    ''' <summary>
    ''' Name of the stored procedure that VerifyQRCodeProcedure creates or rewrites.
    ''' </summary>
    Public Const SPComprobanteQRCode As String = "usp_RPT_GetComprobanteQRCode"

#Region "Comprobantes 1:N la representación impresa"
    ''' <summary>
    ''' Elimina el QRCode ligado a un comprobante 1:1
    ''' </summary>
    Public Function DeleteQRCode(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        ' Stays 0 when any step throws, because the catch only writes to the console. A value of 1
        ' means the batch ran, not that a row was found and deleted.
        Dim Resultado As Integer
        Try
            Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Dim commandText As New StringBuilder
            ' The delete and the counter update run as one batch. Fol_Act is lowered by one
            ' only when a deleted row holds the latest document number.
            commandText.AppendLine(String.Format("declare @Num_doc int; select @Num_doc = max(num_doc) from {0} where ComprobanteId = {1} and comprobanteBookId = {2} ;", TableName, ComprobanteInfo.Id, ComprobanteInfo.ComprobanteBookId))
            commandText.AppendLine(String.Format("Delete from {0} where ComprobanteId = {1} and comprobanteBookId = {2} ;", TableName, ComprobanteInfo.Id, ComprobanteInfo.ComprobanteBookId))
            ' Example: if the deleted row had num_doc 7 and Fol_Act is 8, Fol_Act becomes 7. If
            ' Fol_Act is 9 because a later QR was inserted, nothing changes. If no row matched,
            ' @Num_doc is null, the comparison is never true, and the counter is left alone.
            commandText.AppendLine("Update dbconf_bloq set Fol_Act = (Fol_Act - 1) where des_bloq = '" & BookName & "' and Fol_Act = @Num_doc + 1 ")
            ' All three statements go to the server as one text batch, with the ids formatted
            ' straight into it.
            SqlHelper.ExecuteNonQuery(commandText.ToString(), ConnectionString)
            Resultado = 1
        Catch ex As Exception
            Console.WriteLine(String.Format("CLS_QRCodeDAO.DeleteQRCode: {0}", ex.Message))
        End Try
        Return Resultado
    End Function

    ''' <summary>
    ''' Eliminar el QR con el Id que se manda.
    ''' </summary>
    ''' <param name="BookId">Identificador de comprobante del book con el que se guardo.</param>
    ''' <param name="Id">Identificador de comprobante que genero el QR </param>
    ''' <returns>1 Cuando se elimino, 0 cuando no se elimino nada.</returns>
    Public Function DeleteQRCode(ByVal BookId As Integer, ByVal Id As Integer) As Integer
        ' Same batch as the overload that takes a CLS_ComprobanteInfo, but with the book and
        ' comprobante ids passed directly.
        Dim Resultado As Integer
        Try
            Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Dim commandText As New StringBuilder
            commandText.AppendLine(String.Format("declare @Num_doc int; select @Num_doc = max(num_doc) from {0} where ComprobanteId = {1} and comprobanteBookId = {2} ;", TableName, Id, BookId))
            commandText.AppendLine(String.Format("Delete from {0} where ComprobanteId = {1} and comprobanteBookId = {2} ;", TableName, Id, BookId))
            commandText.AppendLine("Update dbconf_bloq set Fol_Act = (Fol_Act - 1) where des_bloq = '" & BookName & "' and Fol_Act = @Num_doc + 1 ")
            SqlHelper.ExecuteNonQuery(commandText.ToString(), ConnectionString)
            Resultado = 1

        Catch ex As Exception
            Console.WriteLine(String.Format("CLS_QRCodeDAO.DeleteQRCode: {0}", ex.Message))
        End Try
        Return Resultado
    End Function

    Public Function Insert(ByVal QRCodeInfo As CLS_QRCodeInfo) As Integer
        Dim CommandText As New StringBuilder
        Dim Result As Integer
        Dim Connection As SqlConnection = Nothing
        Dim Command As SqlCommand = Nothing
        Try
            If QRCodeInfo Is Nothing Then
                Throw New Exception("No recibí el objeto QRCodeInfo")
            End If

            Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            If String.IsNullOrEmpty(TableName) Then
                Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", BookName))
            End If

            ' Fallback initials stored in the Usuario column when there is no global user or the
            ' user's initials are empty.
            Dim Iniciales As String = "LORVAVEX"
            If Not gUsuario Is Nothing Then
                If Not String.IsNullOrEmpty(gUsuario.Iniciales) Then
                    Iniciales = gUsuario.Iniciales
                End If
            End If

            Connection = New SqlConnection(ConnectionString)
            Connection.Open()
            Command = New SqlCommand
            With Command
                .Connection = Connection
                .CommandType = CommandType.Text
                With CommandText
                    .AppendLine("declare @NextFolio int;")
                    .AppendLine("declare @Cve_bloq int;")
                    ' With xact_abort on, a run-time error rolls back the whole transaction, so
                    ' the counter read, the insert and the counter update succeed or fail
                    ' together.
                    .AppendLine("set xact_abort on;")
                    .AppendLine("begin tran")
                    ' updlock holds the counter row until commit, so two concurrent inserts cannot
                    ' read the same fol_act. Only an active ('A') row is read; if none matches,
                    ' @NextFolio and @Cve_bloq stay null.
                    .AppendLine(String.Format("select @NextFolio = fol_act, @Cve_bloq = cve_bloq from dbconf_bloq with (updlock) where des_bloq = '{0}' and estatus = 'A';", BookName))
                    .AppendLine("if @@error > 0 rollback tran;")
                    ' The new row takes the folio just read as its Num_doc and is stamped with the
                    ' server time through getdate().
                    .AppendLine(String.Format("insert into {0} (Cve_bloq, Num_doc, Fha_alta, Usuario, {1}, {2}, {3}, {4}) values (@Cve_bloq, @NextFolio, getdate(), @Usuario, @ComprobanteBookId, @ComprobanteId, @Direction, @QRCode)", TableName, "ComprobanteBookId", "ComprobanteId", "Direction", "QRCode"))
                    .AppendLine("if @@error > 0 rollback tran;")
                    ' Example: with fol_act 12 the row gets Num_doc 12 and fol_act becomes 13.
                    ' This is the Fol_Act = Num_doc + 1 relation that DeleteQRCode checks before
                    ' it lowers the counter.
                    .AppendLine("update dbconf_bloq set fol_act = @NextFolio + 1 where cve_bloq = @Cve_bloq;")
                    .AppendLine("if @@error > 0 rollback tran;")
                    .AppendLine("commit tran")
                    ' This last select is the value ExecuteScalar hands back as the method result.
                    .AppendLine("select @NextFolio;")
                End With

                .CommandText = CommandText.ToString

                ' The ids and Direction are sent as Float parameters. The fourth constructor
                ' argument only names a source column, and the values are assigned explicitly
                ' below.
                .Parameters.Add(New SqlParameter("@Usuario", SqlDbType.NVarChar, 50, "Usuario"))
                .Parameters.Add(New SqlParameter("@ComprobanteBookId", SqlDbType.Float, 50, "ComprobanteBookId"))
                .Parameters.Add(New SqlParameter("@ComprobanteId", SqlDbType.Float, 50, "ComprobanteId"))
                .Parameters.Add(New SqlParameter("@Direction", SqlDbType.Float, 50, "Direction"))
                .Parameters.Add(New SqlParameter("@QRCode", SqlDbType.VarBinary, Integer.MaxValue, "QRCode"))

                'Se actualizan los parametros del comando
                .Parameters("@Usuario").Value = Iniciales
                .Parameters("@ComprobanteBookId").Value = QRCodeInfo.ComprobanteBookId
                .Parameters("@ComprobanteId").Value = QRCodeInfo.ComprobanteId
                .Parameters("@Direction").Value = QRCodeInfo.Direction
                .Parameters("@QRCode").Value = QRCodeInfo.QRCode

                Try
                    ' A failure here is rethrown with the full SQL text appended, and the outer
                    ' catch then adds its own prefix.
                    Result = CType(.ExecuteScalar, Integer)
                Catch ex As Exception
                    Throw New Exception(String.Format("{2}{1}Al intentar ejecutar: {0}", CommandText.ToString(), vbCrLf, ex.Message))
                End Try

            End With
        Catch ex As Exception
            Dim ErrorMsg As String = String.Format("CLS_QRCodeDAO.Insert: {0}", ex.Message)
            Console.WriteLine(ErrorMsg)
            Throw New Exception(ErrorMsg)
        Finally
            ' The connection is still Nothing when the exception came before it was created, hence
            ' the checks. Otherwise it is closed and disposed whatever the outcome.
            If Not Connection Is Nothing Then
                Connection.Close()
            End If
            If Not Command Is Nothing Then
                Command.Dispose()
            End If
            If Not Connection Is Nothing Then
                Connection.Dispose()
            End If
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Replaces the image and change date of the row matching the three keys and returns that row's
    ''' num_doc. Failures are logged and rethrown with a "CLS_QRCodeDAO.Update:" prefix.
    ''' </summary>
    Public Function Update(ByVal QRCodeInfo As CLS_QRCodeInfo) As Integer
        Dim Connection As SqlConnection = Nothing
        Dim command As SqlCommand = Nothing
        Dim Result As Integer

        Try
            Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            If String.IsNullOrEmpty(TableName) Then
                Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", BookName))
            End If

            Connection = New SqlConnection(ConnectionString)
            Connection.Open()
            command = New SqlCommand
            command.Connection = Connection

            command.CommandType = CommandType.Text

            ' The WHERE clause matches on the same values that SET assigns, so the key columns
            ' keep their values. Only FHA_CAMBIO and QRCode actually change. FHA_CAMBIO is passed
            ' as a date parameter taken from the client clock.
            command.CommandText = String.Format("UPDATE {0} SET FHA_CAMBIO = @FHA_CAMBIO, ComprobanteBookId = @ComprobanteBookId, ComprobanteId = @ComprobanteId, Direction = @Direction, QRCode = @QRCode WHERE ComprobanteId = @ComprobanteId and ComprobanteBookId = @ComprobanteBookId and Direction = @Direction; select num_doc from {0} WHERE ComprobanteId = @ComprobanteId and ComprobanteBookId = @ComprobanteBookId and Direction = @Direction", TableName)

            With command
                .Parameters.Add(New SqlParameter("@ComprobanteBookId", SqlDbType.Float, 50, "ComprobanteBookId"))
                .Parameters.Add(New SqlParameter("@ComprobanteId", SqlDbType.Float, 50, "ComprobanteId"))
                .Parameters.Add(New SqlParameter("@Direction", SqlDbType.Float, 50, "Direction"))
                .Parameters.Add(New SqlParameter("@QRCode", SqlDbType.VarBinary, Integer.MaxValue, "QRCode"))
                .Parameters.Add(New SqlParameter("@FHA_CAMBIO", SqlDbType.DateTime))

                'Se actualizan los parametros del comando
                .Parameters("@ComprobanteBookId").Value = QRCodeInfo.ComprobanteBookId
                .Parameters("@ComprobanteId").Value = QRCodeInfo.ComprobanteId
                .Parameters("@Direction").Value = QRCodeInfo.Direction
                .Parameters("@QRCode").Value = QRCodeInfo.QRCode
                .Parameters("@FHA_CAMBIO").Value = Now

                'Se actualiza el objeto de negocios
                Result = .ExecuteScalar()
            End With

        Catch ex As Exception
            Dim ErrorMsg As String = String.Format("CLS_QRCodeDAO.Update: {0}", ex.Message)
            Console.WriteLine(ErrorMsg)
            Throw New Exception(ErrorMsg)
        Finally
            If Not Connection Is Nothing Then
                Connection.Close()
            End If
            If Not command Is Nothing Then
                command.Dispose()
            End If
            If Not Connection Is Nothing Then
                Connection.Dispose()
            End If
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Obtiene una instancia de CLS_QRCodeInfo a partir del DataRow
    ''' Parameter DataRow.
    ''' </summary>
    Private Function GetEntityObject(ByVal Row As DataRow) As CLS_QRCodeInfo
        Try
            ' Each column is checked for DBNull, so a null leaves that property at its default.
            ' The row must still contain all five columns, or the indexer throws.
            Dim QRCodeInfo As New CLS_QRCodeInfo

            If Not IsDBNull(Row("num_doc")) Then
                ' The entity Id is the num_doc that Insert assigned from the counter.
                QRCodeInfo.Id = Row("num_doc")
            End If

            If Not IsDBNull(Row("ComprobanteBookId")) Then
                QRCodeInfo.ComprobanteBookId = Row("ComprobanteBookId")
            End If

            If Not IsDBNull(Row("ComprobanteId")) Then
                QRCodeInfo.ComprobanteId = Row("ComprobanteId")
            End If

            If Not IsDBNull(Row("Direction")) Then
                QRCodeInfo.Direction = Row("Direction")
            End If

            If Not IsDBNull(Row("QRCode")) Then
                ' The image column arrives as a byte array and is kept as raw bytes.
                QRCodeInfo.QRCode = CType(Row("QRCode"), Byte())
            End If

            Return QRCodeInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Obtiene un QR a traves del Id generado.
    ''' </summary>
    ''' <param name="Id">Identificador del QR.</param>
    ''' <returns>Objeto de tipo QRCodeInfo</returns>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_QRCodeInfo
        Try
            Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            ' The table name is resolved with ConnectionString, while the select runs on
            ' CONFIG.SystemConnectionString.
            Dim Table As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where {1}={2};", TableName, "num_doc", Id), CONFIG.SystemConnectionString)
            Dim QRCodeInfo As CLS_QRCodeInfo = Nothing
            If Not Table Is Nothing Then
                ' Only the first row is mapped. The method returns Nothing when the table is
                ' missing or empty.
                If Table.Rows.Count > 0 Then
                    Dim Row As DataRow = Table.Rows(0)
                    QRCodeInfo = Me.GetEntityObject(Row)
                End If
            End If
            Return QRCodeInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Looks up by the same three keys as Update. Direction is converted with CInt to the number
    ''' stored in the column.
    ''' </summary>
    Public Function GetEntityObject(ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer, ByVal Direction As CLS_ComprobanteInfo.eCFDDirection) As CLS_QRCodeInfo
        Try
            Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            ' The query runs on CONFIG.SystemConnectionString, like the lookup by Id.
            Dim Table As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where {1}={2} and {3}={4} and {5}={6};", TableName, "ComprobanteId", ComprobanteId, "ComprobanteBookId", ComprobanteBookId, "Direction", CInt(Direction)), CONFIG.SystemConnectionString)
            Dim QRCodeInfo As CLS_QRCodeInfo = Nothing
            If Not Table Is Nothing Then
                If Table.Rows.Count > 0 Then
                    Dim Row As DataRow = Table.Rows(0)
                    QRCodeInfo = Me.GetEntityObject(Row)
                End If
            End If
            Return QRCodeInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function QRCodeExists(ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer, ByVal Direction As Integer) As Boolean
        Try
            Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            ' The batch always returns exactly 1 or 0, so the scalar is never empty when the query
            ' succeeds.
            Dim Existe As Integer = SqlHelper.ExecuteScalar(String.Format("if exists(select num_doc from {0} where {1}={2} and {3}={4} and {5}={6}) select 1; else select 0;", TableName, "ComprobanteId", ComprobanteId, "ComprobanteBookId", ComprobanteBookId, "Direction", Direction), ConnectionString)

            If Existe = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Dim ErrorMsg As String = String.Format("CLS_QRCodeDAO.QRCodeExists: {0}", ex.Message)
            Console.WriteLine(ErrorMsg)
            Throw New Exception(ErrorMsg)
        End Try
    End Function

    ''' <summary>
    ''' Adds a QRCode column of type image to the header table only when INFORMATION_SCHEMA does not
    ''' list one, so repeated calls change nothing.
    ''' </summary>
    Public Sub AlterTableFieldQRCode()
        Try
            Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            SqlHelper.ExecuteNonQuery(String.Format("if (not exists(select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))) begin      ALTER TABLE {0} ADD {1} image end", TableName, "QRCode"), ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Uses ALTER when the procedure exists and CREATE otherwise, so every call rewrites it with
    ''' the current header table name. Returns True or throws.
    ''' </summary>
    Public Function VerifyQRCodeProcedure() As Boolean
        Try
            Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Dim IsInsert As String = ""
            If SqlHelper.StoreProcedureExists(SPComprobanteQRCode) Then
                IsInsert = "ALTER"
            Else
                IsInsert = "CREATE"
            End If
            Dim commandText As New StringBuilder
            ' CREATE or ALTER PROCEDURE must open its batch, which is why this is the first line
            ' of the text.
            commandText.AppendLine(String.Format("{0} PROCEDURE [dbo].[{1}]", IsInsert, SPComprobanteQRCode))
            commandText.AppendLine("@ComprobanteId int, @ComprobanteBookId int, @Direction int" & vbTab)
            commandText.AppendLine("AS")
            commandText.AppendLine("BEGIN")
            commandText.AppendLine("SET NOCOUNT ON;")
            commandText.AppendLine("")
            ' The header table name is written into the procedure body when the text is built, not
            ' looked up when the procedure runs.
            commandText.AppendLine(String.Format("select ComprobanteId, ComprobanteBookId, Direction, QRCode from {0}", TableName))
            commandText.AppendLine("where ComprobanteId = @ComprobanteId and ComprobanteBookId = @ComprobanteBookId and Direction = @Direction;")
            commandText.AppendLine("End")

            ' The procedure is created on CONFIG.SystemConnectionString, while the table name was
            ' resolved with ConnectionString.
            SqlHelper.ExecuteNonQuery(commandText.ToString(), CONFIG.SystemConnectionString)
            Return True
        Catch ex As Exception
            Dim ErrorMsg As String = String.Format("CLS_QRCodeDAO.VerifyQRCodeProcedure: {0}", ex.Message)
            Console.WriteLine(ErrorMsg)
            Throw New Exception(ErrorMsg)
        End Try
    End Function

#End Region

End Class
End Namespace
