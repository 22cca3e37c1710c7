' Copies local invoices into a central hub project, using the ConcentradorCfg book, which maps
' each local folio series to a destination book in the hub. InsertToHub is the main path. It turns
' the invoice row into an entity with llenado and checks the hub for a duplicate. It then resolves
' the destination book from the Detalle list that GetGeneralConfiguracion loads, writes the
' invoice header into a month-named eFact_Cfds table and copies the source operation with
' InsertToHubPrefactura. Finally it links the two and flags the local row through UpdateSendToHub.
' Operations marked SALDO_DE also get a hub client, an accounting account, an electronic-money
' card and a credit posting, done by the private DE_ helpers in that order.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Namespace DataLayer.Interfaces
''' <summary>
''' Data-access object for the ConcentradorCfg book. Table names are resolved at call time from the
''' book name through CLS_MAESTRA with this object's ConnectionString, except in methods that
''' receive explicit local or remote connection strings.
''' </summary>
Public Class CLS_ConcentradorDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Book whose header row holds the hub settings and whose detail rows pair a local
    ''' serieSucursal with a destination bookDestino. The configuration readers in this class
    ''' resolve their header and detail tables from this name.
    ''' </summary>
    Public Const BookName As String = "ConcentradorCfg"

    ''' <summary>
    ''' Overload that fills a new CLS_ConcentradorInfo. Any column left null in the configuration
    ''' row, or every field when no row exists, keeps the default of a fresh object.
    ''' </summary>
    Public Function GetGeneralConfiguracion() As CLS_ConcentradorInfo
        Return GetGeneralConfiguracion(New CLS_ConcentradorInfo)
    End Function

    ''' <summary>
    ''' Returns the num_doc of a ConcentradorCfg header row with num_doc &gt; 0, or 0 when there is
    ''' none. The table name is resolved with this object's ConnectionString, but the query itself
    ''' runs on the system connection string from PROCNASA.GLOBAL.CONFIG.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Dim ret As Integer
        Try
            Dim headerTableName As String = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(headerTableName) Then
                Dim sql As New System.Text.StringBuilder()
                ' The if exists / else batch makes the scalar query always yield exactly one
                ' value. With positive rows it returns the num_doc of the row SQL Server picks for
                ' top 1 (there is no order by); with none it returns 0 instead of an empty result.
                sql.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", headerTableName))
                sql.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", headerTableName))
                sql.AppendLine("else")
                sql.AppendLine("select 0;")

                ' ExecuteScalar returns an Object that is converted implicitly to Integer on
                ' assignment, so a value that cannot convert throws and is wrapped by the handler
                ' below.
                ret = PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sql.ToString(), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

            Else
                ' An unresolved header table is reported as an exception instead of being
                ' formatted into the SQL text.
                Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
            End If
        Catch ex As Exception
            ' Every failure, including the missing-table case, is written to the console and
            ' rethrown as a new exception whose message is prefixed with the method name. Only the
            ' message text is carried over, not the original exception type or stack.
            Dim msg As String = String.Format("CLS_ConcentradorDAO.GetDocumentId: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Fills the given object from the first ConcentradorCfg header row with num_doc &gt; 0 and
    ''' then always attaches the full detail list, even when no header row exists. In that case Id,
    ''' idProyectoRaiz, claveSucursal and fechaProceso keep what the caller passed, but Detalle is
    ''' still filled. The same instance is returned, so the argument and the result are one object.
    ''' </summary>
    Public Function GetGeneralConfiguracion(GeneralConfiguracionInfo As CLS_ConcentradorInfo) As CLS_ConcentradorInfo
        Dim ret As CLS_ConcentradorInfo
        Dim sql As String = ""
        Try
            ' Resolved on every call rather than cached, so a renamed or re-created book is picked
            ' up the next time the configuration is read.
            Dim HeaderTableName As String = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            If String.IsNullOrEmpty(HeaderTableName) Then
                Throw New Exception("No existe book ConcentradorCFG...")
            End If
            ' The num_doc > 0 filter skips non-positive rows; with top 1 and no order by, a book
            ' holding several positive rows yields only one of them.
            sql = String.Format("select top 1 * from {0} where (num_doc>0);", HeaderTableName)

            Dim dtConcentrador As DataTable = ExecuteDatatable(sql, Nothing, Nothing)
            Dim dr As DataRow
            If dtConcentrador IsNot Nothing And dtConcentrador.Rows.Count > 0 Then
                dr = dtConcentrador.Rows(0)
                With GeneralConfiguracionInfo
                    ' Nullable columns are copied only when present, so a null in the database
                    ' leaves the property at its previous value. claveSucursal has no such check:
                    ' ToString on DBNull gives String.Empty, and Trim strips the padding of
                    ' fixed-width columns.
                    If Not IsDBNull(dr.Item("num_doc")) Then .Id = dr.Item("num_doc")
                    If Not IsDBNull(dr.Item("idProyectoRaiz")) Then .idProyectoRaiz = dr.Item("idProyectoRaiz")
                    .claveSucursal = dr.Item("claveSucursal").ToString.Trim
                    If Not IsDBNull(dr.Item("fechaProceso")) Then .fechaProceso = dr.Item("fechaProceso")
                End With
            End If
            ' Detail rows come from a separate query on the detail table, not filtered by the
            ' header row found above. Any exception there propagates out of this method, so a
            ' missing detail table makes the whole configuration read fail.
            GeneralConfiguracionInfo.Detalle = ConcentradorDetails()
            ret = GeneralConfiguracionInfo
        Catch ex As Exception
            Throw ex
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Returns the raw ConcentradorCfg detail rows as a DataTable, limited to num_doc = 1, whereas
    ''' ConcentradorDetails reads every detail row with num_doc &gt; 0.
    ''' </summary>
    Public Function ConcentradorConfigurationDetailsTable() As DataTable
        Dim ret As DataTable
        Dim sql As String = ""
        Try
            Dim DetailTableName As String = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetDetailTableName(BookName)
            If String.IsNullOrEmpty(DetailTableName) Then
                Throw New Exception("No existe book ConcentradorCFG...")
            End If
            sql = String.Format("Select * from {0} where (num_doc = 1);", DetailTableName)
            ret = ExecuteDatatable(sql, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Builds one CLS_ConcentradorDetalleInfo per detail row with num_doc &gt; 0, in the order the
    ''' database returns them. That order matters because InsertToHub stops at the first entry whose
    ''' serieSucursal matches. A missing or empty table gives an empty list rather than Nothing, so
    ''' callers can loop over the result without a null check.
    ''' </summary>
    Public Function ConcentradorDetails() As List(Of CLS_ConcentradorDetalleInfo)
        Dim sql As String = ""
        Try
            Dim DetailTableName As String = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetDetailTableName(BookName)
            If String.IsNullOrEmpty(DetailTableName) Then
                Throw New Exception("No existe book ConcentradorCFG...")
            End If
            sql = String.Format("select * from {0} where (num_doc>0);", DetailTableName)
            Dim dtConcentradorDet As DataTable = ExecuteDatatable(sql, Nothing, Nothing)
            Dim drConcentradorDetail As DataRow
            Dim ConcentradorList As New List(Of CLS_ConcentradorDetalleInfo)
            If dtConcentradorDet IsNot Nothing AndAlso dtConcentradorDet.Rows.Count > 0 Then
                For Each drConcentradorDetail In dtConcentradorDet.Rows
                    Dim info As New CLS_ConcentradorDetalleInfo()
                    ' Both columns are assigned straight from the row with implicit conversion, so
                    ' the property types decide how each value is converted.
                    info.serieSucursal = drConcentradorDetail.Item("serieSucursal")
                    info.bookDestino = drConcentradorDetail.Item("bookDestino")
                    ConcentradorList.Add(info)
                Next
            End If
            Return ConcentradorList
        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Envia Factura al Concentrador
    ''' </summary>
    ''' <param name="row"></param>
    ''' <param name="project"></param>
    ''' <param name="hub"></param>
    ''' <param name="connectionStringLocal"></param>
    ''' <param name="connectionStringRemote"></param>
    Public Function InsertToHub(row As DataRow, project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo,
                                hub As CLS_ConcentradorInfo, connectionStringLocal As String, connectionStringRemote As String) As Object
        ' Copies one local invoice row into the hub in a fixed order: duplicate check,
        ' series-to-book resolution, invoice header insert, operation copy, link update, client
        ' handling and finally the local SendToHub flag. Each failing step throws, and the local
        ' flag is set only after every earlier step succeeded, so a row that fails partway stays
        ' unflagged locally. A row of Nothing skips all work.
        Dim ret As Object
        Dim item As New CLS_ComprobanteInfo
        Dim operacionBAL As New BusinessLayer.CLS_ComprobanteBAL
        Try
            Dim SerieHubInfo As CLS_SerieInfo
            Dim bookId_SerieHub As Integer


            If row IsNot Nothing Then
                ' The entity from llenado is used only for the duplicate check; the hub insert
                ' below reads the DataRow directly, so a column added to one mapping must also be
                ' added to the other.
                item = llenado(row)
                ' The duplicate test receives both connection strings. When it reports a match,
                ' control goes to the Else branch, which throws with the series, folio and date,
                ' so this path never inserts the same invoice twice.
                If Not operacionBAL.ExisteComprobanteConcentrador(item, connectionStringLocal, connectionStringRemote) Then

                    bookId_SerieHub = 0
                    ' A null FolioSeries is treated as an empty series name for the lookup below.
                    Dim serieSucursal = IIf(IsDBNull(row("FolioSeries")), "", row("FolioSeries"))

                    '    --- Determina Book Id del Hub donde se van a guardar las Facturas de una Serie dada
                    Dim hubbookserie As CLS_ConcentradorDetalleInfo
                    ' Linear search over the configured pairs: the first entry whose serieSucursal
                    ' equals the invoice series wins, and later duplicates are ignored. For
                    ' example, with entries (A, 120) and (B, 135), series B yields book 135.
                    ' Convert.ToInt16 requires bookDestino to fit in -32768..32767 or it throws.
                    For Each hubbookserie In hub.Detalle
                        If serieSucursal = hubbookserie.serieSucursal Then
                            bookId_SerieHub = Convert.ToInt16(hubbookserie.bookDestino)
                            Exit For
                        End If
                    Next
                    ' 0 is the not-found sentinel, so a bookDestino configured as 0 behaves like a
                    ' missing series and also throws.
                    If bookId_SerieHub = 0 Then
                        Throw New Exception("No se encontró donde depositar en el Concentrador, las Facturas de la Serie: " & serieSucursal & ". Favor de verificar la Configuración del Concentrador [ book ConcentradorCfg ]")
                    End If

                    Dim SerieHubConfig As New BusinessLayer.CLS_SerieBAL
                    ' The series is looked up in the hub database. It must exist there, and its
                    ' BookId must equal the configured bookDestino, so a configuration pointing at
                    ' the wrong hub book is rejected before anything is written.
                    SerieHubInfo = SerieHubConfig.GetSeriesBySerie(serieSucursal, connectionStringRemote)

                    If SerieHubInfo Is Nothing Then
                        Throw New Exception("No existe Serie: " & serieSucursal & " en el Proyecto Concentrador.")
                    End If

                    If bookId_SerieHub <> SerieHubInfo.BookId Then
                        Throw New Exception("El bookId: " & bookId_SerieHub & ", configurado para la Serie: " & serieSucursal & ", no existe en el Proyecto Concentrador. Favor de verificar la Configuración [ book ConcentradorCfg ] de este proyecto")
                    End If



                    '    --- Obtiene Book Name
                    Dim headerTableName As String
                    Dim config = PROCNASA.GLOBAL.CONFIG
                    ' Field list for the hub invoice header, built from the same row. Text columns
                    ' map null to an empty string, while numeric and date fields carry a FieldType
                    ' for InsertinBook. IsCancelled and IsSent become 1 or 0 from the row's
                    ' boolean, and IsPaid also maps null to 0. The local claveSucursal column is
                    ' stored in the hub as codeProject.
                    Dim fields As New List(Of Common.DataLayer.CLS_FieldValues)
                    fields.Add(New Common.DataLayer.CLS_FieldValues("CertificateSerialNumber", IIf(IsDBNull(row("CertificateSerialNumber")), "", row("CertificateSerialNumber"))))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("CFDXML", IIf(IsDBNull(row("CFDXML")), "", row("CFDXML"))))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("DigitalSeal", IIf(IsDBNull(row("DigitalSeal")), "", row("DigitalSeal"))))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("FolioApprovalNumber", IIf(IsDBNull(row("FolioApprovalNumber")), "", row("FolioApprovalNumber")), eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("FolioNumber", IIf(IsDBNull(row("FolioNumber")), "", row("FolioNumber")), eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("FolioApprovalYear", IIf(IsDBNull(row("FolioApprovalYear")), "", row("FolioApprovalYear")), eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("FolioSeries", IIf(IsDBNull(row("FolioSeries")), "", row("FolioSeries"))))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("OriginalString", IIf(IsDBNull(row("OriginalString")), "", row("OriginalString"))))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("Version", IIf(IsDBNull(row("Version")), "", row("Version"))))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("Email", IIf(IsDBNull(row("Email")), "", row("Email"))))
                    ' InvoiceDate is passed through CStr without a null check, and CStr of DBNull
                    ' throws. The table name below is derived from the same value, so a row must
                    ' carry an InvoiceDate to get past this point.
                    fields.Add(New Common.DataLayer.CLS_FieldValues("InvoiceDate", CStr(row("InvoiceDate")), eBOOK.DataLayer.ModEnums.FieldType.DateType))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("OperationType", IIf(IsDBNull(row("OperationType")), "", row("OperationType")), eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("SerieId", IIf(IsDBNull(row("SerieId")), "", row("SerieId")), eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("OperationBookId", IIf(IsDBNull(row("OperationBookId")), "", row("OperationBookId")), eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("OperationId", IIf(IsDBNull(row("OperationId")), "", row("OperationId")), eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("ReceptorRFC", IIf(IsDBNull(row("ReceptorRFC")), "", row("ReceptorRFC"))))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("ReceptorName", IIf(IsDBNull(row("ReceptorName")), "", row("ReceptorName"))))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("ReceptorResponse", IIf(IsDBNull(row("ReceptorResponse")), "", row("ReceptorResponse"))))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("SubTotal", IIf(IsDBNull(row("SubTotal")), "", row("SubTotal")), eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("IVA", IIf(IsDBNull(row("IVA")), "", row("IVA")), eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("Total", IIf(IsDBNull(row("Total")), "", row("Total")), eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("IsCancelled", IIf(row("IsCancelled"), 1, 0), eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("IsSent", IIf(row("IsSent"), 1, 0), eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("NoControl", IIf(IsDBNull(row("NoControl")), "", row("NoControl"))))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("Pedimento", IIf(IsDBNull(row("Pedimento")), "", row("Pedimento"))))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("FhaPedimento", IIf(IsDBNull(row("FhaPedimento")), "", row("FhaPedimento"))))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("Aduana", IIf(IsDBNull(row("Aduana")), "", row("Aduana"))))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("IsPaid", If(IsDBNull(row("IsPaid")), 0, If(CBool(row("IsPaid")), 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("UUID", IIf(IsDBNull(row("UUID")), "", row("UUID"))))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("FechaTimbrado", IIf(IsDBNull(row("FechaTimbrado")), "", row("FechaTimbrado")), eBOOK.DataLayer.ModEnums.FieldType.DateType))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("EmisorClave", IIf(IsDBNull(row("EmisorClave")), "", row("EmisorClave"))))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("EmisorRFC", IIf(IsDBNull(row("EmisorRFC")), "", row("EmisorRFC"))))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("EmisorName", IIf(IsDBNull(row("EmisorName")), "", row("EmisorName"))))
                    fields.Add(New Common.DataLayer.CLS_FieldValues("codeProject", IIf(IsDBNull(row("claveSucursal")), "", row("claveSucursal")), eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    ' The hub keeps one invoice header table per month, named eFact_Cfds plus the
                    ' four-digit year plus the two-digit month. Format with "0#" pads the year to
                    ' at least two digits, and the IIf prefixes months below 10 with a zero, so
                    ' month 3 becomes "03" and month 11 stays "11".
                    Dim f = Convert.ToDateTime(row("InvoiceDate"))
                    Dim year = Format(f.Year, "0#")
                    Dim month = IIf(f.Month < 10, String.Format("0{0}", f.Month), f.Month.ToString)
                    headerTableName = String.Format("{0}{1}{2}", "eFact_Cfds", year, month)

                    '    --- Inserta en el Hub
                    Dim idInsert = eBOOK.DataLayer.Functions.InsertinBook(headerTableName, fields, Nothing, connectionStringRemote)
                    ' InsertinBook returns the new num_doc in the month table. A value of 0 or
                    ' less skips every remaining step, including the local flag, without throwing,
                    ' so the method returns normally and the local row stays unflagged.
                    If idInsert > 0 Then
                        '    --- Envia NCR al Hub
                        Dim bal As New CLS_OperacionBAL
                        Dim OperacionInfo As New CLS_OperacionInfo
                        ' The operation reference stored on the local invoice row locates the
                        ' source operation; a null column makes Convert.ToInt32 throw, so both
                        ' OperationBookId and OperationId must be filled.
                        Dim operationBookId = Convert.ToInt32(IIf(IsDBNull(row("OperationBookId")), "", row("OperationBookId")))
                        Dim operationId = Convert.ToInt32(IIf(IsDBNull(row("OperationId")), "", row("OperationId")))


                        Dim FolioSerie As String = IIf(IsDBNull(row("FolioSeries")), "", row("FolioSeries"))
                        Dim FolioNumber As String = IIf(IsDBNull(row("FolioNumber")), "", row("FolioNumber"))
                        Dim InvoiceDate As String = IIf(IsDBNull(row("InvoiceDate")), "", row("InvoiceDate"))

                        Dim serieConfig As New BusinessLayer.CLS_SerieBAL
                        ' This lookup uses the overload without a connection string, unlike the
                        ' hub lookup earlier. Its serieInfo and the row's operation ids are what
                        ' GetOperacionByComprobante uses to load the operation with its Receptor
                        ' and Detalle.
                        Dim serieInfo As CLS_SerieInfo = serieConfig.GetSeriesBySerie(FolioSerie.ToString)

                        OperacionInfo = bal.GetOperacionByComprobante(serieInfo, operationBookId, operationId)

                        ' Folio data is set from the invoice row, so the copied operation in the
                        ' hub carries the series, number and date of this invoice;
                        ' DE_AcreditaSaldoCliente later reads FolioNumber and InvoiceDate from
                        ' these same properties.
                        OperacionInfo.FolioSerie = FolioSerie.ToString
                        OperacionInfo.FolioNumber = FolioNumber
                        OperacionInfo.InvoiceDate = InvoiceDate

                        ' The operation is inserted into the hub book resolved for the series. Its
                        ' returned id then replaces the local operation references copied into the
                        ' hub invoice, so the hub invoice points at the hub copy. The update must
                        ' use idInsert before idInsert is reused below for client results.
                        Dim Operacion = Me.InsertToHubPrefactura(OperacionInfo, project, bookId_SerieHub, connectionStringRemote)

                        Dim UpdateFields As New List(Of Common.DataLayer.CLS_FieldValues)
                        UpdateFields.Add(New Common.DataLayer.CLS_FieldValues("OperationBookId", bookId_SerieHub, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                        UpdateFields.Add(New Common.DataLayer.CLS_FieldValues("OperationId", Operacion, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                        eBOOK.DataLayer.Functions.UpdateinBook(headerTableName, UpdateFields, Nothing, idInsert, connectionStringRemote)

                        '    --- Crea Cliente
                        Dim ClienteBAL As CLS_ClienteBAL = New CLS_ClienteBAL
                        ' The receptor is saved to the hub client catalog for every copied
                        ' invoice, before and independently of the SALDO_DE branch.
                        ClienteBAL.SaveToFillCatalog(OperacionInfo.Receptor, connectionStringRemote)

                        '    --- Si la Factura representa un SALDO registra un Abono
                        If OperacionInfo.Observaciones10 = "SALDO_DE" Then
                            Dim ClienteDAO As New CLS_ClienteDAO
                            Dim ClienteInfoAux As CLS_ClienteInfo = Nothing

                            ' The client is matched in the hub by RFC, with the internal control
                            ' number taken from ExtraNumerico10. No client with this RFC saves the
                            ' receptor with that control number. A client with an empty control
                            ' number gets it filled in. A client whose RFC and control number do
                            ' not both match becomes a new client record, and a full match is left
                            ' unchanged.
                            ClienteInfoAux = ClienteDAO.GetClienteByRfc_Concentrador(OperacionInfo.Receptor.Rfc, connectionStringRemote, 0)
                            If ClienteInfoAux Is Nothing Then
                                OperacionInfo.Receptor.ControlInterno = OperacionInfo.ExtraNumerico10.ToString.Trim
                                ClienteBAL.SaveToFillCatalog(OperacionInfo.Receptor, connectionStringRemote)
                            Else
                                If ClienteInfoAux.ControlInterno = "" Then
                                    'Update de CI
                                    ClienteInfoAux.ControlInterno = OperacionInfo.ExtraNumerico10.ToString.Trim
                                    ' idInsert now holds the client update or insert result and no
                                    ' longer refers to the hub invoice row.
                                    idInsert = ClienteDAO.Update(ClienteInfoAux, connectionStringRemote)
                                ElseIf Not (ClienteInfoAux.Rfc = OperacionInfo.Receptor.Rfc And ClienteInfoAux.ControlInterno = OperacionInfo.ExtraNumerico10) Then
                                    ' Nuevo CLiente por diferente CI (Sociedad?)
                                    OperacionInfo.Receptor.ControlInterno = OperacionInfo.ExtraNumerico10.ToString.Trim
                                    idInsert = ClienteDAO.Insert(OperacionInfo.Receptor, connectionStringRemote)
                                End If
                            End If
                            ClienteInfoAux = Nothing
                            ' The client is read again by RFC and control number so that the
                            ' account and card steps act on the stored record and its Id,
                            ' including a record inserted just above.
                            ClienteInfoAux = ClienteDAO.GetClienteBy_RfcControlInterno_Concentrador(OperacionInfo.Receptor.Rfc, OperacionInfo.ExtraNumerico10, connectionStringRemote)
                            Me.DE_CtaContableCliente(ClienteInfoAux, connectionStringRemote)
                            ' Card assignment runs after the account step and uses only the client
                            ' Id, so its order relative to the account step does not change its
                            ' result.
                            Me.DE_TarjetaDineroElectronicoCliente(ClienteInfoAux, connectionStringRemote)

                            ClienteInfoAux = Nothing
                            ' Read a third time so that the credit step gets the CveCtaContable as
                            ' stored after DE_CtaContableCliente ran, rather than the copy read
                            ' before it.
                            ClienteInfoAux = ClienteDAO.GetClienteBy_RfcControlInterno_Concentrador(OperacionInfo.Receptor.Rfc, OperacionInfo.ExtraNumerico10, connectionStringRemote)
                            Me.DE_AcreditaSaldoCliente(ClienteInfoAux, OperacionInfo, connectionStringRemote)

                        End If

                        '    --- Envia Factura al Hub
                        Me.UpdateSendToHub(headerTableName, CInt(row.Item("NUM_DOC")), connectionStringLocal)
                    End If
                Else
                    ' Duplicate branch: the message is built from the row rather than the entity,
                    ' with nulls shown as empty text.
                    Dim serieFactura As String = IIf(IsDBNull(row("FolioSeries")), "", row("FolioSeries"))
                    Dim folioFactura As String = IIf(IsDBNull(row("FolioNumber")), "", row("FolioNumber"))
                    Dim fechaFactura As String = IIf(IsDBNull(row("InvoiceDate")), "", row("InvoiceDate"))
                    Throw New Exception("Comprobante ya existe en Concentrador; FACTURA: Serie: " + serieFactura + " Folio: " + folioFactura + " Fecha: " + fechaFactura)
                End If
            End If
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Maps an invoice row to a CLS_ComprobanteInfo with the same defaults as the field list in
    ''' InsertToHub: nulls become empty strings, a null IsPaid becomes 0, and IsCancelled and IsSent
    ''' become 1 or 0. FechaTimbrado is the exception and defaults to a fixed date string instead of
    ''' empty. NoControl goes to NumeroControl, FhaPedimento to FechaPedimento and claveSucursal to
    ''' codeProject.
    ''' </summary>
    Public Function llenado(row As DataRow) As CLS_ComprobanteInfo
        Dim item = New CLS_ComprobanteInfo With {
                    .CertificateSerialNumber = IIf(IsDBNull(row("CertificateSerialNumber")), "", row("CertificateSerialNumber")),
                    .CFDXML = IIf(IsDBNull(row("CFDXML")), "", row("CFDXML")),
                    .DigitalSeal = IIf(IsDBNull(row("DigitalSeal")), "", row("DigitalSeal")),
                    .FolioApprovalNumber = IIf(IsDBNull(row("FolioApprovalNumber")), "", row("FolioApprovalNumber")),
                    .FolioNumber = IIf(IsDBNull(row("FolioNumber")), "", row("FolioNumber")),
                    .FolioApprovalYear = IIf(IsDBNull(row("FolioApprovalYear")), "", row("FolioApprovalYear")),
                    .FolioSeries = IIf(IsDBNull(row("FolioSeries")), "", row("FolioSeries")),
                    .OriginalString = IIf(IsDBNull(row("OriginalString")), "", row("OriginalString")),
                    .Version = IIf(IsDBNull(row("Version")), "", row("Version")),
                    .Email = IIf(IsDBNull(row("Email")), "", row("Email")),
                    .InvoiceDate = IIf(IsDBNull(row("InvoiceDate")), "", row("InvoiceDate")),
                    .OperationType = IIf(IsDBNull(row("OperationType")), "", row("OperationType")),
                    .SerieId = IIf(IsDBNull(row("SerieId")), "", row("SerieId")),
                    .OperationBookId = IIf(IsDBNull(row("OperationBookId")), "", row("OperationBookId")),
                    .OperationId = IIf(IsDBNull(row("OperationId")), "", row("OperationId")),
                    .ReceptorRfc = IIf(IsDBNull(row("ReceptorRFC")), "", row("ReceptorRFC")),
                    .ReceptorName = IIf(IsDBNull(row("ReceptorName")), "", row("ReceptorName")),
                    .ReceptorResponse = IIf(IsDBNull(row("ReceptorResponse")), "", row("ReceptorResponse")),
                    .SubTotal = IIf(IsDBNull(row("SubTotal")), "", row("SubTotal")),
                    .Iva = IIf(IsDBNull(row("IVA")), "", row("IVA")),
                    .Total = IIf(IsDBNull(row("Total")), "", row("Total")),
                    .IsCancelled = IIf(row("IsCancelled"), 1, 0),
                    .IsSent = IIf(row("IsSent"), 1, 0),
                    .NumeroControl = IIf(IsDBNull(row("NoControl")), "", row("NoControl")),
                    .Pedimento = IIf(IsDBNull(row("Pedimento")), "", row("Pedimento")),
                    .FechaPedimento = IIf(IsDBNull(row("FhaPedimento")), "", row("FhaPedimento")),
                    .Aduana = IIf(IsDBNull(row("Aduana")), "", row("Aduana")),
                    .IsPaid = If(IsDBNull(row("IsPaid")), 0, If(CBool(row("IsPaid")), 1, 0)),
                    .UUID = IIf(IsDBNull(row("UUID")), "", row("UUID")),
                    .FechaTimbrado = IIf(IsDBNull(row("FechaTimbrado")), "1900-01-01", row("FechaTimbrado")),
                    .EmisorClave = IIf(IsDBNull(row("EmisorClave")), "", row("EmisorClave")),
                    .EmisorRFC = IIf(IsDBNull(row("EmisorRFC")), "", row("EmisorRFC")),
                    .EmisorName = IIf(IsDBNull(row("EmisorName")), "", row("EmisorName")),
                    .codeProject = IIf(IsDBNull(row("claveSucursal")), "", row("claveSucursal"))
                    }
        Return item
    End Function


    ''' <summary>
    ''' Marca el documento local como enviado al Hub
    ''' </summary>
    ''' <param name="bookName">Book</param>
    ''' <param name="num_doc">Id</param>
    ''' <param name="connectionStringLocal">Original connStr</param>
    Public Function UpdateSendToHub(bookName As String, num_doc As Integer, connectionStringLocal As String) As Integer
        ' Marks one local row as sent. InsertToHub passes the month table name it built, which
        ' MOD_Funciones.GetHeaderTableNameConcentrador resolves to a local header table on the
        ' local connection. The result is the affected-row count, so 0 means no row had that
        ' num_doc.
        Dim ret As Integer
        Try
            Dim tableHeader = MOD_Funciones.GetHeaderTableNameConcentrador(bookName, connectionStringLocal)

            ' SendToHub is set to 1 only on the row whose num_doc matches, and both values are
            ' formatted directly into the statement.
            Dim sql As String = String.Format("update {0} set {1} = 1 where num_doc = {2};", tableHeader, "SendToHub".ToString, num_doc)
            ret = PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, connectionStringLocal)

        Catch ex As Exception
            ' Errors are rethrown with the method name prefixed to the message; the original
            ' exception object is not attached.
            Throw New Exception(String.Format("CLS_COncentradorDAO.UpdateSendToHub: {0}", ex.Message))
        End Try

        Return ret
    End Function

    Public Function UpdatefechaProceso(ConcentradorInfo As CLS_ConcentradorInfo) As Integer
        Dim ret As Integer
        Try
            ' Holds BookName unchanged, since formatting "{0}" with one string returns that
            ' string, so Update writes to the ConcentradorCfg book.
            Dim DetailTableName As String = String.Format("{0}", BookName)
            ret = Update(ConcentradorInfo, DetailTableName)

        Catch ex As Exception
            Throw ex
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Copies an operation into the hub as one header plus one detail row per Detalle line in book
    ''' bookId_SerieHub on remoteConnection. It returns the id from InsertinBook, which InsertToHub
    ''' stores as the hub invoice's OperationId. Receptor, its DomicilioFical, ExpedidoEn and
    ''' EntregarA are dereferenced directly, so all must be non-null.
    ''' </summary>
    Public Function InsertToHubPrefactura(OperationInfo As CLS_OperacionInfo, project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo, bookId_SerieHub As Integer, remoteConnection As String) As Integer
        Dim ret As Integer
        Try

            Dim fields As New List(Of Common.DataLayer.CLS_FieldValues)
            With OperationInfo
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExpedidoEn", .ExpedidoEn.Nombre))
                fields.Add(New Common.DataLayer.CLS_FieldValues("RFC", .Receptor.Rfc))
                fields.Add(New Common.DataLayer.CLS_FieldValues("NombreComercial", .Receptor.NombreComercial))
                fields.Add(New Common.DataLayer.CLS_FieldValues("RazonSocial", .Receptor.RazonSocial))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Calle", .Receptor.DomicilioFical.Calle))
                fields.Add(New Common.DataLayer.CLS_FieldValues("NoExterior", .Receptor.DomicilioFical.noExterior))
                fields.Add(New Common.DataLayer.CLS_FieldValues("NoInterior", .Receptor.DomicilioFical.noInterior))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Referencia", .Receptor.DomicilioFical.Referencia))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Colonia", .Receptor.DomicilioFical.Colonia))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Localidad", .Receptor.DomicilioFical.Localidad))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Municipio", .Receptor.DomicilioFical.Municipio))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Estado", .Receptor.DomicilioFical.Estado))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Pais", .Receptor.DomicilioFical.Pais))
                fields.Add(New Common.DataLayer.CLS_FieldValues("CodigoPostal", .Receptor.DomicilioFical.CodigoPostal))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Email", .Receptor.Email))
                fields.Add(New Common.DataLayer.CLS_FieldValues("CondicionesPago", .CondicionesPago))
                fields.Add(New Common.DataLayer.CLS_FieldValues("MetododePago", .MetodoPago))
                fields.Add(New Common.DataLayer.CLS_FieldValues("FormadePago", .FormaPago))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Moneda", .Moneda))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Paridad", .Paridad, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                ' numIVA is stored as an integer; if TasaIva is numeric and fractional,
                ' Convert.ToInt32 rounds to the nearest whole number with halves going to even, so
                ' 10.5 gives 10 and 11.5 gives 12.
                fields.Add(New Common.DataLayer.CLS_FieldValues("numIVA", Convert.ToInt32(.TasaIva), eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("NodeOrden", .NumeroOrden))
                ' Both NoControl and NoRemision in the hub receive the same NumeroControl value.
                fields.Add(New Common.DataLayer.CLS_FieldValues("NoControl", .NumeroControl))
                fields.Add(New Common.DataLayer.CLS_FieldValues("NoRemision", .NumeroControl))
                fields.Add(New Common.DataLayer.CLS_FieldValues("MotivoDescuento", .MotivoDescuento))
                fields.Add(New Common.DataLayer.CLS_FieldValues("deDescuento", .DescuentoPorciento, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Descuento", .DescuentoImporte, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("TOT_Importe", .Subtotal, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("TotalaPagar", .TotalImporte, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("IVACalculado", .TotalIva, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExpCalle", .ExpedidoEn.Calle))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExpNoExterior", .ExpedidoEn.NoExterior))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExpNoInterior", .ExpedidoEn.NoInterior))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExpReferencia", .ExpedidoEn.Referencia))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExpColonia", .ExpedidoEn.Colonia))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExpLocalidad", .ExpedidoEn.Localidad))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExpMunicipio", .ExpedidoEn.Municipio))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExpEstado", .ExpedidoEn.Estado))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExpPais", .ExpedidoEn.Pais))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExpCodigoPostal", .ExpedidoEn.CodigoPostal))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Observaciones", .Observaciones1))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Observaciones2", .Observaciones2))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Observaciones3", .Observaciones3))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Observaciones4", .Observaciones4))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Observaciones5", .Observaciones5))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Observaciones6", .Observaciones6))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Observaciones7", .Observaciones7))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Observaciones8", .Observaciones8))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Observaciones9", .Observaciones9))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Observaciones10", .Observaciones10))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExtraNumerico1", .ExtraNumerico1, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExtraNumerico2", .ExtraNumerico2, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExtraNumerico3", .ExtraNumerico3, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExtraNumerico4", .ExtraNumerico4, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExtraNumerico5", .ExtraNumerico5, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExtraNumerico6", .ExtraNumerico6, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExtraNumerico7", .ExtraNumerico7, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExtraNumerico8", .ExtraNumerico8, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExtraNumerico9", .ExtraNumerico9, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ExtraNumerico10", .ExtraNumerico10, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("FolioSerie", .FolioSerie))
                fields.Add(New Common.DataLayer.CLS_FieldValues("FolioNumber", .FolioNumber, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("InvoiceDate", .InvoiceDate, eBOOK.DataLayer.ModEnums.FieldType.DateType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Gravable0", .TotalGravado0, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Gravable10", .TotalGravado10, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Gravable15", .TotalGravado15, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Iva10", .TotalIva10, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("Iva15", .TotalIva15, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("IepsImporte", .IepsImporte, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("IepsPorcentaje", .IepsPorciento, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("RetencionISR", .IsrRetenido, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("RetencionIVA", .IvaRetenido, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ISHPorciento", .ISHPorciento, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ISHImporte", .ISHImporte, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("ClaveCliente", .Receptor.ClaveCliente))
                fields.Add(New Common.DataLayer.CLS_FieldValues("EntregarANombre", .EntregarA.NombreComercial))
                fields.Add(New Common.DataLayer.CLS_FieldValues("EntregarARazonSocial", .EntregarA.RazonSocial))
                fields.Add(New Common.DataLayer.CLS_FieldValues("EntregarAColonia", .EntregarA.DomicilioFical.Colonia))
                fields.Add(New Common.DataLayer.CLS_FieldValues("EntregarAEstado", .EntregarA.DomicilioFical.Estado))
                ' IsGenerated is stored as 1 or 0 because the book field is numeric.
                fields.Add(New Common.DataLayer.CLS_FieldValues("IsGenerated", IIf(.IsGenerated, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.NumericType))
            End With

            ' One field list per concept line, in Detalle order; an empty Detalle yields a header
            ' with no lines. ExcluirDelCFD and ExcluirDeImpresion become 1 or 0. The line-level
            ' IEPS, observation and extra values go to DET-suffixed columns, separate from the
            ' header columns of the same names.
            Dim details As New List(Of List(Of Common.DataLayer.CLS_FieldValues))
            For Each Detail As CLS_OperacionDetalleInfo In OperationInfo.Detalle
                Dim FvConcepts As New List(Of Common.DataLayer.CLS_FieldValues)
                With Detail
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("ClaveProducto", .Identificacion, eBOOK.DataLayer.ModEnums.FieldType.TextType))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("Codigo", .Codigo))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("Cantidad", .Cantidad, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("Medida", .Unidades))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("ValorUnitario", .ValorUnitario, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("Importe", .Importe, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("IVA", .IvaPorciento, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("ObservacionesDET", .Observaciones))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("ExcluirDelCFD", IIf(.ExcluirDelCFD, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("ExcluirDeImpresion", IIf(.ExcluirDeImpresion, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("IepsImporteDET", .IepsImporte, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("IepsPorcentajeDET", .IepsPorcentaje, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("ObservacionesDET2", .Observaciones2))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("ObservacionesDET3", .Observaciones3))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("ObservacionesDET4", .Observaciones4))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("ObservacionesDET5", .Observaciones5))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("ExtraNumericoDET1", .ExtraNumerico1, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("ExtraNumericoDET2", .ExtraNumerico2, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("ExtraNumericoDET3", .ExtraNumerico3, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("ExtraNumericoDET4", .ExtraNumerico4, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("ExtraNumericoDET5", .ExtraNumerico5, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                End With
                details.Add(FvConcepts)
            Next
            ' Unlike the invoice header insert, which names a table, this call passes the numeric
            ' book id resolved from ConcentradorCfg and includes the detail lists.
            ret = eBOOK.DataLayer.Functions.InsertinBook(bookId_SerieHub, fields, details, remoteConnection)

        Catch ex As Exception
            Throw ex
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Rewrites the configuration header (claveSucursal, fechaProceso, idProyectoRaiz) and its
    ''' detail pairs in the given book for the document ConcentradorInfo.Id. The BookName parameter
    ''' hides the class constant inside this method. Detalle must not be Nothing, and an empty list
    ''' passes no detail rows.
    ''' </summary>
    Public Function Update(ConcentradorInfo As CLS_ConcentradorInfo, BookName As String) As Integer
        Dim ret As Integer
        Dim fields As New List(Of Common.DataLayer.CLS_FieldValues)
        Try
            With ConcentradorInfo
                fields.Add(New Common.DataLayer.CLS_FieldValues("claveSucursal", .claveSucursal))
                fields.Add(New Common.DataLayer.CLS_FieldValues("fechaProceso", .fechaProceso, eBOOK.DataLayer.ModEnums.FieldType.DateType))
                fields.Add(New Common.DataLayer.CLS_FieldValues("idProyectoRaiz", .idProyectoRaiz, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
            End With
            Dim details As New List(Of List(Of Common.DataLayer.CLS_FieldValues))
            For Each Detail As CLS_ConcentradorDetalleInfo In ConcentradorInfo.Detalle
                Dim FvConcepts As New List(Of Common.DataLayer.CLS_FieldValues)
                With Detail
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("bookDestino", .bookDestino, eBOOK.DataLayer.ModEnums.FieldType.NumericType))
                    FvConcepts.Add(New Common.DataLayer.CLS_FieldValues("serieSucursal", .serieSucursal))
                End With
                details.Add(FvConcepts)
            Next

            ' This UpdateinBook call passes no connection string, unlike the hub writes elsewhere
            ' in this class, and converts Id to Long for the document key.
            ret = eBOOK.DataLayer.Functions.UpdateinBook(BookName, fields, details, CLng(ConcentradorInfo.Id))

        Catch ex As Exception
            Throw ex
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Gives a hub client an accounting account when it has none yet; a non-empty CveCtaContable
    ''' ends the method at once. Otherwise it reads the account info for the fixed key, loads the
    ''' helper table and selects this client's eClient row. It then asks AltaCuenta_Automatica to
    ''' create the account from NombreComercial and RazonSocial with nature C. A Nothing result
    ''' becomes an exception.
    ''' </summary>
    Private Sub DE_CtaContableCliente(ClienteInfo As CLS_ClienteInfo, remoteConexionString As String)
        Dim ctaContableCtaInfoBook As CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
        Try
            '-- Si el cliente ya tiene su CveCtaContable en la tabla eClient, se omite el resto del proceso en los registros del Concentrador
            Dim ClienteCveCtaContable As String
            ' ClienteInfo comes from the lookup by RFC and control number in InsertToHub; if that
            ' lookup returned Nothing, this line throws before any account work.
            ClienteCveCtaContable = ClienteInfo.CveCtaContable.ToString.Trim

            If ClienteCveCtaContable <> "" Then
                Exit Sub
            End If

            Dim ClienteId As Integer = ClienteInfo.Id

            Dim ctaContableCliente As String = "1140000000"

            '-- Obtiene el catálogo de cuentas contables
            ctaContableCtaInfoBook = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL With {.ConnectionString = remoteConexionString}
            Dim ctaContableInfo = ctaContableCtaInfoBook.GetCuentaInfo(ctaContableCliente)

            '-- Actualiza la cuenta contable del cliente
            Dim clientesCatalogBook As String = "eClient"
            Dim NombreComercialFieldName As String = "NombreComercial"
            Dim RazonSocialFieldName As String = "RazonSocial"
            Dim Naturaleza As String = "C"
            ' The helper table holds the existing account keys and must be set before
            ' AltaCuenta_Automatica runs on the same CLS_CuentaContableBAL instance.
            ctaContableCtaInfoBook.HelperDataTable = ctaContableCtaInfoBook.GetCuentasContablesExt("CveCtaContable", "")
            ' The dataset filter selects exactly the client's own row in the eClient book by
            ' num_doc, so the new account is tied to that client only.
            Dim bookDataset As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(clientesCatalogBook, String.Format("num_doc>0 and num_doc = {0}", ClienteId))
            Dim ClienteCuentaContableInfo = ctaContableCtaInfoBook.AltaCuenta_Automatica(bookDataset, ctaContableInfo, ClienteId, NombreComercialFieldName, RazonSocialFieldName, Naturaleza, "105.01")
            If ClienteCuentaContableInfo Is Nothing Then
                Throw New Exception("La Cuenta no fué dada de alta, porque el numero de cuenta asignado automáticamente ya existe para otra cuenta;")
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure the client owns a card in the hub book TarjetasDineroElectr. If a row with this
    ''' ClientId and num_doc &gt; 0 exists, nothing changes. Otherwise the first card with ClientId
    ''' &lt; 1 gets this client's Id. When no free card exists, the method returns without error and
    ''' the client stays without a card.
    ''' </summary>
    Private Sub DE_TarjetaDineroElectronicoCliente(ClienteInfo As CLS_ClienteInfo, remoteConexionString As String)
        Try
            Dim TarjetaBookName As String = "TarjetasDineroElectr"

            Dim DE_Libro As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = remoteConexionString}

            Dim TarjetaInfoBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            TarjetaInfoBook = DE_Libro.GetBook(TarjetaBookName)

            Dim dtInfoTarjeta As DataTable = Nothing

            ' The header table name comes from the book definition read through CLS_Book on the
            ' hub connection, and the client Id is concatenated into the SQL as a number.
            dtInfoTarjeta = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable("SELECT * FROM " + TarjetaInfoBook.HeaderTableName _
                                                                    & " WHERE ClientId = " & ClienteInfo.Id _
                                                                    & " AND num_doc > 0", remoteConexionString)
            If Not dtInfoTarjeta Is Nothing Then
                If dtInfoTarjeta.Rows.Count = 0 Then
                    '-- Si el Cliente que paga no tiene Tarjeta/Monedero, se avería la tomada de una TarjetaDINERO
                    ' Busca una Tarjeta Virgen no asignada, para asignársela al Cliente que ha pagado.
                    dtInfoTarjeta = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable("SELECT TOP 1 num_doc FROM " + TarjetaInfoBook.HeaderTableName _
                                                                        & " WHERE ClientId < 1" _
                                                                        & " AND num_doc > 0", remoteConexionString)
                    If Not dtInfoTarjeta Is Nothing Then
                        If dtInfoTarjeta.Rows.Count > 0 Then
                            Dim TarjetaId As Integer = 0
                            TarjetaId = dtInfoTarjeta.Rows(0)("num_doc")
                            ' The update targets that single card by num_doc; the affected-row
                            ' count is not checked.
                            Dim rowsAffected As Integer = PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery("UPDATE " + TarjetaInfoBook.HeaderTableName _
                                                                                    & " SET ClientId =" & ClienteInfo.Id _
                                                                                    & " WHERE num_doc =" & TarjetaId, remoteConexionString)
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Posts the SALDO_DE deposit through ContabilizaPagoCxC with the operation UUID, the client
    ''' account, the wallet account and the folio number as reference. The whole Subtotal counts as
    ''' deposited and nothing as withdrawn, so an operation with Subtotal 500 and FolioNumber 42
    ''' posts 500 deposited and 0 withdrawn against reference 42. The process period is set first,
    ''' and a result of 0 or less throws.
    ''' </summary>
    Private Sub DE_AcreditaSaldoCliente(ClienteInfo As CLS_ClienteInfo, OperacionInfo As CLS_OperacionInfo, remoteConexionString As String)
        '---------------------
        'CUENTAS Contables del ABONO:
        '   - CLIENTES (MONEDERO)..................: ctaMonedero = 1130000001
        '   - CTA CLIENTE..........................: ctaCliente (Individual por cliente)
        '---------------------
        Try

            Dim ctaCliente As String = ClienteInfo.CveCtaContable
            ' CInt requires FolioNumber to be numeric; InsertToHub sets it from the invoice row
            ' before this runs.
            Dim IdFactura = CInt(OperacionInfo.FolioNumber)

            Dim ctaMonedero As String = "1130000001"

            Dim importeDepositado As Double = Convert.ToDouble(OperacionInfo.Subtotal)
            Dim importeRetirado As Double = 0
            Dim FechaPartidas As Date = OperacionInfo.InvoiceDate
            ' The Polizas process month and year are set from the invoice date before the posting,
            ' so the posting uses the invoice's period.
            ValidacionCambiaPeriodo(FechaPartidas.Month, FechaPartidas.Year, remoteConexionString)
            Dim PolizaBAL As New BusinessLayer.Procesos.CLS_ContabilizaBAL With {.ConnectionString = remoteConexionString}
            Dim ejecutadoOK = PolizaBAL.ContabilizaPagoCxC(OperacionInfo.UUID, ctaCliente, IdFactura, ctaMonedero, importeDepositado, importeRetirado, FechaPartidas)
            If ejecutadoOK <= 0 Then
                Throw New Exception("La Póliza de Abono de SALDO no fue grabada correctamente;")
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Writes the Polizas process month and year project variables on the hub connection, month
    ''' first, then year.
    ''' </summary>
    Private Sub ValidacionCambiaPeriodo(MesProcesoNuevo As Integer, AnioProcesoNuevo As Integer, remoteConexionString As String)
        '-----------------------------------------------------------
        'Es necesario que las Pólizas se generen de manera CRONOLÓGICA. Por lo tanto si entre
        'dos procesos que reciben fechas de movimientos se presenta un cambio de MES ó AÑO, se
        'coloca el nuevo Mes y Año de Proceso de Pólizas.
        '-----------------------------------------------------------
        Dim MesOIvaVar As String = "Polizas"
        Dim BookName As String = "Polizas"

        Try
            ' Each variable is read, its NumeroValue replaced and saved separately, on every call,
            ' whether or not the stored month or year already equals the new value.
            Dim ProjectVarBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL With {.ConnectionString = remoteConexionString}
            ' The same string is passed as both variable group and book name, with MesProceso
            ' selecting the month variable.
            Dim InfoProjectVar = ProjectVarBAL.GetProjectVariable(MesOIvaVar, BookName, "MesProceso")
            InfoProjectVar.NumeroValue = MesProcesoNuevo
            ProjectVarBAL.Save(InfoProjectVar)

            ' The year is read and saved only after the month has been saved, so if the month save
            ' fails, the year is left unchanged.
            InfoProjectVar = ProjectVarBAL.GetProjectVariable(MesOIvaVar, BookName, "AnioProceso")
            InfoProjectVar.NumeroValue = AnioProcesoNuevo
            ProjectVarBAL.Save(InfoProjectVar)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
End Class
End Namespace
