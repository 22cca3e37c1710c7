' Builds the accounting-policy entries (CLS_PolizaInfo) for a credit note and for a receivables
' payment. The private InsertaMovto_Nota* builders each return entries for one side of a credit
' note: the customer credit, the VAT charge and one charge per concept line. A caller assigns
' folio and movement numbers and persists the entries. ContabilizaPagoCxC checks the date against
' the process period, takes the next folio, gathers the bank and customer entries and saves them
' through the "ePoliza" policy book. Status "C" flips every builder to the cancellation variant:
' "CAN" search keys, the cancellation date and debit and credit swapped.
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

Namespace BusinessLayer.Procesos
    Partial Public Class CLS_ContabilizaBAL

#Region "Declaraciones"

#End Region

#Region "Metodos "

        ''' <summary>
        ''' Builds the customer-side entries for a credit note, all with NumMovimiento 1, so each
        ''' one shares a movement number. When the note relates to more than one document, it makes
        ''' one entry per related document for that document's Monto. Otherwise it makes a single
        ''' entry for the note's TotalAPagar. A normal note credits CveCtaContable and a cancelled
        ''' one ("C") debits it, the reverse of the VAT and concept builders, which is what lets the
        ''' entries offset each other.
        ''' </summary>
        Private Function InsertaMovto_NotaAbono(ByVal TipoMovto As String, ByVal StatusNotaCredito As String, ByVal rowFactura As DataRow, ByVal CveCtaContable As String, ByVal nextPolizaFolio As Integer) As List(Of EntityObjects.DefaultBooks.CLS_PolizaInfo)

            Try
                Dim Comprobante As New BusinessLayer.Facturak.CLS_ComprobanteBAL
                Dim dt As New DataTable
                Dim ListaPolizas As New List(Of EntityObjects.DefaultBooks.CLS_PolizaInfo)
                ' Related documents are looked up by the note's CVE_BLOQ and NUM_DOC; each
                ' returned row must expose FolioSeries, FolioNumber and Monto.
                dt = Comprobante.GetDocumentoRelacionTable(rowFactura("CVE_BLOQ"), rowFactura("NUM_DOC"))
                ' The test is "more than one", so a note with exactly one related document, or
                ' none, takes the single-entry path below and uses TotalAPagar rather than that
                ' document's Monto.
                If Not dt Is Nothing AndAlso dt.Rows.Count > 1 Then
                    For Each row As DataRow In dt.Rows
                        Dim PolizaDet As New EntityObjects.DefaultBooks.CLS_PolizaInfo
                        With PolizaDet
                            .CveBusqueda1 = "FAC"
                            .CveBusqueda2 = "FAC"
                            If StatusNotaCredito = "C" Then
                                .CveBusqueda1 = "CAN"
                                .CveBusqueda2 = "CAN"
                            End If
                            .Estatus = "P"
                            .CveCtaContable = CveCtaContable
                            .CveDepartamento = "50"
                            .EstatusDet = 0
                            Dim ctaBAL As New BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                            Dim ctareg = ctaBAL.GetCuentaInfo(CveCtaContable)
                            .DescripCuenta = ctareg.Descripcion

                            ' The reference combines the note's serie and folio, the customer's
                            ' trade name and the related invoice's serie and folio, limited to 150
                            ' characters by StringLimit.
                            .ReferenciaMovto = StringLimit(String.Concat("NOTA/", rowFactura("FolioSerie"), rowFactura("FolioNumber"), " ", rowFactura("NombreComercial"), " Factura:  ", row("FolioSeries"), row("FolioNumber")), 150, Nothing)
                            If StatusNotaCredito = "C" Then
                                .ReferenciaMovto = StringLimit(String.Concat("CANCELA NOTA/", rowFactura("FolioSerie"), rowFactura("FolioNumber"), rowFactura("NombreComercial"), " Factura: ", row("FolioSeries"), row("FolioNumber")), 150, Nothing)
                            End If
                            ' A cancellation is dated with CancelledOnSAT, so that column must
                            ' hold a date whenever the status is "C".
                            .FechaPoliza = rowFactura("FechaTimbrado")
                            If StatusNotaCredito = "C" Then
                                .FechaPoliza = rowFactura("CancelledOnSAT")
                            End If
                            .FechaMovto = Now
                            .FechaDocumento = rowFactura("InvoiceDate")
                            .FolioPoliza = nextPolizaFolio
                            .NumPoliza = rowFactura("FolioNumber")
                            .SerieReferencia = rowFactura("FolioSerie")
                            .IdCapturaContable = IdCapturaContable
                            .NumMovimiento = 1
                            ' Any status other than "C" counts as an active note and credits the
                            ' account.
                            If StatusNotaCredito <> "C" Then
                                .Cargo = 0
                                .Credito = row("Monto")
                            Else
                                .Cargo = row("Monto")
                                .Credito = 0
                            End If
                            ' Each split entry points to its own related invoice folio rather than
                            ' to the note's folio.
                            .NumReferencia = row("FolioNumber")
                            .ReferPoliza = ""
                            ' The process month and year always come from FechaTimbrado, even for
                            ' a cancellation whose FechaPoliza is the cancellation date.
                            .MesProceso = Month(rowFactura("FechaTimbrado"))
                            .AnioProceso = Year(rowFactura("FechaTimbrado"))
                            .UUIDxml = rowFactura("UUID").ToString.Trim
                        End With
                        ListaPolizas.Add(PolizaDet)
                    Next
                Else
                    ' Single-entry path, used when at most one related document was found.
                    Dim PolizaDet As New EntityObjects.DefaultBooks.CLS_PolizaInfo
                    With PolizaDet
                        .CveBusqueda1 = "FAC"
                        .CveBusqueda2 = "FAC"

                        If StatusNotaCredito = "C" Then
                            .CveBusqueda1 = "CAN"
                            .CveBusqueda2 = "CAN"
                        End If

                        .Estatus = "P"
                        .CveCtaContable = CveCtaContable
                        .CveDepartamento = "50"
                        .EstatusDet = 0
                        Dim ctaBAL As New BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                        ' Reload the receivables configuration when it is missing or has Id zero
                        ' or below.
                        If ConfigGralCxCInfo Is Nothing Or (Not ConfigGralCxCInfo Is Nothing AndAlso ConfigGralCxCInfo.Id <= 0) Then
                            ConfigGralCxCInfo = CargaConfiguracionGeneralCxC()
                        End If

                        ' The account key stays the parameter, and the description comes from
                        ' that same account.
                        Dim ctaregTotal = ctaBAL.GetCuentaInfo(CveCtaContable)
                        .DescripCuenta = ctaregTotal.Descripcion

                        ' Same reference text as the split path, without the related-invoice part.
                        .ReferenciaMovto = StringLimit(String.Concat("NOTA/", rowFactura("FolioSerie"), rowFactura("FolioNumber"), " ", rowFactura("NombreComercial")), 150, Nothing)
                        If StatusNotaCredito = "C" Then
                            .ReferenciaMovto = StringLimit(String.Concat("CANCELA NOTA/", rowFactura("FolioSerie"), rowFactura("FolioNumber"), rowFactura("NombreComercial")), 150, Nothing)
                        End If
                        .FechaPoliza = rowFactura("FechaTimbrado")
                        If StatusNotaCredito = "C" Then
                            .FechaPoliza = rowFactura("CancelledOnSAT")
                        End If
                        .FechaMovto = Now
                        .FechaDocumento = rowFactura("InvoiceDate")
                        .FolioPoliza = nextPolizaFolio
                        .NumPoliza = rowFactura("FolioNumber")
                        .SerieReferencia = rowFactura("FolioSerie")
                        .IdCapturaContable = IdCapturaContable
                        .NumMovimiento = 1
                        ' Here the amount is the whole note (TotalAPagar), which should equal the
                        ' VAT plus the concept amounts for the policy to balance. For example,
                        ' TotalAPagar 116 is credited against 16 of IVACalculado and 100 of
                        ' concept Importe, both debited.
                        If StatusNotaCredito <> "C" Then
                            .Cargo = 0
                            .Credito = rowFactura("TotalAPagar")
                        Else
                            .Cargo = rowFactura("TotalAPagar")
                            .Credito = 0
                        End If

                        ' When the note carries a related CFDI UUID, the reference number is that
                        ' document's folio, found by UUID. It falls back to the note's own
                        ' FolioNumber when the column is DBNull or the lookup returns an empty
                        ' string.
                        If Not IsDBNull(rowFactura("UUIDCFDIRelacionado")) Then
                            Dim NotaCreditoBAL As New BusinessLayer.Facturak.CLS_ComprobanteBAL
                            Dim foliocancelado = NotaCreditoBAL.GetFolioxUUID(rowFactura("UUIDCFDIRelacionado").ToString.Trim)
                            If Not String.IsNullOrEmpty(foliocancelado) Then
                                .NumReferencia = foliocancelado
                            Else
                                .NumReferencia = rowFactura("FolioNumber")

                            End If
                        Else
                            .NumReferencia = rowFactura("FolioNumber")
                        End If

                        .ReferPoliza = ""
                        .MesProceso = Month(rowFactura("FechaTimbrado"))
                        .AnioProceso = Year(rowFactura("FechaTimbrado"))
                        .UUIDxml = rowFactura("UUID").ToString.Trim
                    End With

                    ListaPolizas.Add(PolizaDet)

                End If
                Return ListaPolizas
            Catch ex As Exception

                ' Any failure is rethrown as a new Exception whose message is prefixed with the
                ' method name; callers get only the message text.
                Throw New Exception(String.Format("insertaMovto_NotaAbono:   {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Builds the single VAT entry of a credit note on CveCtaIVA. A normal note debits
        ''' IVACalculado, and a cancellation credits it, which mirrors the customer entry built by
        ''' InsertaMovto_NotaAbono.
        ''' </summary>
        Private Function InsertaMovto_NotaIVA(ByVal StatusNotaCredito As String, ByVal rowFactura As DataRow, ByVal CveCtaIVA As String, ByVal nextPolizaFolio As Integer) As EntityObjects.DefaultBooks.CLS_PolizaInfo
            Try
                Dim Poliza As New EntityObjects.DefaultBooks.CLS_PolizaInfo
                With Poliza
                    .CveBusqueda1 = "FAC"
                    .CveBusqueda2 = "FAC"

                    If StatusNotaCredito = "C" Then
                        .CveBusqueda1 = "CAN"
                        .CveBusqueda2 = "CAN"
                    End If

                    .Estatus = "P"
                    .CveCtaContable = CveCtaIVA
                    .CveDepartamento = "50"
                    .EstatusDet = 0
                    Dim ctaBAL As New BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                    Dim ctareg = ctaBAL.GetCuentaInfo(CveCtaIVA)
                    .DescripCuenta = ctareg.Descripcion
                    .ReferenciaMovto = StringLimit(String.Concat("NOTA/", rowFactura("FolioSerie"), rowFactura("FolioNumber"), " ", "IVA"), 150, Nothing)
                    If StatusNotaCredito = "C" Then
                        .ReferenciaMovto = StringLimit(String.Concat("CANCELA NOTA/", rowFactura("FolioSerie"), rowFactura("FolioNumber"), " ", "IVA"), 150, Nothing)
                    End If
                    .FechaPoliza = rowFactura("FechaTimbrado")
                    If StatusNotaCredito = "C" Then
                        .FechaPoliza = rowFactura("CancelledOnSAT")
                    End If
                    .FechaMovto = Now
                    .FolioPoliza = nextPolizaFolio
                    .NumPoliza = rowFactura("FolioNumber")
                    .IdCapturaContable = IdCapturaContable
                    ' VAT is always movement 2, following the customer entry's movement 1, so
                    ' concept movements must be numbered from 3 by the caller.
                    .NumMovimiento = 2
                    .Cargo = rowFactura("IVACalculado")
                    .Credito = 0
                    If StatusNotaCredito = "C" Then
                        .Cargo = 0
                        .Credito = rowFactura("IVACalculado")
                    End If
                    ' The VAT entry carries no document reference (0), unlike the customer entry.
                    .NumReferencia = 0
                    .ReferPoliza = ""
                    .MesProceso = Month(rowFactura("FechaTimbrado"))
                    .AnioProceso = Year(rowFactura("FechaTimbrado"))
                End With
                Return Poliza
            Catch ex As Exception

                Throw New Exception(String.Format("insertaMovto_NotaIVA:  {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Builds one entry per concept line of a credit note, on the ledger account and department
        ''' configured for the concept's product. A normal note debits the line's Importe, and a
        ''' cancellation credits it. The caller supplies numMovto so each concept gets its own
        ''' movement number.
        ''' </summary>
        Private Function InsertaMovto_NotaConcepto(ByVal StatusNotaCredito As String, ByVal rowFactura As DataRow, ByVal rowConcepto As DataRow, ByVal nextPolizaFolio As Integer, ByVal numMovto As Integer) As EntityObjects.DefaultBooks.CLS_PolizaInfo

            Try
                Dim claveProducto As String = rowConcepto("ClaveProducto")
                ' The product row must exist and expose CveCtaContable, CveDeptoContable and
                ' Descripcion; the account and the reference text both come from it.
                Dim ProductoRow As DataRow = ObtenProducto(claveProducto)
                Dim PolizaDet As New EntityObjects.DefaultBooks.CLS_PolizaInfo
                With PolizaDet
                    .CveBusqueda1 = "FAC"
                    .CveBusqueda2 = "FAC"

                    If StatusNotaCredito = "C" Then
                        .CveBusqueda1 = "CAN"
                        .CveBusqueda2 = "CAN"
                    End If

                    .Estatus = "P"
                    .CveCtaContable = ProductoRow("CveCtaContable").ToString.Trim
                    ' A blank product department defaults to "01", whereas the customer and VAT
                    ' entries always use "50".
                    .CveDepartamento = IIf(String.IsNullOrEmpty(ProductoRow("CveDeptoContable").ToString.Trim), "01", ProductoRow("CveDeptoContable").ToString.Trim)
                    .EstatusDet = 0

                    Dim ctaBAL As New BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                    ' The description is looked up with the account key just assigned from the
                    ' product.
                    Dim ctareg = ctaBAL.GetCuentaInfo(.CveCtaContable)
                    .DescripCuenta = ctareg.Descripcion

                    .ReferenciaMovto = StringLimit(String.Concat("NOTA/", rowFactura("FolioSerie"), rowFactura("FolioNumber"), " ", claveProducto, "/", ProductoRow("Descripcion").ToString.Trim), 150, Nothing)
                    If StatusNotaCredito = "C" Then
                        .ReferenciaMovto = StringLimit(String.Concat("CANCELA NOTA/", rowFactura("FolioSerie"), rowFactura("FolioNumber"), " ", claveProducto, "/", ProductoRow("Descripcion").ToString.Trim), 150, Nothing)
                    End If
                    .FechaPoliza = rowFactura("FechaTimbrado")
                    If StatusNotaCredito = "C" Then
                        .FechaPoliza = rowFactura("CancelledOnSAT")
                    End If
                    .FechaMovto = Now
                    .FolioPoliza = nextPolizaFolio
                    .NumPoliza = rowFactura("FolioNumber")
                    .IdCapturaContable = IdCapturaContable
                    .NumMovimiento = numMovto
                    ' The line's Importe is taken without VAT, which is booked separately by
                    ' InsertaMovto_NotaIVA.
                    .Cargo = rowConcepto("Importe")
                    .Credito = 0
                    If StatusNotaCredito = "C" Then
                        .Cargo = 0
                        .Credito = rowConcepto("Importe")
                    End If
                    .NumReferencia = 0
                    .ReferPoliza = ""
                    .MesProceso = Month(rowFactura("FechaTimbrado"))
                    .AnioProceso = Year(rowFactura("FechaTimbrado"))
                End With

                Return PolizaDet
            Catch ex As Exception
                Throw New Exception(String.Format("insertaMovto_NotaConcepto:  {0}", ex.Message))

            End Try
        End Function


#Region "Pago Factura"
        ''' <summary>
        ''' Books a receivables payment against invoice NumFactura and returns the policy folio
        ''' taken for FechaPoliza's year and month. Always included are the bank debit and the
        ''' customer credit for CantidadAbonar. The VAT-transfer calls run only when the general
        ''' configuration's AfectaIVAenPagosCxC is "S".
        ''' </summary>
        Public Function ContabilizaPagoCxC(ByVal UUID As String, ByVal CveCtaCliente As String, ByVal NumFactura As Integer, ByVal CveCtaBanco As String, ByVal CantidadAbonar As Double, ByVal CantidadIvaTrasladado As Double, ByVal FechaPoliza As Date) As Integer
            Try

                Dim listaPolizas As New List(Of EntityObjects.DefaultBooks.CLS_PolizaInfo)
                ' This local capture id is passed explicitly to every helper and to the folio
                ' lookup.
                Dim IdCapturaContable = ObtenIdCapturaDePoliza()
                CargaMesAñoProceso()
                ' Only dates earlier than the process period are rejected; later periods pass. For
                ' instance, with the period at month 5 of a year, month 4 of that year or any
                ' month of an earlier year throws, while month 6 or any later year is accepted.
                If Month(FechaPoliza) <> MesProceso Or Year(FechaPoliza) <> AnioProceso Then
                    If Year(FechaPoliza) < AnioProceso Or (Year(FechaPoliza) = AnioProceso And Month(FechaPoliza) < MesProceso) Then
                        Throw New Exception(String.Concat("Fecha de Póliza no debe ser Anterior al Periodo Mes y Anio Proceso del Sistema ( Mes: ", MesProceso, " y Anio: ", AnioProceso, " )."))
                    End If
                End If

                '********obtener folio poliza
                Dim documentCtrl As New BusinessLayer.CLS_Book_Document(New BusinessLayer.CLS_Book().GetBook("eConfigGral"))
                ' Document 1 of the "eConfigGral" book holds the general configuration; the call
                ' fails with an exception if it is absent.
                documentCtrl.SetNumDocto(1)
                If documentCtrl.dtEnc Is Nothing OrElse Not (documentCtrl.dtEnc.Rows.Count > 0) Then Throw New Exception("No pude encontrar el documento [1] del book eConfigGral.")

                Dim bal As New BusinessLayer.InternalBooks.CLS_PolicyBAL With {.ConnectionString = ConnectionString}
                ' The folio sequence is per year and month of FechaPoliza plus the capture id, not
                ' per process period, so a later-dated payment draws from that later month's
                ' sequence.
                Dim nextFolio = bal.GetNextFolio_Serie_AnioMesProceso(Year(FechaPoliza), Month(FechaPoliza), IdCapturaContable)
                ' The invoice number is passed to the helpers as their policy folio, while
                ' nextFolio is passed separately as the sequential folio and is the value
                ' returned.
                Dim polizaFolio = NumFactura
                Dim ctrlDoc As New BusinessLayer.CLS_Book_Document(New BusinessLayer.CLS_Book().GetBook("eConfigGral"))
                ctrlDoc.SetNumDocto(1)
                If ctrlDoc.dtEnc Is Nothing OrElse Not (ctrlDoc.dtEnc.Rows.Count > 0) Then Throw New Exception("No encontré el documento [1] en el book eConfigGral.")
                ' VAT account keys come from the same configuration row, trimmed; they are used
                ' only in the VAT branch below.
                Dim cveCtaIVA16 As String = ctrlDoc.dtEnc.Rows(0)("CveCtaIva16").ToString.Trim()
                Dim cveCtaIvaTrasladado As String = ctrlDoc.dtEnc.Rows(0)("CveCtaIvaTrasladado").ToString.Trim()

                ' Bank debit first, customer credit second; each call returns one entry added to
                ' the list that is saved.
                listaPolizas.Add(InsertaPagoFacturaCxC_CargoBANCO(CveCtaBanco, CantidadAbonar, polizaFolio, FechaPoliza, IdCapturaContable, nextFolio, False, "", "", 0))
                listaPolizas.Add(InsertaPagoFacturaCxC_CreditoCLIENTE(UUID.ToString.Trim, CveCtaCliente, NumFactura, CantidadAbonar, polizaFolio, "", "", 0, FechaPoliza, nextFolio, IdCapturaContable, False, "", "", 0))

                ' The comparison ignores case, so "s" also enables the VAT-transfer calls, which
                ' receive CantidadIvaTrasladado and the two configured VAT accounts.
                If String.Compare(ctrlDoc.dtEnc.Rows(0)("AfectaIVAenPagosCxC"), "S", True) = 0 Then
                    InsertaPagoFacturaCxC_CargoIVAxTrasladar(CveCtaCliente, NumFactura, CantidadIvaTrasladado, cveCtaIVA16, polizaFolio, FechaPoliza, nextFolio, IdCapturaContable, False, "50")
                    InsertaPagoFacturaCxC_CreditoIVAtrasladado(CveCtaCliente, NumFactura, CantidadIvaTrasladado, cveCtaIvaTrasladado, polizaFolio, FechaPoliza, nextFolio, IdCapturaContable, "", False)
                End If

                ' All entries gathered in listaPolizas are written in a single Save call through
                ' the "ePoliza" book.
                Dim balPoliza As New BusinessLayer.DefaultBooks.CLS_PolizaBAL("ePoliza")
                balPoliza.Save(listaPolizas, Nothing)
                ' The returned folio is the sequential one from GetNextFolio_Serie_AnioMesProceso,
                ' not NumFactura.
                Return nextFolio
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region
#End Region
    End Class
End Namespace
