' Imports invoice XML files into the master book and its related books, working through the file
' list in fixed-size groups. Each group first reads a UUID from every file and rejects empty or
' repeated ones. It then asks the data layer which UUIDs are already stored, and parses each
' remaining file by its version (3.2 or 3.3) into rows of fifteen book tables registered with a
' CLS_gMaestraDAL created for that group. Payroll receipts and multi-payment files are expanded
' into extra rows before one InsertBooksG call stores the group. The schema tables, NumRow,
' NumError, FullfileNames and uuids persist for the whole run, while the DAL and its Id counters
' are new for each group. Rows and messages reach the caller through Callback events, and the
' multi-company log is saved in the Finally block whether or not an exception escapes.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.ImportXMLBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data.CLS_gMaestraDAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace Business
    Partial Public Class CLS_IoXMLBAL

        ''' <summary>
        ''' Imports Files in groups of 100. It reads each file's UUID, skips those already stored,
        ''' builds the master, invoice, tax, payment and payroll books for the rest, and inserts
        ''' each group in one call. Progress goes through Callback events (NEWROW, MESSAGESPLASH,
        ''' UPDATEROW, UPDATESTATUS). A multi-company log with one entry per file is always saved at
        ''' the end, and source files processed without error are deleted once their group is
        ''' inserted.
        ''' </summary>
        Public Sub ImportarXMLBULK(
                              ByVal Callback As LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack,
                              ByVal Files As List(Of System.IO.FileInfo),
                              ByVal MoveXML As Boolean)

            ' Sets the stride of the outer For only. The inner loop has its own literal bound of
            ' 99, so both must change together to alter the group size.
            Const _Bulk As Integer = 100
            ' Created once and handed to every GetXmlFileInfo call in the run, rather than rebuilt
            ' for each file.
            Dim _SourceTable As DataTable = CreateSourceTable()

            ' Declared outside the Try so that the Finally block can still fill and save the log
            ' when the import throws partway through.
            Dim BitacoraMulti As New Entities.Zalrevik.Multiempresa.CLS_BitacoraMultiempresa_Info
            ' Receives one entry per file that reaches the per-file Try, added in that file's
            ' Finally. Entries of a group whose insert fails are later rewritten through
            ' groupDetails, which holds the same objects.
            Dim BitacoraMultiDetails As New List(Of Entities.Zalrevik.Multiempresa.CLS_BitacoraMultiempresa_Info.detailsInfo)

            Try
                ' Holds the path of the file being processed. It is set from the group table just
                ' before the existence check and is then the path given to every reader and parser
                ' for that file.
                Dim msgOK As String = String.Empty
                ' Captured from the master's uuid right after the version-specific build and
                ' before any payment suffix is appended, so uuids receives the file's own UUID.
                Dim UUIDbuild As String = String.Empty
                Dim IsError As Boolean = False

                Dim IsValidRFCReceptor As Boolean = False
                Dim IsImportedSerieFolio As Boolean = False
                Dim IsImportedPagos As Boolean = False
                Dim IsRFCEmisorEmpty As Boolean = False
                Dim IsImportedNominas As Boolean = False
                ' Guards the outer While and is set True only by the end-of-group test at the
                ' bottom of the For.
                Dim Isreimportar As Boolean = False

                ' One instance variable is reused for every file. Its XML property is set and the
                ' object is handed to CreategComprobanteObject before CreategMaestraObject
                ' replaces it with a fresh object for that file.
                Dim _gMaestraInfo As New Entity.CLS_gMaestraInfo
                Dim _gMaestraBAL As New CLS_gMaestraBAL
                Dim _gMaestraData As New CLS_gMaestraDAL
                Dim _gComprobanteData As New CLS_gComprobanteDAL
                Dim _gComprobanteInfo As Entity.CLS_gComprobanteInfo

                Dim oCompania As New DefaultBooks.CLS_CompaniaBAL
                Dim iCompania As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
                ' The company's RFC fills both the log header and each per-file detail entry.
                iCompania = oCompania.GetCompaniaInfo
                ' Gets one UUID for every file that passes IsValid and is never cleared. After the
                ' first group that built something, its Count stays above zero, so later groups
                ' reach InsertBooksG whatever they built.
                Dim uuids As New List(Of String)
                ' The schemas are fetched once per run by book name and the second argument. The
                ' second comprobante schema, fetched with "2", is later registered under
                ' BookDetailName, while the others use their own book names.
                Dim nomTable = _gMaestraBAL.GetTableSchemaG(_gMaestraData.BookName, "1")
                Dim comprobanteTable = _gMaestraBAL.GetTableSchemaG(_gComprobanteData.BookName, "1")
                Dim comprobanteDetTable = _gMaestraBAL.GetTableSchemaG(_gComprobanteData.BookName, "2")
                Dim trasTable = _gMaestraBAL.GetTableSchemaG("gTraslados", "1")
                Dim retTable = _gMaestraBAL.GetTableSchemaG("gRetenciones", "1")
                Dim pagosTable = _gMaestraBAL.GetTableSchemaG("ComplementosPagosPago", "1")
                Dim pagosDoctosTable = _gMaestraBAL.GetTableSchemaG("ComplementosPagosDoctoRelacionado", "1")
                Dim pagosImpuestoTable = _gMaestraBAL.GetTableSchemaG("ComplementosPagosImpuestos", "1")
                Dim pagosTrasTable = _gMaestraBAL.GetTableSchemaG("ComplementosPagosTraslado", "1")
                Dim pagosRetTable = _gMaestraBAL.GetTableSchemaG("ComplementosPagosRetencion", "1")
                Dim bitTable = _gMaestraBAL.GetTableSchemaG("gBitacora", "1")
                Dim reciboTable = _gMaestraBAL.GetTableSchemaG("gRecibos", "1")
                Dim ComercioExteriorTable = _gMaestraBAL.GetTableSchemaG("gComercioExterior", "1")
                Dim ComercioExteriorMercanciaTable = _gMaestraBAL.GetTableSchemaG("gComercioExteriorMercancia", "1")
                Dim MercanciaDescripcionEspecificaTable = _gMaestraBAL.GetTableSchemaG("gMercanciaDescripcionEspecifica", "1")
                ' Replaced for each group by GetListaUUIDG. It is then searched with a Select
                ' filter on its UUID column and never modified.
                Dim uuidinDataBase As New DataTable
                ' Holds the File and UUID pairs accepted for the current group. Its rows drive the
                ' per-file loop, and it is cleared at the start of every group.
                Dim uuidTable As New DataTable
                uuidTable.Columns.Add("File")
                uuidTable.Columns.Add("UUID")

                BitacoraMulti.FechaEjecucion = Date.Now
                ' Counts every file passed in, including those later rejected for a missing or
                ' repeated UUID.
                BitacoraMulti.NumBuscados = Files.Count
                BitacoraMulti.RFC = iCompania.Rfc
                BitacoraMulti.FechaFin = Date.Now
                ' Start, end and execution times all begin as the same moment. Only
                ' FechaTerminacion is set again, in the Finally block.
                BitacoraMulti.FechaInicio = Date.Now

                If Files IsNot Nothing AndAlso Files.Count > 0 Then

                    Dim importBAL As New CLS_GeneralConfigBAL
                    Dim importConfig1 As Entity.CLS_GeneralConfigInfo
                    importConfig1 = importBAL.GetGeneralConfig()
                    ' IIf evaluates both branches, so ImportErrorPath is read even when MoveXML is
                    ' False. In that case GetXmlFileInfo receives an empty error path.
                    Dim ErrorPath As String = IIf(MoveXML = True, importConfig1.ImportErrorPath, String.Empty)
                    Dim ProccesPath As String = IIf(MoveXML = True, importConfig1.ImportProcesedPath, String.Empty)

                    Dim _gTrasladosInfo As New Entity.CLS_gTrasladosInfo
                    Dim _gRetencionesInfo As New Entity.CLS_gRetencionesInfo
                    ' A 1-based running count of accepted files across all groups and passes. It
                    ' numbers the Importando message and feeds the end test at the bottom.
                    Dim NumRow As Integer = 1
                    ' A comma-joined list of quoted UUIDs with single quotes doubled; UUIDs A and
                    ' B give 'A','B'. It grows across every group and serves both as the duplicate
                    ' check and as the argument to GetListaUUIDG.
                    Dim FullfileNames As String = String.Empty
                    Dim nTotalUUID As Integer = 1
                    Dim UUIDFromFile As String

                    ' Counts files rejected while reading UUIDs, either empty or already seen. It
                    ' spans all groups and passes and is copied into the log after each group.
                    Dim NumError As Integer = 0
                    ' Quoted, comma-joined FileName values of the files built in the current
                    ' group. They are sent with UPDATESTATUS after a successful insert and then
                    ' emptied.
                    Dim filesNamesReimp As String = String.Empty

                    If Files.Count > 0 Then

                        ' Walks the whole file list again whenever the end test has not matched by
                        ' the end of a pass. On a repeat pass, every UUID already in FullfileNames
                        ' is rejected and counted in NumError again.
                        While Isreimportar = False

                            ' r is the index of the first file of the group; for 250 files it
                            ' takes the values 0, 100 and 200.
                            For r = 0 To Files.Count - 1 Step _Bulk
                                uuidTable.Clear()
                                ' Clearing the schema tables drops the rows built for the previous
                                ' group, so each insert carries only the current group's data.
                                For Each bookTable As DataTable In {nomTable, comprobanteTable, comprobanteDetTable, trasTable, retTable, pagosTable, pagosDoctosTable, pagosImpuestoTable, pagosTrasTable, pagosRetTable, bitTable, reciboTable, ComercioExteriorTable, ComercioExteriorMercanciaTable, MercanciaDescripcionEspecificaTable}
                                    bookTable.Clear()
                                Next
                                ' Collects the log entries of files that finished without an
                                ' exception in this group. It decides which source files are
                                ' deleted or marked as failed once the insert result is known.
                                Dim groupDetails As New List(Of Entities.Zalrevik.Multiempresa.CLS_BitacoraMultiempresa_Info.detailsInfo)

                                'Aqui valida que solo revise 100
                                For t = 0 To 99
                                    ' Ends the last, shorter group. With 250 files and r = 200,
                                    ' the loop stops when t reaches 50.
                                    If r + t = Files.Count Then Exit For

                                    Dim _file As IO.FileInfo = Files.Item(r + t)
                                    'Importar XML

                                    UUIDFromFile = GetUUID(_file.FullName)
                                    ' A file with an empty UUID is only counted: it gets no group
                                    ' row, no screen row, no event and no log entry.
                                    If String.IsNullOrEmpty(UUIDFromFile) Then
                                        'comprobar que tiene Archivo sin UUID
                                        NumError += 1
                                    Else
                                        ' Matching the quoted and escaped form stops one UUID from
                                        ' matching inside a longer one. Because FullfileNames
                                        ' spans earlier groups, a UUID seen anywhere earlier in
                                        ' the run is rejected here.
                                        If FullfileNames.Contains("'" & UUIDFromFile.Replace("'", "''") & "'") Then
                                            NumError += 1
                                        Else

                                            ' Only accepted files enter uuidTable, so the per-file
                                            ' loop and NumRow never see rejected ones.
                                            Dim row = uuidTable.NewRow()
                                            row("File") = _file.FullName 'Nombre de archivo
                                            row("UUID") = UUIDFromFile 'UUID
                                            uuidTable.Rows.Add(row)

                                            ' The first UUID goes in without a leading comma, and
                                            ' later ones are appended after one.
                                            If String.IsNullOrEmpty(FullfileNames) Then
                                                FullfileNames = "'" & row("UUID").ToString.Replace("'", "''") & "'"
                                            Else
                                                FullfileNames = FullfileNames & ",'" & row("UUID").ToString.Replace("'", "''") & "'"
                                            End If

                                        End If
                                    End If
                                Next

                                ' Assigned after every group, so the log keeps the running total
                                ' even if a later group throws.
                                BitacoraMulti.NumError = NumError
                                'Validar Existente
                                uuidinDataBase = _gMaestraData.GetListaUUIDG(FullfileNames)
                                Dim sqlDatosImportados = String.Empty

                                ' A new DAL for each group. Its BooksList registers the fifteen
                                ' tables under their book names, and all build and insert calls
                                ' for the group go through this one instance.
                                Dim _gMaestraDataBulk As New CLS_gMaestraDAL
                                _gMaestraDataBulk.BooksList = New List(Of ZalrevikBooks)
                                _gMaestraDataBulk.BooksList.Add(_gMaestraDataBulk.AddDTToProcessG(nomTable, _gMaestraData.BookName))
                                _gMaestraDataBulk.BooksList.Add(_gMaestraDataBulk.AddDTToProcessG(comprobanteTable, _gComprobanteData.BookName))
                                ' Later code finds the header and detail books by the literal
                                ' names gComprobanteENC and gComprobanteDET. Those Find calls only
                                ' succeed if these registrations carry exactly those names.
                                _gMaestraDataBulk.BooksList.Add(_gMaestraDataBulk.AddDTToProcessG(comprobanteDetTable, _gComprobanteData.BookDetailName))
                                _gMaestraDataBulk.BooksList.Add(_gMaestraDataBulk.AddDTToProcessG(trasTable, "gTraslados"))
                                _gMaestraDataBulk.BooksList.Add(_gMaestraDataBulk.AddDTToProcessG(retTable, "gRetenciones"))
                                _gMaestraDataBulk.BooksList.Add(_gMaestraDataBulk.AddDTToProcessG(pagosTable, "ComplementosPagosPago"))
                                _gMaestraDataBulk.BooksList.Add(_gMaestraDataBulk.AddDTToProcessG(pagosDoctosTable, "ComplementosPagosDoctoRelacionado"))
                                _gMaestraDataBulk.BooksList.Add(_gMaestraDataBulk.AddDTToProcessG(pagosImpuestoTable, "ComplementosPagosImpuestos"))
                                _gMaestraDataBulk.BooksList.Add(_gMaestraDataBulk.AddDTToProcessG(pagosTrasTable, "ComplementosPagosTraslado"))
                                _gMaestraDataBulk.BooksList.Add(_gMaestraDataBulk.AddDTToProcessG(pagosRetTable, "ComplementosPagosRetencion"))
                                _gMaestraDataBulk.BooksList.Add(_gMaestraDataBulk.AddDTToProcessG(reciboTable, "gRecibos"))
                                _gMaestraDataBulk.BooksList.Add(_gMaestraDataBulk.AddDTToProcessG(bitTable, "gBitacora"))
                                _gMaestraDataBulk.BooksList.Add(_gMaestraDataBulk.AddDTToProcessG(ComercioExteriorTable, "gComercioExterior"))
                                _gMaestraDataBulk.BooksList.Add(_gMaestraDataBulk.AddDTToProcessG(ComercioExteriorMercanciaTable, "gComercioExteriorMercancia"))
                                _gMaestraDataBulk.BooksList.Add(_gMaestraDataBulk.AddDTToProcessG(MercanciaDescripcionEspecificaTable, "gMercanciaDescripcionEspecifica"))
                                'Identificadores para relacionar comprobante con pagos
                                _gMaestraDataBulk.IdMaestra = 0
                                ' The Id counters double as row positions inside this group's
                                ' tables. The payroll code reads IdMaestra - 1 and IdComprobante -
                                ' 1 as the rows just built, which relies on the counters starting
                                ' at zero with empty tables.
                                _gMaestraDataBulk.IdComprobante = 0
                                _gMaestraDataBulk.IdImpuestoTras = 0
                                _gMaestraDataBulk.IdImpuestoRet = 0
                                _gMaestraDataBulk.IdPago = 0
                                _gMaestraDataBulk.IdPagoDocto = 0
                                _gMaestraDataBulk.IdPagoImpuesto = 0
                                _gMaestraDataBulk.IdPagoRet = 0
                                _gMaestraDataBulk.IdPagoTras = 0
                                _gMaestraDataBulk.IdRecibo = 0
                                _gMaestraDataBulk.IdBitacora = 0
                                _gMaestraDataBulk.IdComercioExterior = 0
                                _gMaestraDataBulk.IdComercioExteriorMercancia = 0
                                _gMaestraDataBulk.IdMercanciaDescripcionEspecifica = 0

                                ' Processes the accepted files of the group in the order they were
                                ' read. Each file's outcome is reported and logged inside its own
                                ' Try, so one failing file does not stop the rest.
                                For Each Rowdtfiles As System.Data.DataRow In uuidTable.Rows
                                    Dim DataRowResult As System.Data.DataRow
                                    Dim sqlOutput As String = String.Empty
                                    ' A new entry for each file. Files rejected before the With
                                    ' block below get an entry that holds only Status and Mensaje.
                                    Dim bitacoraDetails As New Entities.Zalrevik.Multiempresa.CLS_BitacoraMultiempresa_Info.detailsInfo

                                    Try

                                        ' The ResultMessage column of the returned row carries any
                                        ' read error. An empty value is what lets the file
                                        ' continue past the check below.
                                        DataRowResult = GetXmlFileInfo(
                                importConfig1.TipoFecha,
                                Rowdtfiles("File"),
                                ErrorPath,
                                _SourceTable,
                                Nothing)

                                        ' Sends the freshly read row to the screen before any
                                        ' validation, so rejected files still appear as rows.
                                        Callback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "NEWROW", .Obj = DataRowResult})
                                        Dim uuidfile As String

                                        ' The UUID is read from the file a second time just for
                                        ' the splash detail line.
                                        uuidfile = GetUUID(CStr(Rowdtfiles("File")))
                                        ' The total excludes files without a UUID, or repeating
                                        ' one, counted so far, so it can shrink as later groups are
                                        ' read. For example,
                                        ' 250 files with 4 missing in the first group show
                                        ' "Importando 1 de 246".
                                        Callback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "MESSAGESPLASH", .MssgGral = String.Format("Importando {0} de {1}", NumRow, Files.Count - NumError), .MssgDet = uuidfile})

                                        ' Read right after GetXmlFileInfo and passed unchanged to
                                        ' every BuildDataBooksG call made for this file.
                                        Dim comercioExteriorInfo As List(Of Entity.CLS_ComercioExteriorInfo) = ComplementoComercioExteriorInfoFile
                                        ' The throw sends the read message to the Catch, which
                                        ' stores it back shortened and escaped; the Finally then
                                        ' marks the log entry ERROR.
                                        If Not String.IsNullOrEmpty(DataRowResult("ResultMessage").ToString) Then
                                            Throw New Exception(DataRowResult("ResultMessage").ToString)
                                        End If

                                        msgOK = Rowdtfiles("File")
                                        ' The filter quotes the UUID with no escaping of its own.
                                        ' A match means the invoice is already stored.
                                        Dim UUIDexisting = uuidinDataBase.Select(String.Format("UUID='{0}'", DataRowResult("UUID")))

                                        If UUIDexisting.Count > 0 Then
                                            ' The Catch overwrites this text with the thrown
                                            ' message, so only IsValid = 2 reaches the UPDATEROW
                                            ' event unchanged.
                                            DataRowResult("ResultMessage") = String.Format(
                                                "Ya existe el comprobante {0}-{1}", DataRowResult("Serie"), DataRowResult("Folio"))
                                            DataRowResult("IsValid") = 2

                                            Throw New Exception("El comprobante ya existe")
                                        End If


                                        ' Filled only for files that pass the existence check.
                                        ' Archivo later becomes the path that gets deleted once
                                        ' the group is inserted.
                                        With bitacoraDetails
                                            .Archivo = DataRowResult("FullFileName")
                                            .RealizadoPor = PROCNASA.[GLOBAL].gUsuario.Nombre
                                            .FechaCreacion = Date.Now
                                            .RFCEmpresa = iCompania.Rfc
                                            .UUID = DataRowResult("UUID")
                                        End With


                                        ' When IsValid returns False, nothing is built and nothing
                                        ' is thrown. The file is still logged as OK and counted in
                                        ' NumRow.
                                        If IsValid(msgOK) Then
                                            DataRowResult("ResultMessage") = "Procesando.."
                                            Dim _Comprobante33 As New EntityObjects.cfdv3_3.Comprobante
                                            Dim _Comprobante32 As New EntityObjects.cfdv3_2.Comprobante
                                            ' Sets XML on the object kept from the previous file.
                                            ' That object is passed to CreategComprobanteObject on
                                            ' the next lines before being replaced.
                                            _gMaestraInfo.XML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(msgOK, Nothing)
                                            _gComprobanteInfo = New Entity.CLS_gComprobanteInfo
                                            ' Builds a base comprobante that the version-specific
                                            ' builder below receives as its first argument and
                                            ' completes.
                                            _gComprobanteInfo = CreategComprobanteObject(Nothing, _gMaestraInfo, 0)

                                            Dim fileVersion As String = DataRowResult("Version")
                                            DataRowResult("ResultMessage") = "Creando detalle.."

                                            ' Only the exact text 3.3 takes the 3.3 loaders. Every
                                            ' other version value, empty included, is loaded as
                                            ' 3.2.
                                            If fileVersion = "3.3" Then
                                                _Comprobante33 = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(msgOK)
                                                _gMaestraInfo = CreategMaestraObject(DataRowResult)
                                                _gComprobanteInfo = CreategComprobanteObject3_3(
                                                    _gComprobanteInfo,
                                                    _Comprobante33, msgOK)
                                                _gMaestraInfo.Descuento = GetDescuento33(_Comprobante33)
                                                ' Taken before the payment loop can append a suffix
                                                ' to the master's uuid.
                                                UUIDbuild = _gMaestraInfo.uuid
                                            Else
                                                _Comprobante32 = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(msgOK)
                                                _gMaestraInfo = CreategMaestraObject(DataRowResult)
                                                ' The ISH tax setter is applied to 3.2 files only.
                                                SetImpuestoISH(_gMaestraInfo, _Comprobante32)
                                                _gComprobanteInfo = CreategComprobanteObject(_gComprobanteInfo, _Comprobante32, msgOK)
                                                UUIDbuild = _gMaestraInfo.uuid
                                                _gMaestraInfo.Descuento = GetDescuento32(_Comprobante32)
                                            End If

                                            'Traslados
                                            Dim tras As List(Of Entity.CLS_gTrasladosInfo) = If(fileVersion = "3.2",
                                            _gMaestraData.GetImpuestosTrasladados32G(_Comprobante32),
                                            _gMaestraData.GetImpuestosTrasladados33G(_Comprobante33)
                                        )


                                            'Retenciones
                                            Dim ret As List(Of Entity.CLS_gRetencionesInfo) = If(fileVersion = "3.2",
                                        _gMaestraData.GetImpuestosRetenidos32G(_Comprobante32),
                                        _gMaestraData.GetImpuestosRetenidos33G(_Comprobante33))

                                            'Pagos
                                            Dim _pagos As List(Of EntityObjects.Complementos.CLS_Pago) = If(fileVersion = "3.3", _gMaestraData.GetPagosG(msgOK), Nothing)

                                            ' The tax lists above split on 3.2 versus anything
                                            ' else, and payments exist only for 3.3. For any other
                                            ' version, neither build branch runs and the file adds
                                            ' no book rows.
                                            If fileVersion = "3.2" Then
                                                ' A non-empty result from BuildDataBooksG is raised
                                                ' as the file's error and ends processing of that
                                                ' file.
                                                Dim resultBuild32 As String = _gMaestraDataBulk.BuildDataBooksG(_gMaestraInfo, _gComprobanteInfo, tras, ret, _pagos, comercioExteriorInfo)
                                                If Not String.IsNullOrEmpty(resultBuild32) Then Throw New Exception(resultBuild32)
                                            End If

                                            If fileVersion = "3.3" Then
                                                ' An empty payment list means a plain 3.3 invoice,
                                                ' built once with that empty list.
                                                If _pagos.Count = 0 Then
                                                    Dim resultBuild33 As String = _gMaestraDataBulk.BuildDataBooksG(_gMaestraInfo, _gComprobanteInfo, tras, ret, _pagos, comercioExteriorInfo)
                                                    If Not String.IsNullOrEmpty(resultBuild33) Then Throw New Exception(resultBuild33)
                                                Else
                                                    'Un comprobante por cada pago
                                                    Dim uuidOriginal As String = _gMaestraInfo.uuid
                                                    ' Each payment gets its own set of books with the
                                                    ' same taxes and foreign-trade data. A file with
                                                    ' UUID X and three payments yields X, X-1 and X-2.
                                                    For nPago = 0 To _pagos.Count - 1
                                                        Dim pagoActual As New List(Of EntityObjects.Complementos.CLS_Pago)
                                                        pagoActual.Add(_pagos(nPago))
                                                        If nPago > 0 Then
                                                            ' Master and comprobante receive the same suffix so
                                                            ' each set stays unique. _gMaestraInfo keeps the
                                                            ' last suffixed value after the loop ends.
                                                            _gMaestraInfo.uuid = String.Format("{0}-{1}", uuidOriginal, nPago.ToString)
                                                            _gComprobanteInfo.UUID = String.Format("{0}-{1}", uuidOriginal, nPago.ToString)
                                                        End If
                                                        Dim resultBuildPago As String = _gMaestraDataBulk.BuildDataBooksG(_gMaestraInfo, _gComprobanteInfo, tras, ret, pagoActual, comercioExteriorInfo)
                                                        If Not String.IsNullOrEmpty(resultBuildPago) Then Throw New Exception(resultBuildPago)
                                                    Next
                                                End If
                                            End If

                                            Dim myReciboBal As New CLS_ReciboBAL
                                            ' The payroll readers take a 3.2-shaped object. For
                                            ' 3.3 files it is filled field by field below; for 3.2
                                            ' files the parsed object is used directly.
                                            Dim _Comprobante As New EntityObjects.cfdv3_2.Comprobante
                                            Dim _ComplementoNomina As New List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)
                                            Dim userNomina As New CFDLib.Entities.NominaEntity

                                            ' Payroll handling depends on the exact Origen text,
                                            ' accent included.
                                            If _gMaestraInfo.Origen = "Recibos de Nómina" Then
                                                'revisar si es de 3.2
                                                Dim xmlComprobante As Object = ""
                                                ' Only the 3.3 fields the payroll readers take are
                                                ' mapped. Every receiver address part is set to an
                                                ' empty string rather than left unset.
                                                If fileVersion = "3.3" Then

                                                    _Comprobante.Complemento = New EntityObjects.cfdv3_2.ComprobanteComplemento
                                                    ' Passes the raw complement nodes through, so the
                                                    ' payroll complement of a 3.3 file stays available
                                                    ' to the readers.
                                                    _Comprobante.Complemento.Any = _Comprobante33.Complemento.Any
                                                    _Comprobante.Emisor = New EntityObjects.cfdv3_2.ComprobanteEmisor
                                                    _Comprobante.Emisor.rfc = _Comprobante33.Emisor.Rfc
                                                    _Comprobante.Emisor.nombre = _Comprobante33.Emisor.Nombre

                                                    _Comprobante.Receptor = New EntityObjects.cfdv3_2.ComprobanteReceptor
                                                    _Comprobante.Receptor.rfc = _Comprobante33.Receptor.Rfc
                                                    _Comprobante.Receptor.nombre = _Comprobante33.Receptor.Nombre
                                                    _Comprobante.Receptor.Domicilio = New EntityObjects.cfdv3_2.t_Ubicacion
                                                    _Comprobante.Receptor.Domicilio.calle = ""
                                                    _Comprobante.Receptor.Domicilio.noExterior = ""
                                                    _Comprobante.Receptor.Domicilio.noInterior = ""
                                                    _Comprobante.Receptor.Domicilio.referencia = ""
                                                    _Comprobante.Receptor.Domicilio.colonia = ""
                                                    _Comprobante.Receptor.Domicilio.localidad = ""
                                                    _Comprobante.Receptor.Domicilio.municipio = ""
                                                    _Comprobante.Receptor.Domicilio.estado = ""
                                                    _Comprobante.Receptor.Domicilio.pais = ""
                                                    _Comprobante.Receptor.Domicilio.codigoPostal = ""

                                                    _Comprobante.serie = _Comprobante33.Serie
                                                    _Comprobante.folio = _Comprobante33.Folio
                                                    _Comprobante.Moneda = _Comprobante33.Moneda
                                                    ' TipoCambio is converted to text because the 3.2
                                                    ' shape stores it as a string.
                                                    _Comprobante.TipoCambio = _Comprobante33.TipoCambio.ToString
                                                    _Comprobante.metodoDePago = _Comprobante33.MetodoPago
                                                    _Comprobante.condicionesDePago = _Comprobante33.CondicionesDePago
                                                    _Comprobante.formaDePago = _Comprobante33.FormaPago
                                                    _Comprobante.subTotal = _Comprobante33.SubTotal
                                                    _Comprobante.total = _Comprobante33.Total

                                                    _Comprobante.Conceptos = New List(Of EntityObjects.cfdv3_2.ComprobanteConcepto)

                                                    For Each itemConcepto In _Comprobante33.Conceptos
                                                        Dim _conceptoTemp As New EntityObjects.cfdv3_2.ComprobanteConcepto
                                                        _conceptoTemp.cantidad = itemConcepto.Cantidad
                                                        _conceptoTemp.descripcion = itemConcepto.Descripcion
                                                        _conceptoTemp.importe = itemConcepto.Importe
                                                        _conceptoTemp.noIdentificacion = itemConcepto.NoIdentificacion
                                                        ' The 3.2 unidad field receives the 3.3 unit key.
                                                        _conceptoTemp.unidad = itemConcepto.ClaveUnidad
                                                        _conceptoTemp.valorUnitario = itemConcepto.ValorUnitario
                                                        _Comprobante.Conceptos.Add(_conceptoTemp)
                                                    Next
                                                    ' Copies the first concept's description again; this
                                                    ' throws when the 3.3 file has no concepts. The
                                                    ' value later becomes TipoNomina on the master row.
                                                    _Comprobante.Conceptos(0).descripcion = _Comprobante33.Conceptos(0).Descripcion

                                                Else
                                                    _Comprobante = _Comprobante32

                                                End If

                                                Dim dsFromFile As New DataSet
                                                ' Loading the file as a plain DataSet turns each
                                                ' Nomina element into rows of a Nomina table, so its
                                                ' Version attribute can be checked without the typed
                                                ' classes.
                                                dsFromFile.ReadXml(msgOK)

                                                Dim newDataBook As New List(Of CLS_BookDataset)
                                                Dim nominaVersion = String.Empty
                                                'validar la version de nomina que trae el comprobante 

                                                If dsFromFile IsNot Nothing And dsFromFile.Tables.Contains("Nomina") And dsFromFile.Tables("Nomina").Rows.Count > 0 Then

                                                    'si Existe nomina

                                                    If dsFromFile.Tables("Nomina").Columns.Contains("Version") Then

                                                        ' Version 1.2 can yield several books from one file
                                                        ' through the list reader, while any other version
                                                        ' value is read as 1.1 into a single book. Without a
                                                        ' Version column, no book is read and no receipt
                                                        ' rows are added.
                                                        If dsFromFile.Tables("Nomina").Rows(0).Item("Version").ToString = "1.2" Then
                                                            'buscar si trae el cfdi relacionado segun el uuid que trae 
                                                            nominaVersion = "1.2"
                                                            newDataBook = myReciboBal.GetNomina12BookDataSet_List(msgOK, _Comprobante, _gMaestraInfo.uuid)
                                                        Else

                                                            nominaVersion = "1.1"
                                                            Dim newBook = myReciboBal.GetNominaBookDataSet(msgOK, _Comprobante, _gMaestraInfo.uuid)
                                                            newDataBook.Add(newBook)
                                                        End If

                                                    End If

                                                End If


                                                If newDataBook.Count > 0 Then

                                                    ' Book 0 reuses the master, header and detail rows
                                                    ' that BuildDataBooksG already created. Each later
                                                    ' book clones them and gets a suffixed UUID.
                                                    Dim nCfdi = 0

                                                    For Each itemcfdi In newDataBook
                                                        'recorrer y guardar todos los cfdis de nomina
                                                        Dim itemVersion = nominaVersion
                                                        ' The payroll key comes from the first header row of
                                                        ' the book, or is empty when that cell is empty.
                                                        Dim claveNomina = If(Not String.IsNullOrEmpty(itemcfdi.HeaderTable.Rows(0)("ClaveNomina").ToString), itemcfdi.HeaderTable.Rows(0)("ClaveNomina").ToString, String.Empty)

                                                        If nCfdi > 0 Then
                                                            ' Later books append their index after the dash-free
                                                            ' UUID inside the key. With UUID AB-CD and nCfdi =
                                                            ' 2, the key ABCD-01 becomes ABCD2-01.
                                                            claveNomina = claveNomina.Replace(_gMaestraInfo.uuid.Replace("-", ""), String.Format("{0}{1}", _gMaestraInfo.uuid.Replace("-", ""), nCfdi.ToString))
                                                        End If

                                                        ' Pay date text uses a 24-hour clock with no leading
                                                        ' zero on the hour, the same pattern as FHA_ALTA.
                                                        Dim fechaPago = If(Not String.IsNullOrEmpty(itemcfdi.HeaderTable.Rows(0)("FechaPago").ToString),
                            Convert.ToDateTime(itemcfdi.HeaderTable.Rows(0)("FechaPago")).ToString("yyyy-MM-dd H:mm:ss"), String.Empty)
                                                        Dim periodicidadPago = If(Not String.IsNullOrEmpty(itemcfdi.HeaderTable.Rows(0)("PeriodicidadPago").ToString), itemcfdi.HeaderTable.Rows(0)("PeriodicidadPago").ToString, String.Empty)

                                                        ' Adds one receipt row per header row of the book.
                                                        ' Each optional column is copied only when the
                                                        ' source table has it; otherwise the target gets
                                                        ' DBNull.
                                                        For Each reciboRecovery As DataRow In itemcfdi.HeaderTable.Rows
                                                            Dim NewReciboRow As DataRow
                                                            NewReciboRow = reciboTable.NewRow()
                                                            ' Receipt numbers restart at zero in each group and
                                                            ' rise by one per row added, across all books and
                                                            ' files of the group.
                                                            NewReciboRow("NUM_DOC") = _gMaestraDataBulk.IdRecibo
                                                            NewReciboRow("CVE_BLOQ") = 0
                                                            NewReciboRow("FHA_ALTA") = Date.Now.ToString("yyyy-MM-dd H:mm:ss")
                                                            NewReciboRow("USUARIO") = PROCNASA.[GLOBAL].gUsuario.Iniciales
                                                            NewReciboRow("NUMDOCPADRE") = 0
                                                            NewReciboRow("BLQPADRE") = 0
                                                            NewReciboRow("CONT_ENC") = 1
                                                            NewReciboRow("ClaveNomina") = claveNomina
                                                            NewReciboRow("ComprobanteBookId") = 0
                                                            ' Links the receipt to a comprobante position, with
                                                            ' IdComprobante - 1 as the last header built. Book 0
                                                            ' points at that row, while later books point at
                                                            ' IdComprobante, the position their header clone
                                                            ' takes below. With IdComprobante = 5, book 0 links
                                                            ' to 4 and book 1 to 5.
                                                            NewReciboRow("ComprobanteId") = _gMaestraDataBulk.IdComprobante - If(nCfdi = 0, 1, 0)
                                                            NewReciboRow("TipoNomina") = If(reciboRecovery.Table.Columns.Contains("TipoNomina"), reciboRecovery("TipoNomina"), DBNull.Value)
                                                            NewReciboRow("EmisorCurp") = If(reciboRecovery.Table.Columns.Contains("EmisorCurp"), reciboRecovery("EmisorCurp"), DBNull.Value)
                                                            NewReciboRow("Sindicalizado") = If(reciboRecovery.Table.Columns.Contains("Sindicalizado"), reciboRecovery("Sindicalizado"), DBNull.Value)
                                                            NewReciboRow("ClaveEntFed") = If(reciboRecovery.Table.Columns.Contains("ClaveEntFed"), reciboRecovery("ClaveEntFed"), DBNull.Value)
                                                            NewReciboRow("SubRFCLabora") = If(reciboRecovery.Table.Columns.Contains("SubRFCLabora"), reciboRecovery("SubRFCLabora"), DBNull.Value)
                                                            NewReciboRow("TipoOtroPago") = If(reciboRecovery.Table.Columns.Contains("TipoOtroPago"), reciboRecovery("TipoOtroPago"), DBNull.Value)
                                                            NewReciboRow("OtroPagoClave") = If(reciboRecovery.Table.Columns.Contains("OtroPagoClave"), reciboRecovery("OtroPagoClave"), DBNull.Value)
                                                            NewReciboRow("Version") = If(reciboRecovery.Table.Columns.Contains("Version"), reciboRecovery("Version"), DBNull.Value)
                                                            NewReciboRow("Series_Folios") = If(reciboRecovery.Table.Columns.Contains("Series_Folios"), reciboRecovery("Series_Folios"), DBNull.Value)
                                                            NewReciboRow("ConceptoPago") = If(reciboRecovery.Table.Columns.Contains("ConceptoPago"), reciboRecovery("ConceptoPago"), DBNull.Value)
                                                            NewReciboRow("FormaPago") = If(reciboRecovery.Table.Columns.Contains("FormaPago"), reciboRecovery("FormaPago"), DBNull.Value)
                                                            NewReciboRow("CondicionesDePago") = If(reciboRecovery.Table.Columns.Contains("CondicionesDePago"), reciboRecovery("CondicionesDePago"), DBNull.Value)
                                                            NewReciboRow("MetodoPago") = If(reciboRecovery.Table.Columns.Contains("MetodoPago"), reciboRecovery("MetodoPago"), DBNull.Value)
                                                            NewReciboRow("ErrorMessage") = If(reciboRecovery.Table.Columns.Contains("ErrorMessage"), reciboRecovery("ErrorMessage"), DBNull.Value)
                                                            NewReciboRow("NoInterior") = If(reciboRecovery.Table.Columns.Contains("NoInterior"), reciboRecovery("NoInterior"), DBNull.Value)
                                                            NewReciboRow("IdOperation") = If(reciboRecovery.Table.Columns.Contains("IdOperation"), reciboRecovery("IdOperation"), DBNull.Value)
                                                            NewReciboRow("Folio") = If(reciboRecovery.Table.Columns.Contains("Folio"), reciboRecovery("Folio"), DBNull.Value)
                                                            NewReciboRow("TipoRegimen") = If(reciboRecovery.Table.Columns.Contains("TipoRegimen"), reciboRecovery("TipoRegimen"), DBNull.Value)
                                                            NewReciboRow("TipoPercepcion_Deduccion") = If(reciboRecovery.Table.Columns.Contains("TipoPercepcion_Deduccion"), reciboRecovery("TipoPercepcion_Deduccion"), DBNull.Value)
                                                            NewReciboRow("TipoMovimiento") = If(reciboRecovery.Table.Columns.Contains("TipoMovimiento"), reciboRecovery("TipoMovimiento"), DBNull.Value)
                                                            NewReciboRow("TipoJornada") = If(reciboRecovery.Table.Columns.Contains("TipoJornada"), reciboRecovery("TipoJornada"), DBNull.Value)
                                                            NewReciboRow("TipoHorasExtra") = If(reciboRecovery.Table.Columns.Contains("TipoHorasExtra"), reciboRecovery("TipoHorasExtra"), DBNull.Value)
                                                            NewReciboRow("TipoContrato") = If(reciboRecovery.Table.Columns.Contains("TipoContrato"), reciboRecovery("TipoContrato"), DBNull.Value)
                                                            NewReciboRow("Sucursal") = If(reciboRecovery.Table.Columns.Contains("Sucursal"), reciboRecovery("Sucursal"), DBNull.Value)
                                                            NewReciboRow("Serie") = If(reciboRecovery.Table.Columns.Contains("Serie"), reciboRecovery("Serie"), DBNull.Value)
                                                            NewReciboRow("RiesgoPuesto") = If(reciboRecovery.Table.Columns.Contains("RiesgoPuesto"), reciboRecovery("RiesgoPuesto"), DBNull.Value)
                                                            NewReciboRow("RFC") = If(reciboRecovery.Table.Columns.Contains("RFC"), reciboRecovery("RFC"), DBNull.Value)
                                                            NewReciboRow("RegistroPatronal") = If(reciboRecovery.Table.Columns.Contains("RegistroPatronal"), reciboRecovery("RegistroPatronal"), DBNull.Value)
                                                            NewReciboRow("RfcPatronOrigen") = If(reciboRecovery.Table.Columns.Contains("RfcPatronOrigen"), reciboRecovery("RfcPatronOrigen"), DBNull.Value)
                                                            NewReciboRow("Referencia") = If(reciboRecovery.Table.Columns.Contains("Referencia"), reciboRecovery("Referencia"), DBNull.Value)
                                                            NewReciboRow("RazonSocial") = If(reciboRecovery.Table.Columns.Contains("RazonSocial"), reciboRecovery("RazonSocial"), DBNull.Value)
                                                            NewReciboRow("Puesto") = If(reciboRecovery.Table.Columns.Contains("Puesto"), reciboRecovery("Puesto"), DBNull.Value)
                                                            NewReciboRow("PeriodicidadPago") = If(reciboRecovery.Table.Columns.Contains("PeriodicidadPago"), reciboRecovery("PeriodicidadPago"), DBNull.Value)
                                                            NewReciboRow("Pais") = If(reciboRecovery.Table.Columns.Contains("Pais"), reciboRecovery("Pais"), DBNull.Value)
                                                            NewReciboRow("NumSeguridadSocial") = If(reciboRecovery.Table.Columns.Contains("NumSeguridadSocial"), reciboRecovery("NumSeguridadSocial"), DBNull.Value)
                                                            NewReciboRow("NumEmpleado") = If(reciboRecovery.Table.Columns.Contains("NumEmpleado"), reciboRecovery("NumEmpleado"), DBNull.Value)
                                                            NewReciboRow("NoExterior") = If(reciboRecovery.Table.Columns.Contains("NoExterior"), reciboRecovery("NoExterior"), DBNull.Value)
                                                            NewReciboRow("NoControl") = If(reciboRecovery.Table.Columns.Contains("NoControl"), reciboRecovery("NoControl"), DBNull.Value)
                                                            NewReciboRow("Municipio") = If(reciboRecovery.Table.Columns.Contains("Municipio"), reciboRecovery("Municipio"), DBNull.Value)
                                                            NewReciboRow("Moneda") = If(reciboRecovery.Table.Columns.Contains("Moneda"), reciboRecovery("Moneda"), DBNull.Value)
                                                            NewReciboRow("Localidad") = If(reciboRecovery.Table.Columns.Contains("Localidad"), reciboRecovery("Localidad"), DBNull.Value)
                                                            NewReciboRow("Estado") = If(reciboRecovery.Table.Columns.Contains("Estado"), reciboRecovery("Estado"), DBNull.Value)
                                                            NewReciboRow("Email") = If(reciboRecovery.Table.Columns.Contains("Email"), reciboRecovery("Email"), DBNull.Value)
                                                            NewReciboRow("Departamento") = If(reciboRecovery.Table.Columns.Contains("Departamento"), reciboRecovery("Departamento"), DBNull.Value)
                                                            NewReciboRow("CURP") = If(reciboRecovery.Table.Columns.Contains("CURP"), reciboRecovery("CURP"), DBNull.Value)
                                                            NewReciboRow("Concepto") = If(reciboRecovery.Table.Columns.Contains("Concepto"), reciboRecovery("Concepto"), DBNull.Value)
                                                            NewReciboRow("Colonia") = If(reciboRecovery.Table.Columns.Contains("Colonia"), reciboRecovery("Colonia"), DBNull.Value)
                                                            NewReciboRow("CodigoPostal") = If(reciboRecovery.Table.Columns.Contains("CodigoPostal"), reciboRecovery("CodigoPostal"), DBNull.Value)
                                                            NewReciboRow("Clave") = If(reciboRecovery.Table.Columns.Contains("Clave"), reciboRecovery("Clave"), DBNull.Value)
                                                            NewReciboRow("CLABE") = If(reciboRecovery.Table.Columns.Contains("CLABE"), reciboRecovery("CLABE"), DBNull.Value)
                                                            NewReciboRow("Calle") = If(reciboRecovery.Table.Columns.Contains("Calle"), reciboRecovery("Calle"), DBNull.Value)
                                                            NewReciboRow("Banco") = If(reciboRecovery.Table.Columns.Contains("Banco"), reciboRecovery("Banco"), DBNull.Value)
                                                            NewReciboRow("CuentaBancaria") = If(reciboRecovery.Table.Columns.Contains("CuentaBancaria"), reciboRecovery("CuentaBancaria"), DBNull.Value)
                                                            NewReciboRow("Antiguedad") = If(reciboRecovery.Table.Columns.Contains("Antiguedad"), reciboRecovery("Antiguedad"), DBNull.Value)
                                                            NewReciboRow("OrigenRecurso") = If(reciboRecovery.Table.Columns.Contains("OrigenRecurso"), reciboRecovery("OrigenRecurso"), DBNull.Value)
                                                            NewReciboRow("OtroPagoConcepto") = If(reciboRecovery.Table.Columns.Contains("OtroPagoConcepto"), reciboRecovery("OtroPagoConcepto"), DBNull.Value)
                                                            NewReciboRow("FechaPago") = If(reciboRecovery.Table.Columns.Contains("FechaPago"), reciboRecovery("FechaPago"), DBNull.Value)
                                                            NewReciboRow("FechaInicioRelLaboral") = If(reciboRecovery.Table.Columns.Contains("FechaInicioRelLaboral"), reciboRecovery("FechaInicioRelLaboral"), DBNull.Value)
                                                            ' When present, the start date of the labor relation
                                                            ' is rewritten in the same text pattern as the pay
                                                            ' date. The initial and final pay dates below are
                                                            ' copied unchanged.
                                                            If Not String.IsNullOrEmpty(NewReciboRow("FechaInicioRelLaboral").ToString) Then
                                                                NewReciboRow("FechaInicioRelLaboral") = Convert.ToDateTime(reciboRecovery("FechaInicioRelLaboral")).ToString("yyyy-MM-dd H:mm:ss")
                                                            End If
                                                            NewReciboRow("FechaInicialPago") = If(reciboRecovery.Table.Columns.Contains("FechaInicialPago"), reciboRecovery("FechaInicialPago"), DBNull.Value)
                                                            NewReciboRow("FechaFinalPago") = If(reciboRecovery.Table.Columns.Contains("FechaFinalPago"), reciboRecovery("FechaFinalPago"), DBNull.Value)
                                                            NewReciboRow("IsInZalrevik") = If(reciboRecovery.Table.Columns.Contains("IsInZalrevik"), reciboRecovery("IsInZalrevik"), DBNull.Value)
                                                            NewReciboRow("IsCanceled") = If(reciboRecovery.Table.Columns.Contains("IsCanceled"), reciboRecovery("IsCanceled"), DBNull.Value)
                                                            NewReciboRow("IdBitacora") = If(reciboRecovery.Table.Columns.Contains("IdBitacora"), reciboRecovery("IdBitacora"), DBNull.Value)
                                                            NewReciboRow("Procesado") = If(reciboRecovery.Table.Columns.Contains("Procesado"), reciboRecovery("Procesado"), DBNull.Value)
                                                            NewReciboRow("Total") = If(reciboRecovery.Table.Columns.Contains("Total"), reciboRecovery("Total"), DBNull.Value)
                                                            NewReciboRow("TipoIncapacidad") = If(reciboRecovery.Table.Columns.Contains("TipoIncapacidad"), reciboRecovery("TipoIncapacidad"), DBNull.Value)
                                                            NewReciboRow("TipodeCambio") = If(reciboRecovery.Table.Columns.Contains("TipodeCambio"), reciboRecovery("TipodeCambio"), DBNull.Value)
                                                            NewReciboRow("Subtotal") = If(reciboRecovery.Table.Columns.Contains("Subtotal"), reciboRecovery("Subtotal"), DBNull.Value)
                                                            NewReciboRow("SalarioDiarioIntegrado") = If(reciboRecovery.Table.Columns.Contains("SalarioDiarioIntegrado"), reciboRecovery("SalarioDiarioIntegrado"), DBNull.Value)
                                                            NewReciboRow("SalarioBaseCotApor") = If(reciboRecovery.Table.Columns.Contains("SalarioBaseCotApor"), reciboRecovery("SalarioBaseCotApor"), DBNull.Value)
                                                            NewReciboRow("NumDiasPagados") = If(reciboRecovery.Table.Columns.Contains("NumDiasPagados"), reciboRecovery("NumDiasPagados"), DBNull.Value)
                                                            NewReciboRow("IVAImporte") = If(reciboRecovery.Table.Columns.Contains("IVAImporte"), reciboRecovery("IVAImporte"), DBNull.Value)
                                                            NewReciboRow("ImportePagadoHorasExtra") = If(reciboRecovery.Table.Columns.Contains("ImportePagadoHorasExtra"), reciboRecovery("ImportePagadoHorasExtra"), DBNull.Value)
                                                            NewReciboRow("ImporteGravado") = If(reciboRecovery.Table.Columns.Contains("ImporteGravado"), reciboRecovery("ImporteGravado"), DBNull.Value)
                                                            NewReciboRow("ImporteExento") = If(reciboRecovery.Table.Columns.Contains("ImporteExento"), reciboRecovery("ImporteExento"), DBNull.Value)
                                                            NewReciboRow("HorasExtra") = If(reciboRecovery.Table.Columns.Contains("HorasExtra"), reciboRecovery("HorasExtra"), DBNull.Value)
                                                            NewReciboRow("DiasIncapacidad") = If(reciboRecovery.Table.Columns.Contains("DiasIncapacidad"), reciboRecovery("DiasIncapacidad"), DBNull.Value)
                                                            NewReciboRow("DiasHorasExtra") = If(reciboRecovery.Table.Columns.Contains("DiasHorasExtra"), reciboRecovery("DiasHorasExtra"), DBNull.Value)
                                                            NewReciboRow("DescuentoIncapacidad") = If(reciboRecovery.Table.Columns.Contains("DescuentoIncapacidad"), reciboRecovery("DescuentoIncapacidad"), DBNull.Value)
                                                            NewReciboRow("MontoRecursoPropio") = If(reciboRecovery.Table.Columns.Contains("MontoRecursoPropio"), reciboRecovery("MontoRecursoPropio"), DBNull.Value)
                                                            NewReciboRow("SubPorcentajeTiempo") = If(reciboRecovery.Table.Columns.Contains("SubPorcentajeTiempo"), reciboRecovery("SubPorcentajeTiempo"), DBNull.Value)
                                                            NewReciboRow("AccionValorMercado") = If(reciboRecovery.Table.Columns.Contains("AccionValorMercado"), reciboRecovery("AccionValorMercado"), DBNull.Value)
                                                            NewReciboRow("AccionPrecioAlOtorgarse") = If(reciboRecovery.Table.Columns.Contains("AccionPrecioAlOtorgarse"), reciboRecovery("AccionPrecioAlOtorgarse"), DBNull.Value)
                                                            NewReciboRow("JubTotalPagado") = If(reciboRecovery.Table.Columns.Contains("JubTotalPagado"), reciboRecovery("JubTotalPagado"), DBNull.Value)
                                                            NewReciboRow("JubTotalParcialidad") = If(reciboRecovery.Table.Columns.Contains("JubTotalParcialidad"), reciboRecovery("JubTotalParcialidad"), DBNull.Value)
                                                            NewReciboRow("JubMontoDiario") = If(reciboRecovery.Table.Columns.Contains("JubMontoDiario"), reciboRecovery("JubMontoDiario"), DBNull.Value)
                                                            NewReciboRow("JubIngresoAcumulable") = If(reciboRecovery.Table.Columns.Contains("JubIngresoAcumulable"), reciboRecovery("JubIngresoAcumulable"), DBNull.Value)
                                                            NewReciboRow("JubIngresoNoAcumulable") = If(reciboRecovery.Table.Columns.Contains("JubIngresoNoAcumulable"), reciboRecovery("JubIngresoNoAcumulable"), DBNull.Value)
                                                            NewReciboRow("SepTotalPagado") = If(reciboRecovery.Table.Columns.Contains("SepTotalPagado"), reciboRecovery("SepTotalPagado"), DBNull.Value)
                                                            NewReciboRow("SepNumAniosServicio") = If(reciboRecovery.Table.Columns.Contains("SepNumAniosServicio"), reciboRecovery("SepNumAniosServicio"), DBNull.Value)
                                                            NewReciboRow("SepUltimoSueldoMensOrd") = If(reciboRecovery.Table.Columns.Contains("SepUltimoSueldoMensOrd"), reciboRecovery("SepUltimoSueldoMensOrd"), DBNull.Value)
                                                            NewReciboRow("SepIngresoAcumulable") = If(reciboRecovery.Table.Columns.Contains("SepIngresoAcumulable"), reciboRecovery("SepIngresoAcumulable"), DBNull.Value)
                                                            NewReciboRow("SepIngresoNoAcumulable") = If(reciboRecovery.Table.Columns.Contains("SepIngresoNoAcumulable"), reciboRecovery("SepIngresoNoAcumulable"), DBNull.Value)
                                                            NewReciboRow("OtroPagoImporte") = If(reciboRecovery.Table.Columns.Contains("OtroPagoImporte"), reciboRecovery("OtroPagoImporte"), DBNull.Value)
                                                            NewReciboRow("OtroPagoSubsidioCausado") = If(reciboRecovery.Table.Columns.Contains("OtroPagoSubsidioCausado"), reciboRecovery("OtroPagoSubsidioCausado"), DBNull.Value)
                                                            NewReciboRow("CompensacionSaldoAFavor") = If(reciboRecovery.Table.Columns.Contains("CompensacionSaldoAFavor"), reciboRecovery("CompensacionSaldoAFavor"), DBNull.Value)
                                                            NewReciboRow("CompensacionAnio") = If(reciboRecovery.Table.Columns.Contains("CompensacionAnio"), reciboRecovery("CompensacionAnio"), DBNull.Value)
                                                            NewReciboRow("CompensacionRemanenteSalFav") = If(reciboRecovery.Table.Columns.Contains("CompensacionRemanenteSalFav"), reciboRecovery("CompensacionRemanenteSalFav"), DBNull.Value)
                                                            NewReciboRow("DeduccionImporte") = If(reciboRecovery.Table.Columns.Contains("DeduccionImporte"), reciboRecovery("DeduccionImporte"), DBNull.Value)
                                                            NewReciboRow("ImporteMonetario") = If(reciboRecovery.Table.Columns.Contains("ImporteMonetario"), reciboRecovery("ImporteMonetario"), DBNull.Value)

                                                            reciboTable.Rows.Add(NewReciboRow)
                                                            ' Advanced after every add, so NUM_DOC stays unique
                                                            ' within the group.
                                                            _gMaestraDataBulk.IdRecibo += 1
                                                        Next

                                                        If nCfdi > 0 Then
                                                            'Duplicar maestra, comprobante y detalle para cada cfdi adicional
                                                            _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = _gMaestraDataBulk.BookName).DataContent.Rows.Add(_gMaestraDataBulk.AddGenericRowG(_gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = _gMaestraDataBulk.BookName).DataContent, _gMaestraDataBulk.IdMaestra - 1))
                                                            _gMaestraDataBulk.IdMaestra += 1
                                                            ' Appends a header row built from position
                                                            ' IdComprobante - 1. IdComprobante is increased only
                                                            ' after the details are copied, because that copy
                                                            ' filters on the old position and stamps the new
                                                            ' one.
                                                            _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows.Add(_gMaestraDataBulk.AddGenericRowG(_gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent, _gMaestraDataBulk.IdComprobante - 1))

                                                            ' Select returns the source header's detail rows
                                                            ' before any copy is added, so the loop never
                                                            ' revisits its own copies.
                                                            Dim tableDET = _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Select(String.Format("NUM_DOC={0}", _gMaestraDataBulk.IdComprobante - 1))
                                                            For Each rowDet In tableDET
                                                                Dim newRowdet = _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.NewRow
                                                                For Each itemColumn As DataColumn In _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Columns
                                                                    ' Copies every column by name, so the clone matches
                                                                    ' the source detail row except for NUM_DOC, set
                                                                    ' next.
                                                                    newRowdet(itemColumn.ColumnName) = rowDet(itemColumn.ColumnName)
                                                                Next

                                                                _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows.Add(newRowdet)

                                                                _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows(_gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows.Count - 1).BeginEdit()
                                                                ' Repoints the copied detail row to IdComprobante,
                                                                ' the position the header clone just took.
                                                                _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows(_gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows.Count - 1)("NUM_DOC") = _gMaestraDataBulk.IdComprobante
                                                                _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows(_gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows.Count - 1).EndEdit()
                                                            Next

                                                            _gMaestraDataBulk.IdComprobante += 1

                                                            ' After the increment, IdComprobante - 1 is the
                                                            ' cloned header. It is tied to the cloned master and
                                                            ' given the suffixed UUID, for example X-1 for the
                                                            ' second book.
                                                            _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows(_gMaestraDataBulk.IdComprobante - 1).BeginEdit()
                                                            _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows(_gMaestraDataBulk.IdComprobante - 1)("IdgMaestra") = _gMaestraDataBulk.IdMaestra - 1
                                                            _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows(_gMaestraDataBulk.IdComprobante - 1)("UUID") = String.Format("{0}-{1}", _gMaestraInfo.uuid, nCfdi.ToString)
                                                            _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows(_gMaestraDataBulk.IdComprobante - 1).EndEdit()
                                                        End If

                                                        'Actualizar Datos de gmaestra con la version que trae el xml
                                                        _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = _gMaestraDataBulk.BookName).DataContent.Rows(_gMaestraDataBulk.IdMaestra - 1).BeginEdit()
                                                        ' Runs for every book. IdMaestra - 1 is the original
                                                        ' master row for book 0 and the fresh clone for
                                                        ' later ones.
                                                        _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = _gMaestraDataBulk.BookName).DataContent.Rows(_gMaestraDataBulk.IdMaestra - 1)("ClaveNomina") = claveNomina
                                                        ' TipoNomina on the master takes the first concept's
                                                        ' description, not the TipoNomina column of the
                                                        ' receipt header.
                                                        _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = _gMaestraDataBulk.BookName).DataContent.Rows(_gMaestraDataBulk.IdMaestra - 1)("TipoNomina") = _Comprobante.Conceptos(0).descripcion
                                                        _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = _gMaestraDataBulk.BookName).DataContent.Rows(_gMaestraDataBulk.IdMaestra - 1)("FechaPago") = fechaPago
                                                        _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = _gMaestraDataBulk.BookName).DataContent.Rows(_gMaestraDataBulk.IdMaestra - 1)("PeriodicidadPago") = periodicidadPago

                                                        If nCfdi > 0 Then
                                                            ' Gives the cloned master the same suffixed UUID as
                                                            ' its cloned header, so the pair stays matched.
                                                            _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = _gMaestraDataBulk.BookName).DataContent.Rows(_gMaestraDataBulk.IdMaestra - 1)("UUID") = String.Format("{0}-{1}", _gMaestraInfo.uuid, nCfdi.ToString)
                                                        End If

                                                        _gMaestraDataBulk.BooksList.Find(Function(x) x.BookName = _gMaestraDataBulk.BookName).DataContent.Rows(_gMaestraDataBulk.IdMaestra - 1).EndEdit()

                                                        nCfdi += 1

                                                    Next

                                                End If

                                            End If


                                            ' Makes the group's insert run; the list is only ever
                                            ' checked for Count.
                                            uuids.Add(UUIDbuild)

                                            'Obtención de datos complementarios

                                            Dim iCustomersBook, iSupplierBook, iTrabajadorBook, iProductsBook, iTrabajadorProductsBook, iSupplierProductsBook As CLS_BookDataset
                                            Dim additionalBal As New CLS_AdditionalComponentsBAL
                                            Try
                                                ' Called with the file's Origen and path plus six
                                                ' book variables for it to fill. Any exception it
                                                ' raises is caught right below.
                                                additionalBal.FillAdditionalBooks(_gMaestraInfo.Origen, msgOK, iCustomersBook, iSupplierBook, iTrabajadorBook, iProductsBook, iSupplierProductsBook, iTrabajadorProductsBook)
                                            Catch ex As Exception
                                                'cuando no hay algún complemento no debe detener la importación  NO HACE NADA                                        
                                            End Try
                                            ' Lists only files that went through the build branch,
                                            ' so the UPDATESTATUS message names what this group's
                                            ' insert covers.
                                            If String.IsNullOrEmpty(filesNamesReimp) Then
                                                filesNamesReimp += String.Format("'{0}'", DataRowResult("FileName"))
                                            Else
                                                filesNamesReimp += String.Format(",'{0}'", DataRowResult("FileName"))
                                            End If

                                        End If

                                    Catch ex As Exception
                                        ' The exception text passes through StringLimit with 100
                                        ' and "..." and then sqlEscape. A non-empty sqlOutput is
                                        ' the failure marker read by the Finally and the group
                                        ' bookkeeping.
                                        sqlOutput = PROCNASA.Funciones.sqlEscape(PROCNASA.Funciones.StringLimit(ex.Message, 100, "..."))

                                        DataRowResult("ResultMessage") = sqlOutput
                                    Finally
                                        ' Every entry starts as ERROR, and only an empty sqlOutput
                                        ' turns it into OK.
                                        bitacoraDetails.Status = "ERROR"
                                        If String.IsNullOrEmpty(sqlOutput) Then
                                            ' Overwrites stage texts such as Creando detalle.., so
                                            ' the screen shows Importado ok even when IsValid
                                            ' returned False.
                                            DataRowResult("ResultMessage") = "Importado ok"
                                            bitacoraDetails.Status = "OK"
                                        End If
                                        ' The log message is taken here, before the auto-import
                                        ' below may replace ResultMessage, so the log never sees
                                        ' that later text.
                                        bitacoraDetails.Mensaje = DataRowResult("ResultMessage")
                                        BitacoraMultiDetails.Add(bitacoraDetails)

                                        ' IsDBNull is tested first because turning a DBNull into
                                        ' the string that IsNullOrEmpty expects would throw.
                                        If Not IsDBNull(DataRowResult("Origen")) AndAlso Not String.IsNullOrEmpty(DataRowResult("Origen")) Then

                                            Try
                                                'Funcion que importa clientes

                                                Dim sbAutoImport As New List(Of Boolean)

                                                ' The six flags are passed by position in this order
                                                ' to the FillAdditionalBooks overload that takes a
                                                ' list.
                                                sbAutoImport.Add(importConfig1.AutoImportClient)
                                                sbAutoImport.Add(importConfig1.AutoImportSupplier)
                                                sbAutoImport.Add(importConfig1.AutoImportTrabajador)
                                                sbAutoImport.Add(importConfig1.AutoImportProducts)
                                                sbAutoImport.Add(importConfig1.AutoImportSupplierProducts)
                                                sbAutoImport.Add(importConfig1.AutoImportTrabajadorProducts)
                                                Dim additionalBalMe As New CLS_AdditionalComponentsBAL
                                                ' Runs for failed files too, whenever Origen is set.
                                                ' A failure here only replaces ResultMessage with
                                                ' the full exception text and does not change the
                                                ' log status.
                                                additionalBalMe.FillAdditionalBooks(DataRowResult("Origen"), DataRowResult("FullFileName"), sbAutoImport)

                                            Catch ex As Exception
                                                DataRowResult("ResultMessage") = ex.ToString
                                            End Try

                                        End If


                                        ' Files without an error are kept for the group; their
                                        ' source XML is deleted only after the group's books are
                                        ' inserted below.
                                        If String.IsNullOrEmpty(sqlOutput) Then groupDetails.Add(bitacoraDetails)

                                        ' StrValue carries the IsValid column, which is 2 for an
                                        ' already stored invoice. MssgGral carries the final
                                        ' ResultMessage of the file.
                                        Callback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "UPDATEROW", .IntValue = 0, .StrValue = DataRowResult("IsValid"), .MssgGral = DataRowResult("ResultMessage")})

                                    End Try

                                    ' Counts every accepted file, whatever its result, which keeps
                                    ' the splash numbering and the end test in step.
                                    NumRow += 1

                                Next

                                Dim sqlOutputResult As String

                                ' One insert per group for all books built in it; an empty string
                                ' is taken as success. Per-file screen results have already been
                                ' sent by this point, so they do not reflect the outcome of this
                                ' insert.
                                sqlOutputResult = If(uuids.Count > 0, _gMaestraDataBulk.InsertBooksG(), String.Empty)

                                ' An empty result is treated as success. This includes the case
                                ' where nothing was inserted because uuids was still empty.
                                If String.IsNullOrEmpty(sqlOutputResult) Then
                                    Callback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "UPDATESTATUS", .MssgGral = filesNamesReimp})
                                    ' Writes the same list of built file names to the console.
                                    Console.WriteLine(filesNamesReimp)
                                    filesNamesReimp = String.Empty

                                    'ValidarEstatusSAT
                                    If importConfig1.ValidarEstatusSAT Then
                                        ' Each master row of the group is checked through
                                        ' ValidarDocumento after the insert, and only when
                                        ' ValidarEstatusSAT is on.
                                        For Each item As DataRow In nomTable.Rows
                                            ValidarDocumento(item)
                                        Next
                                    End If

                                    For Each groupDetail In groupDetails
                                        Try
                                            ' Deletion does not depend on MoveXML. Any delete
                                            ' error is swallowed, and the loop goes on to the next
                                            ' file.
                                            IO.File.Delete(groupDetail.Archivo)
                                        Catch ex As Exception

                                        End Try
                                    Next
                                Else
                                    ' The group was not stored: its files stay on disk and
                                    ' their log entries take the insert error.
                                    For Each groupDetail In groupDetails
                                        ' Rewrites entries that are already in
                                        ' BitacoraMultiDetails, so the saved log shows the insert
                                        ' error for every file of the group.
                                        groupDetail.Status = "ERROR"
                                        groupDetail.Mensaje = sqlOutputResult
                                    Next
                                End If

                                ' Ends the outer While once the rows processed equal the files
                                ' that had a new UUID: 250 files with 4 lacking one stop after 246
                                ' rows. It is tested after each group but only takes effect when
                                ' the current pass over Files ends. NumRow and NumError are not
                                ' reset between passes.
                                If (Files.Count - NumError) = (NumRow - 1) Then
                                    ' Once set, the While ends only after the current For has
                                    ' walked all remaining groups.
                                    Isreimportar = True
                                End If

                            Next
                        End While

                    End If
                End If


            Catch ex As Exception
                ' Only the message survives with an InsertBulk prefix; the original exception is
                ' not kept as an inner exception.
                Throw New Exception(String.Format("InsertBulk: {0}", ex.Message))
            Finally
                ' Tells the screen the log is being written before the possibly slow save.
                Callback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "MESSAGESPLASH", .MssgGral = "Por favor espere un momento..", .MssgDet = "Guardado Bitacora"})
                Dim bitacoraMultiBAL As New CLS_BitacoraMultiempresa_BAL
                ' Attaches every entry collected during the run, including those of groups whose
                ' insert failed.
                BitacoraMulti.details = BitacoraMultiDetails
                ' Counts every file with a UUID not already read, whatever its result: 250 files
                ' with 4 lacking one record 246.
                BitacoraMulti.NumImportados = Files.Count - BitacoraMulti.NumError
                ' Marks the end time after all groups, or at the moment an exception stopped the
                ' run.
                BitacoraMulti.FechaTerminacion = Date.Now
                ' Save runs inside Finally, so if it throws, its exception replaces any InsertBulk
                ' exception already on its way to the caller.
                bitacoraMultiBAL.Save(BitacoraMulti)

            End Try

        End Sub

    End Class
End Namespace
