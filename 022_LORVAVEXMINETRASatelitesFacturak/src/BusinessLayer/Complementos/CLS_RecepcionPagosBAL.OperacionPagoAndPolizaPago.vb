' Builds the payment-receipt operation that goes with an invoice operation, and posts received
' payments to the accounting system as journal entries. CreateOperacionPago finds or creates the
' default payment series and returns an unsaved zero-amount operation that copies the receiver and
' the extra fields from the invoice operation. The three GenerarPolizaPago methods share one path.
' Each looks up the client by RFC to get its ledger account, requires the "SINF" accounting
' configuration, and fills an "ePoliza" dataset with one header row per related document. Each
' then posts through ContabilizaPagoCxC and logs any positive entry number, which it returns as
' text. ConnectionString must be set before any posting method is called.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.Facturak
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.CLIENTES.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Framework.BusinessRules
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.LOGIC.DATA
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.Aldevia

Namespace BusinessLayer.Complementos

    Partial Public Class CLS_RecepcionPagosBAL
#Region "COMPLEMENTOS DE PAGO SAT 2017"
        ''' <summary>
        ''' Only the payment series may be saved here. The operation itself is returned without
        ''' being stored, and ExpedidoEn and Receptor of the invoice operation are read directly.
        ''' </summary>
        Public Function CreateOperacionPago(OperacionFacturaInfo As CLS_OperacionInfo, Optional NoDeControl As String = "", Optional SeriePago As String = "") As CLS_OperacionInfo
            Dim opf As New CLS_OperacionInfo
            Dim Sinfo As New CLS_SerieInfo
            Dim Sbal As New CLS_SerieBAL
            Dim genConf As New CLS_GeneralConfigInfo
            Dim gBal As New CLS_GeneralConfigBAL
            ' The general configuration is loaded again on every call, so a change to the default
            ' payment series name takes effect on the next call.
            genConf = gBal.LoadGeneralConfiguracion()

            ' A blank default name falls back to "PAG" on the loaded object only, since nothing
            ' here saves the configuration back.
            If String.IsNullOrEmpty(genConf.SeriePAGDefault) Then
                genConf.SeriePAGDefault = "PAG"
            End If

            ' A series matches only if its name equals the default name, ignoring case, and its
            ' comprobante type has TipoCfd Pago. A "pag" series of another type is skipped, and
            ' the first match wins.
            For Each si As CLS_SerieInfo In Sbal.GetSeries()
                If String.Compare(si.Serie, genConf.SeriePAGDefault, True) = 0 Then
                    If (New CLS_TipoComprobanteBAL().GetTipoComprobante(si.OperationType).TipoCfd = TypeCFD.Pago) Then
                        Sinfo = si
                        Exit For
                    End If
                End If
            Next

            ' When the loop found no match, Sinfo is still the new object created above, so a
            ' payment series is created from the operation type for Pago.
            If Sinfo.Serie = "" Then
                Dim tipoOpBal As New CLS_TipoOperacionBAL
                Dim tipoOpInfo As CLS_TipoOperacionInfo = tipoOpBal.GetTipoOperacionByTypeCFD(TypeCFD.Pago)


                Dim tipoCompBal As New CLS_TipoComprobanteBAL
                Dim tipoCompInfo = New CLS_TipoComprobanteInfo
                ' The comprobante types are filtered by that operation type's Id together with
                ' TipoCfd Pago.
                tipoCompInfo.TipoOperacion = tipoOpInfo.Id
                tipoCompInfo.TipoCfd = TypeCFD.Pago

                Dim lstTipoComp As List(Of CLS_TipoComprobanteInfo) = tipoCompBal.FindBy(tipoCompInfo)

                ' If no comprobante type is found, nothing is created and Sinfo keeps its default
                ' values, which then flow into the operation below.
                If lstTipoComp.Count > 0 Then
                    ' The new series starts at folio 1 and takes the first comprobante type found.
                    Sinfo.Serie = genConf.SeriePAGDefault
                    Sinfo.NextFolio = 1
                    Sinfo.OperationType = lstTipoComp(0).Id
                    Sinfo.Active = True
                    Sinfo.IsRetencion = False
                    Sinfo.TimbraFactura = "1"
                    Sinfo.OmitirFactura = False
                    Sinfo.Folios = New List(Of CLS_FoliosInfo)
                    ' A single folio range from 1 to 9999999 with fixed approval values is
                    ' attached to the new series.
                    Sinfo.Folios.Add(New CLS_FoliosInfo With {.ApprovalNumber = 1234, .ApprovalYear = 2017, .FirstFolio = 1, .LastFolio = 9999999, .SerialKey = "ABCD"})
                    ' Saving it lets the loop above find the series on later calls instead of
                    ' creating it again.
                    Sbal.Save(Sinfo, False)
                End If
            End If

            ' Only the name on Sinfo is replaced. NextFolio and OperationType still come from the
            ' default series found or created above. Because opf.Serie is this same object, it
            ' also carries the new name.
            If Not String.IsNullOrEmpty(SeriePago) Then
                Sinfo.Serie = SeriePago
            End If

            ' NumeroControl is assigned only when a value is given; otherwise it keeps whatever
            ' the new operation object holds.
            If Not String.IsNullOrEmpty(NoDeControl) Then
                opf.NumeroControl = NoDeControl
            End If

            ' The date is the current local time. The folio is read from the series but not
            ' advanced here.
            opf.FechaFactura = Now
            opf.FolioNumber = Sinfo.NextFolio
            opf.FolioSerie = Sinfo.Serie
            ' Amounts are zero and the currency is fixed, so this operation holds no paid amounts
            ' of its own.
            opf.Subtotal = 0
            opf.Moneda = "XXX"
            opf.TotalImporte = 0
            ' The comprobante type is read again from the series' operation type rather than taken
            ' from the loop above.
            opf.TipoComprobante = New CLS_TipoComprobanteBAL().GetTipoComprobante(Sinfo.OperationType)
            ' Only the postal code of the issuing branch is copied, into a new branch object.
            opf.ExpedidoEn = New CLS_SurcursalInfo()
            opf.ExpedidoEn.CodigoPostal = OperacionFacturaInfo.ExpedidoEn.CodigoPostal
            opf.Serie = Sinfo
            ' In VB, Nothing compares equal to "", so both Nothing and an empty related UUID skip
            ' the relation. Otherwise the relation type is set to "04" with the invoice's related
            ' UUID.
            If OperacionFacturaInfo.UUIDCFDIRelacionado <> "" Then
                opf.TipoRelacionCFDIRelacionado = "04"
                opf.UUIDCFDIRelacionado = OperacionFacturaInfo.UUIDCFDIRelacionado
            End If

            ' A new receiver gets just these four fields, and its other client fields stay at
            ' their defaults.
            opf.Receptor = New CLS_ClienteInfo
            opf.Receptor.Rfc = OperacionFacturaInfo.Receptor.Rfc
            opf.Receptor.RazonSocial = OperacionFacturaInfo.Receptor.RazonSocial
            opf.Receptor.DomicilioFical = OperacionFacturaInfo.Receptor.DomicilioFical
            opf.Receptor.RegimenFiscalReceptor = OperacionFacturaInfo.Receptor.RegimenFiscalReceptor

            opf.ResidenciaFiscal = OperacionFacturaInfo.ResidenciaFiscal
            opf.NumRegIdTrib = OperacionFacturaInfo.NumRegIdTrib

            ' The use, export, product, unit and tax-object codes are fixed, and the single detail
            ' line has quantity 1 and value 0.
            opf.UsoCFDI = "CP01"
            opf.ExportacionSAT = "01"
            opf.Detalle = New List(Of CLS_OperacionDetalleInfo)
            opf.Detalle.Add(New CLS_OperacionDetalleInfo With { _
                .ClaveProdServ = "84111506", _
                .Cantidad = 1, _
                .ClaveUnidad = "ACT", _
                 .Descripcion = "Pago", _
                 .ValorUnitario = 0, _
                 .Importe = 0, _
                 .ObjetoImp = "01"} _
                )

            ' The ten free-text fields, the ten numeric fields, the tip, the grand total and the
            ' client id are copied unchanged from the invoice operation.
            If Not OperacionFacturaInfo Is Nothing Then
                opf.Observaciones1 = OperacionFacturaInfo.Observaciones1
                opf.Observaciones2 = OperacionFacturaInfo.Observaciones2
                opf.Observaciones3 = OperacionFacturaInfo.Observaciones3
                opf.Observaciones4 = OperacionFacturaInfo.Observaciones4
                opf.Observaciones5 = OperacionFacturaInfo.Observaciones5
                opf.Observaciones6 = OperacionFacturaInfo.Observaciones6
                opf.Observaciones7 = OperacionFacturaInfo.Observaciones7
                opf.Observaciones8 = OperacionFacturaInfo.Observaciones8
                opf.Observaciones9 = OperacionFacturaInfo.Observaciones9
                opf.Observaciones10 = OperacionFacturaInfo.Observaciones10

                opf.ExtraNumerico1 = OperacionFacturaInfo.ExtraNumerico1
                opf.ExtraNumerico2 = OperacionFacturaInfo.ExtraNumerico2
                opf.ExtraNumerico3 = OperacionFacturaInfo.ExtraNumerico3
                opf.ExtraNumerico4 = OperacionFacturaInfo.ExtraNumerico4
                opf.ExtraNumerico5 = OperacionFacturaInfo.ExtraNumerico5
                opf.ExtraNumerico6 = OperacionFacturaInfo.ExtraNumerico6
                opf.ExtraNumerico7 = OperacionFacturaInfo.ExtraNumerico7
                opf.ExtraNumerico8 = OperacionFacturaInfo.ExtraNumerico8
                opf.ExtraNumerico9 = OperacionFacturaInfo.ExtraNumerico9
                opf.ExtraNumerico10 = OperacionFacturaInfo.ExtraNumerico10
                opf.Propina = OperacionFacturaInfo.Propina
                opf.GranTotal = OperacionFacturaInfo.GranTotal
                opf.IDCliente = OperacionFacturaInfo.IDCliente
            End If
            Return opf
        End Function

        ''' <summary>
        ''' Delegates to the data-access object and returns the payment account text stored for the
        ''' given id.
        ''' </summary>
        Public Function CuentaPago(ByVal Id As Integer) As String
            Return _RecepcionPagosDAO.CuentaPago(Id)
        End Function

        ''' <summary>
        ''' Returns the entry number as text, or "" when Pago is Nothing or the posting returns zero
        ''' or less. A nonzero IDCliente narrows the client lookup, dtTableAux supplies link keys
        ''' per document, and fechaTimbrado is passed through to the posting.
        ''' </summary>
        Public Function GenerarPolizaPago(ByVal Pago As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago, Optional ByVal EsCancelacion As Boolean = False, Optional IDCliente As Integer = 0, Optional dtTableAux As DataTable = Nothing, Optional fechaTimbrado As DateTime = Nothing) As String
            Dim ContabilizoCorrectamente As String = ""
            If Not Pago Is Nothing Then
                ' The connection string is checked before any lookup, because every business
                ' object below is built with it.
                If String.IsNullOrEmpty(Me.ConnectionString) Then
                    Throw New Exception("No estableció la conexión para el sistema contable.")
                End If
                Dim montoPago As String = Pago.Monto
                ' DateTime.Parse throws a FormatException if FechaPago cannot be read as a date.
                ' The amount stays text until CDbl converts it at posting.
                Dim fechaPago As DateTime = DateTime.Parse(Pago.FechaPago)
                Dim nombreDeCliente As String = ""
                Dim cveCtaContable As String = ""
                Dim cuentaPago As String = ""
                Dim cliente As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client With {.ConnectionString = Me.ConnectionString}
                Dim infoCliente As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                ' An IDCliente of 0 means the client is looked up by RFC alone.
                If (IDCliente = 0) Then
                    ' Spaces are removed from the RFC before the lookup. The multi and Aldevia
                    ' methods pass the RFC unchanged.
                    infoCliente = cliente.GetClient(Pago.RFC.Replace(" ", ""))
                Else
                    infoCliente = cliente.GetClient(Pago.RFC.Replace(" ", ""), IDCliente)
                End If
                ' The error message shows the RFC as received, spaces included.
                If infoCliente Is Nothing Then
                    Throw New Exception(String.Format("No es posible contabilizar este pago debido a que el cliente [{0}] no se encuentra en el catalogo.", Pago.RFC))
                End If
                cveCtaContable = infoCliente.CveCtaContable
                nombreDeCliente = infoCliente.RazonSocial
                ' The account is required because it goes on every header row and is also passed
                ' as the posting account.
                If String.IsNullOrEmpty(cveCtaContable) Then
                    Throw New Exception(String.Format("Este cliente [{0}] no tiene configurado una cuenta contable.", Pago.RFC))
                End If

                cuentaPago = Pago.CuentaPago
                Dim PolizaNo As Integer = 0

                Dim b As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AccountingSystemBAL With {.ConnectionString = ConnectionString}
                ' Only the presence of the "SINF" configuration is checked; none of its fields are
                ' read here.
                Dim info As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_AccountingSystemInfo = b.GetEntityObjects("SINF")

                Dim bks As New List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookDataset)
                Dim newBk As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                If Not info Is Nothing Then
                    newBk = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("ePoliza", "1 <0", "", ConnectionString)
                    ' Each related document yields one header row. A payment with no documents
                    ' still posts, with an empty header table.
                    For Each doc As Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado In Pago.Documentos
                        Dim row As DataRow = newBk.HeaderTable.NewRow
                        row("CveCtaContable") = cveCtaContable
                        row("ReferPoliza") = nombreDeCliente
                        row("NumReferencia") = doc.Folio
                        ' Credito holds the amount paid against this document, not the whole
                        ' payment.
                        row("Credito") = doc.ImpPagado
                        row("SerieReferencia") = doc.Serie
                        ' Parity defaults to 1 and is replaced only when Val of the payment
                        ' exchange rate is positive. For example, "17.25" gives 17.25, "18abc"
                        ' gives 18, and "", "0" or plain text give 0, which keeps 1.
                        row("Paridad") = 1
                        If Microsoft.VisualBasic.Val(Pago.TipoCambioP) > 0 Then
                            row("Paridad") = Microsoft.VisualBasic.Val(Pago.TipoCambioP)
                        End If

                        row("Moneda") = doc.MonedaDR
                        ' MontoXML follows the same rule using the invoice exchange rate: a value
                        ' of 0 or less becomes 1.
                        row("MontoXML") = IIf(Microsoft.VisualBasic.Val(doc.TipoCambioFactura) <= 0, 1, Microsoft.VisualBasic.Val(doc.TipoCambioFactura))
                        row("RFCxml") = Pago.RFC
                        row("UUIDxml") = doc.IdDocumento

                        ' The auxiliary table must have Folio, Serie, OperBookId and OperId
                        ' columns. Folio and serie are matched as quoted text, the first matching
                        ' row fills the two search keys, and without a match they stay unset.
                        If Not dtTableAux Is Nothing AndAlso dtTableAux.Rows.Count > 0 Then
                            Dim rows As DataRow() = dtTableAux.Select(String.Format("Folio = '{0}' And Serie = '{1}'", doc.Folio, doc.Serie))
                            If (Not rows Is Nothing AndAlso rows.Length > 0) Then
                                row("CveBusqueda1") = rows(0)("OperBookId")
                                row("CveBusqueda2") = rows(0)("OperId")
                            End If
                        End If
                        newBk.HeaderTable.Rows.Add(row)
                    Next
                    bks.Add(newBk)

                    Dim contabiliza As New Procesos.CLS_ContabilizaBAL With {.ConnectionString = ConnectionString}
                    ' The whole payment amount, its currency, the payment account and the payment
                    ' date are posted together with the per-document rows, and the call returns
                    ' the entry number.
                    PolizaNo = contabiliza.ContabilizaPagoCxC(cveCtaContable, CDbl(montoPago), Pago.MonedaP, cuentaPago, fechaPago, newBk, EsCancelacion, fechaTimbrado)

                Else
                    Throw New Exception("No fue posible encontrar la configuración del sistema contable SINF.")
                End If

                ' Only a positive entry number is logged, under the current user's id, and
                ' returned.
                If PolizaNo > 0 Then
                    Dim b1 As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                    b1.PushBitacora(gUsuario.ID, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Poliza, "Póliza fué Grabada con éxito, con el Folio #" & PolizaNo)
                    ' The Integer is converted implicitly to text, so 152 is returned as "152".
                    ContabilizoCorrectamente = PolizaNo
                End If
            End If
            Return ContabilizoCorrectamente
        End Function

        ''' <summary>
        ''' Posts each payment in the list as its own entry, with its own payment date. The client
        ''' and account come from the first payment and are applied to every payment. An empty
        ''' list throws at Pago(0).
        ''' </summary>
        Public Function GenerarPolizaPagoMulti(ByVal Pago As List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago), Optional ByVal EsCancelacion As Boolean = False, Optional IDCliente As Integer = 0, Optional dtTableAux As DataTable = Nothing, Optional fechaTimbrado As DateTime = Nothing) As String
            Dim ContabilizoCorrectamente As String = ""
            If Not Pago Is Nothing Then
                If String.IsNullOrEmpty(Me.ConnectionString) Then
                    Throw New Exception("No estableció la conexión para el sistema contable.")
                End If
                Dim nombreDeCliente As String = ""
                Dim cveCtaContable As String = ""
                Dim cliente As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client With {.ConnectionString = Me.ConnectionString}
                Dim infoCliente As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                ' The client is looked up once, from the first payment, and that account is used
                ' for every payment in the list.
                If (IDCliente = 0) Then
                    infoCliente = cliente.GetClient(Pago(0).RFC)
                Else
                    infoCliente = cliente.GetClient(Pago(0).RFC, IDCliente)
                End If
                If infoCliente Is Nothing Then
                    Throw New Exception(String.Format("No es posible contabilizar este pago debido a que el cliente [{0}] no se encuentra en el catalogo.", Pago(0).RFC))
                End If
                cveCtaContable = infoCliente.CveCtaContable
                nombreDeCliente = infoCliente.RazonSocial
                If String.IsNullOrEmpty(cveCtaContable) Then
                    Throw New Exception(String.Format("Este cliente [{0}] no tiene configurado una cuenta contable.", Pago(0).RFC))
                End If

                Dim PolizaNo As Integer = 0

                Dim b As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AccountingSystemBAL With {.ConnectionString = ConnectionString}
                ' The "SINF" configuration is checked once, before any payment is posted.
                Dim info As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_AccountingSystemInfo = b.GetEntityObjects("SINF")

                If Not info Is Nothing Then
                    Dim bks As New List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookDataset)
                    ' One posting object is reused for all payments in the list.
                    Dim contabiliza As New Procesos.CLS_ContabilizaBAL With {.ConnectionString = ConnectionString}
                    For Each pg In Pago
                        ' A new dataset per payment keeps each entry to its own documents.
                        Dim newBk As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("ePoliza", "1 <0", "", ConnectionString)
                        For Each doc As Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado In pg.Documentos
                            Dim row As DataRow = newBk.HeaderTable.NewRow
                            row("CveCtaContable") = cveCtaContable
                            row("ReferPoliza") = nombreDeCliente
                            row("NumReferencia") = doc.Folio
                            row("Credito") = doc.ImpPagado
                            row("SerieReferencia") = doc.Serie
                            row("Paridad") = 1
                            ' Parity and MontoXML follow the same rules as in GenerarPolizaPago,
                            ' using this payment's exchange rate.
                            If Microsoft.VisualBasic.Val(pg.TipoCambioP) > 0 Then
                                row("Paridad") = Microsoft.VisualBasic.Val(pg.TipoCambioP)
                            End If

                            row("Moneda") = doc.MonedaDR
                            row("MontoXML") = IIf(Microsoft.VisualBasic.Val(doc.TipoCambioFactura) <= 0, 1, Microsoft.VisualBasic.Val(doc.TipoCambioFactura))
                            row("RFCxml") = pg.RFC
                            row("UUIDxml") = doc.IdDocumento

                            If Not dtTableAux Is Nothing AndAlso dtTableAux.Rows.Count > 0 Then
                                Dim rows As DataRow() = dtTableAux.Select(String.Format("Folio = '{0}' And Serie = '{1}'", doc.Folio, doc.Serie))
                                If (Not rows Is Nothing AndAlso rows.Length > 0) Then
                                    row("CveBusqueda1") = rows(0)("OperBookId")
                                    row("CveBusqueda2") = rows(0)("OperId")
                                End If
                            End If
                            newBk.HeaderTable.Rows.Add(row)
                        Next
                        ' Each posted entry is logged, and the result keeps the number of the last
                        ' one posted.
                        PolizaNo = contabiliza.ContabilizaPagoCxC(cveCtaContable, CDbl(pg.Monto), pg.MonedaP, pg.CuentaPago, CDate(pg.FechaPago), newBk, EsCancelacion, fechaTimbrado)
                        ' A payment that returns 0 is neither logged nor allowed to change the
                        ' result. For example, payments returning 10, 0 and 12 give "12", while 10
                        ' and 0 give "10".
                        If PolizaNo > 0 Then
                            Dim b1 As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                            b1.PushBitacora(gUsuario.ID, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Poliza, "Póliza fué Grabada con éxito, con el Folio #" & PolizaNo)
                            ContabilizoCorrectamente = PolizaNo
                        End If
                    Next
                Else
                    Throw New Exception("No fue posible encontrar la configuración del sistema contable SINF.")
                End If

            End If
            ' If a later payment throws, the posting calls for the earlier payments have already
            ' been made, and no value is returned.
            Return ContabilizoCorrectamente
        End Function

        ''' <summary>
        ''' Variant of GenerarPolizaPago. It takes no client id or auxiliary table, and it passes
        ''' the RFC unchanged. It uses the document exchange rate for both parity and MontoXML, and
        ''' posts through the Aldevia posting class.
        ''' </summary>
        Public Function GenerarPolizaPago_Aldevia(ByVal Pago As Satelites.Facturak.EntityObjects.Complementos.CLS_Pago, Optional ByVal EsCancelacion As Boolean = False) As String
            Dim ContabilizoCorrectamente As String = ""
            If Not Pago Is Nothing Then
                If String.IsNullOrEmpty(Me.ConnectionString) Then
                    Throw New Exception("No estableció la conexión para el sistema contable.")
                End If
                Dim montoPago As String = Pago.Monto
                ' The date is parsed the same way as in GenerarPolizaPago, so a date that cannot
                ' be read throws.
                Dim fechaPago As Date = DateTime.Parse(Pago.FechaPago)
                Dim nombreDeCliente As String = ""
                Dim cveCtaContable As String = ""
                Dim cuentaPago As String = ""
                Dim cliente As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client With {.ConnectionString = Me.ConnectionString}
                ' The lookup always uses the RFC alone, with no client id.
                Dim infoCliente As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo = cliente.GetClient(Pago.RFC)
                If infoCliente Is Nothing Then
                    Throw New Exception(String.Format("No es posible contabilizar este pago debido a que el cliente [{0}] no se encuentra en el catalogo.", Pago.RFC))
                End If
                cveCtaContable = infoCliente.CveCtaContable
                nombreDeCliente = infoCliente.RazonSocial
                If String.IsNullOrEmpty(cveCtaContable) Then
                    Throw New Exception(String.Format("Este cliente [{0}] no tiene configurado una cuenta contable.", Pago.RFC))
                End If

                cuentaPago = Pago.CuentaPago
                Dim PolizaNo As Integer = 0

                Dim b As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AccountingSystemBAL With {.ConnectionString = ConnectionString}
                Dim info As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_AccountingSystemInfo = b.GetEntityObjects("SINF")

                If Not info Is Nothing Then
                    ' No auxiliary table is used, so the two search-key columns are never filled.
                    Dim newBk As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("ePoliza", "1 <0", "", ConnectionString)
                    For Each doc As Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado In Pago.Documentos
                        Dim row As DataRow = newBk.HeaderTable.NewRow
                        row("CveCtaContable") = cveCtaContable
                        row("ReferPoliza") = nombreDeCliente
                        row("NumReferencia") = doc.Folio
                        row("Credito") = doc.ImpPagado
                        row("SerieReferencia") = doc.Serie
                        ' Parity and MontoXML both come from the document exchange rate. For
                        ' example, "20.1" sets both to 20.1, and "" or "0" set both to 1.
                        row("Paridad") = IIf(Microsoft.VisualBasic.Val(doc.TipoCambioDR) <= 0, 1, Microsoft.VisualBasic.Val(doc.TipoCambioDR))
                        row("Moneda") = doc.MonedaDR
                        row("MontoXML") = IIf(Microsoft.VisualBasic.Val(doc.TipoCambioDR) <= 0, 1, Microsoft.VisualBasic.Val(doc.TipoCambioDR))
                        row("RFCxml") = Pago.RFC
                        row("UUIDxml") = doc.IdDocumento

                        newBk.HeaderTable.Rows.Add(row)
                    Next

                    ' The Aldevia posting class is used here instead of the one in Procesos.
                    Dim contabiliza As New Procesos.Aldevia.CLS_ContabilizaBAL With {.ConnectionString = ConnectionString}
                    ' DateTime.MinValue is passed where the other methods pass the stamping date.
                    PolizaNo = contabiliza.ContabilizaPagoCxC(cveCtaContable, CDbl(montoPago), Pago.MonedaP, cuentaPago, fechaPago, newBk, EsCancelacion, DateTime.MinValue)
                Else
                    Throw New Exception("No fue posible encontrar la configuración del sistema contable SINF.")
                End If

                If PolizaNo > 0 Then
                    Dim b1 As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                    ' The "COPA:" prefix sets these log entries apart from those written by the
                    ' other two posting methods.
                    b1.PushBitacora(gUsuario.ID, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Poliza, "COPA: Póliza fué Grabada con éxito, con el Folio #" & PolizaNo)
                    ContabilizoCorrectamente = PolizaNo
                End If
            End If
            Return ContabilizoCorrectamente
        End Function
#End Region
    End Class

End Namespace
