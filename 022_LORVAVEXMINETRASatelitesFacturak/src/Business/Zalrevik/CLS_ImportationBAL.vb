' Imports one or more invoice files into the database in two phases. Start configures a
' LoaderDataSet, loads the files into a DataSet and stamps standard columns on it. ImportBulk then
' runs one transaction that deletes rows for UUIDs already stored, rebases every loaded number
' onto the destination books' current folios and bulk-inserts each mapped table. After that
' commit, ImportAditionalBooks writes the loader's auxiliary catalog books, each on its own
' connection, through a temporary table and a stored procedure. The field map drives every phase,
' and the shared Message object carries progress titles both to OnProgressChange and into the
' loader.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports ImportCore.Loader
Imports ImportCore.Import
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace Business.Zalrevik
    ''' <summary>
    ''' Imports invoice files for the "Zalrevik" product. The field map is read once in the
    ''' constructor. Progress is reported through OnProgressChange, which always passes the same
    ''' Message instance, so a handler that keeps it will see later titles.
    ''' </summary>
    Public Class CLS_ImportationBAL
        '------------------------------------------------------------------------------------------------------------
        ' Definicion de Variables
        '------------------------------------------------------------------------------------------------------------
        Private ReadOnly _connectionString As String
        ''' <summary>
        ''' Resolves physical table names from book names: the header tables for "gMaestra" and
        ''' "gImpuestoProducto", and the detail table for the comprobante detail book.
        ''' </summary>
        Private ReadOnly _maestraDAL As CLS_MAESTRA
        ''' <summary>
        ''' Performs every database call of the import: folio reads and updates, bulk inserts,
        ''' temporary tables and the stored procedure for auxiliary books.
        ''' </summary>
        Private ReadOnly _importationDAL As CLS_ImportationDAL
        ''' <summary>
        ''' Each entry pairs a loaded table name (BookOrigen) with a destination book. The order of
        ''' this list is the order in which CalculateAndAssignIds numbers tables, so parent books
        ''' must come before the books that reference them. It can be Nothing, which
        ''' CalculateAndAssignIds rejects.
        ''' </summary>
        Private ReadOnly _importationMapFields As List(Of CLS_FieldsImport_Info)
        ''' <summary>
        ''' Raised synchronously on the importing thread, once before the transaction work and once
        ''' before each table is saved.
        ''' </summary>
        Public Event OnProgressChange(Message As ImportMessagesDto)
        ''' <summary>
        ''' Public and replaceable, but GetConfiguredLoaderDataSet reads it when building the
        ''' loader, so a replacement made after that call is not seen by that loader.
        ''' </summary>
        Public Property Message As ImportMessagesDto = New ImportMessagesDto()
        '------------------------------------------------------------------------------------------------------------
        ' Contrictores/Destructores
        '------------------------------------------------------------------------------------------------------------
        Public Sub New()
            ' Uses the system-wide connection string for every collaborator.
            Me.New(CONFIG.SystemConnectionString)
        End Sub
        ''' <summary>
        ''' Inicializar las variables colaboradores
        ''' </summary>
        Public Sub New(connectionString As String)
            _connectionString = connectionString
            _maestraDAL = New CLS_MAESTRA() With {
                         .ConnectionString = _connectionString
                         }
            ' Every collaborator receives the same connection string, so both import phases target
            ' one database.
            _importationDAL = New CLS_ImportationDAL(_connectionString)
            ' The map is queried during construction, so a database failure surfaces from New
            ' rather than from Start.
            _importationMapFields = (New CLS_FieldsImport_BAL(_connectionString)).GetFieldsByProduct("Zalrevik")
        End Sub

        '------------------------------------------------------------------------------------------------------------
        ' Metodos Publicos
        '------------------------------------------------------------------------------------------------------------
        Public Function Start(fileName As String) As String
            Try
                ' Wraps the single file so both overloads share one import path.
                Dim filesToImport As List(Of String) = New List(Of String) From {fileName}
                Return Start(filesToImport)
            Catch ex As Exception
                ' The list overload reports its own failures as returned text, so this handler
                ' only sees errors raised before that overload runs.
                Throw New Exception($"Start: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Returns an empty string on full success, otherwise the collected error text; it does not
        ''' throw, so callers must inspect the result.
        ''' </summary>
        Public Function Start(filesToImport As List(Of String)) As String
            Dim resultImportAditionalBooks = String.Empty
            Try
                ' The loader must be fully configured before Load, because its settings and its
                ' UUID query are set up there.
                Dim loader = GetConfiguredLoaderDataSet()
                Dim dataToImport = loader.Load(filesToImport)
                ' Standard columns are added before ImportBulk so that the bulk insert writes them
                ' too.
                dataToImport = AddStandardFields(dataToImport)
                ' An empty table stands in when the loader reports no existing UUIDs; zero rows
                ' makes DeleteExistingUUIDs do nothing.
                Dim dtUUIDsExistentes As DataTable = New DataTable()
                If loader.dtUUIDsExistentes IsNot Nothing Then
                    dtUUIDsExistentes = loader.dtUUIDsExistentes
                End If

                ImportBulk(dataToImport, dtUUIDsExistentes)
                ' Runs after the main commit and outside its transaction, so a failure here does
                ' not undo the invoices already saved; its errors come back as text.
                Dim resultimport As String = ImportAditionalBooks(loader.GetDsAditionals())
                resultImportAditionalBooks += resultimport
            Catch ex As Exception
                ' Any failure message is appended to the result and also echoed to the console.
                resultImportAditionalBooks += ex.Message
                Console.WriteLine(ex.Message)
            End Try

            Return resultImportAditionalBooks
        End Function

        Private Function GetConfiguredLoaderDataSet() As LoaderDataSet
            Try
                ' The loader gets the same Message instance this class raises, so titles it sets
                ' reach the same object the event passes.
                Dim loader As LoaderDataSet = New LoaderDataSet(_connectionString) With {
                .ImportMessage = Message
            }
                ' Configuration order matters: settings first, then the header-table query, and
                ' InitConfig last.
                Dim validaNETConfig = GetValidaNETConfig()
                Dim loaderSettings = GetImportationConfig(validaNETConfig)
                loader.SetConfigImport(loaderSettings)
                ' The query targets the physical header table of "gMaestra" and its "UUID" column;
                ' matches come back through the loader's dtUUIDsExistentes.
                Dim HeaderTableName = _maestraDAL.GetHeaderTableName("gMaestra")
                loader.SetLoaderQuery(_connectionString, HeaderTableName, "UUID")
                loader.InitConfig()
                Return loader
            Catch ex As Exception
                Throw New Exception($"GetConfiguredLoaderDataSet: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Reads the general configuration anew on every call; nothing is cached.
        ''' </summary>
        Private Function GetValidaNETConfig() As CLS_GeneralConfigInfo
            Dim generalConfigBAL As CLS_GeneralConfigBAL = New CLS_GeneralConfigBAL()
            Return generalConfigBAL.GetGeneralConfig()
        End Function

        Private Function GetImportationConfig(validaNETConfig As CLS_GeneralConfigInfo) As LoaderSettingsDto
            ' The company record supplies the RFC passed to the loader.
            Dim companiaBal As CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()
            Dim companiaInfo = companiaBal.GetCompaniaInfo()
            ' Fixed options are a plain import with files kept and overwrite on, and request id
            ' zero in both numeric and text form. The auto-import flags, error folder, date type
            ' and current user come from configuration and are passed through unchanged.
            Dim loaderSettings As LoaderSettingsDto = New LoaderSettingsDto() With {
                .ImportType = TypesEnums.TypeImport.Plain,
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
                .User = gUsuario.Login,
                .RFCCompany = companiaInfo.Rfc,
                .Aroupings = GetGroups()
                }
            Return loaderSettings
        End Function

        ''' <summary>
        ''' Converts the default groupings into loader DTOs, copying Nombre to Name, Origen to
        ''' Source and TipoComprobante to TypeCFDI.
        ''' </summary>
        Private Function GetGroups() As List(Of AroupingsDto)
            Try
                Dim groupList As List(Of AroupingsDto) = New List(Of AroupingsDto)()
                Dim aroupingsBal As CLS_AgrupacionesBAL = New CLS_AgrupacionesBAL() With {
                    .ConnectionString = _connectionString
                }

                Dim AroupingsBD = aroupingsBal.GetAgreupacionesDefault()

                ' For a Nothing list `?.Count > 0` yields Nothing, which If treats as False, so
                ' the result is an empty list.
                If AroupingsBD?.Count > 0 Then
                    For Each aroupaing As CLS_AgrupacionesInfo In AroupingsBD
                        Dim aroupingDto As AroupingsDto = New AroupingsDto() With {
                            .Id = aroupaing.Id,
                            .Name = aroupaing.Nombre,
                            .Source = aroupaing.Origen,
                            .TypeCFDI = aroupaing.TipoComprobante
                        }
                        groupList.Add(aroupingDto)
                    Next
                End If

                Return groupList
            Catch ex As Exception
                Throw New Exception($"GetGroups: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Works on the DataSet in place: for each mapped origin table that was loaded, it rebuilds
        ''' the CVE_BLOQ and FHA_ALTA columns.
        ''' </summary>
        Private Function AddStandardFields(dataToImport As DataSet) As DataSet
            Try
                Dim bookBal As CoreFoundation.eBOOK.BusinessLayer.CLS_Book = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()

                For Each row In _importationMapFields
                    ' Indexing the table collection by name returns Nothing for a table the loader
                    ' did not produce, so unmapped or absent books are skipped.
                    Dim dataTable = dataToImport.Tables.Item(row.BookOrigen)

                    If dataTable IsNot Nothing Then
                        'CREAR LAS COLUMNAS ESTANDAR
                        'CVE_BLOQ
                        'Aqui estoy actualizando por que sospecho que a veces el XML marca un libro y la configuracion viene vacia
                        If dataTable.Columns.Contains("CVE_BLOQ") Then
                            ' Dropping the column first discards any values or type the loaded
                            ' data carried, so the new column is always an Integer.
                            dataTable.Columns.Remove("CVE_BLOQ")
                        End If
                        ' A DefaultValue on a newly added column fills every existing row, so all
                        ' rows of the table get the id of the destination book.
                        dataTable.Columns.Add(New DataColumn() With {
                                          .ColumnName = "CVE_BLOQ",
                                          .DataType = GetType(Integer),
                                          .DefaultValue = bookBal.GetBook(row.BookDestino)?.Id
                                          })
                        'FHA_ALTA
                        If dataTable.Columns.Contains("FHA_ALTA") Then
                            dataTable.Columns.Remove("FHA_ALTA")
                        End If
                        ' DateTime.Now is read once per table, so every row of one table shares a
                        ' timestamp, while different tables may differ slightly.
                        dataTable.Columns.Add(New DataColumn() With {
                                          .ColumnName = "FHA_ALTA",
                                          .DataType = GetType(DateTime),
                                          .DefaultValue = DateTime.Now
                                          })
                    End If
                Next row

                ' The same DataSet instance is returned after being changed in place.
                Return dataToImport
            Catch ex As Exception
                Throw New Exception($"AddStandardFields: {ex.Message}")
            End Try
        End Function

        Private Sub ImportBulk(dataSet As DataSet, dtUUIDsExistentes As DataTable)
            ' "timeout" is a SqlClient synonym for Connect Timeout, so the 999 seconds apply to
            ' opening the connection, not to the commands.
            Dim dbconexion = New SqlConnection($"{_connectionString}; timeout=999")
            Dim sqlTransaction As SqlTransaction = Nothing

            Try
                Dim gMaestraBAL As CLS_gMaestraBAL = New CLS_gMaestraBAL()
                Dim ProductTaxTableName = _maestraDAL.GetHeaderTableName("gImpuestoProducto")
                dbconexion.Open()
                ' One ReadCommitted transaction covers the deletions, the folio reads in
                ' CalculateAndAssignIds and every insert, so they succeed or fail together.
                sqlTransaction = dbconexion.BeginTransaction(IsolationLevel.ReadCommitted)

                Message.Title = "Importando Xmls..."
                RaiseEvent OnProgressChange(Message)
                ' Old rows for re-imported UUIDs are deleted before new folios are read and rows
                ' inserted, so a re-imported invoice replaces its earlier copy.
                DeleteExistingUUIDs(dtUUIDsExistentes, sqlTransaction)
                CalculateAndAssignIds(dataSet, sqlTransaction)
                BulkInsertTables(dataSet, ProductTaxTableName, sqlTransaction)
                ' Commit happens only after every table is written; any earlier exception skips
                ' it.
                sqlTransaction.Commit()
            Catch ex As Exception

                If sqlTransaction IsNot Nothing Then
                    ' Rolling back also restores the rows deleted by DeleteExistingUUIDs.
                    sqlTransaction.Rollback()
                End If

                Throw ex
            Finally

                ' The connection is closed and disposed whether the import committed or rolled
                ' back.
                If dbconexion IsNot Nothing Then
                    dbconexion.Close()
                    dbconexion.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Walks tables in DataSet order, not field-map order, since numbering is already done and
        ''' only inserts remain.
        ''' </summary>
        Private Sub BulkInsertTables(dataSet As DataSet, productTaxTableName As String, sqlTransaction As SqlTransaction)
            Try
                Dim detailTableName As String = String.Empty

                For Each table As DataTable In dataSet.Tables
                    ' The "ResumeImport" table is never saved, and Nothing or empty tables are
                    ' skipped.
                    If table.TableName = "ResumeImport" OrElse Not TableHasData(table) Then
                        Continue For
                    End If

                    ' Only the first map entry with a matching origin is used; a table with no
                    ' entry is not saved at all.
                    Dim fieldImportDefinition = _importationMapFields.Find(Function(x) x.BookOrigen = table.TableName)

                    If fieldImportDefinition Is Nothing Then
                        Continue For
                    End If

                    If fieldImportDefinition.BookOrigen = "gComprobanteDET" Then
                        detailTableName = fieldImportDefinition.BookDestinoInterno
                    End If

                    ' Interpolating the DataTable uses its ToString, normally its TableName, e.g.
                    ' "Guardando gMaestra".
                    Message.Title = $"Guardando {table}"
                    RaiseEvent OnProgressChange(Message)
                    ' The insert joins the caller's transaction, so it is undone together with the
                    ' others on failure.
                    _importationDAL.BulkInsertTable(table, fieldImportDefinition, sqlTransaction)

                    ' Origin names containing "DET" skip the folio update, because their NUM_DOC
                    ' values take the header's number rather than a folio of their own. For a
                    ' 3-row gMaestra table the destination book is passed a count of 3.
                    If Not fieldImportDefinition.BookOrigen.Contains("DET") Then
                        _importationDAL.UpdateFolioNumber(fieldImportDefinition.BookDestino, table.Rows.Count, sqlTransaction)
                    End If
                Next table
            Catch ex As Exception
                Throw New Exception($"BulkInsertTables: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Nothing and a table with zero rows both count as having no data.
        ''' </summary>
        Private Function TableHasData(table As DataTable) As Boolean
            Return table IsNot Nothing AndAlso table.Rows.Count > 0
        End Function

        ''' <summary>
        ''' The temporary table is created, filled, used for the deletion and dropped in that order,
        ''' all inside the caller's transaction. Nothing or an empty table skips every step.
        ''' </summary>
        Private Sub DeleteExistingUUIDs(dtUUIDsExistentes As DataTable, sqlTransaction As SqlTransaction)
            Try
                If dtUUIDsExistentes IsNot Nothing AndAlso dtUUIDsExistentes.Rows.Count > 0 Then
                    _importationDAL.CreateTemporalTableExistingUUIDs(sqlTransaction)
                    _importationDAL.InsertExistingUUIDsToTemporalTable(dtUUIDsExistentes, sqlTransaction)
                    _importationDAL.DeleteExistingUUIDsOnOriginalTables(sqlTransaction)
                    _importationDAL.DropTemporalTableExistingUUIDs(sqlTransaction)
                End If
            Catch ex As Exception
                Throw New Exception($"DeleteExistingUUIDs: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Rebases the loader's local numbering onto the database. Each book reads its current
        ''' folio, subtracts one and adds that offset to each row's NUM_DOC, then shifts the
        ''' reference columns by the parent book's offset so links between tables survive the
        ''' renumbering.
        ''' </summary>
        Private Sub CalculateAndAssignIds(dataSet As DataSet, transacConnection As SqlTransaction)
            Try

                ' Raised when the field map for "Zalrevik" could not be read.
                If _importationMapFields Is Nothing Then
                    Throw New Exception($"No se a configurado el book de equivalencia de campo [{"gFieldsImport"}]")
                End If

                ' Offsets start at zero, so a reference to a book that is absent, or that comes
                ' later in the map, keeps its loaded value unchanged.
                Dim gMaestraID = 0
                Dim gComprobanteID = 0
                Dim gComprobanteDETid = 0
                Dim gImpuestoProductoId = 0
                Dim ImpuestosTrasladosId = 0
                Dim ImpuestosRetencionesId = 0
                Dim ComplementosPagosPagoId = 0
                Dim ComplementosPagosDoctoRelacionadoId = 0
                ' Starts at -1 instead of 0 so the Traslado and Retencion cases can tell whether
                ' this book was numbered in this run.
                Dim ComplementosPagosImpuestosId = -1
                Dim ComplementosPagosTrasladoId = 0
                Dim ComplementosPagosRetencionId = 0
                Dim ComplementosPagosTotalesId = 0
                Dim gRecibosId = 0
                Dim AddendaNumOrdeId = 0
                Dim ComercioExteriorId = 0
                Dim ComercioExteriorMercanciaId = 0
                Dim MercanciaDescripcionEspecificaId = 0
                Dim ValesDeDespensaENCid = 0
                Dim idValesDeDespensaDETid = 0
                Dim EstadoDeCuentaCombustiblerId = 0
                Dim ACuentaTercerosId = 0
                Dim TipoRelacionCFDIId = 0
                Dim UUIDRelacionadoCFDIId = 0
                ' Map order decides which parent offsets are already known when a child book is
                ' numbered.
                For Each RowField In _importationMapFields
                    Dim dt = dataSet.Tables.Item(RowField.BookOrigen)
                    ' Books not loaded or with no rows keep their offset at its start value.
                    If dt Is Nothing OrElse dt.Rows.Count <= 0 Then Continue For

                    Select Case RowField.BookOrigen
                        Case "gMaestra"
                            gMaestraID = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            ' With a folio of 120 the offset is 119, so a row loaded with NUM_DOC
                            ' 1 becomes 120 and NUM_DOC 3 becomes 122.
                            gMaestraID -= 1

                            For Each row As DataRow In dataSet.Tables("gMaestra").Rows
                                ' Values go through ToString before conversion; a DBNull becomes
                                ' an empty string, Convert.ToInt32 then throws, and the whole
                                ' transaction rolls back.
                                row.Item("NUM_DOC") = gMaestraID + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                            Next

                        Case "gComprobanteENC"
                            gComprobanteID = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            gComprobanteID -= 1

                            For Each row As DataRow In dataSet.Tables("gComprobanteENC").Rows
                                row.Item("NUM_DOC") = gComprobanteID + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                                ' IdgMaestra gets the same gMaestra offset, so a row loaded with
                                ' IdgMaestra 2 and offset 119 points to master row 121, the one
                                ' renumbered from 2.
                                row.Item("IdgMaestra") = gMaestraID + Convert.ToInt32(row.Item("IdgMaestra").ToString())
                            Next

                        Case "gComprobanteDET"
                            ' Detail rows take their header's number: the id read from the detail
                            ' table is not applied to these rows.
                            Dim detailTable = _maestraDAL.GetDetailTableName(RowField.BookDestino)
                            gComprobanteDETid = _importationDAL.GetNextBookId(detailTable, transacConnection)
                            gComprobanteDETid -= 1

                            For Each row As DataRow In dataSet.Tables("gComprobanteDET").Rows
                                ' NUM_DOC becomes the renumbered gComprobanteENC number, linking
                                ' each detail line to its header.
                                row.Item("NUM_DOC") = gComprobanteID + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                            Next

                        Case "ImpuestoProducto"
                            gImpuestoProductoId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            gImpuestoProductoId -= 1

                            For Each row As DataRow In dataSet.Tables("ImpuestoProducto").Rows
                                row.Item("NUM_DOC") = gImpuestoProductoId + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                            Next

                        Case "ImpuestosTraslados"
                            ImpuestosTrasladosId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            ImpuestosTrasladosId -= 1

                            For Each row As DataRow In dataSet.Tables("ImpuestosTraslados").Rows
                                row.Item("NUM_DOC") = ImpuestosTrasladosId + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                                ' IdComprobante is shifted by the gMaestra offset, not the
                                ' comprobante one, so these rows link to master rows.
                                row.Item("IdComprobante") = gMaestraID + Convert.ToInt32(row.Item("IdComprobante").ToString())
                            Next

                        Case "ImpuestosRetenciones"
                            ImpuestosRetencionesId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            ImpuestosRetencionesId -= 1

                            For Each row As DataRow In dataSet.Tables("ImpuestosRetenciones").Rows
                                row.Item("NUM_DOC") = ImpuestosRetencionesId + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                                row.Item("IdComprobante") = gMaestraID + Convert.ToInt32(row.Item("IdComprobante").ToString())
                            Next

                        Case "ComplementosPagosPago"
                            ComplementosPagosPagoId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            ComplementosPagosPagoId -= 1

                            For Each row As DataRow In dataSet.Tables("ComplementosPagosPago").Rows
                                row.Item("NUM_DOC") = ComplementosPagosPagoId + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                                ' Payment rows reference master rows through OperacionId.
                                row.Item("OperacionId") = gMaestraID + Convert.ToInt32(row.Item("OperacionId").ToString())
                            Next

                        Case "ComplementosPagosDoctoRelacionado"
                            ComplementosPagosDoctoRelacionadoId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            ComplementosPagosDoctoRelacionadoId -= 1

                            For Each row As DataRow In dataSet.Tables("ComplementosPagosDoctoRelacionado").Rows
                                row.Item("NUM_DOC") = ComplementosPagosDoctoRelacionadoId + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                                ' Related documents reference payment rows, so the payment book
                                ' must be numbered first.
                                row.Item("OperacionId") = ComplementosPagosPagoId + Convert.ToInt32(row.Item("OperacionId").ToString())
                            Next

                        Case "ComplementosPagosImpuestos"
                            ComplementosPagosImpuestosId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            ComplementosPagosImpuestosId -= 1

                            For Each row As DataRow In dataSet.Tables("ComplementosPagosImpuestos").Rows
                                row.Item("NUM_DOC") = ComplementosPagosImpuestosId + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                                ' Payment tax rows also reference payment rows.
                                row.Item("OperacionId") = ComplementosPagosPagoId + Convert.ToInt32(row.Item("OperacionId").ToString())
                            Next

                        Case "ComplementosPagosTraslado"
                            ComplementosPagosTrasladoId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            ComplementosPagosTrasladoId -= 1

                            For Each row As DataRow In dataSet.Tables("ComplementosPagosTraslado").Rows
                                row.Item("NUM_DOC") = ComplementosPagosTrasladoId + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                                ' The parent is ComplementosPagosImpuestos when that book was
                                ' numbered in this run (offset 0 or above), otherwise the payment
                                ' row.
                                row.Item("OperacionId") = If(ComplementosPagosImpuestosId >= 0, ComplementosPagosImpuestosId, ComplementosPagosPagoId) + Convert.ToInt32(row.Item("OperacionId").ToString())
                            Next

                        Case "ComplementosPagosRetencion"
                            ComplementosPagosRetencionId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            ComplementosPagosRetencionId -= 1

                            For Each row As DataRow In dataSet.Tables("ComplementosPagosRetencion").Rows
                                row.Item("NUM_DOC") = ComplementosPagosRetencionId + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                                ' Uses the same parent choice as the Traslado case above.
                                row.Item("OperacionId") = If(ComplementosPagosImpuestosId >= 0, ComplementosPagosImpuestosId, ComplementosPagosPagoId) + Convert.ToInt32(row.Item("OperacionId").ToString())
                            Next

                        Case "ComplementosPagosTotales"
                            ComplementosPagosTotalesId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            ComplementosPagosTotalesId -= 1

                            For Each row As DataRow In dataSet.Tables("ComplementosPagosTotales").Rows
                                row.Item("NUM_DOC") = ComplementosPagosTotalesId + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                                ' Totals reference master rows, not payment rows.
                                row.Item("OperacionId") = gMaestraID + Convert.ToInt32(row.Item("OperacionId").ToString())
                            Next

                        Case "gRecibos"
                            gRecibosId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            gRecibosId -= 1

                            For Each row As DataRow In dataSet.Tables("gRecibos").Rows
                                row.Item("NUM_DOC") = gRecibosId + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                                ' Receipts carry two references: ComprobanteId follows the
                                ' comprobante header offset and IdOperation the master offset.
                                row.Item("ComprobanteId") = gComprobanteID + Convert.ToInt32(row.Item("ComprobanteId").ToString())
                                row.Item("IdOperation") = gMaestraID + Convert.ToInt32(row.Item("IdOperation").ToString())
                            Next

                        Case "AddendaNumOrden"
                            AddendaNumOrdeId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            AddendaNumOrdeId -= 1

                            For Each row As DataRow In dataSet.Tables("AddendaNumOrden").Rows
                                ' A null NUM_DOC counts as 0, so that row gets the bare offset;
                                ' with folio 50 it becomes 49.
                                Dim NUM_DOC As Integer = If(Not IsDBNull(row.Item("NUM_DOC")), Convert.ToInt32(row.Item("NUM_DOC").ToString()), 0)
                                row.Item("NUM_DOC") = AddendaNumOrdeId + NUM_DOC
                            Next

                        Case "ComercioExterior"
                            ComercioExteriorId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            ComercioExteriorId -= 1

                            For Each row As DataRow In dataSet.Tables("ComercioExterior").Rows
                                row.Item("NUM_DOC") = ComercioExteriorId + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                                row.Item("OperacionId") = gMaestraID + Convert.ToInt32(row.Item("OperacionId").ToString())
                            Next

                        Case "ComercioExteriorMercancia"
                            ComercioExteriorMercanciaId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            ComercioExteriorMercanciaId -= 1

                            For Each row As DataRow In dataSet.Tables("ComercioExteriorMercancia").Rows
                                row.Item("NUM_DOC") = ComercioExteriorMercanciaId + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                                ' Goods rows reference the ComercioExterior rows numbered above.
                                row.Item("OperacionId") = ComercioExteriorId + Convert.ToInt32(row.Item("OperacionId").ToString())
                            Next

                        Case "MercanciaDescripcionEspecifica"
                            MercanciaDescripcionEspecificaId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            MercanciaDescripcionEspecificaId -= 1

                            For Each row As DataRow In dataSet.Tables("MercanciaDescripcionEspecifica").Rows
                                row.Item("NUM_DOC") = MercanciaDescripcionEspecificaId + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                                ' Specific descriptions reference goods rows, making a three-level
                                ' chain that map order must respect.
                                row.Item("OperacionId") = ComercioExteriorMercanciaId + Convert.ToInt32(row.Item("OperacionId").ToString())
                            Next

                        Case "ValesDeDespensaENC"
                            ValesDeDespensaENCid = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            ValesDeDespensaENCid -= 1

                            For Each row As DataRow In dataSet.Tables("ValesDeDespensaENC").Rows
                                row.Item("NUM_DOC") = ValesDeDespensaENCid + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                            Next

                        Case "ValesDeDespensaDET"
                            ' This book reads no folio; its rows take the header's offset, as
                            ' gComprobanteDET does.
                            idValesDeDespensaDETid = ValesDeDespensaENCid
                            idValesDeDespensaDETid -= 1

                            For Each row As DataRow In dataSet.Tables("ValesDeDespensaDET").Rows
                                ' NUM_DOC becomes the renumbered ValesDeDespensaENC number, tying
                                ' each line to its header.
                                row.Item("NUM_DOC") = ValesDeDespensaENCid + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                            Next

                        Case "EstadoDeCuentaCombustible"
                            Dim test As Boolean = True
                            If test Then
                                EstadoDeCuentaCombustiblerId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                                EstadoDeCuentaCombustiblerId -= 1

                                For Each row As DataRow In dataSet.Tables("EstadoDeCuentaCombustible").Rows
                                    row.Item("NUM_DOC") = EstadoDeCuentaCombustiblerId + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                                Next
                            End If

                        Case "ACuentaTerceros"
                            ACuentaTercerosId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            ACuentaTercerosId -= 1

                            For Each row As DataRow In dataSet.Tables("ACuentaTerceros").Rows
                                row.Item("NUM_DOC") = ACuentaTercerosId + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                                ' The master reference column in this book is named gMaestraID.
                                row.Item("gMaestraID") = gMaestraID + Convert.ToInt32(row.Item("gMaestraID").ToString())
                            Next

                        Case "TipoRelacionCFDI"
                            TipoRelacionCFDIId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            TipoRelacionCFDIId -= 1

                            For Each row As DataRow In dataSet.Tables("TipoRelacionCFDI").Rows
                                row.Item("NUM_DOC") = TipoRelacionCFDIId + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                                row.Item("IdOperacion") = gMaestraID + Convert.ToInt32(row.Item("IdOperacion").ToString())
                            Next

                        Case "UUIDRelacionadoCFDI"
                            UUIDRelacionadoCFDIId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            UUIDRelacionadoCFDIId -= 1

                            For Each row As DataRow In dataSet.Tables("UUIDRelacionadoCFDI").Rows
                                row.Item("NUM_DOC") = UUIDRelacionadoCFDIId + Convert.ToInt32(row.Item("NUM_DOC").ToString())
                                ' IdTipo references TipoRelacionCFDI rows renumbered in this run,
                                ' so that book must precede this one in the map.
                                row.Item("IdTipo") = TipoRelacionCFDIId + Convert.ToInt32(row.Item("IdTipo").ToString())
                                row.Item("IdOperacion") = gMaestraID + Convert.ToInt32(row.Item("IdOperacion").ToString())
                            Next

                        Case "gBitacora"
                            Dim gBitacoraId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            gBitacoraId -= 1

                            For Each row As DataRow In dataSet.Tables("gBitacora").Rows
                                ' NUM_DOC is converted as a 64-bit integer here, unlike the 32-bit
                                ' books above.
                                row.Item("NUM_DOC") = gBitacoraId + Convert.ToInt64(row.Item("NUM_DOC").ToString())

                                ' Log rows without a master reference keep an empty IdgMaestra
                                ' instead of failing conversion.
                                If Not String.IsNullOrWhiteSpace(row.Item("IdgMaestra").ToString()) Then
                                    row.Item("IdgMaestra") = gMaestraID + Convert.ToInt32(row.Item("IdgMaestra").ToString())
                                End If
                            Next

                        Case "FailImportXml"
                            Dim FailImportXmlId = _importationDAL.GetFolioOnly(RowField.BookDestino, transacConnection)
                            FailImportXmlId -= 1

                            For Each row As DataRow In dataSet.Tables("FailImportXml").Rows
                                ' Failure records are numbered like the other books but carry no
                                ' parent reference.
                                row.Item("NUM_DOC") = FailImportXmlId + Convert.ToInt64(row.Item("NUM_DOC").ToString())
                            Next

                    End Select
                Next RowField
            Catch ex As Exception
                ' Errors are labelled "SetIds" whatever step failed.
                Throw New Exception($"SetIds: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Reduces a table to one row per distinct key combination while keeping every column. Rows
        ''' RFC A, A, B become two rows: the first A row and the B row.
        ''' </summary>
        Private Function GetReadyData(ByRef dt As DataTable, ByVal colsName As String()) As DataTable
            Try
                ' DefaultView.ToTable with True returns the distinct combinations of only the key
                ' columns.
                Dim dtCopy As DataTable = dt.DefaultView.ToTable(True, colsName)
                Dim dtClone As DataTable = New DataTable()

                ' The clone copies every column name and type but no rows or constraints, so
                ' ImportRow can add the chosen rows.
                For Each columnClon As DataColumn In dt.Columns
                    dtClone.Columns.Add(New DataColumn(columnClon.ColumnName, columnClon.DataType))
                Next columnClon

                For Each row As DataRow In dtCopy.Rows
                    Dim dataCondition As List(Of String) = New List(Of String)()

                    For k As Integer = 0 To colsName.Length - 1
                        ' A null key matches with IS NULL; single quotes are doubled so a value
                        ' like O'X filters as 'O''X'.
                        dataCondition.Add(If(row.IsNull(k), $"{colsName(k)} IS NULL", $"{colsName(k)}='{row.Item(k).ToString().Replace("'", "''")}'"))
                    Next k

                    ' Only the first row matching each key is kept; later duplicates are dropped.
                    Dim newRow As DataRow = dt.Select(String.Join(" AND ", dataCondition))(0)
                    dtClone.ImportRow(newRow)
                Next row

                ' Being ByRef, the caller's variable is replaced too, while the table held in the
                ' DataSet stays as loaded.
                dt = dtClone
                Return dt
            Catch ex As Exception
                Throw New Exception($"GetReadyData: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Processes each auxiliary book independently, collecting errors instead of throwing, so
        ''' one failing book does not stop the rest.
        ''' </summary>
        Private Function ImportAditionalBooks(dsAditionals As DataSet) As String
            Dim messageError As String = String.Empty

            Try
                ' The master table lists the auxiliary books the loader produced; without it there
                ' is nothing to import.
                Dim hasData = DataSetContainsTable(dsAditionals, "AditionalBooksMaster")

                If Not hasData Then
                    Return messageError
                End If

                ' Each master row names a book and the temporary table it is staged in.
                For Each row As DataRow In dsAditionals.Tables("AditionalBooksMaster").Rows
                    Dim BookName As String = row.Item("Book").ToString()
                    Dim BookTemporalTable As String = row.Item("TableTemp").ToString()
                    ' Indexing by a missing name yields Nothing, and that book is skipped.
                    Dim temporalDataTable As DataTable = dsAditionals.Tables(BookName)

                    If Not TableHasData(temporalDataTable) Then
                        Continue For
                    End If

                    ' Each book uses its own connection, outside the main import transaction, so
                    ' earlier books stay written if a later one fails.
                    Dim conImportarMaestra As SqlConnection = New SqlConnection(_connectionString)

                    Try
                        conImportarMaestra.Open()
                        ' The temporary table must be created first: this call also trims the
                        ' book's columns to those the template knows before deduplication and
                        ' insert.
                        CreateTemporalTableByBook(BookName, BookTemporalTable,
                                                   dsAditionals, conImportarMaestra, _connectionString)
                        Dim tblExecSpCreateTnBBOok = GetTemporalDataByBookName(BookName, dsAditionals)
                        ' InsertTable reports failure as text, which is turned into an exception
                        ' below so it reaches this book's catch.
                        Dim resultInsert = InsertTable(tblExecSpCreateTnBBOok, BookTemporalTable, conImportarMaestra)

                        If String.IsNullOrEmpty(resultInsert) Then
                            ' The procedure receives the master row, whose Fields value
                            ' CreateTemporalTableByBook has just filled.
                            Dim dtResult = _importationDAL.ExecuteStoreProcedureBulkInsertToTables(BookTemporalTable,
                                                                                                    row, conImportarMaestra)
                            ' A non-empty first cell in the procedure's result is treated as an
                            ' error message.
                            If TableHasData(dtResult) AndAlso Not IsDBNull(dtResult.Rows(0)(0)) AndAlso
                            Not String.IsNullOrEmpty(dtResult.Rows(0)(0).ToString()) Then
                                Throw New Exception(dtResult.Rows(0)(0).ToString())
                            End If
                        Else
                            Throw New Exception(resultInsert)
                        End If
                    Catch ex As Exception
                        ' Messages are joined with a trailing bar, e.g. "err1|err2|", and the loop
                        ' moves to the next book.
                        messageError += $"{ex.Message}|"
                    Finally
                        ' Closing here also ends the session that owned the temporary table.
                        conImportarMaestra.Close()
                        conImportarMaestra.Dispose()
                    End Try
                Next row

                ' The auxiliary DataSet is disposed once all books are handled.
                dsAditionals.Dispose()
            Catch ex As Exception
                ' Errors outside a single book, such as a missing column in the master table, are
                ' appended without a separator.
                messageError += ex.Message
            End Try

            Return messageError
        End Function

        Private Function DataSetContainsTable(dataset As DataSet, tableName As String) As Boolean
            ' The null-conditional chain makes the result a nullable Boolean; the check itself is
            ' a plain name lookup in the table collection.
            Dim result As Boolean? = dataset?.Tables?.Contains(tableName)
            Return result.Value
        End Function

        ''' <summary>
        ''' Picks the key columns that deduplicate each known book; any other book yields Nothing,
        ''' which InsertTable treats as nothing to write, so the procedure still runs.
        ''' </summary>
        Private Function GetTemporalDataByBookName(BookName As String, ByRef dsAditionals As DataSet) As DataTable
            Try
                Dim dt As DataTable = dsAditionals.Tables.Item(BookName)

                Select Case BookName
                    Case "eClient"
                        Return GetReadyData(dt, {"RFC"})

                    Case "eSupplier"
                        Return GetReadyData(dt, {"RFC"})

                    Case "eEmployee"
                        Return GetReadyData(dt, {"NumEmpleado"})

                    Case "eProduct"
                        Return GetReadyData(dt, {"Clave"})

                    Case "eProductSupplier"
                        Return GetReadyData(dt, {"Clave", "RFCProveedor"})

                    Case "eProductTrabajador"
                        Return GetReadyData(dt, {"Clave", "CodigoProducto"})

                    Case Else
                        Return Nothing
                End Select
            Catch ex As Exception
                Throw New Exception($"GetTempDataByBookName: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' An empty result means success or nothing to write: a Nothing table or blank destination
        ''' returns empty without touching the server.
        ''' </summary>
        Private Function InsertTable(dt As DataTable, DestinationTable As String,
                                     ByRef connection As SqlConnection) As String
            If dt Is Nothing Then Return String.Empty

            If String.IsNullOrEmpty(DestinationTable) Then Return String.Empty

            ' No column mappings are set, so SqlBulkCopy matches source and destination columns by
            ' position; the trimmed table's column order must line up with the temporary table's
            ' definitions.
            Using sqlBulk = New SqlBulkCopy(connection)

                Try
                    sqlBulk.DestinationTableName = DestinationTable
                    sqlBulk.WriteToServer(dt)
                    sqlBulk.Close()
                Catch ex As Exception
                    ' A failure is returned as its message rather than thrown; the Using block
                    ' still disposes the bulk copy.
                    Return ex.Message
                End Try
            End Using

            Return String.Empty
        End Function

        ''' <summary>
        ''' Builds the temporary table for an auxiliary book from the book's template, removes
        ''' loaded columns the template lacks, and records the kept field names on the master row.
        ''' </summary>
        Private Sub CreateTemporalTableByBook(bookName As String, temporalTableName As String,
                                          ByRef aditionalTables As DataSet, ByRef connection As SqlConnection, ByRef ConnectionString As String)
            Try
                Dim HeaderFields As List(Of String) = New List(Of String)()
                Dim NewMasterHeaderFields As List(Of String) = New List(Of String)()
                Dim bookBAL As CoreFoundation.eBOOK.BusinessLayer.CLS_Book = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book() With {
                .ConnectionString = ConnectionString
            }
                ' The template comes from the book's TemplateId, so the book must exist under that
                ' name.
                Dim templatesBal As CoreFoundation.eBook.BusinessLayer.CLS_Template = New CoreFoundation.eBook.BusinessLayer.CLS_Template(bookBAL.GetBook(bookName).TemplateId) With {
                    .ConnectionString = ConnectionString
                }
                Dim bookTemplate As CoreFoundation.eBook.BusinessLayer.CLS_Template = templatesBal

                If bookTemplate Is Nothing Then Return
                ' These are the live columns of the loaded book table, the same collection trimmed
                ' below.
                Dim TemporalFields = GetTableColumnsByBookName(bookName, aditionalTables)
                Dim notDBFields As List(Of String) = New List(Of String)()

                For Each TempfieldColumn As DataColumn In TemporalFields
                    ' Unknown columns are only collected here, because removing from a collection
                    ' while iterating it with For Each throws.
                    If bookTemplate.Fields.Contains(TempfieldColumn.ColumnName) Then
                        ' The lookup passes the type code 'E' as given; a Nothing result skips the
                        ' column without removing it.
                        Dim templateFieldInfo = bookTemplate.Fields.GetField(TempfieldColumn.ColumnName, "E"c)
                        If templateFieldInfo Is Nothing Then Continue For
                        ' The field name is recorded even when its type falls into Case Else and
                        ' gets no column definition.
                        NewMasterHeaderFields.Add(templateFieldInfo.FieldName)

                        Select Case templateFieldInfo.FieldType.ToUpper()
                            Case "CLAVE", "TEXTO", "ARCHIVO"
                                ' Length 50 gives nvarchar(50); any length above 4000 gives
                                ' nvarchar(MAX).
                                HeaderFields.Add($"{templateFieldInfo.FieldName} nvarchar({If(templateFieldInfo.Length > 4000, "MAX", templateFieldInfo.Length.ToString())})")

                                Exit Select
                            Case "NUMERO"
                                HeaderFields.Add($"{templateFieldInfo.FieldName} float")

                                Exit Select
                            Case "FECHA"
                                HeaderFields.Add($"{templateFieldInfo.FieldName} datetime")

                                Exit Select
                            Case "SINO"
                                HeaderFields.Add($"{templateFieldInfo.FieldName} bit")

                                Exit Select
                            ' Other field types get no column in the temporary table.
                            Case Else

                                Exit Select
                        End Select
                    Else
                        notDBFields.Add(TempfieldColumn.ColumnName)
                    End If
                Next TempfieldColumn

                'Elimina las columnas que no se encuentren en la base de datos
                If notDBFields.Count > 0 Then

                    For Each TempfieldColumn As String In notDBFields
                        ' Removal happens on the DataSet's own table, so deduplication and the
                        ' bulk copy both see the trimmed columns.
                        aditionalTables.Tables(bookName).Columns.Remove(TempfieldColumn)
                    Next TempfieldColumn
                End If

                ' Created on the connection passed in, the same one later used for the insert and
                ' the procedure.
                _importationDAL.CreateTemporalTable(HeaderFields, temporalTableName, connection)
                'Se agrega a las definiciones de los libros aditionales el tipo de configuracion por que solo se crean de tipo C en la importacion
                Dim tempRow As DataRow = aditionalTables.Tables("AditionalBooksMaster").Rows.Find(bookName)
                tempRow.BeginEdit()
                ' The comma-joined names, e.g. "RFC,Nombre", are stored on the row that
                ' ImportAditionalBooks later passes to the stored procedure.
                tempRow.Item("Fields") = String.Join(",", NewMasterHeaderFields)
                tempRow.EndEdit()
            Catch ex As Exception
                Throw New Exception($"CreateTemporalTableByBook: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Returns the live column collection for the six known auxiliary books and Nothing for any
        ''' other name.
        ''' </summary>
        Private Function GetTableColumnsByBookName(BookName As String, ByRef dsAditionals As DataSet) As DataColumnCollection
            Select Case BookName
                Case "eClient"
                    Return dsAditionals.Tables.Item("eClient").Columns

                Case "eSupplier"
                    Return dsAditionals.Tables.Item("eSupplier").Columns

                Case "eEmployee"
                    Return dsAditionals.Tables.Item("eEmployee").Columns

                Case "eProduct"
                    Return dsAditionals.Tables.Item("eProduct").Columns

                Case "eProductSupplier"
                    Return dsAditionals.Tables.Item("eProductSupplier").Columns

                Case "eProductTrabajador"
                    Return dsAditionals.Tables.Item("eProductTrabajador").Columns

                Case Else
                    Return Nothing
            End Select
        End Function
    End Class
End Namespace
