' Two data-access classes over SQL Server. CLS_ImportCFDXMLDAO keeps an in-memory table of rows
' from dbImportCFDXML. Most constructors load it through a SqlDataAdapter whose insert, update and
' delete commands come from a SqlCommandBuilder, and inserts return the new NUM_DOC through an
' output parameter. Callers edit ImportCFDXMLTable and then call Update or UpdateOnly to write the
' changes back, while shared members query by UUID or run a resource script on the system
' connection string. CLS_XMLNavisionDAO asks CLS_MAESTRA for the header table of the NavisionCfg
' book and reads its first row with a positive num_doc into a configuration object.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.Data
Imports LORVAVEX.MINETRA.CoreFoundation.DataAccess
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer.Interfaces

    ''' <summary>
    ''' Holds one working table plus the adapter that filled it; the adapter is created only by the
    ''' constructors that load from the database, and Update and UpdateOnly depend on it.
    ''' </summary>
    Public Class CLS_ImportCFDXMLDAO
        Inherits CLS_BaseDataObject

#Region "Private attributes"

        ''' <summary>
        ''' Keeps the SELECT used for loading, so Update can refill with the same filter and TOP
        ''' limit.
        ''' </summary>
        Private daImportCFDXML As System.Data.SqlClient.SqlDataAdapter
        ''' <summary>
        ''' Derives the adapter's commands from the SELECT's result schema; SqlCommandBuilder needs
        ''' a key column in that result to build update and delete commands.
        ''' </summary>
        Private sqlCMDB As System.Data.SqlClient.SqlCommandBuilder

        Private m_ImportCFDXMLTable As DataTable
        ''' <summary>
        ''' Each constructor that sets this table seeds it with a single row.
        ''' </summary>
        Private m_ProgressTable As GeneralTables.ProgressTableDataTable

#End Region

#Region "Public Properties"

        ''' <summary>
        ''' Update and UpdateOnly write whatever table is stored here through the adapter built for
        ''' the original query, so a replacement table must have compatible columns.
        ''' </summary>
        Public Property ImportCFDXMLTable() As DataTable

            Get
                Return m_ImportCFDXMLTable
            End Get
            Set(ByVal value As DataTable)
                m_ImportCFDXMLTable = value
            End Set
        End Property

        Public Property ProgressTable() As GeneralTables.ProgressTableDataTable
            Get
                Return Me.m_ProgressTable
            End Get
            Set(ByVal value As GeneralTables.ProgressTableDataTable)
                Me.m_ProgressTable = value
            End Set
        End Property

#End Region

#Region "Public Constructor"

        Public Sub New(ByVal CFDDirection As CLS_ComprobanteInfo.eCFDDirection)
            ' The connection string inherited from the base object is used here, so it must
            ' already be set when this constructor runs.
            Call Me.GetTable(CInt(CFDDirection))

            Me.ProgressTable = New GeneralTables.ProgressTableDataTable
            ' Adds exactly one blank row so progress values can be written to Rows(0) without
            ' creating it first.
            Me.ProgressTable.Rows.Add(Me.ProgressTable.NewRow)

        End Sub

        Public Sub New(ByVal CFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal IsWs As Boolean)
            ' Builds the column layout in code only; no query runs and no adapter is created.
            Call Me.GetTable()

            Me.ProgressTable = New GeneralTables.ProgressTableDataTable
            Me.ProgressTable.Rows.Add(Me.ProgressTable.NewRow)

        End Sub

        Public Sub New(ByVal CFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal ImportStatusCFD As eImportStatusCFD)
            Call Me.GetTable(CInt(CFDDirection), ImportStatusCFD)

            Me.ProgressTable = New GeneralTables.ProgressTableDataTable
            Me.ProgressTable.Rows.Add(Me.ProgressTable.NewRow)

        End Sub

        Public Sub New(ByVal CFDDirection As CLS_ComprobanteInfo.eCFDDirection,
                       ByVal ImportStatusCFD As eImportStatusCFD,
                       ByVal Connstring As String)

            ' Must come before GetTable, because the adapter is created with this connection
            ' string.
            Me.ConnectionString = Connstring
            Call Me.GetTable(CInt(CFDDirection), ImportStatusCFD)

            Me.ProgressTable = New GeneralTables.ProgressTableDataTable
            Me.ProgressTable.Rows.Add(Me.ProgressTable.NewRow)

        End Sub

        ''' <summary>
        ''' Leaves both tables and the adapter unset; only members that touch none of them, such as
        ''' GetImportCFDtable or the shared functions, work with such an instance.
        ''' </summary>
        Public Sub New()
            ' Solo lo usamos para llamar las funciones de import importreporting por WS

        End Sub


#End Region

#Region "Private method"

        ''' <summary>
        ''' Creates an empty, unbound table whose columns are declared by hand; it has no NUM_DOC
        ''' column. String columns given a MaxLength make the DataTable reject longer values with an
        ''' ArgumentException when they are assigned.
        ''' </summary>
        Private Sub GetTable()
            Try
                Me.m_ImportCFDXMLTable = New DataTable("ImportCFDXMLTable")

                Dim NewColumn As DataColumn

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.DateTime")
                NewColumn.ColumnName = "CreationDate"
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.String")
                NewColumn.ColumnName = "CfdFileName"
                NewColumn.MaxLength = 1000
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.Boolean")
                NewColumn.ColumnName = "CFDStruct"
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.Boolean")
                NewColumn.ColumnName = "OriginalString"
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.Boolean")
                NewColumn.ColumnName = "Certificate"
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.Boolean")
                NewColumn.ColumnName = "Folios"
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.Boolean")
                NewColumn.ColumnName = "DigitalSeal"
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.Boolean")
                NewColumn.ColumnName = "BasicContent"
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.Boolean")
                NewColumn.ColumnName = "IsValid"
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.String")
                NewColumn.ColumnName = "ResultMessage"
                NewColumn.MaxLength = 4000
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.String")
                NewColumn.ColumnName = "Version"
                NewColumn.MaxLength = 50
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.Boolean")
                NewColumn.ColumnName = "Imported"
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.DateTime")
                NewColumn.ColumnName = "InvoiceDate"
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.String")
                NewColumn.ColumnName = "EmisorClave"
                NewColumn.MaxLength = 50
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.String")
                NewColumn.ColumnName = "EmisorRFC"
                NewColumn.MaxLength = 50
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.String")
                NewColumn.ColumnName = "EmisorRazonSocial"
                NewColumn.MaxLength = 300
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.String")
                NewColumn.ColumnName = "EmisorEmail"
                NewColumn.MaxLength = 500
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.String")
                NewColumn.ColumnName = "ReceptorRFC"
                NewColumn.MaxLength = 50
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.String")
                NewColumn.ColumnName = "ReceptorRazonSocial"
                NewColumn.MaxLength = 300
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.String")
                NewColumn.ColumnName = "Serie"
                NewColumn.MaxLength = 50
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.String")
                NewColumn.ColumnName = "Folio"
                NewColumn.MaxLength = 50
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.String")
                NewColumn.ColumnName = "UUID"
                NewColumn.MaxLength = 100
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.Decimal")
                NewColumn.ColumnName = "TotalAmount"
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.String")
                NewColumn.ColumnName = "Currency"
                NewColumn.MaxLength = 50
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.Boolean")
                NewColumn.ColumnName = "IsActive"
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.Boolean")
                NewColumn.ColumnName = "IsResultSent"
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.Boolean")
                NewColumn.ColumnName = "CFDDirection"
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.String")
                NewColumn.ColumnName = "FileName"
                NewColumn.MaxLength = 1000
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                ' CFDXMLString, TipoDeComprobante and Complemento get no MaxLength, so their
                ' length is unlimited.
                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.String")
                NewColumn.ColumnName = "CFDXMLString"
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.String")
                NewColumn.ColumnName = "TipoDeComprobante"
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.Int32")
                NewColumn.ColumnName = "AgrupacionId"
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

                NewColumn = New DataColumn
                NewColumn.DataType = System.Type.GetType("System.String")
                NewColumn.ColumnName = "Complemento"
                Me.m_ImportCFDXMLTable.Columns.Add(NewColumn)

            Catch ex As Exception
                ' Callers receive a plain Exception whose message is prefixed with the method
                ' name; the original exception is not attached as InnerException.
                Dim Msg As String = String.Format("CLS_ImportCFDXMLDAO.GetTable: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)

            End Try
        End Sub

        ''' <summary>
        ''' Loads every active row for one direction, with no row limit. The integer is formatted
        ''' straight into the SQL, e.g. direction 2 gives "... and CFDDirection = 2;".
        ''' </summary>
        Private Sub GetTable(ByVal CFDDirection As Integer)
            Try
                Dim strSelect As String = String.Format("select * from dbImportCFDXML where IsActive = 1 and CFDDirection = {0};", CFDDirection)

                Me.daImportCFDXML = New SqlClient.SqlDataAdapter(strSelect, Me.ConnectionString)

                Me.sqlCMDB = New SqlClient.SqlCommandBuilder(Me.daImportCFDXML)

                ' Bracket quoting lets generated commands use column names such as Certificate
                ' without clashing with SQL keywords.
                Me.sqlCMDB.QuotePrefix = "["
                Me.sqlCMDB.QuoteSuffix = "]"

                ' True makes parameter names follow column names. The clone is a separate command
                ' whose text can be extended without changing the command the builder keeps.
                Me.daImportCFDXML.InsertCommand = Me.sqlCMDB.GetInsertCommand(True).Clone
                ' SCOPE_IDENTITY returns the identity created by this INSERT in the same scope,
                ' which excludes identities produced by triggers.
                Me.daImportCFDXML.InsertCommand.CommandText = Me.daImportCFDXML.InsertCommand.CommandText _
                                                            + vbCrLf + "SET @Identity = SCOPE_IDENTITY()"

                ' Maps the output parameter to the NUM_DOC source column of the row being
                ' inserted.
                Dim CFDIdPar As New SqlClient.SqlParameter("@Identity", SqlDbType.Int, 0, "NUM_DOC")
                CFDIdPar.Direction = ParameterDirection.Output
                Me.daImportCFDXML.InsertCommand.Parameters.Add(CFDIdPar)
                ' With OutputParameters, the adapter copies @Identity into the new row's NUM_DOC
                ' after each insert, so inserted rows get their key without a refill.
                Me.daImportCFDXML.InsertCommand.UpdatedRowSource = UpdateRowSource.OutputParameters

                Me.daImportCFDXML.DeleteCommand = Me.sqlCMDB.GetDeleteCommand(True)
                Me.daImportCFDXML.UpdateCommand = Me.sqlCMDB.GetUpdateCommand(True)

                ' A new table replaces any earlier one, and its columns come from the query
                ' result.
                Me.m_ImportCFDXMLTable = New DataTable("ImportCFDXMLTable")

                ' Fills only when a global configuration exists and a connection string is set.
                If Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(Me.ConnectionString) Then
                    Me.daImportCFDXML.Fill(Me.m_ImportCFDXMLTable)
                End If


                ' Now is evaluated once, here, so every row added later gets this load-time
                ' timestamp unless the caller sets CreationDate.
                Me.m_ImportCFDXMLTable.Columns("CreationDate").DefaultValue = Now
                Me.m_ImportCFDXMLTable.Columns("IsActive").DefaultValue = True
                ' New rows default to direction 1 whatever direction was loaded.
                Me.m_ImportCFDXMLTable.Columns("CFDDirection").DefaultValue = 1

                ' Leaves the loaded rows Unchanged, so the next Update sends only edits made
                ' afterwards.
                Me.m_ImportCFDXMLTable.AcceptChanges()
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_ImportCFDXMLDAO.GetTable: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)

            End Try
        End Sub

        ''' <summary>
        ''' Reads the 1000 rows with the highest NUM_DOC. Pendientes selects active rows; any other
        ''' status selects rows whose Imported is 0 or NULL, since Isnull maps NULL to 0. For
        ''' example, Pendientes with direction 1 gives "select top 1000 * ... IsActive = 1 and
        ''' CFDDirection = 1 ORDER BY NUM_DOC DESC".
        ''' </summary>
        Private Sub GetTable(ByVal CFDDirection As Integer, ByVal ImportStatusCFD As eImportStatusCFD)
            Try
                Dim strSelect As String

                If ImportStatusCFD = eImportStatusCFD.Pendientes Then
                    strSelect = String.Format("select top 1000 * from dbImportCFDXML where IsActive = 1 and CFDDirection = {0} ORDER BY NUM_DOC DESC ;", CFDDirection)

                Else
                    strSelect = String.Format("select top 1000 * from dbImportCFDXML where Isnull(Imported,0) = 0 and CFDDirection = {0} ORDER BY NUM_DOC DESC ;", CFDDirection)

                End If


                Me.daImportCFDXML = New SqlClient.SqlDataAdapter(strSelect, Me.ConnectionString)

                Me.sqlCMDB = New SqlClient.SqlCommandBuilder(Me.daImportCFDXML)

                Me.sqlCMDB.QuotePrefix = "["
                Me.sqlCMDB.QuoteSuffix = "]"

                Me.daImportCFDXML.InsertCommand = Me.sqlCMDB.GetInsertCommand(True).Clone
                Me.daImportCFDXML.InsertCommand.CommandText = Me.daImportCFDXML.InsertCommand.CommandText _
                                                            + vbCrLf + "SET @Identity = SCOPE_IDENTITY()"

                Dim CFDIdPar As New SqlClient.SqlParameter("@Identity", SqlDbType.Int, 0, "NUM_DOC")
                CFDIdPar.Direction = ParameterDirection.Output
                Me.daImportCFDXML.InsertCommand.Parameters.Add(CFDIdPar)
                Me.daImportCFDXML.InsertCommand.UpdatedRowSource = UpdateRowSource.OutputParameters

                Me.daImportCFDXML.DeleteCommand = Me.sqlCMDB.GetDeleteCommand(True)
                Me.daImportCFDXML.UpdateCommand = Me.sqlCMDB.GetUpdateCommand(True)

                Me.m_ImportCFDXMLTable = New DataTable("ImportCFDXMLTable")
                ' Unlike the single-argument overload, this fills without checking the
                ' configuration or the connection string.
                Me.daImportCFDXML.Fill(Me.m_ImportCFDXMLTable)
                Me.m_ImportCFDXMLTable.Columns("CreationDate").DefaultValue = Now
                Me.m_ImportCFDXMLTable.Columns("IsActive").DefaultValue = True
                Me.m_ImportCFDXMLTable.Columns("CFDDirection").DefaultValue = 1

                Me.m_ImportCFDXMLTable.AcceptChanges()
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_ImportCFDXMLDAO.GetTable: {0} ", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)

            End Try
        End Sub

#End Region

#Region "Public methods"

        ''' <summary>
        ''' Sends the pending inserts, updates and deletes, then clears the table and refills it
        ''' with the stored SELECT. The count returned is the number of rows Update reports as
        ''' changed, e.g. 3 when two rows were edited and one added. After the refill, rows that no
        ''' longer match the filter disappear, such as rows now marked Imported in the
        ''' non-Pendientes mode. Changes made by other processes appear, and the TOP 1000 limit
        ''' applies again.
        ''' </summary>
        Public Function Update() As Integer
            Try
                Dim i As Integer
                i = Me.daImportCFDXML.Update(Me.ImportCFDXMLTable)
                ' Clear removes the rows but keeps the columns and their default values for the
                ' refill.
                Me.ImportCFDXMLTable.Clear()
                Me.daImportCFDXML.Fill(Me.ImportCFDXMLTable)
                Return i

            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_ImportCFDXMLDAO.Update: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)

            End Try
        End Function

        ''' <summary>
        ''' Same write as Update but without a refill. The adapter accepts changes on each row it
        ''' saves, and inserted rows keep the NUM_DOC returned by the output parameter.
        ''' </summary>
        Public Function UpdateOnly() As Integer
            Try
                Return Me.daImportCFDXML.Update(Me.ImportCFDXMLTable)

            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_ImportCFDXMLDAO.UpdateOnly: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)

            End Try
        End Function

        ''' <summary>
        ''' Returns the validation columns under Spanish aliases for the rows with this UUID. The
        ''' result can have zero rows, or several if the UUID is stored more than once.
        ''' </summary>
        Public Function GetImportCFDtable(ByVal UUID As String) As DataTable
            Dim dt As DataTable
            Try
                ' A Nothing UUID becomes an empty string, and single quotes are doubled to keep
                ' the value a literal, e.g. ab'c becomes WHERE UUID = 'ab''c'.
                Dim CmdSQL As String = String.Format("select CFDStruct as EstructuraCFD, OriginalString as CadenaOriginal, [Certificate] as certificado, DigitalSeal as SelloDigital, BasicContent as ContenidoBasico, TotalAmount as Total, IsValid as EsValido, ResultMessage as Mensaje, Complemento as [Complemento] from dbImportCFDXML WHERE UUID = '{0}'", If(UUID, "").Replace("'", "''"))
                dt = SqlHelper.ExecuteDatatable(CmdSQL, Me.ConnectionString)
            Catch ex As Exception
                ' Only the message is passed on; the original exception type is not kept.
                Throw New Exception(ex.Message)
            End Try
            Return dt
        End Function

#End Region

#Region "Private methods"
        ''' <summary>
        ''' Runs the SQL script stored in the project resources against the system connection string
        ''' and discards the affected-row count. The body sets no return value, so callers get the
        ''' Boolean default False even on success, and failure shows only as an exception.
        ''' </summary>
        Public Shared Function CreateImportCFDXMLTable() As Boolean

            Try

                Dim cmdSql As String
                cmdSql = My.Resources.CreateImportingReportTable

                Dim result As Integer = SqlHelper.ExecuteNonQuery(cmdSql, [GLOBAL].CONFIG.SystemConnectionString)

            Catch ex As Exception
                Dim Msg As String = String.Format("ImportCFDXMLDAO.CreateImportCFDXMLTable: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)

            End Try

        End Function

        ''' <summary>
        ''' Queries the system connection string rather than the instance's, which is why this is
        ''' shared. Only rows with a positive NUM_DOC are returned.
        ''' </summary>
        Public Shared Function GetImportCFDXMLTableByUUID(ByVal uuid As String) As DataTable

            Try

                Dim cmdSql As String
                ' A Nothing uuid becomes an empty string, and single quotes are doubled, as in
                ' GetImportCFDtable.
                cmdSql = String.Format("SELECT * FROM dbImportCFDXML WHERE NUM_DOC>0 AND UUID='{0}'", If(uuid, "").Replace("'", "''"))


                Return SqlHelper.ExecuteDatatable(cmdSql, [GLOBAL].CONFIG.SystemConnectionString)

            Catch ex As Exception
                Dim Msg As String = String.Format("ImportCFDXMLDAO.GetImportCFDXMLTableByUUID: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)

            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Reads the NavisionCfg book, whose header table name is resolved at run time on each call.
    ''' </summary>
    Public Class CLS_XMLNavisionDAO
        Inherits CLS_BaseDataObject
        ''' <summary>
        ''' Book key passed to CLS_MAESTRA.GetHeaderTableName to find the physical header table.
        ''' </summary>
        Public Const BookName As String = "NavisionCfg"

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Returns the num_doc of a row with num_doc &gt; 0, or 0 when there is none. Without ORDER
        ''' BY, which row comes back when several exist isn't fixed by the query.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Try
                Dim oBookManager As New CLS_MAESTRA
                oBookManager.ConnectionString = Me.ConnectionString
                Dim sTableName As String = oBookManager.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(sTableName) Then
                    Dim oSql As New Text.StringBuilder
                    ' The table name is placed into the SQL text as returned by CLS_MAESTRA. The
                    ' if exists branch makes the batch return 0 instead of no row, so CInt gets a
                    ' value.
                    oSql.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", sTableName))
                    oSql.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", sTableName))
                    oSql.AppendLine("else")
                    oSql.AppendLine("select 0;")

                    Return CInt(SqlHelper.ExecuteScalar(oSql.ToString, Me.ConnectionString))
                Else
                    ' Caught below and rethrown with a prefix, so the caller sees
                    ' "CLS_XMLNavisionDAO.GetDocumentId: No pude encontrar la tabla de encabezado
                    ' del book NavisionCfg".
                    Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_XMLNavisionDAO.GetDocumentId: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)

            End Try
        End Function

        ''' <summary>
        ''' Starts from a fresh info object, so fields missing from the row keep the object's
        ''' initial values.
        ''' </summary>
        Public Function NavisionConfiguration() As EntityObjects.Interfaces.CLS_XMLNavisionInfo
            Return Me.NavisionConfiguration(New EntityObjects.Interfaces.CLS_XMLNavisionInfo)
        End Function

        ''' <summary>
        ''' Fills the object passed in and returns that same instance. Columns that hold NULL leave
        ''' the matching property unchanged, and if no row has num_doc &gt; 0 the object comes back
        ''' untouched.
        ''' </summary>
        Public Function NavisionConfiguration(ByVal NavisionConfigurationInfo As EntityObjects.Interfaces.CLS_XMLNavisionInfo) As EntityObjects.Interfaces.CLS_XMLNavisionInfo
            Dim sSql As String = ""
            Try
                Dim ds As DataTable
                Dim oBookManager As New CLS_MAESTRA
                oBookManager.ConnectionString = Me.ConnectionString
                Dim sTableName As String = oBookManager.GetHeaderTableName(BookName)

                If String.IsNullOrEmpty(sTableName) Then
                    Throw New Exception(String.Format("No existe book {0}...", BookName))
                End If

                ' Only the first row is read, and the table name comes from CLS_MAESTRA as in
                ' GetDocumentId.
                sSql = String.Format("Select Top 1 * from {0} where (num_doc > 0);", sTableName)
                ds = SqlHelper.ExecuteDatatable(sSql, Me.ConnectionString)

                If Not ds Is Nothing And ds.Rows.Count > 0 Then
                    Dim oIb As DataRow = ds.Rows(0)
                    With NavisionConfigurationInfo
                        If Not IsDBNull(oIb("CondicionesPago")) Then .CondicionesPago = CStr(oIb("CondicionesPago"))
                        If Not IsDBNull(oIb("MetodoPago")) Then .MetodoPago = CStr(oIb("MetodoPago"))
                        If Not IsDBNull(oIb("FormaPago")) Then .FormaPago = CStr(oIb("FormaPago"))
                        If Not IsDBNull(oIb("Serie")) Then .Serie = CStr(oIb("Serie"))
                        ' ISHPorciento and Paridad are converted without a DBNull check, so a NULL
                        ' in either raises InvalidCastException, which reaches the caller.
                        .ISHPorciento = CDbl(oIb("ISHPorciento"))
                        .Paridad = CDbl(oIb("Paridad"))
                        ' The SucursalId column feeds the Sucursal property.
                        If Not IsDBNull(oIb("SucursalId")) Then .Sucursal = CInt(oIb("SucursalId"))

                        If Not IsDBNull(oIb("DirectorioDeEntrada")) Then .DirectorioEntrada = CStr(oIb("DirectorioDeEntrada"))
                        If Not IsDBNull(oIb("DirectorioDeSalida")) Then .DirectorioSalida = CStr(oIb("DirectorioDeSalida"))

                    End With
                End If

                Return NavisionConfigurationInfo

            Catch ex As Exception
                ' Rethrows the same exception object with no method-name prefix, unlike
                ' GetDocumentId.
                Throw ex
            End Try
        End Function
    End Class


End Namespace
