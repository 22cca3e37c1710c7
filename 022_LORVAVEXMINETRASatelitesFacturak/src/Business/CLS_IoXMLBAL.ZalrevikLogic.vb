' Moves CFDI comprobantes from the Facturak tables into Zalrevik's master (gMaestra) records and
' logs each attempt through CLS_BitacoraBAL. Save_Pago_Zalrevik handles a single payment
' complement. StartCancelacion walks a semicolon-separated list of UUIDs and gives each one its
' own CLS_SqlCommandWithTransaction. Both find the comprobante with GetComprobanteInfo, flag it
' with UpdateComprobanteTable and turn master records into log entries with FillBitacoraObject.
' StartCancelacion also rebuilds the master with FillgMaestraObject, which calls FillReciboObject
' for payroll receipts. Comprobante reads and writes go through CONFIG.SystemConnectionString,
' while master and payment objects use the connection string or transaction passed in.
Imports CLS_GeneralConfigInfo = LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GeneralConfigInfo
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Windows.Forms
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data.CLS_gMaestraDAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports CLS_gComprobanteInfo = LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo
Imports CLS_DoctoRelacionado = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
Imports LORVAVEX.PROCNASA.CORE
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL


Namespace Business

    Partial Public Class CLS_IoXMLBAL


#Region "Zalrevik Logic"
        Partial Public Class CLS_Interface2ZalrevikCore

            ''' <summary>
            ''' Sends one payment complement to Zalrevik and returns 1 only when it was newly saved
            ''' through Save3_3Pagos. It returns 0 in three cases: the UUID is empty, the complement
            ''' already exists (only the comprobante flag is updated and an event is logged), or any
            ''' step throws.
            ''' </summary>
            Public Function Save_Pago_Zalrevik(ByVal Origen As String, ByVal ZalrevikonnectionString As String, ByVal Num_Doc As String, ByVal UUID As String, ByVal XML As String) As Integer
                Dim Envio As Integer = 0
                Dim OperationId As String = ""
                ' Declared outside the Try so the catch block can still put its FolioSeries in the
                ' log entry when the failure came after the lookup.
                Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing
                ' One transaction covers the existing-complement path, and the Using disposes it
                ' after either commit or rollback has been called.
                Using SqlCommandTransaction As New CLS_SqlCommandWithTransaction(ZalrevikonnectionString)
                    Dim BitacoraBAL As New CLS_BitacoraBAL()
                    ' The log is written with the Zalrevik connection string and is not handed the
                    ' transaction.
                    BitacoraBAL.ConnectionString = ZalrevikonnectionString

                    Dim BitacoraRec As New CLS_BitacoraInfo

                    Try
                        Dim ComprobanteBAL As New CLS_ComprobanteBAL()
                        Dim gComprobanteInfo As New CLS_gComprobanteInfo()
                        Dim ReciboBal As New CLS_ReciboBAL()
                        ComprobanteInfo = New CLS_ComprobanteInfo()
                        Dim ResultTable As DataTable = Nothing
                        Dim RecepcionPagosBAL As New CLS_RecepcionPagosBAL()
                        Dim ComplementosPagosBAL As New CLS_ComplementosPagosBAL()
                        Dim DocumentoList As New List(Of CLS_DoctoRelacionado)
                        Dim TipoDeCambio As Double = 0
                        Dim gMaestrBAL As New CLS_gMaestraBAL

                        ' Reset to a record with an empty Evento; the catch block reads an empty
                        ' Evento as the signal to fill the generic fields itself.
                        BitacoraRec = New CLS_BitacoraInfo

                        'Obtenemos los datos del Complementos de Pagos
                        If String.IsNullOrEmpty(UUID) = False Then
                            ' The complement counts as new when the operation lookup returns False
                            ' or no comprobante row matches the UUID; the existing branch runs
                            ' only when both lookups find it.
                            If ComplementosPagosBAL.GetCompPagoByOperationID(UUID, ZalrevikonnectionString) = False OrElse ComplementosPagosBAL.GetComprobantesByUUID(UUID, ZalrevikonnectionString).Rows.Count <= 0 Then
                                ' The commit comes before Save3_3Pagos, which receives the
                                ' connection string rather than this transaction, so its work is
                                ' not part of the transaction.
                                SqlCommandTransaction.CommitTransaction()
                                ' Num_Doc must parse as an Int32; text such as "12A" throws here,
                                ' after the commit, and the method returns 0.
                                ReciboBal.Save3_3Pagos(XML, Convert.ToInt32(Num_Doc), ZalrevikonnectionString, False)
                                Envio = 1
                            Else
                                ' Read inside the transaction so the log entry can carry the
                                ' master record's ID, Serie, Folio and XML.
                                Dim gMaestraInfo As CLS_gMaestraInfo = gMaestrBAL.GetEntityObjectsByUUID(UUID, SqlCommandTransaction)
                                ' GetComprobanteInfo returns Nothing for an Origen other than
                                ' Clientes, Proveedores or Recibos de Nómina.
                                ComprobanteInfo = GetComprobanteInfo(Origen, UUID)
                                UpdateComprobanteTable(ComprobanteInfo, Origen, SqlCommandTransaction)

                                ' FillBitacoraObject sets Message to "Importado ok", so the next
                                ' line overwrites it with the already-exists text.
                                BitacoraRec = FillBitacoraObject(gMaestraInfo)
                                BitacoraRec.Message = "Ya existe el complemento pago"

                                ' Committed before the log save, so a failing log write reaches
                                ' the catch block after the comprobante update is already
                                ' committed.
                                SqlCommandTransaction.CommitTransaction()
                                BitacoraBAL.Save(BitacoraRec)
                            End If
                        End If
                    Catch ex As Exception

                        SqlCommandTransaction.RollBackTransaction()

                        ' Evento is filled only once FillBitacoraObject has run. A failure before
                        ' that point gets a generic entry with IdgMaestra 0 and XML "0", while a
                        ' later failure keeps the master-based entry and only its Message changes.
                        If BitacoraRec Is Nothing OrElse String.IsNullOrEmpty(BitacoraRec.Evento) Then
                            BitacoraRec.Evento = "Envío a Zalrevik"
                            BitacoraRec.FechaDeEvento = Date.Now.Date
                            BitacoraRec.FechaImportacion = Date.Now.Date
                            If ComprobanteInfo IsNot Nothing Then
                                BitacoraRec.FileName = ComprobanteInfo.FolioSeries
                            End If
                            BitacoraRec.IdgMaestra = 0
                            BitacoraRec.Origen = Origen
                            BitacoraRec.Usuario = gUsuario.Login
                            BitacoraRec.XML = "0"
                        End If
                        ' The exception text replaces any message already set, including "Ya
                        ' existe el complemento pago".
                        BitacoraRec.Message = ex.Message
                        ' A failing log save is swallowed so the method still returns 0 instead of
                        ' throwing.
                        Try
                            BitacoraBAL.Save(BitacoraRec)
                        Catch
                        End Try
                    End Try
                End Using
                Return Envio
            End Function

            ''' <summary>
            ''' Builds the "Envío a Zalrevik" log entry for a master record. FileName joins Serie
            ''' and Folio, so "A" and "123" give "A123.xml". FullFileName is set only for the three
            ''' known origins and stays unset for any other.
            ''' </summary>
            Public Function FillBitacoraObject(gMaestraInfo As CLS_gMaestraInfo) As CLS_BitacoraInfo


                Dim BitacoraRec As New CLS_BitacoraInfo


                With BitacoraRec
                    .FechaImportacion = Now.Date
                    .FechaDeEvento = Now.Date
                    ' Serie and Folio are joined with no separator; an empty Serie gives just the
                    ' Folio, such as "123.xml".
                    .FileName = String.Format("{0}{1}.xml", gMaestraInfo.Serie, gMaestraInfo.Folio)
                    .IdgMaestra = gMaestraInfo.ID
                    .Message = "Importado ok"
                    .Origen = gMaestraInfo.Origen
                    .Usuario = gUsuario.Login
                    .XML = gMaestraInfo.XML
                    ' Origen is matched by exact string, including case and the accent in Nómina.
                    Select Case .Origen
                        Case "Clientes"
                            .FullFileName = "Importado desde Facturak"
                        Case "Recibos de Nómina"
                            .FullFileName = "Importado desde ReciboNet"
                        Case "Proveedores"
                            .FullFileName = "Importado desde ValidaNet"
                    End Select
                    .Evento = "Envío a Zalrevik"
                    ' Replaces the date-only FechaDeEvento set above with the current date and
                    ' time, while FechaImportacion stays date-only.
                    .FechaDeEvento = Now
                End With

                Return BitacoraRec
            End Function

            ''' <summary>
            ''' Builds a master record from a comprobante. It picks the reporting date from the
            ''' general configuration, copies header fields, converts amounts by Paridad, adds
            ''' payroll or payment details read from the XML, and assigns the 'Sin Clasificar'
            ''' grouping for the origin and type. It throws when the date is before 2009 or the
            ''' grouping is missing, and StartCancelacion relies on those throws to roll the entry
            ''' back.
            ''' </summary>
            Public Function FillgMaestraObject(ComprobanteInfo As CLS_ComprobanteInfo, ByVal Origen As String, ByVal ZalrevikonnectionString As String) As CLS_gMaestraInfo
                Try

                    Dim gMaestraInfo As New CLS_gMaestraInfo
                    Dim IoXMLBal As New CLS_IoXMLBAL
                    Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                    Dim AgrupacionesBAL As New CLS_AgrupacionesBAL
                    AgrupacionesBAL.ConnectionString = ZalrevikonnectionString
                    Dim GeneralConfigBAL As New CLS_GeneralConfigBAL
                    GeneralConfigBAL.ConnectionString = ZalrevikonnectionString
                    ' The configuration is read on every call, so a change to TipoFecha applies to
                    ' the next comprobante built.
                    Dim GeneralConfig As CLS_GeneralConfigInfo = GeneralConfigBAL.GetGeneralConfig

                    Dim FechaCfdi As Date = New Date
                    ' Any TipoFecha other than the exact text "Fecha de Timbrado" falls back to
                    ' InvoiceDate.
                    If String.Compare(GeneralConfig.TipoFecha, "Fecha de Timbrado") = 0 Then
                        FechaCfdi = ComprobanteInfo.FechaTimbrado
                    Else
                        FechaCfdi = ComprobanteInfo.InvoiceDate
                    End If

                    ' An unset Date is 0001-01-01 and fails this check, as does any year before
                    ' 2009; the message names the date type so the user can switch the import
                    ' setting.
                    If FechaCfdi.Year < 2009 Then
                        Throw New Exception(String.Format("La ""{0} : {1}"" del comprobante {2} es invalida favor de modificar el tipo de fecha de importación en Zalrevik.{3}No se importará este comprobante.", GeneralConfig.TipoFecha, FechaCfdi, ComprobanteInfo.FolioNumber, vbNewLine))
                    End If

                    ' An Origen outside these three leaves IsValid and Informacion at their
                    ' defaults.
                    Select Case Origen
                        Case "Clientes"
                            gMaestraInfo.Informacion = "Documento valido."
                            gMaestraInfo.IsValid = True

                        Case "Proveedores"

                            ' Only supplier documents carry their own validation result; customer
                            ' and payroll documents are taken as valid.
                            gMaestraInfo.IsValid = ComprobanteInfo.IsValid
                            If ComprobanteInfo.IsValid Then
                                gMaestraInfo.Informacion = "Documento Valido."
                            Else
                                gMaestraInfo.Informacion = "No se ha validado el documento."
                            End If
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

                    ' Amounts are divided by the exchange rate only when it is above 1, so Total
                    ' 1950 at Paridad 19.5 gives 100. A Paridad of 1, 0 or below keeps the amounts
                    ' unchanged, which also avoids dividing by zero.
                    If ComprobanteInfo.Paridad > 1 Then
                        gMaestraInfo.Total = ComprobanteInfo.Total / ComprobanteInfo.Paridad
                        gMaestraInfo.Subtotal = ComprobanteInfo.SubTotal / ComprobanteInfo.Paridad
                        gMaestraInfo.Iva = ComprobanteInfo.Iva / ComprobanteInfo.Paridad
                    Else
                        gMaestraInfo.Total = ComprobanteInfo.Total
                        gMaestraInfo.Subtotal = ComprobanteInfo.SubTotal
                        gMaestraInfo.Iva = ComprobanteInfo.Iva
                    End If

                    gMaestraInfo.XML = ComprobanteInfo.CFDXML
                    ' Mes and Año follow the chosen FechaCfdi, which may be the stamping date
                    ' rather than the invoice date.
                    gMaestraInfo.Mes = IoXMLBal.GetMonthName(FechaCfdi)
                    gMaestraInfo.Año = FechaCfdi.Year
                    gMaestraInfo.Moneda = ComprobanteInfo.Moneda
                    ' TipoDeCambio keeps the raw Paridad even when the amounts above were not
                    ' divided.
                    gMaestraInfo.TipoDeCambio = ComprobanteInfo.Paridad
                    gMaestraInfo.Cancelado = ComprobanteInfo.IsCancelled
                    gMaestraInfo.FechaCancelacion = ComprobanteInfo.CancelledOn
                    gMaestraInfo.FechaCambioEstatus = Date.Now.ToString("yyyy-MM-dd HH:mm:ss")
                    ' Cancellation overrides the validity text set by the Origen switch, while
                    ' IsValid keeps its value.
                    If ComprobanteInfo.IsCancelled Then
                        gMaestraInfo.Informacion = "Cancelado"
                        gMaestraInfo.AcuseCancelado = ComprobanteInfo.AcuseCancelado
                        gMaestraInfo.Cancelado = True
                    End If

                    If gMaestraInfo.Origen = "Recibos de Nómina" Then


                        Dim gMaestraBal As New CLS_gMaestraBAL
                        Dim ReciboBAL As New CLS_ReciboBAL
                        ' DownloadXml yields a file path: the same value is read by
                        ' DataSet.ReadXml below and deleted afterwards.
                        Dim FileSec As String = gMaestraBal.DownloadXml(gMaestraInfo.XML)
                        ' ClaveNomina receives the string that FillReciboObject gets back from
                        ' ReciboBAL.Save, using the Zalrevik connection.
                        gMaestraInfo.ClaveNomina = FillReciboObject(gMaestraInfo.XML, ZalrevikonnectionString, gMaestraInfo.uuid)
                        Dim tempDataset As New DataSet()
                        tempDataset.ReadXml(FileSec)
                        ' ReadXml infers one table per repeated or attributed XML element, so the
                        ' Nomina element's attributes appear as columns of a "Nomina" table.
                        If tempDataset IsNot Nothing Then
                            If tempDataset.Tables.Contains("Nomina") Then
                                If tempDataset.Tables("Nomina").Rows.Count > 0 Then
                                    If tempDataset.Tables("Nomina").Columns.Contains("Version") Then
                                        ' Only the first Nomina row is checked. Version "1.2" uses
                                        ' the 1.2 filler and any other version uses the general
                                        ' one, while a missing table, row or Version column leaves
                                        ' the payroll fields unset.
                                        If tempDataset.Tables("Nomina").Rows(0)("Version").ToString = "1.2" Then
                                            ReciboBAL.FillgMaestraObjectWithRecibo12(gMaestraInfo, FileSec)
                                        Else
                                            ReciboBAL.FillgMaestraObjectWithRecibo(gMaestraInfo, FileSec)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' A failure to delete the temporary file is ignored so it cannot stop the
                        ' import.
                        Try

                            File.Delete(FileSec)
                        Catch ex As Exception

                        End Try
                    End If

                    Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)
                    ' Lowercased here, so the payment check below uppercases it again before
                    ' comparing with "PAGO".
                    gMaestraInfo.TipoComprobante = TipoComprobanteInfo.TipoCfd.ToString.ToLower

                    ' The grouping is looked up before the payment block but checked only after
                    ' it, so the payment file work still happens when the grouping is missing.
                    Dim AgrupacionInfo As CLS_AgrupacionesInfo = AgrupacionesBAL.GetAgrupacionSinClasificar(gMaestraInfo.Origen, gMaestraInfo.TipoComprobante)
                    If gMaestraInfo.TipoComprobante.ToUpper = "PAGO" Then
                        Dim gMaestraBal As New CLS_gMaestraBAL
                        Dim FileSec As String = gMaestraBal.DownloadXml(gMaestraInfo.XML)
                        Dim ComplementosPagosBAL As New CLS_ComplementosPagosBAL
                        Dim tempDataset As New DataSet()
                        tempDataset.ReadXml(FileSec)
                        If tempDataset IsNot Nothing Then
                            If tempDataset.Tables.Contains("Pago") Then
                                If tempDataset.Tables("Pago").Rows.Count > 0 Then
                                    If tempDataset.Tables("Pago").Columns.Contains("FechaPago") Then
                                        ' Only the first Pago row is read, and only FechaPago is
                                        ' checked as a column; Monto and FormaDePagoP are read
                                        ' from the same row as they stand.
                                        gMaestraInfo.FechaPago = tempDataset.Tables("Pago").Rows(0)("FechaPago")
                                        gMaestraInfo.MontoPago = tempDataset.Tables("Pago").Rows(0)("Monto")
                                        gMaestraInfo.FormaDePago = tempDataset.Tables("Pago").Rows(0)("FormaDePagoP")
                                    End If
                                End If
                            End If
                        End If
                        Try

                            File.Delete(FileSec)
                        Catch ex As Exception

                        End Try
                    End If
                    ' An Id equal to Nothing means the default 0, so a grouping whose Id is 0
                    ' counts as missing and the whole master build throws.
                    If AgrupacionInfo IsNot Nothing AndAlso AgrupacionInfo.Id <> Nothing Then
                        gMaestraInfo.AgrupacionId = AgrupacionInfo.Id
                    Else
                        Throw New Exception(String.Format("No pude encontrar la agrupación 'Sin Clasificar' del Origen [{0}] del TipoComprobante [{1}]. Darla de alta en la configuracion de agrupaciones.", gMaestraInfo.Origen, gMaestraInfo.TipoComprobante))
                    End If

                    Return gMaestraInfo
                Catch ex As Exception
                    Throw ex
                End Try
            End Function


            ''' <summary>
            ''' The master must already be saved, because its ID links the attachment. The PDF is
            ''' named from Serie and Folio like the XML and is stored through the system connection,
            ''' not the Zalrevik one.
            ''' </summary>
            Public Function SavePDFDocument(gMaestraInfo As CLS_gMaestraInfo, filePath As String) As Integer
                Dim FileInfo As New CLS_FileAttachInfo
                Dim FileBal As New CLS_FileAttach()
                FileBal.ConnectionString = CONFIG.SystemConnectionString
                FileInfo.AttachDate = Date.Today
                FileInfo.IdSec = gMaestraInfo.ID
                FileInfo.ProgramSec = "ZalrevikPDF"
                FileInfo.FileName = String.Format("{0}{1}.pdf", gMaestraInfo.Serie, gMaestraInfo.Folio)
                ' The whole PDF is read into memory and stored as the attachment data.
                FileInfo.FileData = File.ReadAllBytes(filePath)
                FileInfo.ContentType = "PDF"
                Return FileBal.Save(FileInfo)
            End Function

            ''' <summary>
            ''' Same attachment as the path overload, but the caller supplies the PDF bytes
            ''' directly; gMaestraInfo.ID must already be set for IdSec to link it.
            ''' </summary>
            Public Function SavePDFDocument(gMaestraInfo As CLS_gMaestraInfo, filePath As Byte()) As Integer
                Dim FileInfo As New CLS_FileAttachInfo
                Dim FileBal As New CLS_FileAttach()
                FileBal.ConnectionString = CONFIG.SystemConnectionString

                FileInfo.AttachDate = Date.Today
                FileInfo.IdSec = gMaestraInfo.ID
                FileInfo.ProgramSec = "ZalrevikPDF"
                FileInfo.FileName = String.Format("{0}{1}.pdf", gMaestraInfo.Serie, gMaestraInfo.Folio)
                FileInfo.FileData = filePath
                FileInfo.ContentType = "PDF"

                Return FileBal.Save(FileInfo)
            End Function

            ''' <summary>
            ''' Comprobantes are read through the system connection for every Origen. Proveedores
            ''' come from the received-CFD table eFact_ReceivedCFD, Clientes and Recibos de Nómina
            ''' use GetComprobante's default, and any other Origen returns Nothing.
            ''' </summary>
            Public Function GetComprobanteInfo(ByVal Origen As String, ByVal uuid As String) As CLS_ComprobanteInfo
                Dim ComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL()
                ComprobanteBAL.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString

                Select Case Origen
                    Case "Clientes"
                        Return ComprobanteBAL.GetComprobante(uuid)
                    Case "Proveedores"
                        Return ComprobanteBAL.GetComprobante(uuid, "eFact_ReceivedCFD")
                    Case "Recibos de Nómina"

                        Return ComprobanteBAL.GetComprobante(uuid)
                    Case Else
                        Return Nothing
                End Select
            End Function

            ''' <summary>
            ''' Same lookup as the two-argument overload, by Origen and UUID through the system
            ''' connection string.
            ''' </summary>
            Public Function GetComprobanteInfo(Origen As String, uuid As String, Transaction As CLS_SqlCommandWithTransaction) As CLS_ComprobanteInfo
                Dim ComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL()
                ComprobanteBAL.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString

                Select Case Origen
                    Case "Clientes"
                        Return ComprobanteBAL.GetComprobante(uuid)
                    Case "Proveedores"
                        Return ComprobanteBAL.GetComprobante(uuid, "eFact_ReceivedCFD")
                    Case "Recibos de Nómina"

                        Return ComprobanteBAL.GetComprobante(uuid)
                    Case Else
                        Return Nothing
                End Select
            End Function

            ''' <summary>
            ''' Marks the comprobante as sent to Zalrevik and saves it without a transaction. Only
            ''' Clientes and Proveedores are saved, so for any other Origen just the in-memory flag
            ''' changes.
            ''' </summary>
            Public Sub UpdateComprobanteTable(ComprobanteInfo As CLS_ComprobanteInfo, Origen As String)
                Dim ComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL()
                ComprobanteBAL.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString


                ComprobanteInfo.IsInZalrevik = True
                Select Case Origen
                    Case "Clientes"
                        ' CDate(Nothing) passes the default Date value as the second argument,
                        ' which selects the date overload of Save.
                        ComprobanteBAL.Save(ComprobanteInfo, CDate(Nothing))

                    Case "Proveedores"
                        ComprobanteBAL.Save(ComprobanteInfo, "eFact_ReceivedCFD")
                End Select
            End Sub

            Public Sub UpdateComprobanteTable(ComprobanteInfo As CLS_ComprobanteInfo, Origen As String, ByVal Transaction As CLS_SqlCommandWithTransaction)
                ' The flag is set before the Origen check, so the caller's object shows
                ' IsInZalrevik True even for an unlisted Origen; only the three known origins are
                ' saved, each with the given transaction.
                ComprobanteInfo.IsInZalrevik = True
                Dim ComprobanteBAL As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL

                Select Case Origen
                    Case "Clientes"
                        ComprobanteBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL()
                        ComprobanteBAL.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                        ComprobanteBAL.Save(ComprobanteInfo, Transaction, Nothing)

                    Case "Proveedores"
                        ComprobanteBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL()
                        ComprobanteBAL.Save(ComprobanteInfo, "eFact_ReceivedCFD", Transaction)
                    Case "Recibos de Nómina"
                        ComprobanteBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL()
                        ComprobanteBAL.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                        ComprobanteBAL.Save(ComprobanteInfo, Transaction, Nothing)
                End Select
            End Sub


            ''' <summary>
            ''' Turns payroll XML into a Comprobante and passes both the file path and the object to
            ''' ReciboBAL.Save, returning its string result.
            ''' </summary>
            Public Function FillReciboObject(xml As String, ByVal ZalrevikonnectionString As String, ByVal UUID As String) As String
                Dim xmlFixed As String
                Try

                    Dim xdocCFD As New XmlDocument
                    xdocCFD.LoadXml(xml)
                    ' Comprobante.LoadFromFile reads from a path, so the XML is first saved to
                    ' Recibo.xml in the current directory.
                    Dim path As String = String.Format("{0}.xml", System.IO.Path.Combine(Environment.CurrentDirectory, "Recibo"))
                    xdocCFD.Save(path)
                    Dim FacturaNode As Comprobante = Comprobante.LoadFromFile(path)

                    Dim ReciboBAL As New CLS_ReciboBAL
                    ReciboBAL.ConnectionString = ZalrevikonnectionString
                    Dim FileEndingString As String = ""
                    xmlFixed = ReciboBAL.Save(path, FacturaNode, FileEndingString, UUID)

                    ' The temporary file is removed after Save and a delete failure is ignored; if
                    ' LoadXml, LoadFromFile or Save throws, the file stays where it is.
                    Try

                        File.Delete(path)

                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' Rethrown as a plain Exception carrying only the message, so the original
                    ' exception type and stack trace are not kept.
                    Throw New Exception(ex.Message)
                End Try
                Return xmlFixed
            End Function

            ''' <summary>
            ''' Processes each UUID in ListUUID on its own and returns a Hashtable mapping each
            ''' failed UUID to its error message. Counter is raised only for comprobantes that had
            ''' no master record yet.
            ''' </summary>
            Public Function StartCancelacion(ListUUID As String, ConnectionString As String, splashScreenManager As SplashScreenManager, Origen As String, ByRef Counter As Integer) As Hashtable
                Try
                    Dim FailedEntries As New Hashtable()
                    ' Split on ';' keeps empty parts, so "A;B;" yields three entries, the last one
                    ' empty.
                    Dim UUID As String() = ListUUID.Split(";"c)

                    Dim gMaestraBAL As New CLS_gMaestraBAL
                    Dim gMaestraInfo As CLS_gMaestraInfo
                    Dim BitacoraBAL As New CLS_BitacoraBAL
                    Dim BitacoraRec As New CLS_BitacoraInfo

                    Dim ComprobanteBAL As New CLS_ComprobanteBAL
                    Dim gComprobanteInfo As New CLS_gComprobanteInfo
                    ' Each entry gets a fresh comprobante, log record and transaction, so one
                    ' failure rolls back only that entry's uncommitted work.
                    For Each Entrie In UUID
                        Dim ComprobanteInfo As New CLS_ComprobanteInfo
                        BitacoraRec = New CLS_BitacoraInfo
                        ' Se agrupa todo en una transaccion
                        Dim Transaction As New CLS_SqlCommandWithTransaction(ConnectionString)
                        Try
                            ComprobanteInfo = GetComprobanteInfo(Origen, Entrie)
                            If ComprobanteInfo IsNot Nothing Then
                                'Se verifica si existe el comprobante en Zalrevik
                                gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(Entrie, Transaction)

                                ' Set before either branch, so both paths hand
                                ' UpdateComprobanteTable an object carrying this flag.
                                ComprobanteInfo.IsCancelledInZalrevik = True

                                ' An existing master (ID above 0) is rebuilt and saved again;
                                ' otherwise a new master and its detail record are created.
                                If gMaestraInfo IsNot Nothing AndAlso gMaestraInfo.ID > 0 Then
                                    UpdateComprobanteTable(ComprobanteInfo, Origen, Transaction)
                                    'Update gMaestra
                                    Dim IdgMaestra As Integer = gMaestraInfo.ID
                                    ' FillgMaestraObject returns a fresh object, so the existing
                                    ' ID was kept aside and is copied back before saving.
                                    gMaestraInfo = FillgMaestraObject(ComprobanteInfo, Origen, ConnectionString)
                                    gMaestraInfo.ID = IdgMaestra
                                    gMaestraInfo.ID = gMaestraBAL.Save(gMaestraInfo, Nothing, Transaction)
                                    ' Se Regitra el evento en bitacora
                                    BitacoraRec = FillBitacoraObject(gMaestraInfo)
                                    ' Replaces the "Importado ok" set by FillBitacoraObject; the
                                    ' Finally block saves this entry.
                                    BitacoraRec.Message = "Ya existe el comprobante"


                                    Transaction.CommitTransaction()
                                    ' DoEvents lets the WinForms UI process pending messages
                                    ' between entries of this loop.
                                    Application.DoEvents()

                                Else
                                    UpdateComprobanteTable(ComprobanteInfo, Origen, Transaction)

                                    ' Se actualiza el maestro de comprobantes
                                    'Save gMaestra

                                    gMaestraInfo = FillgMaestraObject(ComprobanteInfo, Origen, ConnectionString)
                                    gMaestraInfo.ID = gMaestraBAL.Save(gMaestraInfo, Nothing, Transaction)

                                    ' Se Regitra el evento en bitacora
                                    BitacoraRec = FillBitacoraObject(gMaestraInfo)


                                    'Save gComprobante
                                    gComprobanteInfo = CreategComprobanteObject(gMaestraInfo.ID, gMaestraInfo.XML)
                                    ' The detail record is keyed by the master ID just returned by
                                    ' Save, so it must follow the master save inside the same
                                    ' transaction.
                                    ComprobanteBAL.Save(gComprobanteInfo, Transaction)

                                    ' Se Regitra el evento en bitacora
                                    BitacoraRec = FillBitacoraObject(gMaestraInfo)

                                    ' Committed before the PDF step, so the master and detail
                                    ' remain saved even if book generation below throws, though
                                    ' the UUID is then still listed in FailedEntries.
                                    Transaction.CommitTransaction()

                                    'Save Pdf
                                    Dim xdocCFD As New XmlDocument
                                    ' FillAdditionalBooks takes a file path, so the master XML is
                                    ' written to FacturaPDF.xml in the current directory and
                                    ' deleted afterwards.
                                    xdocCFD.LoadXml(gMaestraInfo.XML)
                                    xdocCFD.Save(System.IO.Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))
                                    Dim AdditionalComponentsBAL As New CLS_AdditionalComponentsBAL
                                    AdditionalComponentsBAL.ConnectionString = ConnectionString
                                    AdditionalComponentsBAL.FillAdditionalBooks(Origen, System.IO.Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"), Nothing)
                                    Try
                                        File.Delete(System.IO.Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))
                                    Catch ex As Exception
                                        ' Unlike the other temporary-file deletes, a failure here
                                        ' is rethrown, so the entry is reported as failed and
                                        ' Counter is not raised.
                                        Throw ex
                                    End Try
                                    ' Raised only here, after a new master was created and its
                                    ' books filled; entries with an existing master do not count.
                                    Counter += 1

                                    Application.DoEvents()
                                End If
                            Else
                                ' An Origen that GetComprobanteInfo does not know makes it return
                                ' Nothing, and that entry is reported through FailedEntries.
                                Throw New Exception("No se ha podido obtener la información del comprobante.")
                            End If
                        Catch ex As Exception
                            Transaction.RollBackTransaction()

                            ' Hashtable.Add throws on a duplicate key, so a UUID listed twice that
                            ' fails both times raises an error here; the Finally still runs and
                            ' the outer catch then ends the whole run.
                            FailedEntries.Add(Entrie, ex.Message)


                            ' Evento is filled only by FillBitacoraObject, so a failure before the
                            ' master was saved gets a generic entry with IdgMaestra 0 and XML "0".
                            If BitacoraRec Is Nothing OrElse String.IsNullOrEmpty(BitacoraRec.Evento) Then
                                BitacoraRec.Evento = "Envío a Zalrevik"
                                BitacoraRec.FechaDeEvento = Date.Now.Date
                                BitacoraRec.FechaImportacion = Date.Now.Date
                                If ComprobanteInfo IsNot Nothing Then
                                    BitacoraRec.FileName = ComprobanteInfo.FolioSeries
                                End If
                                BitacoraRec.IdgMaestra = 0
                                BitacoraRec.Origen = Origen
                                BitacoraRec.Usuario = gUsuario.Login
                                BitacoraRec.XML = "0"
                            End If
                            BitacoraRec.Message = ex.Message


                        Finally
                            ' The log entry is saved for every entry, succeeded or failed; an
                            ' error from this save escapes to the outer catch and stops the loop.
                            BitacoraBAL.Save(BitacoraRec)
                            Transaction?.Dispose()
                        End Try
                    Next
                    Return FailedEntries
                Catch ex As Exception
                    ' Any error escaping the per-entry handling is rewrapped with only its
                    ' message, and the caller does not receive the FailedEntries gathered so far.
                    Throw New Exception(ex.Message)
                End Try
            End Function


        End Class

#End Region

    End Class

End Namespace
