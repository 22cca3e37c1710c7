' Moves CFDI records from the invoicing tables into the Zalrevik repository and logs each move.
' Save_Pago_Zalrevik and StartCancelacion drive the work. Each opens a
' CLS_SqlCommandWithTransaction, reads the source record through GetComprobanteInfo, flags it with
' UpdateComprobanteTable, builds the repository row with FillgMaestraObject and a log entry with
' FillBitacoraObject, then commits or rolls back. FillgMaestraObject calls FillReciboObject for
' payroll receipts, and SavePDFDocument attaches a PDF to a repository row by its ID. The Origen
' strings "Clientes", "Proveedores" and "Recibos de Nómina" choose tables and behaviour, and any
' other value falls through every Select Case on Origen.
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.IO
Imports System.Data
Imports Oracle.ManagedDataAccess.Client
Imports LORVAVEX.PROCNASA.TOOLS
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports System.Windows.Forms

Namespace Business
    Partial Public Class CLS_IoXMLBAL

#Region "Interface Zalrevik subClass"

        Partial Public Class CLS_Interface2ZalrevikCore

#Region "Business"

            ''' <summary>
            ''' Stores a payment receipt when the repository does not have it yet, and returns 1
            ''' only in that case. A result of 0 means the UUID was empty, the receipt already
            ''' existed, or an error was logged. The existence test short-circuits: if
            ''' GetCompPagoByOperationID returns False, GetComprobantesByUUID is not queried. If it
            ''' returns True, the receipt still counts as new when the UUID lookup yields zero rows.
            ''' </summary>
            Public Function Save_Pago_Zalrevik(ByVal Origen As String, ByVal ZalrevikonnectionString As String, ByVal Num_Doc As String, ByVal UUID As String, ByVal XML As String) As Integer
                Dim saved As Integer = 0
                Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing
                Dim SqlCmdTrans As CLS_SqlCommandWithTransaction = Nothing
                ' The log BAL gets the Zalrevik connection string and is saved without
                ' SqlCmdTrans, so log entries are written even after a rollback.
                Dim BitacoraBAL As New CLS_BitacoraBAL With {.ConnectionString = ZalrevikonnectionString}
                Dim BitacoraInfo As New CLS_BitacoraInfo
                Try
                    Dim ComprobanteBAL As New CLS_ComprobanteBAL
                    Dim gComprobanteInfo As New CLS_gComprobanteInfo
                    Dim ReciboBal As New CLS_ReciboBAL
                    ComprobanteInfo = New CLS_ComprobanteInfo
                    Dim CLS_ProcesoRecepcionPagos As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                    Dim CLSComplementosPagosBAL As CLS_ComplementosPagosBAL = New CLS_ComplementosPagosBAL
                    Dim lst1 As New List(Of CLS_DoctoRelacionado)
                    Dim gMaestraBAL As New CLS_gMaestraBAL
                    Dim gMaestraInfo As CLS_gMaestraInfo
                    BitacoraInfo = New CLS_BitacoraInfo
                    ' If this constructor throws, SqlCmdTrans stays Nothing, which is why the
                    ' Catch and Finally blocks test it before use.
                    SqlCmdTrans = New CLS_SqlCommandWithTransaction(ZalrevikonnectionString)
                    ' An empty or Nothing UUID skips all work and returns 0 without writing a log
                    ' entry.
                    If Not String.IsNullOrEmpty(UUID) Then
                        If Not CLSComplementosPagosBAL.GetCompPagoByOperationID(UUID, ZalrevikonnectionString) OrElse CLSComplementosPagosBAL.GetComprobantesByUUID(UUID, ZalrevikonnectionString).Rows.Count <= 0 Then
                            SqlCmdTrans.CommitTransaction()
                            ' Num_Doc must parse as a 32-bit integer. A value such as "12A" makes
                            ' Convert.ToInt32 throw, which lands in the Catch, is logged, and
                            ' leaves saved at 0. The receipt is saved through ReciboBal with the
                            ' Zalrevik connection string and is not given SqlCmdTrans.
                            ReciboBal.Save3_3Pagos(XML, Convert.ToInt32(Num_Doc), ZalrevikonnectionString, False)
                            saved = 1
                        Else
                            ' Reads the existing repository row through the transaction so
                            ' FillBitacoraObject can put its file name and ID into the log entry.
                            gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(UUID, SqlCmdTrans)
                            ComprobanteInfo = GetComprobanteInfo(Origen, UUID)
                            ' For an existing receipt the source invoice is still flagged
                            ' IsInZalrevik and the event is logged, but the function returns 0.
                            UpdateComprobanteTable(ComprobanteInfo, Origen, SqlCmdTrans)
                            BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                            BitacoraInfo.Message = "Ya existe el complemento pago"
                            ' The flag update is committed first, and the log entry is written
                            ' afterwards on its own connection.
                            SqlCmdTrans.CommitTransaction()
                            BitacoraBAL.Save(BitacoraInfo)
                        End If
                    End If

                Catch ex As Exception
                    ' Rollback undoes whatever ran on SqlCmdTrans before the failure.
                    If SqlCmdTrans IsNot Nothing Then SqlCmdTrans.RollBackTransaction()
                    ' Evento is empty when the failure came before FillBitacoraObject ran. The
                    ' entry is then filled here from the arguments and from whatever
                    ' ComprobanteInfo holds, with IdgMaestra 0 because no repository ID is known.
                    If BitacoraInfo Is Nothing OrElse String.IsNullOrEmpty(BitacoraInfo.Evento) Then
                        BitacoraInfo.Evento = "Envío a Zalrevik"
                        BitacoraInfo.FechaDeEvento = Now.Date
                        BitacoraInfo.FechaImportacion = Now.Date
                        If ComprobanteInfo IsNot Nothing Then BitacoraInfo.FileName = ComprobanteInfo.FolioSeries
                        BitacoraInfo.IdgMaestra = 0
                        BitacoraInfo.Origen = Origen
                        BitacoraInfo.Usuario = gUsuario.Login
                        BitacoraInfo.XML = "0"
                    End If
                    ' The exception text replaces any earlier message, including "Ya existe el
                    ' complemento pago".
                    BitacoraInfo.Message = ex.Message
                    ' A failing log save is swallowed so the function still returns its result
                    ' normally.
                    Try
                        BitacoraBAL.Save(BitacoraInfo)
                    Catch
                    End Try
                Finally
                    If SqlCmdTrans IsNot Nothing Then
                        SqlCmdTrans.Dispose()
                    End If
                End Try
                Return saved
            End Function

            ''' <summary>
            ''' Builds the log entry for a repository row, and the caller may overwrite Message
            ''' afterwards, as both callers in this class do. FileName joins Serie and Folio with no
            ''' separator, so Serie "A" and Folio 15 give "A15.xml".
            ''' </summary>
            Public Function FillBitacoraObject(ByVal gMaestraInfo As CLS_gMaestraInfo) As CLS_BitacoraInfo
                Dim BitacoraInfo As New CLS_BitacoraInfo
                With BitacoraInfo
                    .FechaImportacion = Now.Date
                    .FechaDeEvento = Now.Date
                    .FileName = String.Format("{0}{1}.xml", gMaestraInfo.Serie, gMaestraInfo.Folio)
                    .IdgMaestra = gMaestraInfo.ID
                    .Message = "Importado ok"
                    .Origen = gMaestraInfo.Origen
                    .Usuario = gUsuario.Login
                    .XML = gMaestraInfo.XML
                    ' FullFileName names the source system for the three known origins and stays
                    ' unset for any other Origen.
                    Select Case .Origen
                        Case "Clientes"
                            .FullFileName = "Importado desde Facturak"
                        Case "Recibos de Nómina"
                            .FullFileName = "Importado desde ReciboNet"
                        Case "Proveedores"
                            .FullFileName = "Importado desde ValidaNet"
                    End Select
                    ' FechaDeEvento was first set to the date alone. The later assignment keeps
                    ' the current time as well, so the entry carries a full timestamp while
                    ' FechaImportacion keeps only the date.
                    .Evento = "Envío a Zalrevik"
                    .FechaDeEvento = Now
                End With
                Return BitacoraInfo
            End Function

            ''' <summary>
            ''' Fill a gMaestraInfo object with a instance of the ComprobanteInfo class
            ''' </summary>
            ''' <param name="ComprobanteInfo"></param>
            ''' <param name="Origen"></param>
            ''' <returns></returns>
            Public Function FillgMaestraObject(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Origen As String, ByVal ZalrevikonnectionString As String) As CLS_gMaestraInfo
                ' Copies a source comprobante into a new repository object whose ID is not set
                ' here, so callers updating an existing row must restore the ID afterwards. Throws
                ' on a date before 2009, on a missing 'Sin Clasificar' grouping, and on any
                ' failure in the helpers it calls.
                Try
                    Dim gMaestraInfo As New CLS_gMaestraInfo
                    Dim IoXMLBAL As New CLS_IoXMLBAL
                    Dim CLSTipoComprobanteBAL As New CLS_TipoComprobanteBAL
                    Dim CLS_AgrupacionesBAL = New CLS_AgrupacionesBAL() With {.ConnectionString = ZalrevikonnectionString}
                    'Attributes validation
                    Dim GeneralConfigInfo As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL() With {.ConnectionString = ZalrevikonnectionString}.GetGeneralConfig()
                    Dim Fecha As New Date
                    ' String.Compare returns 0 only on an exact, case-sensitive match. The
                    ' stamping date is therefore used only when TipoFecha is exactly "Fecha de
                    ' Timbrado", and any other setting, including a different capitalisation, uses
                    ' InvoiceDate.
                    Select Case String.Compare(GeneralConfigInfo.TipoFecha, "Fecha de Timbrado")
                        Case 0
                            Fecha = ComprobanteInfo.FechaTimbrado
                        Case Else
                            Fecha = ComprobanteInfo.InvoiceDate
                    End Select

                    ' The chosen date must fall in 2009 or later. A default Date value, whose year
                    ' is 1, fails this check, and the message asks the user to change the import
                    ' date type.
                    If Fecha.Year < 2009 Then Throw New Exception(String.Format("La ""{0} : {1}"" del comprobante {2} es invalida favor de modificar el tipo de fecha de importación en Zalrevik.{3}No se importará este comprobante.", GeneralConfigInfo.TipoFecha, Fecha, ComprobanteInfo.FolioNumber, vbNewLine))
                    Dim ZalrevikcomprobanteInfo As CLS_gComprobanteInfo
                    Dim CLSTipoComprobanteInfo As CLS_TipoComprobanteInfo
                    'Fill
                    Select Case Origen
                        Case "Clientes"
                            gMaestraInfo.Informacion = "Documento valido."
                            gMaestraInfo.IsValid = True
                        Case "Proveedores"
                            gMaestraInfo.IsValid = ComprobanteInfo.IsValid
                            If ComprobanteInfo.IsValid Then gMaestraInfo.Informacion = "Documento Valido."
                            If Not ComprobanteInfo.IsValid Then gMaestraInfo.Informacion = "No se ha validado el documento."
                        Case "Recibos de Nómina"
                            gMaestraInfo.Informacion = "Documento Valido."
                            gMaestraInfo.IsValid = True
                    End Select

                    gMaestraInfo.VersionCFDI = ComprobanteInfo.Version
                    gMaestraInfo.FechaFacturacion = ComprobanteInfo.InvoiceDate
                    gMaestraInfo.FechaTimbrado = ComprobanteInfo.FechaTimbrado
                    gMaestraInfo.Origen = Origen
                    gMaestraInfo.uuid = ComprobanteInfo.UUID
                    gMaestraInfo.Serie = ComprobanteInfo.FolioSeries
                    gMaestraInfo.Folio = ComprobanteInfo.FolioNumber
                    gMaestraInfo.RFCEmisor = ComprobanteInfo.EmisorRFC
                    gMaestraInfo.RFCReceptor = ComprobanteInfo.ReceptorRfc
                    gMaestraInfo.RazonSocialEmisor = ComprobanteInfo.EmisorName
                    gMaestraInfo.RazonSocialReceptor = ComprobanteInfo.ReceptorName

                    ' Amounts are divided by the exchange rate only when Paridad exceeds 1, so
                    ' Total 2000 with Paridad 20 is stored as 100. A Paridad of 1 or less,
                    ' including 0, keeps the amounts unchanged. TipoDeCambio still stores the raw
                    ' Paridad.
                    If ComprobanteInfo.Paridad > 1 Then
                        gMaestraInfo.Total = CDbl(ComprobanteInfo.Total / ComprobanteInfo.Paridad)
                        gMaestraInfo.Subtotal = CDbl(ComprobanteInfo.SubTotal / ComprobanteInfo.Paridad)
                        gMaestraInfo.Iva = CDbl(ComprobanteInfo.Iva / ComprobanteInfo.Paridad)
                    Else
                        gMaestraInfo.Total = CDbl(ComprobanteInfo.Total)
                        gMaestraInfo.Subtotal = CDbl(ComprobanteInfo.SubTotal)
                        gMaestraInfo.Iva = CDbl(ComprobanteInfo.Iva)
                    End If

                    gMaestraInfo.XML = ComprobanteInfo.CFDXML
                    ' Month name and year come from the date chosen above, which is not always the
                    ' invoice date.
                    gMaestraInfo.Mes = IoXMLBAL.GetMonthName(Fecha)
                    gMaestraInfo.Año = Fecha.Year
                    gMaestraInfo.Moneda = ComprobanteInfo.Moneda
                    gMaestraInfo.TipoDeCambio = CDbl(ComprobanteInfo.Paridad)

                    gMaestraInfo.Cancelado = ComprobanteInfo.IsCancelled
                    gMaestraInfo.FechaCancelacion = ComprobanteInfo.CancelledOn
                    ' The status-change time is stored as text in a 24-hour year-month-day format.
                    gMaestraInfo.FechaCambioEstatus = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                    ' Cancellation overrides the validity message set for the Origen.
                    If ComprobanteInfo.IsCancelled Then
                        gMaestraInfo.Informacion = "Cancelado"
                        gMaestraInfo.AcuseCancelado = ComprobanteInfo.AcuseCancelado
                        gMaestraInfo.Cancelado = True
                    End If
                    ' For payroll receipts the stored XML is first saved as a receipt through
                    ' FillReciboObject, whose returned string becomes ClaveNomina. Then a
                    ' downloaded copy is parsed for the extra payroll fields.
                    If gMaestraInfo.Origen = "Recibos de Nómina" Then
                        Dim CLS_gMaestraBAL As New CLS_gMaestraBAL
                        Dim ReciboBal As New CLS_ReciboBAL
                        ' The returned value is used as a file path: DataSet.ReadXml reads it as a
                        ' file and File.Delete removes it below.
                        Dim XML As String = CLS_gMaestraBAL.DownloadXml(gMaestraInfo.XML)
                        gMaestraInfo.ClaveNomina = FillReciboObject(gMaestraInfo.XML, ZalrevikonnectionString, gMaestraInfo.uuid)
                        Dim ds As New DataSet
                        ds.ReadXml(XML)
                        ' Every guard must hold before Version is read. A missing Nomina table, an
                        ' empty table or a missing Version column skips the extra fields without
                        ' error. Only version "1.2" selects FillgMaestraObjectWithRecibo12, and
                        ' every other value goes to FillgMaestraObjectWithRecibo.
                        If ds IsNot Nothing AndAlso ds.Tables.Contains("Nomina") AndAlso ds.Tables("Nomina").Rows.Count > 0 AndAlso ds.Tables("Nomina").Columns.Contains("Version") Then
                            If ds.Tables("Nomina").Rows(0)("Version").ToString = "1.2" Then
                                ReciboBal.FillgMaestraObjectWithRecibo12(gMaestraInfo, XML)
                            Else
                                ReciboBal.FillgMaestraObjectWithRecibo(gMaestraInfo, XML)
                            End If
                        End If
                        ' Errors from File.Delete are ignored, so the record is still returned.
                        Try
                            System.IO.File.Delete(XML)
                        Catch ex As Exception

                        End Try
                    End If
                    ' TipoCfd is lowercased, so the check below compares against "PAGO" after
                    ' ToUpper, while the grouping lookup receives the lowercase form.
                    CLSTipoComprobanteInfo = CLSTipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)
                    gMaestraInfo.TipoComprobante = CLSTipoComprobanteInfo.TipoCfd.ToString.ToLower()
                    'aqui fill agrupacion
                    'Obtener la Agrupacion 'Sin Clasificar' para el tipo de comprobante
                    Dim Clasificacion_SinClasificar As CLS_AgrupacionesInfo = CLS_AgrupacionesBAL.GetAgrupacionSinClasificar(gMaestraInfo.Origen, gMaestraInfo.TipoComprobante)
                    ' Payment documents take date, amount and form of payment from the first Pago
                    ' element only. The guard checks just the FechaPago column, so a file lacking
                    ' Monto or FormaDePagoP would throw from the column lookup.
                    If gMaestraInfo.TipoComprobante.ToUpper = "PAGO" Then
                        Dim CLS_gMaestraBAL As New CLS_gMaestraBAL
                        Dim XML As String = CLS_gMaestraBAL.DownloadXml(gMaestraInfo.XML)
                        Dim CLSComplementosPagosBAL As CLS_ComplementosPagosBAL = New CLS_ComplementosPagosBAL
                        Dim ds As New DataSet
                        ds.ReadXml(XML)
                        If ds IsNot Nothing AndAlso ds.Tables.Contains("Pago") AndAlso ds.Tables("Pago").Rows.Count > 0 AndAlso ds.Tables("Pago").Columns.Contains("FechaPago") Then
                            gMaestraInfo.FechaPago = ds.Tables("Pago").Rows(0)("FechaPago")
                            gMaestraInfo.MontoPago = ds.Tables("Pago").Rows(0)("Monto")
                            gMaestraInfo.FormaDePago = ds.Tables("Pago").Rows(0)("FormaDePagoP")
                        End If
                        Try
                            ' The temporary download is removed whether or not Pago data was
                            ' found, and delete errors are ignored.
                            System.IO.File.Delete(XML)
                        Catch ex As Exception

                        End Try
                    End If
                    ' The 'Sin Clasificar' grouping for this Origen and type is required. A
                    ' missing grouping or an Id of 0 aborts the record with a message asking for
                    ' it to be configured. The lookup result is checked only here, after the
                    ' payroll and payment file work has already run.
                    If Clasificacion_SinClasificar IsNot Nothing AndAlso Clasificacion_SinClasificar.Id <> 0 Then
                        gMaestraInfo.AgrupacionId = Clasificacion_SinClasificar.Id
                    Else
                        Throw New Exception(
                            String.Format("No pude encontrar la agrupación 'Sin Clasificar' del Origen " _
                                          & "[{0}] del TipoComprobante [{1}]. Darla de alta en la configuracion de agrupaciones.", _
                                          gMaestraInfo.Origen, gMaestraInfo.TipoComprobante))
                    End If
                    Return gMaestraInfo
                Catch ex As Exception
                    Throw ex
                End Try
            End Function

            ''' <summary>
            ''' Attaches a PDF read from disk to a repository row, keyed by the row's ID under
            ''' ProgramSec "ZalrevikPDF", so the row must already be saved. ReadAllBytes loads the
            ''' whole file into memory and throws if the path does not exist. The attachment goes to
            ''' the system database and is named from Serie plus Folio, e.g. "A15.pdf".
            ''' </summary>
            Public Function SavePDFDocument(ByVal gMaestraInfo As CLS_gMaestraInfo, filePath As String) As Integer
                Dim AttachInfo As New CLS_FileAttachInfo
                Dim ACCBAL As New CLS_FileAttach
                ACCBAL.ConnectionString = CONFIG.SystemConnectionString
                AttachInfo.AttachDate = Date.Today
                AttachInfo.IdSec = gMaestraInfo.ID
                AttachInfo.ProgramSec = "ZalrevikPDF"
                AttachInfo.FileName = String.Format("{0}{1}.pdf", gMaestraInfo.Serie, gMaestraInfo.Folio)
                AttachInfo.FileData = System.IO.File.ReadAllBytes(filePath)
                AttachInfo.ContentType = "PDF"
                Return ACCBAL.Save(AttachInfo)
            End Function

            ''' <summary>
            ''' Same as the path overload, except that the parameter named filePath already holds
            ''' the PDF bytes and is stored as given.
            ''' </summary>
            Public Function SavePDFDocument(ByVal gMaestraInfo As CLS_gMaestraInfo, filePath As Byte()) As Integer
                Dim AttachInfo As New CLS_FileAttachInfo
                Dim ACCBAL As New CLS_FileAttach
                ACCBAL.ConnectionString = CONFIG.SystemConnectionString
                AttachInfo.AttachDate = Date.Today
                AttachInfo.IdSec = gMaestraInfo.ID
                AttachInfo.ProgramSec = "ZalrevikPDF"
                AttachInfo.FileName = String.Format("{0}{1}.pdf", gMaestraInfo.Serie, gMaestraInfo.Folio)
                AttachInfo.FileData = filePath
                AttachInfo.ContentType = "PDF"
                Return ACCBAL.Save(AttachInfo)
            End Function

            ''' <summary>
            ''' Gets a Comprobante from the eFact tables
            ''' </summary>
            ''' <param name="Origen"></param>
            ''' <param name="uuid"></param>
            ''' <returns></returns>
            Public Function GetComprobanteInfo(ByVal Origen As String, ByVal uuid As String) As CLS_ComprobanteInfo
                ' Proveedores records are read from the eFact_ReceivedCFD table, while Clientes
                ' and payroll receipts use the default lookup. Any other Origen returns Nothing,
                ' which StartCancelacion turns into an error.
                Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                Select Case Origen
                    Case "Clientes"
                        Return ComprobanteBAL.GetComprobante(uuid)
                    Case "Proveedores"
                        Return ComprobanteBAL.GetComprobante(uuid, "eFact_ReceivedCFD")
                    Case "Recibos de Nómina"
                        Return ComprobanteBAL.GetComprobante(uuid)
                End Select
                Return Nothing
            End Function

            ''' <summary>
            ''' Resolves the record exactly as the two-argument overload does, through the system
            ''' connection string.
            ''' </summary>
            Public Function GetComprobanteInfo(ByVal Origen As String, ByVal uuid As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_ComprobanteInfo
                Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                Select Case Origen
                    Case "Clientes"
                        Return ComprobanteBAL.GetComprobante(uuid)
                    Case "Proveedores"
                        Return ComprobanteBAL.GetComprobante(uuid, "eFact_ReceivedCFD")
                    Case "Recibos de Nómina"
                        Return ComprobanteBAL.GetComprobante(uuid)
                End Select
                Return Nothing
            End Function

            ''' <summary>
            ''' Updates the ComprobanteInfo (eFact tables), the Flag IsInZalrevik
            ''' </summary>
            ''' <param name="ComprobanteInfo"></param>
            ''' <param name="Origen"></param>
            Public Sub UpdateComprobanteTable(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Origen As String)
                ' Sets the flag in memory but persists it for Clientes and Proveedores only. For
                ' payroll receipts and any other Origen the object is changed and nothing is
                ' saved.
                Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                ComprobanteInfo.IsInZalrevik = True
                Select Case Origen
                    Case "Clientes"
                        ComprobanteBAL.Save(ComprobanteInfo, Date.MinValue)
                    Case "Proveedores"
                        ComprobanteBAL.Save(ComprobanteInfo, "eFact_ReceivedCFD")
                End Select
            End Sub

            ''' <summary>
            ''' Transactional version used by Save_Pago_Zalrevik and StartCancelacion, so the flag
            ''' write commits or rolls back with the rest of the record. Unlike the two-argument
            ''' overload it also saves payroll receipts. Flags the caller set beforehand, such as
            ''' IsCancelledInZalrevik, are saved along with it.
            ''' </summary>
            Public Sub UpdateComprobanteTable(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Origen As String, ByVal Transaction As CLS_SqlCommandWithTransaction)
                ComprobanteInfo.IsInZalrevik = True
                Select Case Origen
                    Case "Clientes"
                        Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                        ComprobanteBAL.Save(ComprobanteInfo, Transaction, Date.MinValue)
                    Case "Proveedores"
                        ' This BAL gets no connection string; it is handed only the transaction to
                        ' save with.
                        Dim ComprobanteBALETCC As New BusinessLayer.CLS_ComprobanteBAL
                        ComprobanteBALETCC.Save(ComprobanteInfo, "eFact_ReceivedCFD", Transaction)
                    Case "Recibos de Nómina"
                        Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                        ComprobanteBAL.Save(ComprobanteInfo, Transaction, Date.MinValue)
                End Select
            End Sub

            ''' <summary>
            ''' Writes the XML text to Recibo.xml in the current directory, loads it as a cfdv3_2
            ''' comprobante, and saves the receipt through CLS_ReciboBAL. Returns the string that
            ''' Save returns. Because the file path is fixed, overlapping calls would share the same
            ''' file.
            ''' </summary>
            Public Function FillReciboObject(xml As String, ZalrevikonnectionString As String, UUID As String) As String
                Try
                    Dim XmlDoc As New XmlDocument
                    ' LoadXml parses XML text, not a path, so callers pass the document content.
                    ' Malformed text throws and is rethrown with the same message.
                    XmlDoc.LoadXml(xml)
                    Dim path As String = String.Format("{0}.xml", System.IO.Path.Combine(Environment.CurrentDirectory, "Recibo"))
                    XmlDoc.Save(path)
                    Dim Recibo = cfdv3_2.Comprobante.LoadFromFile(path)
                    Dim bal As New CLS_ReciboBAL With {.ConnectionString = ZalrevikonnectionString}
                    Dim mensaje As String = ""
                    Dim guid As String = bal.Save(path, Recibo, mensaje, UUID)
                    Try
                        System.IO.File.Delete(path)
                    Catch ex As Exception

                    End Try
                    Return guid
                Catch ex As Exception
                    ' Only the message is carried into the new exception; the original exception
                    ' type is not kept.
                    Throw New Exception(ex.Message)
                End Try
            End Function

            ''' <summary>
            ''' Processes a semicolon-separated list of UUIDs one at a time, each in its own
            ''' transaction. Returns a Hashtable that maps each failed UUID to its error message, so
            ''' an empty table means every UUID succeeded. Counter is incremented only for records
            ''' newly added to the repository, not for ones already present.
            ''' </summary>
            Public Function StartCancelacion(ByVal ListUUID As String,
                                             ByVal ConnectionString As String,
                                             ByVal splashScreenManager As DevExpress.XtraSplashScreen.SplashScreenManager,
                                             ByVal Origen As String,
                                             ByRef Counter As Integer) As Hashtable
                Dim Errores As Hashtable
                Try
                    Errores = New Hashtable
                    ' Split keeps empty entries, so "A;;B", a trailing ';' or an empty list
                    ' produces an empty UUID. That empty UUID goes through the same steps as the
                    ' others.
                    Dim arrUUIDs() As String = ListUUID.Split(CType(";", Char))
                    Dim gMaestraBAL As New CLS_gMaestraBAL
                    Dim gMaestraInfo As CLS_gMaestraInfo
                    Dim BitacoraBal As New CLS_BitacoraBAL
                    Dim BitacoraInfo As New CLS_BitacoraInfo
                    Dim ComprobanteBal As New CLS_ComprobanteBAL
                    Dim ZalrevikcomprobanteInfo As New CLS_gComprobanteInfo
                    Dim ComprobanteInfo As CLS_ComprobanteInfo
                    Dim SqlCmdTrans As CLS_SqlCommandWithTransaction

                    ' Each UUID gets fresh ComprobanteInfo, BitacoraInfo and transaction objects,
                    ' so one UUID's state does not carry into the next.
                    For Each UUID As String In arrUUIDs
                        ComprobanteInfo = New CLS_ComprobanteInfo
                        BitacoraInfo = New CLS_BitacoraInfo
                        SqlCmdTrans = New CLS_SqlCommandWithTransaction(ConnectionString)
                        Try
                            ComprobanteInfo = GetComprobanteInfo(Origen, UUID)
                            If ComprobanteInfo IsNot Nothing Then
                                gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(UUID, SqlCmdTrans)
                                ' The cancellation flag is set before the branch so that
                                ' UpdateComprobanteTable saves it together with IsInZalrevik in
                                ' both cases.
                                ComprobanteInfo.IsCancelledInZalrevik = True
                                ' An existing repository row is refreshed in place.
                                ' FillgMaestraObject builds a fresh object, so the old ID is kept
                                ' and restored before Save, and Save's return value becomes the
                                ' stored ID.
                                If gMaestraInfo IsNot Nothing AndAlso gMaestraInfo.ID > 0 Then
                                    UpdateComprobanteTable(ComprobanteInfo, Origen, SqlCmdTrans)
                                    Dim IdGMaestra As Integer = gMaestraInfo.ID
                                    gMaestraInfo = FillgMaestraObject(ComprobanteInfo, Origen, ConnectionString)
                                    gMaestraInfo.ID = IdGMaestra
                                    gMaestraInfo.ID = gMaestraBAL.Save(gMaestraInfo, Nothing, SqlCmdTrans)
                                    BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                                    ' This message replaces the default "Importado ok" for rows
                                    ' that were already present.
                                    BitacoraInfo.Message = "Ya existe el comprobante"
                                    SqlCmdTrans.CommitTransaction()
                                    ' DoEvents lets the form process pending messages between
                                    ' UUIDs.
                                    Application.DoEvents()
                                Else
                                    ' A new row is inserted first. Then a gComprobante record
                                    ' built from its new ID and XML is saved in the same
                                    ' transaction.
                                    UpdateComprobanteTable(ComprobanteInfo, Origen, SqlCmdTrans)
                                    gMaestraInfo = FillgMaestraObject(ComprobanteInfo, Origen, ConnectionString)
                                    gMaestraInfo.ID = gMaestraBAL.Save(gMaestraInfo, Nothing, SqlCmdTrans)
                                    BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                                    'saves to zalrevik tables the ComprobanteInfo
                                    ZalrevikcomprobanteInfo = CreategComprobanteObject(gMaestraInfo.ID, gMaestraInfo.XML)
                                    ComprobanteBal.Save(ZalrevikcomprobanteInfo, SqlCmdTrans)
                                    BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                                    SqlCmdTrans.CommitTransaction()
                                    'creates FacturaPDF.xml and deletes it
                                    Dim XmlDoc As New XmlDocument
                                    ' The additional books are filled after the commit, from a
                                    ' copy of the XML written to FacturaPDF.xml in the current
                                    ' directory. An error here, including a failed delete, is
                                    ' still recorded against this UUID in Errores.
                                    XmlDoc.LoadXml(gMaestraInfo.XML)
                                    XmlDoc.Save(Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))
                                    Dim pdfinfo As New CLS_AdditionalComponentsBAL With {.ConnectionString = ConnectionString}
                                    pdfinfo.FillAdditionalBooks(Origen, Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"), Nothing)
                                    Try
                                        System.IO.File.Delete(Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))
                                    Catch ex As Exception
                                        Throw ex
                                    End Try
                                    Counter = Counter + 1
                                    Application.DoEvents()
                                End If
                            Else
                                Throw New Exception("No se ha podido obtener la información del comprobante.")
                            End If

                        Catch ex As Exception
                            ' Rollback covers only this UUID's steps, because earlier UUIDs have
                            ' already committed.
                            SqlCmdTrans.RollBackTransaction()
                            ' Hashtable.Add throws on an existing key. If the same UUID fails
                            ' twice in one list, that exception leaves this handler, the outer
                            ' Catch reports it, and the loop stops.
                            Errores.Add(UUID, ex.Message)
                            ' Same fallback as in Save_Pago_Zalrevik, used when the failure came
                            ' before FillBitacoraObject had filled the entry.
                            If BitacoraInfo Is Nothing OrElse String.IsNullOrEmpty(BitacoraInfo.Evento) Then
                                BitacoraInfo.Evento = "Envío a Zalrevik"
                                BitacoraInfo.FechaDeEvento = Now.Date
                                BitacoraInfo.FechaImportacion = Now.Date
                                If ComprobanteInfo IsNot Nothing Then BitacoraInfo.FileName = ComprobanteInfo.FolioSeries
                                BitacoraInfo.IdgMaestra = 0
                                BitacoraInfo.Origen = Origen
                                BitacoraInfo.Usuario = gUsuario.Login
                                BitacoraInfo.XML = "0"
                            End If
                            BitacoraInfo.Message = ex.Message
                        Finally
                            ' The log entry is saved for every UUID, whether it succeeded or
                            ' failed. Unlike Save_Pago_Zalrevik this save is not wrapped, so a
                            ' failing log write leaves the loop through the outer Catch.
                            BitacoraBal.Save(BitacoraInfo)
                            If SqlCmdTrans IsNot Nothing Then
                                SqlCmdTrans.Dispose()
                            End If
                        End Try

                    Next

                    Return Errores
                Catch ex As Exception
                    ' Any error escaping the loop is rethrown with its message only, and the
                    ' partly filled Errores table is not returned.
                    Throw New Exception(ex.Message)
                End Try
            End Function

#End Region

        End Class

#End Region

    End Class

End Namespace
