' Builds single journal-entry lines (CLS_PolizaInfo) for posting a customer invoice payment and
' for reversing it, and reads the invoice's header figures from its book document. Each
' InsertaPagoFacturaCxC_ function only fills and returns an entry object. The caller supplies
' folio, capture id, policy number and dates, and must persist and balance the set of lines
' itself. Each builder reads the account description through CLS_CuentaContableBAL. Throughout,
' EsCancelacion switches the search keys to "CAN", prefixes the reference with "CANC", swaps Cargo
' and Credito, and dates the entry today. ObtenInfoFACTURA locates the invoice through its series'
' book, and ObtenIvaFactura and ObtenTotalFactura read the first header row of that document.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace BusinessLayer.Procesos
Partial Public Class CLS_ContabilizaBAL


#Region " Variables y Propiedades"

#End Region

#Region " Procesamiento "

    ''' <summary>
    ''' Inserta el abono del pago total de la factura, si el binding book para contabilidad financiera esta activo.
    ''' </summary>
    Private Function InsertaPagoFacturaCxC_CargoIVAxTrasladar(ByVal CveCtaCliente As String, ByVal NumFactura As String, ByVal CantidadIvaTrasladado As Double, ByVal CveCtaIVAxTrasladar As String, ByVal NumFacturaEncPol As String, ByVal FechaPoliza As Date, ByVal FolioPoliza As Long, ByVal IdCapturaContable As Integer, Optional ByVal EsCancelacion As Boolean = False, Optional ByVal CveDepartamentoContable As String = "50") As CLS_PolizaInfo

        Try

            ' The entry is only built and returned here. Nothing is written to the ledger, so the
            ' caller decides whether and when it is saved.
            Dim mclsPoliza As New CLS_PolizaInfo()
            With mclsPoliza
                ' "PAGO" in both search keys tags the line as part of a payment. A cancellation
                ' overwrites both with "CAN" so reversal lines can be told apart.
                .CveBusqueda1 = "PAGO"
                .CveBusqueda2 = "PAGO"
                If EsCancelacion Then
                    .CveBusqueda1 = "CAN"
                    .CveBusqueda2 = "CAN"
                End If
                .Estatus = "P"
                .CveCtaContable = CveCtaIVAxTrasladar
                ' A null, empty or whitespace department falls back to "50", e.g. "  " becomes
                ' "50". Most other builders in this file hard-code "50" with no override.
                .CveDepartamento = If(String.IsNullOrWhiteSpace(CveDepartamentoContable), "50", CveDepartamentoContable)
                .EstatusDet = 0
                Dim mclsCta As New CLS_CuentaContableBAL()
                ' The returned account info is dereferenced without a check, so
                ' CveCtaIVAxTrasladar must resolve to an account or the call fails and the
                ' exception is rethrown.
                Dim mclsCtaInfo As CLS_CuentaContableInfo = mclsCta.GetCuentaInfo(CveCtaIVAxTrasladar)
                .DescripCuenta = mclsCtaInfo.Descripcion

                .ReferenciaMovto = "IVA X Trasladar [REF#" & NumFactura & " Cta. Cliente: " & CveCtaCliente & "]"
                If EsCancelacion = True Then .ReferenciaMovto = "CANC IVA X Trasladar [REF#" & NumFactura & " Cta. Cliente: " & CveCtaCliente & "]"
                .FechaPoliza = FechaPoliza
                ' A reversal is dated today, but MesProceso and AnioProceso below still come from
                ' the FechaPoliza parameter. A March payment cancelled in May gets a May date but
                ' stays in March's period.
                If EsCancelacion = True Then .FechaPoliza = Now.Date
                ' FechaMovto keeps the full current timestamp, including time, unlike the
                ' date-only FechaPoliza used on cancellation.
                .FechaMovto = Now
                .FolioPoliza = FolioPoliza
                .NumPoliza = NumFacturaEncPol
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 0 ' como no es mov de la cuenta del cliente, conservo el 0 como cons de movs en el pago
                ' A normal payment puts the IVA amount on the debit side. A cancellation moves it
                ' to credit so the pair nets to zero, e.g. 160 gives Cargo 160/Credito 0, and its
                ' reversal gives Cargo 0/Credito 160.
                .Cargo = CantidadIvaTrasladado
                .Credito = 0.0#
                If EsCancelacion = True Then
                    .Cargo = 0.0#
                    .Credito = CantidadIvaTrasladado
                End If
                .NumReferencia = NumFactura
                .ReferPoliza = ""
                ' The period is taken from the parameter, not from the possibly overridden
                ' .FechaPoliza property.
                .MesProceso = DateAndTime.Month(FechaPoliza)
                .AnioProceso = DateAndTime.Year(FechaPoliza)
            End With

            Return mclsPoliza

        Catch ex As Exception
            ' Any failure, including the account lookup, is passed back to the caller unchanged in
            ' type.
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Inserta el crédito del pago de la factura en la cveCtaIVATrasladado. 
    ''' Sólo si esta activo el binding book para contabilidad financiera.
    ''' </summary>
    Private Function InsertaPagoFacturaCxC_CreditoIVAtrasladado(ByVal CveCtaCliente As String, ByVal NumFactura As String, ByVal CantidadIvaTrasladado As Double, ByVal CveCtaIvaTrasladado As String, ByVal NumFacturaEncPol As String, ByVal FechaPoliza As Date, ByVal FolioPoliza As Long, ByVal IdCapturaContable As Integer, Optional ByVal SerieFactura As String = "", Optional ByVal EsCancelacion As Boolean = False) As CLS_PolizaInfo

        Try

            Dim mclsPoliza As New CLS_PolizaInfo()
            With mclsPoliza
                .CveBusqueda1 = "PAGO"
                .CveBusqueda2 = "PAGO"
                If EsCancelacion Then
                    .CveBusqueda1 = "CAN"
                    .CveBusqueda2 = "CAN"
                End If
                .Estatus = "P"
                .CveCtaContable = CveCtaIvaTrasladado
                ' The department is fixed at "50" here, with no parameter to override it.
                .CveDepartamento = "50"
                .EstatusDet = 0
                Dim mclsCta As New CLS_CuentaContableBAL()
                Dim mclsCtaInfo As CLS_CuentaContableInfo = mclsCta.GetCuentaInfo(CveCtaIvaTrasladado)
                .DescripCuenta = mclsCtaInfo.Descripcion

                .ReferenciaMovto = "IVA Trasladado [REF#" & NumFactura & " Cta. Cliente: " & CveCtaCliente & "]"
                If EsCancelacion Then .ReferenciaMovto = "CANC IVA Trasladado [REF#" & NumFactura & " Cta. Cliente: " & CveCtaCliente & "]"
                .FechaPoliza = FechaPoliza
                If EsCancelacion = True Then .FechaPoliza = Now.Date
                .FechaMovto = Now
                .FolioPoliza = FolioPoliza
                .NumPoliza = NumFacturaEncPol
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 0 ' como no es mov de la cuenta del cliente, conservo el 0 como cons de movs en el pago
                ' This is the mirror of the IVA-por-trasladar line: credit on a normal payment,
                ' debit on cancellation. Built with the same amount, the two lines balance, e.g.
                ' 160 debit against 160 credit.
                .Cargo = 0.0#
                .Credito = CantidadIvaTrasladado
                If EsCancelacion = True Then
                    .Cargo = CantidadIvaTrasladado
                    .Credito = 0.0#
                End If
                .NumReferencia = NumFactura
                ' The invoice series is recorded on this line, unlike on the IVA-por-trasladar
                ' line.
                .SerieReferencia = SerieFactura
                .ReferPoliza = ""
                .MesProceso = DateAndTime.Month(FechaPoliza)
                .AnioProceso = DateAndTime.Year(FechaPoliza)
            End With

            Return mclsPoliza

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns True when the configured license serial equals a fixed literal, or when the project
    ''' code equals a fixed number. Otherwise it returns False.
    ''' </summary>
    Private Function ProcesoAldevia() As Boolean

        Try

            Dim cs As String = PROCNASA.GLOBAL.CONFIG.LicenseCode
            Dim pc As String = PROCNASA.GLOBAL.CONFIG.LicenseSerial

            ' `Or` is not short-circuit in Visual Basic, so both configuration values are read
            ' before the comparison.
            If pc = "XXXX-XXXX-0000-0001" Or PROCNASA.GLOBAL.CONFIG.ProjectCode = 94646 Then
                Return True
            End If

            Return False

        Catch ex As Exception
            ' Any exception while reading configuration is swallowed and reported as False rather
            ' than propagated.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Recupera la informacion de la factura existente en el book
    ''' </summary>
    Public Function ObtenInfoFACTURA(ByVal SerieFactura As String, ByVal NumFactura As String) As CLS_Book_Document

        Try

            ' The series record holds the BookId where invoices of that series are stored.
            Dim mclsSerie As New CLS_SerieBAL()
            Dim mclsSerieInfo As CLS_SerieInfo = mclsSerie.GetSeriesBySerie(SerieFactura)
            ' Only series linked to a book (BookId > 0) are searched. Otherwise execution falls
            ' through to Return Nothing, so callers get Nothing rather than an exception for a
            ' series without a book.
            If mclsSerieInfo.BookId > 0 Then

                Dim mclsBook As New CLS_Book()
                ' The filter matches folio and series with single quotes doubled, e.g. O'Neil
                ' becomes 'O''Neil'. A Nothing value is treated as an empty string.
                Dim iNumDocto As Integer = mclsBook.GetNumDocFromFilter(mclsSerieInfo.BookId, String.Format("FolioNumber = '{0}' and FolioSerie = '{1}'", If(NumFactura, "").Replace("'", "''"), If(SerieFactura, "").Replace("'", "''")))
                ' A document number of zero or less means no match, which is raised as an error
                ' rather than returned as Nothing.
                If iNumDocto <= 0 Then
                    ' No regresa documento.
                    Throw New Exception(String.Format("No encontré un documento para la factura [{0}-{1}].", SerieFactura, NumFactura))
                End If

                ' The document is built from the book definition and then positioned on the
                ' matched number. Its header table is checked afterwards because the lookup alone
                ' does not guarantee loaded rows.
                Dim mclsBookDocument As New CLS_Book_Document(mclsBook.GetBook(mclsSerieInfo.BookId))
                mclsBookDocument.SetNumDocto(iNumDocto)
                If mclsBookDocument.dtEnc Is Nothing OrElse mclsBookDocument.dtEnc.Rows.Count <= 0 Then
                    ' No regresa documento.
                    Throw New Exception(String.Format("No fue posible encontrar el documento para la factura [{0}-{1}]", SerieFactura, NumFactura))
                End If

                Return mclsBookDocument

            End If

        Catch ex As Exception

            Throw ex

        End Try

        ' Reached only when the series has no associated book.
        Return Nothing

    End Function

    ''' <summary>
    ''' Devuelve el IVA de la factura obtenida del Book.
    ''' </summary>
    Private Function ObtenIvaFactura(ByVal FacturaBookDocument As CLS_Book_Document) As Double

        ' In a Double function, Return Nothing yields 0. A missing document is therefore
        ' indistinguishable from an invoice with zero IVA.
        If FacturaBookDocument Is Nothing OrElse FacturaBookDocument.dtEnc Is Nothing OrElse FacturaBookDocument.dtEnc.Rows.Count <= 0 Then
            Return Nothing
        End If

        Dim drEnc As DataRow = FacturaBookDocument.dtEnc.Rows(0)
        If drEnc Is Nothing Then
            Return 0
        End If

        Dim dIvaCalculado As Double = 0

        ' Prefers the detail total TOT_IvaImporteDET and falls back to IvaCalculado. If neither
        ' column exists or both are DBNull, the result is 0. For example, a row with
        ' TOT_IvaImporteDET DBNull and IvaCalculado 48.0 returns 48.0.
        If drEnc.Table.Columns.Contains("TOT_IvaImporteDET") AndAlso Not IsDBNull(drEnc("TOT_IvaImporteDET")) Then
            dIvaCalculado = CDbl(drEnc("TOT_IvaImporteDET"))
        ElseIf drEnc.Table.Columns.Contains("IvaCalculado") AndAlso Not IsDBNull(drEnc("IvaCalculado")) Then
            dIvaCalculado = CDbl(drEnc("IvaCalculado"))
        End If

        Return dIvaCalculado

    End Function

    ''' <summary>
    ''' Devuelve el TOTAL de la factura obtenida del Book.
    ''' </summary>
    Private Function ObtenTotalFactura(ByVal FacturaBookDocument As CLS_Book_Document) As Double

        ' As with IVA, a missing document or empty header returns 0 through the Nothing-to-Double
        ' conversion.
        If FacturaBookDocument Is Nothing OrElse FacturaBookDocument.dtEnc Is Nothing OrElse FacturaBookDocument.dtEnc.Rows.Count <= 0 Then
            Return Nothing
        End If

        Dim drEnc As DataRow = FacturaBookDocument.dtEnc.Rows(0)
        If drEnc Is Nothing Then
            Return 0
        End If

        Dim dTotalAPagar As Double = 0

        ' Only TotalAPagar is consulted. A missing column or DBNull value gives 0.
        If drEnc.Table.Columns.Contains("TotalAPagar") AndAlso Not IsDBNull(drEnc("TotalAPagar")) Then
            dTotalAPagar = CDbl(drEnc("TotalAPagar"))
        End If

        Return dTotalAPagar

    End Function

    ''' <summary>
    ''' Inserta el abono del pago total de la factura en la cta. complementaria de dólares
    ''' </summary>
    Private Function InsertaPagoFacturaCxC_ComplementariaDolares(ByVal CveCtaContableComplementariaDolares As String, ByVal NumFactura As String, ByVal CantidadComplementaria As Double, ByVal NumFacturaEncPol As String, ByVal SerieFactura As String, ByVal FechaPoliza As Date, ByVal FolioPoliza As Long, ByVal IdCapturaContable As Integer, Optional ByVal EsCancelacion As Boolean = False) As CLS_PolizaInfo

        Try

            ' This builds the credit line on the dollar complementary account for the given
            ' amount.
            Dim mclsPoliza As New CLS_PolizaInfo()
            With mclsPoliza
                .CveBusqueda1 = "PAGO"
                .CveBusqueda2 = "PAGO"
                If EsCancelacion Then
                    .CveBusqueda1 = "CAN"
                    .CveBusqueda2 = "CAN"
                End If
                .Estatus = "P"

                .CveCtaContable = CveCtaContableComplementariaDolares
                .CveDepartamento = "50"
                .EstatusDet = 0
                Dim mclsCta As New CLS_CuentaContableBAL()

                Dim mclsCtaInfo As CLS_CuentaContableInfo = mclsCta.GetCuentaInfo(CveCtaContableComplementariaDolares)
                .DescripCuenta = mclsCtaInfo.Descripcion
                ' The series and folio are concatenated without a separator, e.g. "A" and "123"
                ' give "A123".
                .ReferenciaMovto = "PAGO DE CLIENTE A FACTURA/" + SerieFactura + NumFactura
                If EsCancelacion = True Then .ReferenciaMovto = "CANC PAGO DE CLIENTE A FACTURA/" + SerieFactura + NumFactura
                .FechaPoliza = FechaPoliza
                If EsCancelacion = True Then .FechaPoliza = Now.Date
                .FechaMovto = Now
                .FolioPoliza = FolioPoliza
                .NumPoliza = NumFacturaEncPol
                .IdCapturaContable = IdCapturaContable
                ' This line uses movement number 1, while the IVA lines keep 0.
                .NumMovimiento = 1
                .Cargo = 0.0#
                ' The amount is credited on a normal payment and debited on cancellation.
                .Credito = CantidadComplementaria
                If EsCancelacion = True Then
                    .Cargo = CantidadComplementaria
                    .Credito = 0.0#
                End If
                .NumReferencia = NumFactura
                .SerieReferencia = SerieFactura
                ' TipoMovimiento "P" is set on this line and on the exchange-difference and income
                ' lines, but not on the IVA or accrual lines.
                .TipoMovimiento = "P"
                .ReferPoliza = ""
                .MesProceso = DateAndTime.Month(FechaPoliza)
                .AnioProceso = DateAndTime.Year(FechaPoliza)
            End With

            Return mclsPoliza

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Inserta la utilidad o pérdida cambiaria del pago de la factura
    ''' </summary>
    Private Function InsertaPagoFacturaCxC_UtilidadPerdidaCambiaria(ByVal CveCtaContableUtilidadCambiaria As String, ByVal CveCtaContablePerdidaCambiaria As String, ByVal NumFactura As String, ByVal CantidadUtilidadPerdida As Double, ByVal NumFacturaEncPol As String, ByVal SerieFactura As String,
                                                                    ByVal Moneda As String, ByVal TipoCambio As Decimal, ByVal UUID As String, ByVal FechaPoliza As Date, ByVal FolioPoliza As Long, ByVal IdCapturaContable As Integer, Optional ByVal EsCancelacion As Boolean = False) As CLS_PolizaInfo

        Try

            Dim mclsPoliza As New CLS_PolizaInfo()
            With mclsPoliza
                .CveBusqueda1 = "PAGO"
                .CveBusqueda2 = "PAGO"
                If EsCancelacion Then
                    .CveBusqueda1 = "CAN"
                    .CveBusqueda2 = "CAN"
                End If
                .Estatus = "P"
                .CveDepartamento = "50"
                .EstatusDet = 0
                .FechaPoliza = FechaPoliza
                If EsCancelacion = True Then .FechaPoliza = Now.Date
                .FechaMovto = Now
                ' The sign of the amount picks the account. A positive value is an exchange gain
                ' credited to the gain account. Zero or negative is a loss debited to the loss
                ' account. Math.Abs keeps both sides non-negative, so -25.5 gives Cargo 25.5 on
                ' the loss account, and cancellation moves it to Credito 25.5.
                If CantidadUtilidadPerdida > 0.0# Then
                    .CveCtaContable = CveCtaContableUtilidadCambiaria
                    Dim mclsCta2 As New CLS_CuentaContableBAL()
                    Dim mclsCtaInfo2 As CLS_CuentaContableInfo = mclsCta2.GetCuentaInfo(CveCtaContableUtilidadCambiaria)
                    .DescripCuenta = mclsCtaInfo2.Descripcion
                    .ReferenciaMovto = "UTILIDAD CAMBIARA DEL PAGO A FACTURA/" + SerieFactura + NumFactura
                    If EsCancelacion Then .ReferenciaMovto = "CANC UTILIDAD CAMBIARA DEL PAGO A FACTURA/" + SerieFactura + NumFactura
                    .Cargo = 0.0#
                    .Credito = System.Math.Abs(CantidadUtilidadPerdida)
                    If EsCancelacion Then
                        .Cargo = System.Math.Abs(CantidadUtilidadPerdida)
                        .Credito = 0.0#
                    End If
                Else
                    .CveCtaContable = CveCtaContablePerdidaCambiaria
                    Dim mclsCta2 As New CLS_CuentaContableBAL()
                    Dim mclsCtaInfo2 As CLS_CuentaContableInfo = mclsCta2.GetCuentaInfo(CveCtaContablePerdidaCambiaria)
                    .DescripCuenta = mclsCtaInfo2.Descripcion
                    .ReferenciaMovto = "PÉRDIDA CAMBIARA DEL PAGO A FACTURA/" + SerieFactura + NumFactura
                    If EsCancelacion Then .ReferenciaMovto = "CANC PÉRDIDA CAMBIARA DEL PAGO A FACTURA/" + SerieFactura + NumFactura
                    .Cargo = System.Math.Abs(CantidadUtilidadPerdida)
                    .Credito = 0.0#
                    If EsCancelacion Then
                        .Cargo = 0.0#
                        .Credito = System.Math.Abs(CantidadUtilidadPerdida)
                    End If
                End If
                .FolioPoliza = FolioPoliza
                .NumPoliza = NumFacturaEncPol
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1
                .NumReferencia = NumFactura
                .SerieReferencia = SerieFactura
                .TipoMovimiento = "P"
                .ReferPoliza = ""
                ' The currency, exchange rate and CFDI UUID are kept so the difference can be
                ' traced to the payment document.
                .Moneda = Moneda
                .Paridad = TipoCambio
                .UUIDxml = UUID
                ' As in the other builders, the period comes from the original FechaPoliza even
                ' when a cancellation re-dates the entry.
                .MesProceso = DateAndTime.Month(FechaPoliza)
                .AnioProceso = DateAndTime.Year(FechaPoliza)
            End With

            Return mclsPoliza

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Inserta el cargo de la cta devengar de la Orden Compra
    ''' </summary>
    Private Function InsertaPagoFacturaCxC_CargoCtaDevengarOrden(ByVal CveCtaDevengar As String, ByVal MontoPagoTotal As Double, ByVal NumFacturaEncPol As String, ByVal SerieFacturaEncPol As String, ByVal FechaPoliza As Date, ByVal FolioPoliza As Long, ByVal IdCapturaContable As Integer, Optional ByVal EsCancelacion As Boolean = False, Optional ByVal ConceptoServicio As String = "", Optional ByVal NumMovimiento As Integer = 0) As CLS_PolizaInfo

        Try

            Dim mclsPoliza As New CLS_PolizaInfo()
            With mclsPoliza
                .CveBusqueda1 = "PAGO"
                .CveBusqueda2 = "PAGO"
                If EsCancelacion Then
                    .CveBusqueda1 = "CAN"
                    .CveBusqueda2 = "CAN"
                End If
                .Estatus = "P"
                .CveCtaContable = CveCtaDevengar
                .CveDepartamento = "50"
                .EstatusDet = 0
                Dim mclsCta As New CLS_CuentaContableBAL()
                Dim mclsCtaInfo As CLS_CuentaContableInfo = mclsCta.GetCuentaInfo(CveCtaDevengar)
                .DescripCuenta = mclsCtaInfo.Descripcion

                ' The reference carries the accrual account key rather than the invoice number.
                ' The cancellation text drops the slash present in the normal text.
                .ReferenciaMovto = "ORDEN CTA. DEVENGAR CXC/ #Cuenta Devengar:: " & CveCtaDevengar
                If EsCancelacion = True Then .ReferenciaMovto = "CANC ORDEN CTA. DEVENGAR CXC #Cuenta Devengar:: " & CveCtaDevengar
                .FechaPoliza = FechaPoliza
                If EsCancelacion = True Then .FechaPoliza = Now.Date
                .FechaMovto = Now
                .FolioPoliza = FolioPoliza
                .NumPoliza = NumFacturaEncPol
                .IdCapturaContable = IdCapturaContable
                ' A movement number of zero or less defaults to 1, so callers can number several
                ' accrual lines or leave the default.
                .NumMovimiento = If(NumMovimiento > 0, NumMovimiento, 1)
                ' The service concept is only assigned when given, so a blank value leaves the
                ' entry's own value untouched.
                If Not String.IsNullOrWhiteSpace(ConceptoServicio) Then
                    .CopaConceptoServicio = ConceptoServicio
                End If

                ' On cancellation the amount is credited as given. On a normal payment a negative
                ' amount is turned into a positive credit, e.g. -300 gives Credito 300, and a
                ' positive one is debited.
                If EsCancelacion Then
                    .Cargo = 0.0#
                    .Credito = MontoPagoTotal
                Else
                    If MontoPagoTotal < 0 Then
                        .Cargo = 0.0#
                        .Credito = (MontoPagoTotal * -1)
                    Else
                        .Cargo = MontoPagoTotal
                        .Credito = 0.0#
                    End If
                End If

                ' There is no separate invoice number parameter, so the policy's invoice number
                ' and series serve as the reference.
                .NumReferencia = NumFacturaEncPol
                .SerieReferencia = SerieFacturaEncPol

                .ReferPoliza = ""
                .MesProceso = DateAndTime.Month(FechaPoliza)
                .AnioProceso = DateAndTime.Year(FechaPoliza)
            End With

            Return mclsPoliza

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Inserta el abono de la cta de ingreso de la Orden Compra
    ''' </summary>
    Private Function InsertaPagoFacturaCxC_CreditoIngresoORDEN(ByVal UUIDxml As String, ByVal CveCtaProd As String, ByVal NumFactura As String, ByVal CantidadAbonar As Double, ByVal NumFacturaEncPol As String, ByVal SerieFactura As String, ByVal Moneda As String, ByVal Paridad As Double, ByVal FechaPoliza As Date, ByVal FolioPoliza As Long, ByVal IdCapturaContable As Integer, Optional ByVal EsCancelacion As Boolean = False, Optional ByVal OperBookId As Integer = 0, Optional ByVal ConceptoServicio As String = "", Optional ByVal CveDepartamentoContable As String = "", Optional ByVal NumMovimiento As Integer = 0) As CLS_PolizaInfo

        Try

            Dim mclsPoliza As New CLS_PolizaInfo()
            ' The product is looked up in the eProduct book by Clave, with single quotes doubled.
            ' A missing product is an error, because its account drives the whole line.
            Dim mclsProd As New CLS_BookDataset("eProduct", String.Format("Clave = '{0}'", If(CveCtaProd, "").Replace("'", "''")))
            If mclsProd.HeaderTable Is Nothing OrElse mclsProd.HeaderTable.Rows.Count <= 0 Then
                Throw New Exception(String.Format("No fue posible encontrar el producto con clave [{0}] en eProduct.", CveCtaProd))
            End If
            ' The product row supplies the ledger account. Its department, when non-blank,
            ' replaces whatever department the caller passed.
            Dim CveCtaProducto As String = mclsProd.HeaderTable.Rows(0)("CveCtaContable").ToString().Trim()
            If Not String.IsNullOrEmpty(mclsProd.HeaderTable.Rows(0)("CveDeptoContable").ToString.Trim) Then
                CveDepartamentoContable = mclsProd.HeaderTable.Rows(0)("CveDeptoContable").ToString().Trim()
            End If

            'PONGO LA CTA.DEVENGAR COMO CTA DE PRODUCTO.
            If Not String.IsNullOrWhiteSpace(CveCtaProducto) Then
                ' The first character of the product account is replaced by "7" to reach the
                ' matching order account, e.g. "4101" becomes "7101" and a one-character "4"
                ' becomes "7". A blank account is left blank.
                CveCtaProducto = String.Format("7{0}", CveCtaProducto.Substring(1, CveCtaProducto.Length - 1))
            End If

            mclsPoliza.CveBusqueda1 = "PAGO"
            mclsPoliza.CveBusqueda2 = "PAGO"
            If EsCancelacion Then
                mclsPoliza.CveBusqueda1 = "CAN"
                mclsPoliza.CveBusqueda2 = "CAN"
            End If
            mclsPoliza.Estatus = "P"
            mclsPoliza.CveCtaContable = CveCtaProducto
            ' The department is resolved in order: the caller's value, already replaced by the
            ' product's when that was non-blank, then the product's value, then "50". For example,
            ' a blank caller value and blank product value give "50".
            mclsPoliza.CveDepartamento = If(Not String.IsNullOrWhiteSpace(CveDepartamentoContable), CveDepartamentoContable, If(IsDBNull(mclsProd.HeaderTable.Rows(0)("CveDeptoContable")) OrElse String.IsNullOrWhiteSpace(mclsProd.HeaderTable.Rows(0)("CveDeptoContable")), "50", mclsProd.HeaderTable.Rows(0)("CveDeptoContable").ToString().Trim()))
            mclsPoliza.EstatusDet = 0
            Dim mclsCta As New CLS_CuentaContableBAL()
            ' The description is read from the transformed "7" account, so that account must exist
            ' in the catalogue.
            Dim mclsCtaInfo As CLS_CuentaContableInfo = mclsCta.GetCuentaInfo(CveCtaProducto)

            mclsPoliza.DescripCuenta = mclsCtaInfo.Descripcion
            mclsPoliza.ReferenciaMovto = "INGRESO CTA. ORDEN CXC FACTURA/" & SerieFactura & NumFactura & " #Cuenta Prod:: " & CveCtaProducto
            If EsCancelacion Then mclsPoliza.ReferenciaMovto = "CANC INGRESO CTA. ORDEN CXC FACTURA/" & SerieFactura & NumFactura & " #Cuenta Prod:: " & CveCtaProducto
            mclsPoliza.FechaPoliza = FechaPoliza
            If EsCancelacion = True Then mclsPoliza.FechaPoliza = Now.Date
            mclsPoliza.FechaMovto = Now
            mclsPoliza.FolioPoliza = FolioPoliza
            mclsPoliza.NumPoliza = NumFacturaEncPol
            mclsPoliza.IdCapturaContable = IdCapturaContable
            ' As with the accrual line, the movement number defaults to 1 when not positive, so
            ' matching accrual and income lines can share a number.
            mclsPoliza.NumMovimiento = If(NumMovimiento > 0, NumMovimiento, 1)
            If Not String.IsNullOrWhiteSpace(ConceptoServicio) Then
                mclsPoliza.CopaConceptoServicio = ConceptoServicio
            End If

            ' This mirrors the accrual line: income is credited on a normal payment and debited on
            ' cancellation. A negative normal amount becomes a positive debit. With 1000, the
            ' accrual line gets Cargo 1000 and this line gets Credito 1000.
            If EsCancelacion Then
                mclsPoliza.Cargo = CantidadAbonar
                mclsPoliza.Credito = 0.0#
            Else
                If CantidadAbonar < 0 Then
                    mclsPoliza.Cargo = (CantidadAbonar * -1)
                    mclsPoliza.Credito = 0.0#
                Else
                    mclsPoliza.Cargo = 0.0#
                    mclsPoliza.Credito = CantidadAbonar
                End If
            End If

            ' The currency and rate travel with the income line, unlike the accrual line, which
            ' has no currency parameters.
            mclsPoliza.Moneda = Moneda
            mclsPoliza.Paridad = Paridad
            mclsPoliza.NumReferencia = NumFactura
            mclsPoliza.SerieReferencia = SerieFactura
            mclsPoliza.TipoMovimiento = "P"

            mclsPoliza.ReferPoliza = ""

            mclsPoliza.MesProceso = DateAndTime.Month(FechaPoliza)
            mclsPoliza.AnioProceso = DateAndTime.Year(FechaPoliza)
            ' The CFDI UUID is attached so the income line can be matched to its electronic
            ' invoice.
            mclsPoliza.UUIDxml = UUIDxml.ToString()
            Return mclsPoliza

        Catch ex As Exception
            Throw ex
        End Try

    End Function
#End Region

End Class
End Namespace
