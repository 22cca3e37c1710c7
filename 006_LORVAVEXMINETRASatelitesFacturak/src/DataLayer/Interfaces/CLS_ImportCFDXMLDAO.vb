' Loads rows of the dbImportCFDXML table into an in-memory DataTable and writes edits back through
' a SqlDataAdapter whose commands a SqlCommandBuilder generates. The constructors pick one of
' three GetTable overloads, which set up the adapter and table that Update and UpdateOnly later
' share. One overload instead builds the column set by hand with no adapter behind it. Each
' constructor that builds a table also adds one blank row to ProgressTable. The two shared
' functions query by UUID on their own and need no instance setup.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFDI.Enums
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Namespace DataLayer.Interfaces
    Public Class CLS_ImportCFDXMLDAO : Inherits CLS_BaseDataObject
        ''' <summary>
        ''' The adapter is set only by the database-backed GetTable overloads, and Update and
        ''' UpdateOnly rely on it being set.
        ''' </summary>
        Private daImportCFDXML As SqlClient.SqlDataAdapter
        ''' <summary>
        ''' The builder stays tied to the adapter, and its SELECT is the source of the generated
        ''' insert, update and delete commands.
        ''' </summary>
        Private sqlCMDB As SqlClient.SqlCommandBuilder
        Private m_ImportCFDXMLTable As DataTable
        Public Property ImportCFDXMLTable As DataTable
            Get
                Return m_ImportCFDXMLTable
            End Get
            Set(value As DataTable)
                m_ImportCFDXMLTable = value
            End Set
        End Property
        Public Property ProgressTable As PROCNASA.Data.GeneralTables.ProgressTableDataTable
        ''' <summary>
        ''' The enum is cast to Integer and formatted straight into the SELECT text, and the
        ''' inherited ConnectionString is used as it stands at construction.
        ''' </summary>
        Public Sub New(ByVal CFDDirection As CLS_ComprobanteInfo.eCFDDirection)
            Call GetTable(CInt(CFDDirection))
            Me.ProgressTable = New PROCNASA.Data.GeneralTables.ProgressTableDataTable
            Me.ProgressTable.Rows.Add(ProgressTable.NewRow())
        End Sub

        Public Sub New(ByVal CFDDirection As CLS_ComprobanteInfo.eCFDDirection, IsWs As Boolean)
            ' This path builds the columns in memory only, so nothing is read from the database
            ' and no adapter exists for Update or UpdateOnly.
            Call GetTable()
            Me.ProgressTable = New PROCNASA.Data.GeneralTables.ProgressTableDataTable
            Me.ProgressTable.Rows.Add(ProgressTable.NewRow())
        End Sub
        Public Sub New(ByVal CFDDirection As CLS_ComprobanteInfo.eCFDDirection, ImportStatusCFD As eImportStatusCFD)
            Call GetTable(CInt(CFDDirection), ImportStatusCFD)
            Me.ProgressTable = New PROCNASA.Data.GeneralTables.ProgressTableDataTable
            Me.ProgressTable.Rows.Add(ProgressTable.NewRow())
        End Sub

        Public Sub New(ByVal CFDDirection As CLS_ComprobanteInfo.eCFDDirection, ImportStatusCFD As eImportStatusCFD, Connstring As String)
            ' ConnectionString must be assigned before GetTable, because the adapter is built with
            ' it and Fill opens it.
            ConnectionString = Connstring
            Call GetTable(CInt(CFDDirection), ImportStatusCFD)
            Me.ProgressTable = New PROCNASA.Data.GeneralTables.ProgressTableDataTable
            Me.ProgressTable.Rows.Add(ProgressTable.NewRow())
        End Sub

        ''' <summary>
        ''' Leaves the table, adapter and ProgressTable as Nothing, so they must be set before use.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Builds each column by hand in a fixed order. The DataTable enforces MaxLength on the
        ''' string columns, so assigning a longer string to CfdFileName (limit 1000) or
        ''' ResultMessage (4000) raises an error.
        ''' </summary>
        Private Sub GetTable()
            Try
                m_ImportCFDXMLTable = New DataTable("ImportCFDXMLTable")
                Dim column As New DataColumn()
                ' Create Creation Date Column
                column.DataType = System.Type.GetType("System.DateTime")
                column.ColumnName = "CreationDate"
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.String")
                column.ColumnName = "CfdFileName"
                column.MaxLength = 1000
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.Boolean")
                column.ColumnName = "CFDStruct"
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.Boolean")
                column.ColumnName = "OriginalString"
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.Boolean")
                column.ColumnName = "Certificate"
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.Boolean")
                column.ColumnName = "Folios"
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.Boolean")
                column.ColumnName = "DigitalSeal"
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.Boolean")
                column.ColumnName = "BasicContent"
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.Boolean")
                column.ColumnName = "IsValid"
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.String")
                column.ColumnName = "ResultMessage"
                column.MaxLength = 4000
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.String")
                column.ColumnName = "Version"
                column.MaxLength = 50
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.Boolean")
                column.ColumnName = "Imported"
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.DateTime")
                column.ColumnName = "InvoiceDate"
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.String")
                column.ColumnName = "EmisorClave"
                column.MaxLength = 50
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.String")
                column.ColumnName = "EmisorRFC"
                column.MaxLength = 50
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.String")
                column.ColumnName = "EmisorRazonSocial"
                column.MaxLength = 300
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.String")
                column.ColumnName = "EmisorEmail"
                column.MaxLength = 500
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.String")
                column.ColumnName = "ReceptorRFC"
                column.MaxLength = 50
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.String")
                column.ColumnName = "ReceptorRazonSocial"
                column.MaxLength = 300
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.String")
                column.ColumnName = "Serie"
                column.MaxLength = 50
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.String")
                column.ColumnName = "Folio"
                column.MaxLength = 50
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.String")
                column.ColumnName = "UUID"
                column.MaxLength = 100
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.Decimal")
                column.ColumnName = "TotalAmount"
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.String")
                column.ColumnName = "Currency"
                column.MaxLength = 50
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.Boolean")
                column.ColumnName = "IsActive"
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.Boolean")
                column.ColumnName = "IsResultSent"
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.Boolean")
                column.ColumnName = "CFDDirection"
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.String")
                column.ColumnName = "FileName"
                column.MaxLength = 1000
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.String")
                column.ColumnName = "CFDXMLString"
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.String")
                column.ColumnName = "TipoDeComprobante"
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.Int32")
                column.ColumnName = "AgrupacionId"
                m_ImportCFDXMLTable.Columns.Add(column)
                column = New DataColumn()
                column.DataType = System.Type.GetType("System.String")
                column.ColumnName = "Complemento"
                m_ImportCFDXMLTable.Columns.Add(column)
            Catch ex As Exception
                ' Every handler here wraps the error in a plain Exception whose message starts
                ' with the method name, so callers see the message text but not the original
                ' exception type.
                Dim strError As String = String.Format("CLS_ImportCFDXMLDAO.GetTable: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try
        End Sub

        ''' <summary>
        ''' Loads all active rows for one direction. The insert, update and delete commands are
        ''' derived from this SELECT, so the result needs a key column for the builder to produce
        ''' them.
        ''' </summary>
        Private Sub GetTable(CFDDirection As Integer)
            Try
                Dim strSQL As String = String.Format("select * from dbImportCFDXML where IsActive = 1 and CFDDirection = {0};", CFDDirection)
                daImportCFDXML = New SqlClient.SqlDataAdapter(strSQL, ConnectionString)
                sqlCMDB = New SqlClient.SqlCommandBuilder(daImportCFDXML)
                ' Bracket quoting lets the generated SQL use column names that clash with
                ' keywords, such as Certificate.
                sqlCMDB.QuotePrefix = "["
                sqlCMDB.QuoteSuffix = "]"
                ' GetInsertCommand(True) names parameters after the columns. The command is cloned
                ' so that changing its text does not alter the command the builder caches.
                daImportCFDXML.InsertCommand = sqlCMDB.GetInsertCommand(True).Clone
                ' SCOPE_IDENTITY() is appended to the same batch, so the new identity is read in
                ' the scope of that INSERT.
                daImportCFDXML.InsertCommand.CommandText = String.Format("{0}{1}SET @Identity = SCOPE_IDENTITY()", daImportCFDXML.InsertCommand.CommandText, vbNewLine)
                ' The output parameter maps to the NUM_DOC source column with size 0, since Int
                ' needs no length.
                Dim paramNumDoc As New SqlParameter("@Identity", SqlDbType.Int, 0, "NUM_DOC")
                paramNumDoc.Direction = ParameterDirection.Output
                daImportCFDXML.InsertCommand.Parameters.Add(paramNumDoc)
                ' After each inserted row, the adapter copies @Identity into that row's NUM_DOC. A
                ' row added on the client then carries its real key, which later updates or
                ' deletes of the same row need.
                daImportCFDXML.InsertCommand.UpdatedRowSource = UpdateRowSource.OutputParameters
                ' These commands use the builder's default concurrency check: the WHERE clause
                ' compares the original values. A row changed in the database since it was loaded
                ' matches nothing, and the adapter raises DBConcurrencyException.
                daImportCFDXML.DeleteCommand = sqlCMDB.GetDeleteCommand(True)
                daImportCFDXML.UpdateCommand = sqlCMDB.GetUpdateCommand(True)
                m_ImportCFDXMLTable = New DataTable("ImportCFDXMLTable")
                ' Fill runs only when the global configuration exists and a connection string is
                ' set.
                If PROCNASA.[GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
                    daImportCFDXML.Fill(m_ImportCFDXMLTable)
                End If
                ' Now is read once, when the table loads, so every row added later gets that same
                ' CreationDate. For example, rows added an hour after loading still carry the load
                ' time.
                m_ImportCFDXMLTable.Columns("CreationDate").DefaultValue = Now
                m_ImportCFDXMLTable.Columns("IsActive").DefaultValue = True
                m_ImportCFDXMLTable.Columns("CFDDirection").DefaultValue = 1
                ' Marks the loaded rows Unchanged, so the next Update sends only edits made after
                ' this point.
                m_ImportCFDXMLTable.AcceptChanges()
            Catch ex As Exception
                Dim strError As String = String.Format("CLS_ImportCFDXMLDAO.GetTable: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try
        End Sub

        ''' <summary>
        ''' With ALL, it loads active rows. Otherwise it loads rows whose Imported is null or 0,
        ''' whatever their IsActive. Either way it keeps only the 1000 highest NUM_DOC values, so
        ''' with 1500 pending rows the oldest 500 are not loaded.
        ''' </summary>
        Private Sub GetTable(CFDDirection As Integer, ImportStatusCFD As eImportStatusCFD)
            Try
                Dim strSQL As String
                If ImportStatusCFD = eImportStatusCFD.ALL Then
                    strSQL = String.Format("select top 1000 * from dbImportCFDXML where IsActive = 1 and CFDDirection = {0} ORDER BY NUM_DOC DESC ;", CFDDirection)
                Else
                    strSQL = String.Format("select top 1000 * from dbImportCFDXML where Isnull(Imported,0) = 0 and CFDDirection = {0} ORDER BY NUM_DOC DESC ;", CFDDirection)
                End If
                daImportCFDXML = New SqlClient.SqlDataAdapter(strSQL, ConnectionString)
                sqlCMDB = New SqlClient.SqlCommandBuilder(daImportCFDXML)
                sqlCMDB.QuotePrefix = "["
                sqlCMDB.QuoteSuffix = "]"
                daImportCFDXML.InsertCommand = sqlCMDB.GetInsertCommand(True).Clone
                daImportCFDXML.InsertCommand.CommandText = String.Format("{0}{1}SET @Identity = SCOPE_IDENTITY()", daImportCFDXML.InsertCommand.CommandText, vbNewLine)
                Dim paramNumDoc As New SqlParameter("@Identity", SqlDbType.Int, 0, "NUM_DOC")
                paramNumDoc.Direction = ParameterDirection.Output
                daImportCFDXML.InsertCommand.Parameters.Add(paramNumDoc)
                daImportCFDXML.InsertCommand.UpdatedRowSource = UpdateRowSource.OutputParameters
                daImportCFDXML.DeleteCommand = sqlCMDB.GetDeleteCommand(True)
                daImportCFDXML.UpdateCommand = sqlCMDB.GetUpdateCommand(True)
                m_ImportCFDXMLTable = New DataTable("ImportCFDXMLTable")
                ' Unlike the single-argument overload, this Fill always runs.
                daImportCFDXML.Fill(m_ImportCFDXMLTable)
                m_ImportCFDXMLTable.Columns("CreationDate").DefaultValue = Now
                m_ImportCFDXMLTable.Columns("IsActive").DefaultValue = True
                m_ImportCFDXMLTable.Columns("CFDDirection").DefaultValue = 1
                m_ImportCFDXMLTable.AcceptChanges()
            Catch ex As Exception
                Dim strError As String = String.Format("CLS_ImportCFDXMLDAO.GetTable: {0} ", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try
        End Sub

        ''' <summary>
        ''' Sends pending inserts, updates and deletes, then clears the table and refills it with
        ''' the same filtered SELECT. Rows edited out of the filter disappear after the refill. For
        ''' example, in pending mode, a row whose Imported was set to 1 is no longer in the table.
        ''' The return value is the number of rows the adapter reports as affected.
        ''' </summary>
        Public Function Update() As Integer
            Try
                Update = daImportCFDXML.Update(ImportCFDXMLTable)
                ' Clear removes the rows but keeps the columns and their DefaultValues, so Fill
                ' adds rows into the existing schema.
                ImportCFDXMLTable.Clear()
                daImportCFDXML.Fill(ImportCFDXMLTable)
            Catch ex As Exception
                Dim strError As String = String.Format("CLS_ImportCFDXMLDAO.Update: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try
        End Function

        ''' <summary>
        ''' Writes changes without refilling, so the table keeps its current rows. Inserted rows
        ''' still receive their NUM_DOC through the output parameter.
        ''' </summary>
        Public Function UpdateOnly() As Integer
            Try
                Return daImportCFDXML.Update(ImportCFDXMLTable)
            Catch ex As Exception
                Dim strError As String = String.Format("CLS_ImportCFDXMLDAO.UpdateOnly: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try
        End Function

        ''' <summary>
        ''' Returns the validation flags, total and message for one UUID under Spanish aliases. It
        ''' uses this instance's ConnectionString, not the global one. A null UUID is sent as an
        ''' empty string, so it only matches rows whose UUID is empty. No match gives an empty table
        ''' with the aliased columns.
        ''' </summary>
        Public Function GetImportCFDtable(UUID As String) As DataTable
            Try
                Dim dt As New DataTable
                Using da As New SqlClient.SqlDataAdapter("select CFDStruct as EstructuraCFD, OriginalString as CadenaOriginal, [Certificate] as certificado, DigitalSeal as SelloDigital, BasicContent as ContenidoBasico, TotalAmount as Total, IsValid as EsValido, ResultMessage as Mensaje, Complemento as [Complemento] from dbImportCFDXML WHERE UUID = @UUID", ConnectionString)
                    da.SelectCommand.Parameters.AddWithValue("@UUID", If(UUID, String.Empty))
                    da.Fill(dt)
                End Using
                Return dt
            Catch ex As Exception
                ' Only the message is kept; the original exception type is not passed on.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Runs a SQL script stored in the project resources against the global system connection.
        ''' It returns True on success and otherwise throws, so it never returns False.
        ''' </summary>
        Public Shared Function CreateImportCFDXMLTable() As Boolean
            Try
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(My.Resources.CreateImportingReportTable, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
                Return True
            Catch ex As Exception
                Dim strError As String = String.Format("ImportCFDXMLDAO.CreateImportCFDXMLTable: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try
        End Function

        ''' <summary>
        ''' Shared, so it needs no constructed instance. It uses the global system connection string
        ''' and skips rows whose NUM_DOC is not above 0. A null uuid is sent as an empty string.
        ''' </summary>
        Public Shared Function GetImportCFDXMLTableByUUID(uuid As String) As DataTable
            Try
                Dim dt As New DataTable
                Using da As New SqlClient.SqlDataAdapter("SELECT * FROM dbImportCFDXML WHERE NUM_DOC>0 AND UUID=@UUID", PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
                    da.SelectCommand.Parameters.AddWithValue("@UUID", If(uuid, String.Empty))
                    da.Fill(dt)
                End Using
                Return dt
            Catch ex As Exception
                Dim strError As String = String.Format("ImportCFDXMLDAO.GetImportCFDXMLTableByUUID: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try
        End Function
    End Class
End Namespace
