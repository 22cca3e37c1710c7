' Imports one or more invoice XML files into the database. A configured loader reads the files
' into a DataSet keyed by book name, and standard columns are added to each mapped table. One SQL
' transaction then removes rows for UUIDs that already exist, renumbers each table's NUM_DOC and
' link columns from the destination folios, bulk-inserts the tables and advances the folios. After
' the commit, the additional catalog books that the loader collected (clients, suppliers,
' employees, products) are deduplicated and copied into temporary tables, then moved by a stored
' procedure, each on its own connection. The "Zalrevik" field map loaded at construction decides
' which tables are handled and in what order, and the shared Message object carries progress to
' OnProgressChange handlers.
Imports System.Data.SqlClient
Imports ImportCore.Loader
Imports ImportCore.Import
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace Business.Zalrevik
    ''' <summary>
    ''' Every DAL and BAL it creates shares one connection string. A new SqlConnection is opened for
    ''' the main import and another for each additional book; none is kept open between calls.
    ''' </summary>
    Public Class CLS_ImportationBAL

        ''' <summary>
        ''' Given to each DAL and BAL built here, and used to open the SqlConnections in ImportBulk
        ''' and ImportAditionalBooks.
        ''' </summary>
        Private ReadOnly _connectionString As String
        ''' <summary>
        ''' Turns book names such as gMaestra or gImpuestoProducto into their physical header or
        ''' detail table names.
        ''' </summary>
        Private ReadOnly _maestraDAL As CLS_MAESTRA
        ''' <summary>
        ''' Runs the folio reads, the UUID deletions, the bulk inserts and the stored procedure.
        ''' Every call that gets a transaction runs inside ImportBulk's transaction.
        ''' </summary>
        Private ReadOnly _importationDAL As CLS_ImportationDAL
        ''' <summary>
        ''' Each entry pairs a loaded table name (BookOrigen) with a destination book (BookDestino).
        ''' AddStandardFields, CalculateAndAssignIds and BulkInsertTables all look tables up by
        ''' BookOrigen.
        ''' </summary>
        Private ReadOnly _importationMapFields As List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_FieldsImport_Info)

        ''' <summary>
        ''' Raised once before the import starts and once before each table is saved. The same
        ''' Message instance is passed every time, with its Title changed in place.
        ''' </summary>
        Public Event OnProgressChange(ByVal Message As ImportMessagesDto)
        ''' <summary>
        ''' Also handed to the loader as ImportMessage, so the loader and this class write into one
        ''' object.
        ''' </summary>
        Public Property Message As New ImportMessagesDto
        ''' <summary>
        ''' Uses the global system connection string.
        ''' </summary>
        Sub New()
            Me.New(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        End Sub
        ''' <summary>
        ''' There is no Try here, so a failure while reading the field map reaches whoever
        ''' constructs the object.
        ''' </summary>
        Sub New(ByVal connectionString As String)
            _connectionString = connectionString
            _maestraDAL = New CLS_MAESTRA With {.ConnectionString = _connectionString}
            _importationDAL = New CLS_ImportationDAL(_connectionString)
            ' The field map for "Zalrevik" is loaded once, at construction. Its order controls the
            ' order in which tables are renumbered and inserted.
            _importationMapFields = New BusinessLayer.CLS_FieldsImport_BAL(_connectionString).GetFieldsByProduct("Zalrevik")
        End Sub


        ''' <summary>
        ''' Optional. When set, its ErrorFolder replaces the configured import error path before the
        ''' loader settings are built.
        ''' </summary>
        Dim _WebFolder As Dto.WebFolderDto
        Public Property WebFolder As Dto.WebFolderDto
            Get
                Return _WebFolder
            End Get
            Set(ByVal value As Dto.WebFolderDto)
                _WebFolder = value
            End Set
        End Property

        ''' <summary>
        ''' Wraps the single file in a list. The list overload catches its own errors and returns
        ''' them as text, so this Catch only sees failures from building the list.
        ''' </summary>
        Public Function Start(ByVal fileName As String) As String
            Try
                Dim fileList As New List(Of String)
                fileList.Add(fileName)
                Return Start(fileList)
            Catch ex As Exception
                Throw New Exception($"Start: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' Returns an empty string on success, otherwise the joined error messages. A failure while
        ''' loading or in ImportBulk ends the method before the additional books are tried. A
        ''' failure among the additional books does not undo the main import, which is already
        ''' committed.
        ''' </summary>
        Public Function Start(ByVal filesToImport As List(Of String)) As String
            Dim exceptionString As String = String.Empty

            Try

                ' The loader must be fully configured before Load is called, because its master
                ' query and settings decide which UUIDs are skipped and which catalogs are
                ' collected.
                Dim loaderDataSet As LoaderDataSet = GetConfiguredLoaderDataSet()
                Dim dsToImport As DataSet = loaderDataSet.Load(filesToImport)

                ' Must run before ImportBulk so that CVE_BLOQ and FHA_ALTA exist when the tables
                ' are bulk-copied.
                dsToImport = AddStandardFields(dsToImport)
                ' An empty table stands in when the loader found no existing UUIDs, so
                ' DeleteExistingUUIDs sees zero rows and deletes nothing.
                Dim dtUUIDsExistentes As New DataTable
                If loaderDataSet.dtUUIDsExistentes IsNot Nothing Then
                    dtUUIDsExistentes = loaderDataSet.dtUUIDsExistentes
                End If

                ' Deletion, renumbering and insertion commit or roll back together.
                ImportBulk(dsToImport, dtUUIDsExistentes)

                ' Runs only after the commit, on separate connections and outside the transaction.
                Dim newExceptions As String = ImportAditionalBooks(loaderDataSet.GetDsAditionals())
                exceptionString += newExceptions

            Catch ex As Exception
                ' The message is added to the returned text and also written to the console.
                ' Nothing is rethrown to the caller.
                exceptionString += ex.Message
                Console.WriteLine(ex.Message)
            End Try

            Return exceptionString
        End Function

        ''' <summary>
        ''' The order matters: settings first, then the master query on the gMaestra header table
        ''' and its UUID column, and InitConfig last. Any failure is rethrown with this method's
        ''' name as a prefix.
        ''' </summary>
        Private Function GetConfiguredLoaderDataSet() As LoaderDataSet
            Try
                Dim loaderDataSet As New LoaderDataSet(_connectionString) With {.ImportMessage = Message}

                Dim validaNETConfig As CLS_GeneralConfigInfo = GetValidaNETConfig()

                ' Changes the config object in memory only, just before it is copied into the
                ' loader settings.
                If _WebFolder IsNot Nothing Then validaNETConfig.ImportErrorPath = _WebFolder.ErrorFolder

                Dim importationConfig As LoaderSettingsDto = GetImportationConfig(validaNETConfig)


                loaderDataSet.SetConfigImport(importationConfig)

                ' ' ' Seteando el Query maestro con el que se van a obtener los 
                ' ' ' Datos existentes tanto para las validaciones como para 
                ' ' ' Obtener los UUID que se van a omitir

                Dim MaestraTableName As String = _maestraDAL.GetHeaderTableName("gMaestra")

                loaderDataSet.SetLoaderQuery(_connectionString, MaestraTableName, "UUID")
                loaderDataSet.InitConfig()
                Return loaderDataSet
            Catch ex As Exception
                Throw New Exception($"GetConfiguredLoaderDataSet: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' Reads the general configuration, which holds the auto-import flags, the error path and
        ''' the date type.
        ''' </summary>
        Private Function GetValidaNETConfig() As CLS_GeneralConfigInfo
            Dim generalConfigBal As New CLS_GeneralConfigBAL
            Return generalConfigBal.GetGeneralConfig()
        End Function
        ''' <summary>
        ''' Sets up an UploadXml import that keeps the files and overwrites, with request id 0. The
        ''' auto-import flags from the general config decide which catalog books the loader gathers
        ''' into its additional DataSet. The user comes from the global login and the RFC from the
        ''' company record.
        ''' </summary>
        Private Function GetImportationConfig(ByVal validaNETConfig As CLS_GeneralConfigInfo) As LoaderSettingsDto
            Dim companiaDto As CLS_CompaniaInfo = (New CLS_CompaniaBAL).GetCompaniaInfo

            Return New LoaderSettingsDto With {
                                                .ImportType = TypesEnums.TypeImport.UploadXml,
                                                .KeepFiles = True,
                                                .Overwrite = True,
                                                .SolicitudId = 0,
                                                .IdSolicitud = "0",
                                                .Clients = validaNETConfig.AutoImportClient,
                                                .Suppliers = validaNETConfig.AutoImportSupplier,
                                                .Employees = validaNETConfig.AutoImportTrabajador,
                                                .Products = validaNETConfig.AutoImportProducts,
                                                .ProductSuppliers = validaNETConfig.AutoImportSupplierProducts,
                                                .ProductEmployees = validaNETConfig.AutoImportTrabajadorProducts,
                                                .FolderErrorsDefault = validaNETConfig.ImportErrorPath,
                                                .TipoFecha = validaNETConfig.TipoFecha,
                                                .User = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login,
                                                .RFCCompany = companiaDto.Rfc,
                                                .Aroupings = GetGroups()
                                            }

        End Function
        ''' <summary>
        ''' Turns the default groupings into AroupingsDto items. A Nothing or empty result gives an
        ''' empty list. ReaderGroups is typed Object, so Count and the loop are late-bound.
        ''' </summary>
        Private Function GetGroups() As List(Of AroupingsDto)
            Try

                Dim Grupos As New List(Of AroupingsDto)
                Dim ReaderGroups As Object = New CLS_AgrupacionesBAL() With {.ConnectionString = _connectionString}.GetAgreupacionesDefault()
                ' When ReaderGroups is Nothing, the comparison with ?. yields Nothing, which the
                ' If treats as false.
                If ReaderGroups?.Count > 0 Then
                    For Each item As CLS_AgrupacionesInfo In ReaderGroups
                        Dim AroupingsDto As New AroupingsDto() With {
                            .Id = item.Id,
                            .Name = item.Nombre,
                            .Source = item.Origen,
                            .TypeCFDI = item.TipoComprobante
                        }
                        Grupos.Add(AroupingsDto)
                    Next
                End If
                Return Grupos
            Catch ex As Exception
                Throw New Exception($"GetGroups: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' For each mapped table present in the DataSet, the CVE_BLOQ and FHA_ALTA columns are
        ''' replaced with new ones. Their DefaultValue fills the table's rows, including rows
        ''' already loaded. Tables not in the map are left unchanged.
        ''' </summary>
        Private Function AddStandardFields(ByVal dataToImport As DataSet) As DataSet
            Try
                Dim bookBal As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                For Each item As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_FieldsImport_Info In _importationMapFields
                    Dim dataTable As DataTable = dataToImport.Tables(item.BookOrigen)
                    If dataTable IsNot Nothing Then

                        ' The old column is removed first because adding a column whose name
                        ' already exists would throw.
                        If dataTable.Columns.Contains("CVE_BLOQ") Then dataTable.Columns.Remove("CVE_BLOQ")
                        ' CVE_BLOQ carries the Id of the destination book, so every row of the
                        ' table gets the same book id.
                        dataTable.Columns.Add(New DataColumn With {
                                            .ColumnName = "CVE_BLOQ",
                                            .DataType = GetType(Integer),
                                            .DefaultValue = bookBal.GetBook(item.BookDestino)?.Id
                                     })

                        ' Date.Now is read once per table when the column is built, so all rows of
                        ' a table share one timestamp, while different tables may differ slightly.
                        If dataTable.Columns.Contains("FHA_ALTA") Then dataTable.Columns.Remove("FHA_ALTA")
                        dataTable.Columns.Add(New DataColumn With {
                                            .ColumnName = "FHA_ALTA",
                                            .DataType = GetType(Date),
                                            .DefaultValue = Date.Now
                             })
                    End If
                Next

                Return dataToImport

            Catch ex As Exception
                Throw New Exception($"AddStandardFields: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' The "timeout=999" appended to the connection string sets the connect timeout in seconds.
        ''' It does not set a command timeout.
        ''' </summary>
        Private Sub ImportBulk(ByVal dataSet As DataSet, ByVal dtUUIDsExistentes As DataTable)
            Dim connection As New SqlConnection($"{_connectionString}; timeout=999")
            Dim sqlTransaction As SqlTransaction = Nothing

            Try
                Dim invoiceDetailBal As New CLS_gMaestraBAL
                Dim productTaxTableName As String = _maestraDAL.GetHeaderTableName("gImpuestoProducto")
                connection.Open()
                ' One ReadCommitted transaction covers the UUID deletion, the folio reads and the
                ' inserts. If any step fails, all of them are undone.
                sqlTransaction = connection.BeginTransaction(IsolationLevel.ReadCommitted)
                Message.Title = "Importando Xmls..."
                RaiseEvent OnProgressChange(Message)
                ' The order is required. Ids are computed from folios read after the deletion, and
                ' the bulk insert writes the renumbered values, so renumbering must come before
                ' insertion.
                DeleteExistingUUIDs(dtUUIDsExistentes, sqlTransaction)
                CalculateAndAssignIds(dataSet, sqlTransaction)
                BulkInsertTables(dataSet, productTaxTableName, sqlTransaction)
                sqlTransaction.Commit()
            Catch ex As Exception
                ' The transaction is rolled back and the same exception object is rethrown, so
                ' Start records its message and skips the additional books.
                If sqlTransaction IsNot Nothing Then sqlTransaction.Rollback()
                Throw ex
            Finally
                ' Close and Dispose run whether the commit succeeded or not.
                If connection IsNot Nothing Then
                    connection.Close()
                    connection.Dispose()
                End If
            End Try
        End Sub
        ''' <summary>
        ''' Walks the tables in DataSet order, not map order. It skips ResumeImport, empty tables
        ''' and tables missing from the map. After each insert, non-detail books have their folio
        ''' moved on by the number of rows inserted; for example, three rows pass a count of 3. This
        ''' keeps the folio in step with the NUM_DOC values given out in CalculateAndAssignIds.
        ''' </summary>
        Private Sub BulkInsertTables(ByVal dataSet As DataSet, ByVal productTaxTableName As String, sqlTransaction As SqlTransaction)
            Try
                Dim destinationTable As String = String.Empty

                For Each pickedTable As DataTable In dataSet.Tables
                    If pickedTable.TableName = "ResumeImport" OrElse Not TableHasData(pickedTable) Then Continue For
                    Dim item As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_FieldsImport_Info = _importationMapFields.Find(Function(x) x.BookOrigen = pickedTable.TableName)

                    If item Is Nothing Then Continue For

                    If item.BookOrigen = "gComprobanteDET" Then destinationTable = item.BookDestinoInterno

                    ' DataTable.ToString yields the table name, so the title reads as "Guardando"
                    ' followed by that name.
                    Message.Title = $"Guardando {pickedTable}"
                    RaiseEvent OnProgressChange(Message)

                    _importationDAL.BulkInsertTable(pickedTable, item, sqlTransaction)

                    ' The check is a substring test. Any origin name containing "DET"
                    ' (gComprobanteDET, ValesDeDespensaDET) takes its numbers from its header's
                    ' folio and does not advance a folio of its own.
                    If Not item.BookOrigen.Contains("DET") Then _importationDAL.UpdateFolioNumber(item.BookDestino, pickedTable.Rows.Count, sqlTransaction)

                Next
            Catch ex As Exception
                Throw New Exception($"BulkInsertTables: {ex.Message}")
            End Try
        End Sub
        Private Function TableHasData(ByVal table As DataTable) As Boolean
            Return table IsNot Nothing AndAlso table.Rows.Count > 0
        End Function
        ''' <summary>
        ''' Every step uses the caller's transaction, so a later rollback also restores the deleted
        ''' rows and the temporary table. Rows are only deleted when the loader reported at least
        ''' one existing UUID.
        ''' </summary>
        Private Sub DeleteExistingUUIDs(ByVal dtUUIDsExistentes As DataTable, ByVal sqlTransaction As SqlTransaction)
            Try
                '' Si se tienen UUIDs que ya han sido Importado
                '' Tambien se deben borrar para que las posteriores
                '' Asignaciones de Ids se hagan de acuerdo
                If (dtUUIDsExistentes IsNot Nothing AndAlso dtUUIDsExistentes.Rows.Count > 0) Then

                    '' Se crea una Tabla Temporal y se Insertan ahi todos los Uuids Existentes
                    _importationDAL.CreateTemporalTableExistingUUIDs(sqlTransaction)
                    _importationDAL.InsertExistingUUIDsToTemporalTable(dtUUIDsExistentes, sqlTransaction)

                    '' Se Procede a borrar todos los UUIDs al mismo tiempo en todas las tablas
                    '' Entrelazando la tabla temporal para asegurarnos que solo se borren los 
                    '' UUIDs existentes
                    _importationDAL.DeleteExistingUUIDsOnOriginalTables(sqlTransaction)
                    _importationDAL.DropTemporalTableExistingUUIDs(sqlTransaction)
                End If
            Catch ex As Exception
                Throw New Exception($"DeleteExistingUUIDs: {ex.Message}")
            End Try

        End Sub
        ''' <summary>
        ''' Goes through the field map in order. For each mapped table with rows, it reads the
        ''' destination folio, subtracts one, and adds the result to each NUM_DOC, which the loader
        ''' writes as a batch-relative number starting at 1. For example, folio 500 with loaded
        ''' NUM_DOC 1, 2, 3 gives 500, 501, 502. Link columns are shifted by the parent table's
        ''' offset, so a parent must appear before its children in the map. If a parent is absent or
        ''' empty, its offset stays 0 and the children keep their loaded values.
        ''' </summary>
        Private Sub CalculateAndAssignIds(ByVal dataSet As DataSet, ByVal transacConnection As SqlTransaction)
            Try
                ' Only a Nothing map is rejected. An empty map simply renumbers nothing.
                If (_importationMapFields Is Nothing) Then Throw New Exception($"No se a configurado el book de equivalencia de campo [{"gFieldsImport"}]")
                Dim faturaId As Integer = 0
                Dim emisionId As Integer = 0
                Dim productId As Integer = 0
                Dim impRetenidosId As Integer = 0
                Dim impTrasladadosId As Integer = 0
                Dim complementoPagoId As Integer = 0
                ' Starts at -1, unlike the other offsets, so the payment transfer and withholding
                ' cases can tell whether ComplementosPagosImpuestos was processed earlier in this
                ' batch.
                Dim otrosImpuestosRetenidosId As Integer = -1
                Dim otrosImpuestosTrasladadosId As Integer = 0
                Dim docRelacionadosId As Integer = 0
                Dim impGlobalesId As Integer = 0
                Dim recibosId As Integer = 0
                Dim inumordenId As Integer = 0
                Dim complementosPeajeId As Integer = 0
                Dim mercanciaId As Integer = 0
                Dim mercanciaEspecId As Integer = 0
                Dim mercanciaDescripcionId As Integer = 0
                Dim valesDeDespensaENCId As Integer = 0
                Dim valesDeDespensaDETId As Integer = 0
                Dim estadoDeCuentaCombustibleId As Integer = 0
                Dim aCuentaTercerosId As Integer = 0
                Dim tipoRelacionId As Integer = 0
                Dim idTipo As Integer = 0
                Dim bitacoraId As Integer = 0
                Dim failImportXmlId As Integer = 0
                For Each item As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_FieldsImport_Info In _importationMapFields
                    Dim table As DataTable = dataSet.Tables(item.BookOrigen)

                    If (table Is Nothing OrElse table.Rows.Count <= 0) Then Continue For

                    Select Case (item.BookOrigen)

                        ' faturaId is the master offset. Most child tables shift their IdgMaestra,
                        ' IdComprobante, OperacionId, IdOperation or IdOperacion columns by it.
                        Case "gMaestra"
                            faturaId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            faturaId = faturaId - 1
                            ' Values go through ToString before Convert.ToInt32, so a DBNull
                            ' becomes an empty string and throws a FormatException. That error
                            ' reaches the caller with the "SetIds" prefix.
                            For Each row As DataRow In dataSet.Tables("gMaestra").Rows
                                row.Item("NUM_DOC") = faturaId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                            Next
                        ' Each header row gets its own number from the comprobante folio and its
                        ' link to the renumbered master row. For example, faturaId 499 and a
                        ' loaded IdgMaestra of 2 give 501.
                        Case "gComprobanteENC"
                            emisionId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            emisionId = emisionId - 1
                            For Each row As DataRow In dataSet.Tables("gComprobanteENC").Rows
                                row.Item("NUM_DOC") = emisionId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                                row.Item("IdgMaestra") = faturaId + Convert.ToInt32(row.Item("IdgMaestra").ToString)
                            Next

                        ' Detail rows are shifted by the header offset emisionId, so each detail's
                        ' NUM_DOC equals the renumbered NUM_DOC of its header.
                        Case "gComprobanteDET"
                            Dim detailTableName As String = _maestraDAL.GetDetailTableName(item.BookDestino)
                            'I The ID of the first element that is going to be added.
                            ' Starts with -1 so that we add the rest to make the first element
                            ' have the right ID
                            Dim nextComprobanteDetId As Integer = _importationDAL.GetNextBookId(detailTableName, transacConnection) - 1
                            For Each row As DataRow In dataSet.Tables("gComprobanteDET").Rows
                                row.Item("NUM_DOC") = emisionId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                            Next

                        ' Renumbered only against its own folio. It has no link column to shift.
                        Case "ImpuestoProducto"
                            productId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            productId = productId - 1
                            For Each row As DataRow In dataSet.Tables("ImpuestoProducto").Rows
                                row.Item("NUM_DOC") = productId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                            Next

                        ' Transferred taxes link to the master row through IdComprobante.
                        Case "ImpuestosTraslados"
                            impTrasladadosId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            impTrasladadosId = impTrasladadosId - 1
                            For Each row As DataRow In dataSet.Tables("ImpuestosTraslados").Rows
                                row.Item("NUM_DOC") = impTrasladadosId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                                row.Item("IdComprobante") = faturaId + Convert.ToInt32(row.Item("IdComprobante").ToString)
                            Next

                        ' Withheld taxes link to the master row through IdComprobante, just like
                        ' transferred taxes.
                        Case "ImpuestosRetenciones"
                            impRetenidosId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            impRetenidosId = impRetenidosId - 1
                            For Each row As DataRow In dataSet.Tables("ImpuestosRetenciones").Rows
                                row.Item("NUM_DOC") = impRetenidosId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                                row.Item("IdComprobante") = faturaId + Convert.ToInt32(row.Item("IdComprobante").ToString)
                            Next

                        ' Payment rows link to the master row. Their offset complementoPagoId is
                        ' the parent offset for the payment sub-tables that follow.
                        Case "ComplementosPagosPago"
                            complementoPagoId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            complementoPagoId = complementoPagoId - 1
                            For Each row As DataRow In dataSet.Tables("ComplementosPagosPago").Rows
                                row.Item("NUM_DOC") = complementoPagoId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                                row.Item("OperacionId") = faturaId + Convert.ToInt32(row.Item("OperacionId").ToString)
                            Next

                        ' Related documents link to their payment row, not to the master.
                        Case "ComplementosPagosDoctoRelacionado"
                            docRelacionadosId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            docRelacionadosId = docRelacionadosId - 1
                            For Each row As DataRow In dataSet.Tables("ComplementosPagosDoctoRelacionado").Rows
                                row.Item("NUM_DOC") = docRelacionadosId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                                row.Item("OperacionId") = complementoPagoId + Convert.ToInt32(row.Item("OperacionId").ToString)
                            Next

                        ' Payment tax rows link to their payment row. Their offset replaces the -1
                        ' marker read by the transfer and withholding cases.
                        Case "ComplementosPagosImpuestos"
                            otrosImpuestosRetenidosId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            otrosImpuestosRetenidosId = otrosImpuestosRetenidosId - 1
                            For Each row As DataRow In dataSet.Tables("ComplementosPagosImpuestos").Rows
                                row.Item("NUM_DOC") = otrosImpuestosRetenidosId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                                row.Item("OperacionId") = complementoPagoId + Convert.ToInt32(row.Item("OperacionId").ToString)
                            Next

                        Case "ComplementosPagosTraslado"
                            otrosImpuestosTrasladadosId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            otrosImpuestosTrasladadosId = otrosImpuestosTrasladadosId - 1
                            For Each row As DataRow In dataSet.Tables("ComplementosPagosTraslado").Rows
                                row.Item("NUM_DOC") = otrosImpuestosTrasladadosId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                                ' Payment transfers point at the payment tax rows when those were
                                ' renumbered in this batch (a folio of 1 gives an offset of 0),
                                ' otherwise at the payment rows, as the loader writes them.
                                row.Item("OperacionId") = If(otrosImpuestosRetenidosId >= 0, otrosImpuestosRetenidosId, complementoPagoId) + Convert.ToInt32(row.Item("OperacionId").ToString)
                            Next

                        ' Uses the same parent choice as the transfer case, so with no payment tax
                        ' rows in the batch it falls back to the payment offset.
                        Case "ComplementosPagosRetencion"
                            impGlobalesId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            impGlobalesId = impGlobalesId - 1
                            For Each row As DataRow In dataSet.Tables("ComplementosPagosRetencion").Rows
                                row.Item("NUM_DOC") = impGlobalesId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                                row.Item("OperacionId") = If(otrosImpuestosRetenidosId >= 0, otrosImpuestosRetenidosId, complementoPagoId) + Convert.ToInt32(row.Item("OperacionId").ToString)
                            Next

                        ' Payment totals link straight to the master row.
                        Case "ComplementosPagosTotales"
                            complementosPeajeId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            complementosPeajeId = complementosPeajeId - 1
                            For Each row As DataRow In dataSet.Tables("ComplementosPagosTotales").Rows
                                row.Item("NUM_DOC") = complementosPeajeId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                                row.Item("OperacionId") = faturaId + Convert.ToInt32(row.Item("OperacionId").ToString)
                            Next

                        ' Receipts carry two links: ComprobanteId to the comprobante header and
                        ' IdOperation to the master row.
                        Case "gRecibos"
                            recibosId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            recibosId = recibosId - 1
                            For Each row As DataRow In dataSet.Tables("gRecibos").Rows
                                row.Item("NUM_DOC") = recibosId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                                row.Item("ComprobanteId") = emisionId + Convert.ToInt32(row.Item("ComprobanteId").ToString)
                                row.Item("IdOperation") = faturaId + Convert.ToInt32(row.Item("IdOperation").ToString)
                            Next

                        Case "AddendaNumOrden"
                            inumordenId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            inumordenId = inumordenId - 1
                            For Each row As DataRow In dataSet.Tables("AddendaNumOrden").Rows
                                ' A null NUM_DOC counts as 0. With folio 20, a null becomes 19 and
                                ' a loaded 1 becomes 20.
                                row.Item("NUM_DOC") = inumordenId + If((Not row.Item("NUM_DOC") Is DBNull.Value), Convert.ToInt32(row.Item("NUM_DOC").ToString), 0)
                            Next

                        ' Foreign trade rows link to the master row. Their offset mercanciaId is
                        ' the parent offset for the goods rows.
                        Case "ComercioExterior"
                            mercanciaId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            mercanciaId = mercanciaId - 1
                            For Each row As DataRow In dataSet.Tables("ComercioExterior").Rows
                                row.Item("NUM_DOC") = mercanciaId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                                row.Item("OperacionId") = faturaId + Convert.ToInt32(row.Item("OperacionId").ToString)
                            Next

                        ' Goods rows link to the foreign trade rows, and their offset is the
                        ' parent offset for the specific description rows.
                        Case "ComercioExteriorMercancia"
                            mercanciaEspecId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            mercanciaEspecId = mercanciaEspecId - 1
                            For Each row As DataRow In dataSet.Tables("ComercioExteriorMercancia").Rows
                                row.Item("NUM_DOC") = mercanciaEspecId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                                row.Item("OperacionId") = mercanciaId + Convert.ToInt32(row.Item("OperacionId").ToString)
                            Next

                        ' Specific descriptions link to the goods rows, the third level of the
                        ' chain below the master.
                        Case "MercanciaDescripcionEspecifica"
                            mercanciaDescripcionId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            mercanciaDescripcionId = mercanciaDescripcionId - 1
                            For Each row As DataRow In dataSet.Tables("MercanciaDescripcionEspecifica").Rows
                                row.Item("NUM_DOC") = mercanciaDescripcionId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                                row.Item("OperacionId") = mercanciaEspecId + Convert.ToInt32(row.Item("OperacionId").ToString)
                            Next

                        ' Voucher headers get only their own numbers. The detail case that follows
                        ' reuses this offset.
                        Case "ValesDeDespensaENC"
                            valesDeDespensaENCId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            valesDeDespensaENCId = valesDeDespensaENCId - 1
                            For Each row As DataRow In dataSet.Tables("ValesDeDespensaENC").Rows
                                row.Item("NUM_DOC") = valesDeDespensaENCId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                            Next

                        ' No folio is read for the detail book. Rows are shifted by the header
                        ' offset, so each detail carries its header's renumbered NUM_DOC.
                        Case "ValesDeDespensaDET"
                            valesDeDespensaDETId = valesDeDespensaENCId - 1
                            For Each row As DataRow In dataSet.Tables("ValesDeDespensaDET").Rows
                                row.Item("NUM_DOC") = valesDeDespensaENCId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                            Next

                        ' Fuel account statements get only their own numbers.
                        Case "EstadoDeCuentaCombustible"
                            estadoDeCuentaCombustibleId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            estadoDeCuentaCombustibleId = estadoDeCuentaCombustibleId - 1
                            For Each row As DataRow In dataSet.Tables("EstadoDeCuentaCombustible").Rows
                                row.Item("NUM_DOC") = estadoDeCuentaCombustibleId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                            Next

                        ' Third-party rows link to the master through gMaestraID.
                        Case "ACuentaTerceros"
                            aCuentaTercerosId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            aCuentaTercerosId = aCuentaTercerosId - 1
                            For Each row As DataRow In dataSet.Tables("ACuentaTerceros").Rows
                                row.Item("NUM_DOC") = aCuentaTercerosId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                                row.Item("gMaestraID") = faturaId + Convert.ToInt32(row.Item("gMaestraID").ToString)
                            Next

                        ' Relation type rows link to the master row. Their offset tipoRelacionId
                        ' is the parent offset for the related UUID rows.
                        Case "TipoRelacionCFDI"
                            tipoRelacionId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            tipoRelacionId = tipoRelacionId - 1
                            For Each row As DataRow In dataSet.Tables("TipoRelacionCFDI").Rows
                                row.Item("NUM_DOC") = tipoRelacionId + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                                row.Item("IdOperacion") = faturaId + Convert.ToInt32(row.Item("IdOperacion").ToString)
                            Next

                        Case "UUIDRelacionadoCFDI"
                            ' As with the other tables, one is subtracted from the folio, so a
                            ' loaded NUM_DOC of 1 becomes the folio.
                            idTipo = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            idTipo = idTipo - 1
                            For Each row As DataRow In dataSet.Tables("UUIDRelacionadoCFDI").Rows
                                row.Item("NUM_DOC") = idTipo + Convert.ToInt32(row.Item("NUM_DOC").ToString)
                                ' Each related UUID points at its relation type row and at the
                                ' master row.
                                row.Item("IdTipo") = tipoRelacionId + Convert.ToInt32(row.Item("IdTipo").ToString)
                                row.Item("IdOperacion") = faturaId + Convert.ToInt32(row.Item("IdOperacion").ToString)
                            Next

                        ' Log rows are parsed as Int64. IdgMaestra is shifted only when it is not
                        ' blank, so log rows not tied to an invoice keep an empty link.
                        Case "gBitacora"
                            bitacoraId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            bitacoraId = bitacoraId - 1
                            For Each row As DataRow In dataSet.Tables("gBitacora").Rows
                                row.Item("NUM_DOC") = bitacoraId + Convert.ToInt64(row.Item("NUM_DOC").ToString)

                                If Not String.IsNullOrWhiteSpace(row.Item("IdgMaestra").ToString) Then
                                    row.Item("IdgMaestra") = faturaId + Convert.ToInt32(row.Item("IdgMaestra").ToString)
                                End If
                            Next

                        ' Failed-import rows get only their own numbers, parsed as Int64.
                        Case "FailImportXml"
                            failImportXmlId = _importationDAL.GetFolioOnly(item.BookDestino, transacConnection)
                            failImportXmlId = failImportXmlId - 1
                            For Each row As DataRow In dataSet.Tables("FailImportXml").Rows
                                row.Item("NUM_DOC") = failImportXmlId + Convert.ToInt64(row.Item("NUM_DOC").ToString)
                            Next

                    End Select
                Next

            Catch ex As Exception
                ' Errors are rethrown under the "SetIds" prefix, not the method's name.
                Throw New Exception($"SetIds: {ex.Message}")
            End Try
        End Sub
        ''' <summary>
        ''' Keeps the first row for each distinct combination of the key columns and replaces the
        ''' caller's table with the result, through ByRef. For example, eClient rows with RFC A, A,
        ''' B become two rows, and the first A row is kept.
        ''' </summary>
        Private Function GetReadyData(ByRef dt As DataTable, ByVal colsName As String()) As DataTable
            Try
                ' The distinct flag on ToTable gives one row per unique combination of the key
                ' columns, in the order the columns were listed.
                Dim dtByGroup As DataTable = dt.DefaultView.ToTable(True, colsName)

                ' Copies only column names and types, so the result has no constraints or
                ' expressions from the source table.
                Dim dtRes As New DataTable

                For Each column As DataColumn In dt.Columns
                    dtRes.Columns.Add(New DataColumn(column.ColumnName, column.DataType))
                Next

                For Each row As DataRow In dtByGroup.Rows
                    Dim expression As New List(Of String)

                    For index = 0 To colsName.Length - 1
                        ' Single quotes are doubled so that values such as O'Neil stay valid
                        ' literals in the DataTable.Select filter.
                        Dim filterValue As String = row.Item(index).ToString.Replace("'", "''")
                        expression.Add(If(row.IsNull(index), $"{colsName(index)} IS NULL", $"{colsName(index)}='{filterValue}'"))
                    Next

                    ' Each key row came from the source table, so Select matches at least one row,
                    ' and the first match is copied.
                    dtRes.ImportRow(dt.Select(String.Join(" AND ", expression))(0))
                Next

                dt = dtRes

                Return dt
            Catch ex As Exception
                Throw New Exception($"GetReadyData: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' Each additional book listed in AditionalBooksMaster goes through its own connection with
        ''' no transaction. The steps are: build a temporary table from the book's template,
        ''' deduplicate the rows, bulk-copy them into the temporary table, then run the stored
        ''' procedure with the master row. A failure stops only that book; its message is appended
        ''' and the loop moves on.
        ''' </summary>
        Private Function ImportAditionalBooks(ByVal dsAditionals As DataSet) As String
            Dim exceptionString As String = String.Empty
            Try
                ' ' ' There are not aditional books
                If Not DataSetContainsTable(dsAditionals, "AditionalBooksMaster") Then Return exceptionString

                For Each masterRow As DataRow In dsAditionals.Tables("AditionalBooksMaster").Rows
                    Dim bookName As String = masterRow.Item("Book").ToString
                    Dim temporalTableName As String = masterRow.Item("TableTemp").ToString

                    Dim data As DataTable = dsAditionals.Tables(bookName)

                    If Not TableHasData(data) Then Continue For

                    Dim connection As New SqlConnection(_connectionString)
                    Try
                        connection.Open()

                        ' Must run before the deduplicated copy is taken. It removes non-template
                        ' columns from the book's table and stores the Fields list in the master
                        ' row, so the copy matches the temporary table and the procedure receives
                        ' the field list.
                        CreateTemporalTableByBook(bookName, temporalTableName, dsAditionals, connection, _connectionString)


                        Dim tempalteDataTable As DataTable = GetTemporalDataByBookName(bookName, dsAditionals)

                        ' Returns an empty string on success, or when the table is Nothing.
                        ' Otherwise it returns the bulk copy error.
                        Dim aditionalBulkResult As String = InsertTable(tempalteDataTable, temporalTableName, connection)

                        If String.IsNullOrEmpty(aditionalBulkResult) Then
                            ' Runs only when the bulk copy reported no error.
                            Dim bulkInsertResult As DataTable = _importationDAL.ExecuteStoreProcedureBulkInsertToTables(temporalTableName, masterRow, connection)

                            ' The procedure signals failure through a non-blank first cell in its
                            ' result, which is raised as an error for this book.
                            If (TableHasData(bulkInsertResult)) Then _
                                If Not IsDBNull(bulkInsertResult.Rows(0)(0)) AndAlso Not String.IsNullOrEmpty(bulkInsertResult.Rows(0)(0).ToString) Then Throw New Exception(bulkInsertResult.Rows(0)(0).ToString)
                        Else
                            Throw New Exception(aditionalBulkResult)
                        End If
                    Catch ex As Exception
                        ' Each failed book adds its message followed by "|". Two failures give
                        ' "msg1|msg2|".
                        exceptionString &= $"{ex.Message}|"
                    Finally
                        connection.Close()
                        connection.Dispose()
                    End Try
                Next

                ' The additional DataSet is disposed once all books have been tried.
                dsAditionals.Dispose()
            Catch ex As Exception
                exceptionString &= ex.Message
            End Try

            Return exceptionString
        End Function
        ''' <summary>
        ''' Reports whether the DataSet holds the named table. The ?. operators stop the check when
        ''' the DataSet or its table collection is Nothing.
        ''' </summary>
        Private Function DataSetContainsTable(ByVal dataset As DataSet, ByVal tableName As String) As Boolean
            Return dataset?.Tables?.Contains(tableName)
        End Function
        ''' <summary>
        ''' Chooses the key columns used to deduplicate each known catalog book. An unknown book
        ''' returns Nothing, which InsertTable treats as nothing to copy, so the stored procedure
        ''' still runs.
        ''' </summary>
        Private Function GetTemporalDataByBookName(ByVal BookName As String, ByRef dsAditionals As DataSet) As DataTable
            Try
                Dim dtToMix As DataTable = dsAditionals.Tables(BookName)

                Select Case BookName
                    Case "eClient"
                        Return GetReadyData(dtToMix, {"RFC"})
                    Case "eSupplier"
                        Return GetReadyData(dtToMix, {"RFC"})
                    Case "eEmployee"
                        Return GetReadyData(dtToMix, {"NumEmpleado"})
                    Case "eProduct"
                        Return GetReadyData(dtToMix, {"Clave"})
                    Case "eProductSupplier"
                        Return GetReadyData(dtToMix, {"Clave", "RFCProveedor"})
                    Case "eProductTrabajador"
                        Return GetReadyData(dtToMix, {"Clave", "CodigoProducto"})
                    Case Else
                        Return Nothing
                End Select
            Catch ex As Exception
                Throw New Exception($"GetTempDataByBookName: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' Errors are returned as text, not thrown. With no column mappings, SqlBulkCopy matches
        ''' columns by position, so the table's columns must be in the same order as the temporary
        ''' table. CreateTemporalTableByBook builds that table by walking the same columns in order.
        ''' </summary>
        Private Function InsertTable(ByVal dt As DataTable,
                                     ByVal DestinationTable As String, ByRef connection As SqlConnection) As String
            ' A Nothing table or a blank destination name means nothing to copy, and counts as
            ' success.
            If (dt Is Nothing) Then Return String.Empty
            If (String.IsNullOrEmpty(DestinationTable)) Then Return String.Empty

            Using sqlCopy As SqlBulkCopy = New SqlBulkCopy(connection)
                Try
                    sqlCopy.DestinationTableName = DestinationTable
                    sqlCopy.WriteToServer(dt)
                    sqlCopy.Close()
                Catch ex As Exception
                    Return ex.Message
                End Try
            End Using

            Return String.Empty
        End Function
        ''' <summary>
        ''' Builds one SQL column definition for each DataSet column that the book's template knows,
        ''' using the template field of type "E". Columns the template lacks are dropped from the
        ''' DataSet table. Types map as follows: CLAVE, TEXTO and ARCHIVO become nvarchar of the
        ''' field length, or MAX above 4000 (length 50 gives nvarchar(50), 5000 gives
        ''' nvarchar(MAX)); NUMERO becomes float; FECHA becomes datetime; SINO becomes bit.
        ''' </summary>
        Private Sub CreateTemporalTableByBook(ByVal bookName As String, ByVal temporalTableName As String, ByRef aditionalTables As DataSet,
                                              ByRef connection As SqlConnection, ByRef ConnectionString As String)
            Try
                Dim tableFields As New List(Of String)
                Dim fieldNames As New List(Of String)

                ' ' ' Optener los templates de aditionales
                Dim templateBal As New CLS_Template(New CLS_Book With {.ConnectionString = ConnectionString}.GetBook(bookName).TemplateId)
                templateBal.ConnectionString = ConnectionString

                ' ' ' Usar template obtenido para crear objeto que contendra info de aditionales
                Dim template As CLS_Template = templateBal
                If (template Is Nothing) Then Return
                ' ' ' Obtener la lista de columnas presente en la tabla de aditionales
                Dim columns As DataColumnCollection = GetTableColumnsByBookName(bookName, aditionalTables)
                Dim columnsToRemove As New List(Of String)

                ' Unknown columns are collected and removed after the loop, because removing
                ' columns while iterating the same collection would throw.
                For Each column As DataColumn In columns
                    If (template.Fields.Contains(column.ColumnName)) Then
                        Dim field As CLS_Template_Fields = template.Fields.GetField(column.ColumnName, "E"c)

                        If (field IsNot Nothing) Then
                            Dim columnName As String = field.FieldName
                            fieldNames.Add(columnName)

                            Select Case (field.FieldType.ToUpper)
                                Case "CLAVE", "TEXTO", "ARCHIVO"
                                    ' The field length limit is taken straight from the template,
                                    ' and lengths above 4000 switch to MAX.
                                    tableFields.Add($"{field.FieldName} nvarchar({If(field.Length > 4000, "MAX", field.Length.ToString)})")

                                Case "NUMERO"
                                    tableFields.Add($"{field.FieldName} float")

                                Case "FECHA"
                                    tableFields.Add($"{field.FieldName} datetime")

                                Case "SINO"
                                    tableFields.Add($"{field.FieldName} bit")

                            End Select
                        End If
                    Else
                        columnsToRemove.Add(column.ColumnName)
                    End If
                Next

                If (columnsToRemove.Count > 0) Then
                    For Each column As String In columnsToRemove
                        aditionalTables.Tables(bookName).Columns.Remove(column)
                    Next
                End If
                ' The temporary table is created on the book's own connection. The following bulk
                ' copy and stored procedure run on that same connection.
                _importationDAL.CreateTemporalTable(tableFields, temporalTableName, connection)

                ' Rows.Find only works when AditionalBooksMaster has a primary key; it looks the
                ' row up by book name. Fields stores the comma-joined names, for example
                ' "RFC,Nombre", for the stored procedure to use.
                aditionalTables.Tables("AditionalBooksMaster").Rows.Find(bookName).BeginEdit()
                aditionalTables.Tables("AditionalBooksMaster").Rows.Find(bookName)("Fields") = String.Join(",", fieldNames)
                aditionalTables.Tables("AditionalBooksMaster").Rows.Find(bookName).EndEdit()
            Catch ex As Exception
                Throw New Exception($"CreateTemporalTableByBook: {ex.Message}")
            End Try
        End Sub
        ''' <summary>
        ''' Returns the column collection of the table with the same name for the six known catalog
        ''' books, and Nothing for any other name.
        ''' </summary>
        Private Function GetTableColumnsByBookName(ByVal BookName As String, ByRef dsAditionals As DataSet) As DataColumnCollection
            Select Case BookName
                Case "eClient"
                    Return dsAditionals.Tables("eClient").Columns

                Case "eSupplier"
                    Return dsAditionals.Tables("eSupplier").Columns

                Case "eEmployee"
                    Return dsAditionals.Tables("eEmployee").Columns

                Case "eProduct"
                    Return dsAditionals.Tables("eProduct").Columns

                Case "eProductSupplier"
                    Return dsAditionals.Tables("eProductSupplier").Columns

                Case "eProductTrabajador"
                    Return dsAditionals.Tables("eProductTrabajador").Columns

                Case Else
                    Return Nothing
            End Select

        End Function


    End Class
End Namespace
