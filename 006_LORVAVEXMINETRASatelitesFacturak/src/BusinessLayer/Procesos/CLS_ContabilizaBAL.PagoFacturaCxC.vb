' Builds the individual ledger lines (CLS_PolizaInfo) of a customer-payment (CxC) journal entry.
' Each InsertaPagoFacturaCxC_ function fills one line and returns it without saving it: the IVA
' charge, the transferred-IVA credit, bank, customer, dollar complementary account, exchange gain
' or loss, the accrual order and the order income. Most builders take an EsCancelacion flag that
' does four things: it switches the search keys from "PAGO" to "CAN", prefixes the reference with
' "CANC", dates the line today and usually swaps charge and credit. ObtenInfoFACTURA locates an
' invoice's book document by series and number, and ObtenIvaFactura and ObtenTotalFactura read the
' IVA and the total from its first header row. Every builder looks up the account description
' through CLS_CuentaContableBAL before returning.
Imports LORVAVEX.DATALAYER.eBook.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DATALAYER

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.FacturakBAL

Namespace BusinessLayer.Procesos
    'Salvando los artefactos pendientes de la más reciente clase Partial de CLS_ContabilizaBAL
    Partial Public Class CLS_ContabilizaBAL

        ''' <summary>
        ''' Builds a charge of CantidadIvaTrasladado to CveCtaIVAxTrasladar, which turns into a
        ''' credit of the same amount when EsCancelacion is set. Unlike the transferred-IVA builder,
        ''' it lets the caller choose the department.
        ''' </summary>
        Private Function InsertaPagoFacturaCxC_CargoIVAxTrasladar(ByVal CveCtaCliente As String, ByVal NumFactura As String, ByVal CantidadIvaTrasladado As Double, ByVal CveCtaIVAxTrasladar As String, ByVal NumFacturaEncPol As String, _
                                                                ByVal FechaPoliza As Date, ByVal FolioPoliza As Long, ByVal IdCapturaContable As Integer, Optional ByVal EsCancelacion As Boolean = False, Optional ByVal CveDepartamentoContable As String = "50") As CLS_PolizaInfo


            Try

                Dim PolizaCxC As New CLS_PolizaInfo

                With PolizaCxC
                    .CveBusqueda1 = "PAGO"
                    .CveBusqueda2 = "PAGO"

                    If EsCancelacion Then
                        .CveBusqueda1 = "CAN"
                        .CveBusqueda2 = "CAN"
                    End If

                    .Estatus = "P"
                    .CveCtaContable = CveCtaIVAxTrasladar
                    ' A blank or whitespace-only department, including Nothing, yields "50", so an
                    ' empty key never reaches the line.
                    .CveDepartamento = If(Not String.IsNullOrWhiteSpace(CveDepartamentoContable), CveDepartamentoContable, "50")
                    .EstatusDet = 0

                    Dim CtaProceso As New CLS_CuentaContableBAL
                    ' The account record supplies only the description; the account key itself
                    ' comes from the argument.
                    Dim CtaRegistro As CLS_CuentaContableInfo = CtaProceso.GetCuentaInfo(CveCtaIVAxTrasladar)
                    .DescripCuenta = CtaRegistro.Descripcion
                    ' With NumFactura "1203" and CveCtaCliente "1105-001", the text reads "IVA X
                    ' Trasladar [REF#1203 Cta. Cliente: 1105-001]".
                    .ReferenciaMovto = "IVA X Trasladar [REF#" + NumFactura + " Cta. Cliente: " + CveCtaCliente + "]"
                    If EsCancelacion Then
                        .ReferenciaMovto = "CANC IVA X Trasladar [REF#" + NumFactura + " Cta. Cliente: " + CveCtaCliente + "]"
                    End If
                    .FechaPoliza = FechaPoliza
                    ' A cancellation is dated today, but MesProceso and AnioProceso below still
                    ' come from the FechaPoliza argument. So an entry dated in March and cancelled
                    ' in May keeps month 3 with today's date.
                    If EsCancelacion Then
                        .FechaPoliza = Now.Date
                    End If

                    .FechaMovto = Now
                    .FolioPoliza = FolioPoliza
                    .NumPoliza = NumFacturaEncPol
                    .IdCapturaContable = IdCapturaContable
                    .NumMovimiento = 0
                    .Cargo = CantidadIvaTrasladado
                    .Credito = 0
                    ' Cancelling swaps the side: a normal charge of 160.00 becomes a credit of
                    ' 160.00, which offsets the original line.
                    If EsCancelacion Then
                        .Cargo = 0
                        .Credito = CantidadIvaTrasladado
                    End If
                    ' Rounding happens after the side is chosen, so whichever side holds the
                    ' amount is cut to two decimals, for example 160.456 becomes 160.46.
                    .Cargo = Math.Round(.Cargo, 2)
                    .Credito = Math.Round(.Credito, 2)

                    .NumReferencia = NumFactura
                    .ReferPoliza = ""

                    .MesProceso = Month(FechaPoliza)
                    .AnioProceso = Year(FechaPoliza)

                End With

                Return PolizaCxC

            Catch ex As Exception

                Throw ex

            End Try

        End Function


        ''' <summary>
        ''' Builds the credit to CveCtaIvaTrasladado, which cancellation turns into a charge. The
        ''' department is fixed at "50", and the invoice series is stored in SerieReferencia, which
        ''' the IVA charge builder leaves unset.
        ''' </summary>
        Private Function InsertaPagoFacturaCxC_CreditoIVAtrasladado(ByVal CveCtaCliente As String, ByVal NumFactura As String, ByVal CantidadIvaTrasladado As Double, ByVal CveCtaIvaTrasladado As String, ByVal NumFacturaEncPol As String, ByVal FechaPoliza As Date, _
                                                                    ByVal FolioPoliza As Long, ByVal IdCapturaContable As Integer, Optional ByVal SerieFactura As String = "", Optional ByVal EsCancelacion As Boolean = False) As CLS_PolizaInfo

            Try

                Dim PolizaCxC As New CLS_PolizaInfo

                With PolizaCxC
                    .CveBusqueda1 = "PAGO"
                    .CveBusqueda2 = "PAGO"

                    If EsCancelacion Then
                        .CveBusqueda1 = "CAN"
                        .CveBusqueda2 = "CAN"
                    End If

                    .Estatus = "P"
                    .CveCtaContable = CveCtaIvaTrasladado            '! Originalmente no lo tenía, pero al querer integrar el pago del CxC sin el factura, y sin referencia, no lo agrupaba
                    .CveDepartamento = "50"
                    .EstatusDet = 0

                    Dim CtaProceso As New CLS_CuentaContableBAL
                    Dim CtaRegistro As CLS_CuentaContableInfo = CtaProceso.GetCuentaInfo(CveCtaIvaTrasladado)
                    .DescripCuenta = CtaRegistro.Descripcion
                    .ReferenciaMovto = "IVA Trasladado [REF#" + NumFactura + " Cta. Cliente: " + CveCtaCliente + "]"
                    If EsCancelacion Then
                        .ReferenciaMovto = "CANC IVA Trasladado [REF#" + NumFactura + " Cta. Cliente: " + CveCtaCliente + "]"
                    End If
                    .FechaPoliza = FechaPoliza
                    ' As in the other builders, only FechaPoliza moves to today on cancellation;
                    ' the process month and year stay with the argument's date.
                    If EsCancelacion Then
                        .FechaPoliza = Now.Date
                    End If
                    .FechaMovto = Now
                    .FolioPoliza = FolioPoliza
                    .NumPoliza = NumFacturaEncPol
                    .IdCapturaContable = IdCapturaContable
                    .NumMovimiento = 0
                    .Cargo = 0
                    ' Credit by default, the mirror of the IVA charge line. Built with the same
                    ' amount, the two lines move equal sums between the two accounts.
                    .Credito = CantidadIvaTrasladado
                    If EsCancelacion Then
                        .Cargo = CantidadIvaTrasladado
                        .Credito = 0
                    End If
                    .Cargo = Math.Round(.Cargo, 2)
                    .Credito = Math.Round(.Credito, 2)
                    .NumReferencia = NumFactura
                    .SerieReferencia = SerieFactura
                    .ReferPoliza = ""

                    .MesProceso = Month(FechaPoliza)
                    .AnioProceso = Year(FechaPoliza)

                End With

                Return PolizaCxC

            Catch ex As Exception

                Throw ex

            End Try

        End Function

        ''' <summary>
        ''' Builds the bank credit for the invoice total, reading the stamp date, folio and
        ''' TotalAPagar from rowFactura. It has no cancellation flag, so its search keys are always
        ''' "PAGO". IdCapturaContable is not a parameter here, so it is taken from the enclosing
        ''' scope.
        ''' </summary>
        Private Function InsertaPagoFacturaCxC_CreditoBANCO(ByVal CveCtaBanco As String, ByVal rowFactura As DataRow, ByVal FolioPoliza As Long,
                                                            Optional ByVal ConceptoServicio As String = "", Optional ByVal CveDepartamentoContable As String = "",
                                                            Optional ByVal NumMovimiento As Integer = 4) As CLS_PolizaInfo

            Try

                Dim PolizaCxC As New CLS_PolizaInfo With {
                    .CveBusqueda1 = "PAGO",
                    .CveBusqueda2 = "PAGO",
                    .Estatus = "P",
                    .CveCtaContable = CveCtaBanco
                }

                With PolizaCxC
                    .CveDepartamento = If(Not String.IsNullOrWhiteSpace(CveDepartamentoContable), CveDepartamentoContable, "50")
                    .EstatusDet = 0

                    Dim CtaProceso As New CLS_CuentaContableBAL
                    Dim CtaRegistro As CLS_CuentaContableInfo = CtaProceso.GetCuentaInfo(CveCtaBanco)
                    ' Unlike the other builders, a missing account record or a blank description
                    ' leaves an empty description.
                    .DescripCuenta = If(CtaRegistro IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(CtaRegistro.Descripcion), CtaRegistro.Descripcion, "")
                    .ReferenciaMovto = "NOTA/BANCO PAGO DE CLIENTE CXC"
                    ' FechaTimbrado must convert with CDate; a DBNull there makes CDate throw, and
                    ' the Catch passes the exception on to the caller.
                    .FechaPoliza = CDate(rowFactura.Item("FechaTimbrado"))
                    .FechaMovto = Now
                    .FolioPoliza = FolioPoliza
                    .NumPoliza = rowFactura.Item("FolioNumber").ToString()
                    .IdCapturaContable = IdCapturaContable
                    ' A zero or negative NumMovimiento falls back to 1; when the argument is
                    ' omitted, the movement number is 4.
                    .NumMovimiento = If(NumMovimiento > 0, NumMovimiento, 1)
                    .CopaConceptoServicio = ConceptoServicio
                    .Cargo = 0
                    ' The credit equals the row's TotalAPagar, the same amount
                    ' InsertaPagoFacturaCxC_CargoCLIENTE charges when it is built from the same
                    ' row.
                    .Credito = CDbl(rowFactura.Item("TotalAPagar"))
                    .Cargo = Math.Round(.Cargo, 2)
                    .Credito = Math.Round(.Credito, 2)

                    .NumReferencia = 0
                    .ReferPoliza = ""

                    .MesProceso = Month(CDate(rowFactura.Item("FechaTimbrado")))
                    .AnioProceso = Year(CDate(rowFactura.Item("FechaTimbrado")))

                End With

                Return PolizaCxC

            Catch ex As Exception
                Throw ex
            End Try


        End Function

        ''' <summary>
        ''' Builds the customer-account charge for the invoice total, tagged with currency and
        ''' exchange rate. First it fetches the related documents by CVE_BLOQ and NUM_DOC to choose
        ''' the series used in the reference text and in SerieReferencia.
        ''' </summary>
        Private Function InsertaPagoFacturaCxC_CargoCLIENTE(ByVal CveCtaCliente As String, ByVal NumFactura As String, ByVal rowFactura As DataRow, ByVal Moneda As String, ByVal Paridad As Double, ByVal FolioPoliza As Long,
                                                            Optional ByVal EsCancelacion As Boolean = False, Optional ByVal CveDepartamentoContable As String = "",
                                                            Optional ByVal NumMovimiento As Integer = 5) As CLS_PolizaInfo

            Try

                Dim CFDiBookProc As New CLS_ComprobanteBAL
                Dim Relacion1CFDiBook As New DataTable
                ' This result replaces the empty DataTable created above; a Nothing or empty
                ' result is handled just below.
                Relacion1CFDiBook = CFDiBookProc.GetDocumentoRelacionTable(rowFactura.Item("CVE_BLOQ"),
                                                                           rowFactura.Item("NUM_DOC"))

                Dim SerieFolioRelacion1 As String = String.Empty
                ' The first related document's FolioSeries is used; with no relation, the row's
                ' own FolioSerie is used. The series is joined to NumFactura with no separator, so
                ' series "A" and number "1203" give "A1203".
                If Relacion1CFDiBook IsNot Nothing AndAlso Relacion1CFDiBook.Rows.Count > 0 Then
                    SerieFolioRelacion1 = Relacion1CFDiBook.Rows.Item(0).Item("FolioSeries")
                Else
                    SerieFolioRelacion1 = rowFactura.Item("FolioSerie")
                End If


                Dim PolizaCxC As New CLS_PolizaInfo

                With PolizaCxC
                    .CveBusqueda1 = "PAGO"
                    .CveBusqueda2 = "PAGO"

                    If EsCancelacion Then
                        .CveBusqueda1 = "CAN"
                        .CveBusqueda2 = "CAN"
                    End If

                    .Estatus = "P"
                    .CveCtaContable = CveCtaCliente
                    .CveDepartamento = If(Not String.IsNullOrWhiteSpace(CveDepartamentoContable), CveDepartamentoContable, "50")
                    .EstatusDet = 0

                    Dim CtaProceso As New CLS_CuentaContableBAL
                    Dim CtaRegistro As CLS_CuentaContableInfo = CtaProceso.GetCuentaInfo(CveCtaCliente)
                    .DescripCuenta = CtaRegistro.Descripcion
                    .ReferenciaMovto = "NOTA/PAGO DE CLIENTE A FACTURA/" + SerieFolioRelacion1 + NumFactura + " #Cuenta Cliente:: " + CveCtaCliente
                    If EsCancelacion Then
                        .ReferenciaMovto = "CANC PAGO DE CLIENTE A FACTURA/" + SerieFolioRelacion1 + NumFactura + " #Cuenta Cliente:: " + CveCtaCliente
                    End If
                    .FechaPoliza = CDate(rowFactura.Item("FechaTimbrado"))
                    ' Cancellation dates the line today, while MesProceso and AnioProceso keep the
                    ' month and year of FechaTimbrado.
                    If EsCancelacion Then
                        .FechaPoliza = Now.Date
                    End If
                    .FechaMovto = Now
                    .FolioPoliza = FolioPoliza
                    .NumPoliza = rowFactura.Item("FolioNumber").ToString()
                    .IdCapturaContable = IdCapturaContable
                    ' A non-positive NumMovimiento becomes 1; when the argument is omitted, the
                    ' movement number is 5.
                    .NumMovimiento = If(NumMovimiento > 0, NumMovimiento, 1)
                    .CopaConceptoServicio = ""
                    ' This amount is not swapped on cancellation: the charge is TotalAPagar in
                    ' both cases, and only the keys, reference and date change.
                    .Cargo = CDbl(rowFactura.Item("TotalAPagar"))
                    .Credito = 0
                    .Moneda = Moneda
                    .Paridad = Paridad
                    .Cargo = Math.Round(.Cargo, 2)
                    .Credito = Math.Round(.Credito, 2)
                    .NumReferencia = NumFactura
                    .SerieReferencia = SerieFolioRelacion1
                    .TipoMovimiento = "P"
                    .ReferPoliza = ""

                    .MesProceso = Month(CDate(rowFactura.Item("FechaTimbrado")))
                    .AnioProceso = Year(CDate(rowFactura.Item("FechaTimbrado")))

                End With

                Return PolizaCxC

            Catch ex As Exception
                Throw ex
            End Try


        End Function

#Region "Config Procesos Especiales"
        ''' <summary>
        ''' Returns True when the configured license serial or project code matches one of the two
        ''' fixed values. It returns False otherwise, including when reading the configuration
        ''' throws.
        ''' </summary>
        Private Function ProcesoAldevia() As Boolean

            Try

                Dim ClaveSistema As String = LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseCode
                ' Or evaluates both operands, so ProjectCode is read even when the serial already
                ' matches.
                If LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial = "COPA-RMEX-0000-0001" Or
                   LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode = 94646 Then
                    Return True
                End If
                Return False

            Catch ex As Exception
                Return False
            End Try

        End Function

#End Region


        ''' <summary>
        ''' Returns the invoice's book document, loaded for series SerieFactura and number
        ''' NumFactura. It resolves the book from the series, finds the document number with a
        ''' filter on FolioNumber and FolioSerie, then loads that document. A series whose BookId is
        ''' zero or less returns Nothing, while a document that can't be found throws.
        ''' </summary>
        Public Function ObtenInfoFACTURA(ByVal SerieFactura As String, ByVal NumFactura As String) As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document

            Try

                Dim ModuloActivoProceso As New CLS_SerieBAL
                Dim ModuloActivoRegistro As CLS_SerieInfo = ModuloActivoProceso.GetSeriesBySerie(SerieFactura)

                If ModuloActivoRegistro.BookId > 0 Then

                    Dim SerieProceso As New MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    ' Nothing becomes "" and single quotes are doubled before the filter is built,
                    ' so a number such as O'1 is matched literally instead of breaking the
                    ' expression.
                    Dim NumDoc As Integer = SerieProceso.GetNumDocFromFilter(ModuloActivoRegistro.BookId, String.Format("FolioNumber = '{0}' and FolioSerie = '{1}'", If(NumFactura, "").Replace("'", "''"), If(SerieFactura, "").Replace("'", "''")))

                    If NumDoc <= 0 Then
                        Throw New Exception(String.Format("No encontré un documento para la factura [{0}-{1}].", SerieFactura, NumFactura))
                    End If

                    ' dtEnc is checked only after SetNumDocto has selected the document number
                    ' found above.
                    Dim ModuloActivoBook As New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(SerieProceso.GetBook(ModuloActivoRegistro.BookId))
                    ModuloActivoBook.SetNumDocto(NumDoc)

                    ' A missing or empty header table counts as not found, with its own message,
                    ' distinct from the NumDoc check.
                    If ModuloActivoBook.dtEnc Is Nothing OrElse ModuloActivoBook.dtEnc.Rows.Count <= 0 Then
                        Throw New Exception(String.Format("No fue posible encontrar el documento para la factura [{0}-{1}]", SerieFactura, NumFactura))
                    End If

                    Return ModuloActivoBook

                End If

            Catch ex As Exception
                Throw ex
            End Try

            ' Reached only when BookId is not positive; every other path returns the document or
            ' throws.
            Return Nothing

        End Function

        ''' <summary>
        ''' Reads the transferred IVA from the first header row. It takes TOT_IvaImporteDET when
        ''' that column exists and is not null, otherwise IvaCalculado, otherwise 0. With no
        ''' document or no header row, the function ends without a Return, which in VB yields the
        ''' Double default 0.
        ''' </summary>
        Private Function ObtenIvaFactura(ByVal FacturaBookDocument As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document) As Double

            If FacturaBookDocument IsNot Nothing AndAlso FacturaBookDocument.dtEnc IsNot Nothing AndAlso FacturaBookDocument.dtEnc.Rows.Count > 0 Then
                Dim rowDocEnc As DataRow = FacturaBookDocument.dtEnc.Rows.Item(0)

                If rowDocEnc IsNot Nothing Then

                    Dim TotalIvaTraslado As Double = 0.0
                    ' Contains is tested before Item, so a book without the column falls through
                    ' to the next choice instead of throwing.
                    If (rowDocEnc.Table.Columns.Contains("TOT_IvaImporteDET") AndAlso Not IsDBNull(rowDocEnc.Item("TOT_IvaImporteDET"))) Then
                        TotalIvaTraslado = CDbl(rowDocEnc.Item("TOT_IvaImporteDET"))
                    ElseIf (rowDocEnc.Table.Columns.Contains("IvaCalculado") AndAlso Not IsDBNull(rowDocEnc.Item("IvaCalculado"))) Then
                        TotalIvaTraslado = CDbl(rowDocEnc.Item("IvaCalculado"))
                    End If

                    Return TotalIvaTraslado

                End If

            End If

        End Function

        ''' <summary>
        ''' Returns TotalAPagar from the first header row, or 0 when that column is absent or null.
        ''' A missing document or header also gives 0, because the function then ends without a
        ''' Return.
        ''' </summary>
        Private Function ObtenTotalFactura(ByVal FacturaBookDocument As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document) As Double

            If FacturaBookDocument IsNot Nothing AndAlso FacturaBookDocument.dtEnc IsNot Nothing AndAlso FacturaBookDocument.dtEnc.Rows.Count > 0 Then
                Dim rowDocEnc As DataRow = FacturaBookDocument.dtEnc.Rows.Item(0)

                If rowDocEnc IsNot Nothing Then

                    Dim TotalAPagar As Double = 0.0
                    If (rowDocEnc.Table.Columns.Contains("TotalAPagar") AndAlso Not IsDBNull(rowDocEnc.Item("TotalAPagar"))) Then
                        TotalAPagar = CDbl(rowDocEnc.Item("TotalAPagar"))
                    End If

                    Return TotalAPagar

                End If

            End If

        End Function

        ''' <summary>
        ''' Builds the complementary dollar-account line: a credit of CantidadComplementaria,
        ''' swapped to a charge on cancellation. The department is fixed at "50" and the reference
        ''' joins SerieFactura and NumFactura with no separator.
        ''' </summary>
        Private Function InsertaPagoFacturaCxC_ComplementariaDolares(ByVal CveCtaContableComplementariaDolares As String, ByVal NumFactura As String, ByVal CantidadComplementaria As Double, ByVal NumFacturaEncPol As String, ByVal SerieFactura As String, _
                                                                ByVal FechaPoliza As Date, ByVal FolioPoliza As Long, ByVal IdCapturaContable As Integer, Optional ByVal EsCancelacion As Boolean = False) As CLS_PolizaInfo
            Try

                Dim PolizaCxC As New CLS_PolizaInfo

                With PolizaCxC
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

                    Dim CtaProceso As New CLS_CuentaContableBAL
                    Dim CtaRegistro As CLS_CuentaContableInfo = CtaProceso.GetCuentaInfo(CveCtaContableComplementariaDolares)
                    .DescripCuenta = CtaRegistro.Descripcion
                    .ReferenciaMovto = "PAGO DE CLIENTE A FACTURA/" + SerieFactura + NumFactura
                    If EsCancelacion Then
                        .ReferenciaMovto = "CANC PAGO DE CLIENTE A FACTURA/" + SerieFactura + NumFactura
                    End If
                    .FechaPoliza = FechaPoliza
                    If EsCancelacion Then
                        .FechaPoliza = Now.Date
                    End If
                    .FechaMovto = Now
                    .FolioPoliza = FolioPoliza
                    .NumPoliza = NumFacturaEncPol
                    .IdCapturaContable = IdCapturaContable
                    ' The movement number is fixed at 1 here, unlike the bank and customer lines,
                    ' where the caller can set it.
                    .NumMovimiento = 1
                    .Cargo = 0
                    .Credito = CantidadComplementaria
                    If EsCancelacion Then
                        .Cargo = CantidadComplementaria
                        .Credito = 0
                    End If
                    .Cargo = Math.Round(.Cargo, 2)
                    .Credito = Math.Round(.Credito, 2)
                    .NumReferencia = NumFactura
                    .SerieReferencia = SerieFactura
                    .TipoMovimiento = "P"
                    .ReferPoliza = ""

                    .MesProceso = Month(FechaPoliza)
                    .AnioProceso = Year(FechaPoliza)

                End With

                Return PolizaCxC

            Catch ex As Exception

                Throw ex

            End Try

        End Function

        ''' <summary>
        ''' Builds one exchange-difference line, with the sign of CantidadUtilidadPerdida choosing
        ''' both the account and the side. Only the absolute value is posted: 25.40 credits the gain
        ''' account, and -25.40 charges the loss account 25.40. Cancellation swaps the side in
        ''' either case. Currency, rate and UUID are stored on the line.
        ''' </summary>
        Private Function InsertaPagoFacturaCxC_UtilidadPerdidaCambiaria(ByVal CveCtaContableUtilidadCambiaria As String, ByVal CveCtaContablePerdidaCambiaria As String, ByVal NumFactura As String, ByVal CantidadUtilidadPerdida As Double, ByVal NumFacturaEncPol As String, ByVal SerieFactura As String,
                                                                        ByVal Moneda As String, ByVal TipoCambio As Decimal, ByVal UUID As String, ByVal FechaPoliza As Date, ByVal FolioPoliza As Long, ByVal IdCapturaContable As Integer, Optional ByVal EsCancelacion As Boolean = False) As CLS_PolizaInfo
            Try

                Dim PolizaCxC As New CLS_PolizaInfo

                With PolizaCxC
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
                    If EsCancelacion Then
                        .FechaPoliza = Now.Date
                    End If
                    .FechaMovto = Now

                    ' Only a strictly positive amount counts as gain; zero takes the loss branch
                    ' and gives a loss line with 0 on both sides.
                    If CantidadUtilidadPerdida > 0 Then
                        .CveCtaContable = CveCtaContableUtilidadCambiaria
                        Dim CtaProceso As New CLS_CuentaContableBAL
                        Dim CtaRegistro As CLS_CuentaContableInfo = CtaProceso.GetCuentaInfo(CveCtaContableUtilidadCambiaria)
                        .DescripCuenta = CtaRegistro.Descripcion
                        .ReferenciaMovto = "UTILIDAD CAMBIARA DEL PAGO A FACTURA/" + SerieFactura + NumFactura
                        If EsCancelacion Then
                            .ReferenciaMovto = "CANC UTILIDAD CAMBIARA DEL PAGO A FACTURA/" + SerieFactura + NumFactura
                        End If
                        .Cargo = 0
                        .Credito = Math.Abs(CantidadUtilidadPerdida)
                        If EsCancelacion Then
                            .Cargo = Math.Abs(CantidadUtilidadPerdida)
                            .Credito = 0
                        End If
                    Else
                        .CveCtaContable = CveCtaContablePerdidaCambiaria
                        Dim CtaProceso As New CLS_CuentaContableBAL
                        Dim CtaRegistro As CLS_CuentaContableInfo = CtaProceso.GetCuentaInfo(CveCtaContablePerdidaCambiaria)
                        .DescripCuenta = CtaRegistro.Descripcion
                        .ReferenciaMovto = "PÉRDIDA CAMBIARA DEL PAGO A FACTURA/" + SerieFactura + NumFactura
                        If EsCancelacion Then
                            .ReferenciaMovto = "CANC PÉRDIDA CAMBIARA DEL PAGO A FACTURA/" + SerieFactura + NumFactura
                        End If
                        .Cargo = Math.Abs(CantidadUtilidadPerdida)
                        .Credito = 0
                        If EsCancelacion Then
                            .Cargo = 0
                            .Credito = Math.Abs(CantidadUtilidadPerdida)
                        End If
                    End If

                    ' Rounding comes after Math.Abs, so -3.456 is posted as 3.46.
                    .Cargo = Math.Round(.Cargo, 2)
                    .Credito = Math.Round(.Credito, 2)
                    .FolioPoliza = FolioPoliza
                    .NumPoliza = NumFacturaEncPol
                    .IdCapturaContable = IdCapturaContable
                    .NumMovimiento = 1
                    .NumReferencia = NumFactura
                    .SerieReferencia = SerieFactura
                    .TipoMovimiento = "P"
                    .ReferPoliza = ""
                    .Moneda = Moneda
                    .Paridad = TipoCambio
                    .UUIDxml = UUID

                    .MesProceso = Month(FechaPoliza)
                    .AnioProceso = Year(FechaPoliza)

                End With

                Return PolizaCxC


            Catch ex As Exception

                Throw ex

            End Try


        End Function


        ''' <summary>
        ''' Inserta el cargo de la cta devengar de la Orden Compra
        ''' </summary>
        Private Function InsertaPagoFacturaCxC_CargoCtaDevengarOrden(ByVal CveCtaDevengar As String, ByVal MontoPagoTotal As Double, ByVal NumFacturaEncPol As String, ByVal SerieFacturaEncPol As String, ByVal FechaPoliza As Date, ByVal FolioPoliza As Long, ByVal IdCapturaContable As Integer, Optional ByVal EsCancelacion As Boolean = False, Optional ByVal ConceptoServicio As String = "", Optional ByVal NumMovimiento As Integer = 0) As CLS_PolizaInfo

            Try

                ' This accrual line is not rounded, and it uses NumFacturaEncPol and
                ' SerieFacturaEncPol as its reference.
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

                    .ReferenciaMovto = "ORDEN CTA. DEVENGAR CXC/ #Cuenta Devengar:: " & CveCtaDevengar
                    If EsCancelacion = True Then .ReferenciaMovto = "CANC ORDEN CTA. DEVENGAR CXC #Cuenta Devengar:: " & CveCtaDevengar
                    .FechaPoliza = FechaPoliza
                    If EsCancelacion = True Then .FechaPoliza = Now.Date
                    .FechaMovto = Now
                    .FolioPoliza = FolioPoliza
                    .NumPoliza = NumFacturaEncPol
                    .IdCapturaContable = IdCapturaContable
                    ' A non-positive NumMovimiento, including the default 0, becomes 1.
                    .NumMovimiento = If(NumMovimiento > 0, NumMovimiento, 1)
                    ' CopaConceptoServicio is set only for a non-blank argument; otherwise the
                    ' object keeps its initial value.
                    If Not String.IsNullOrWhiteSpace(ConceptoServicio) Then
                        .CopaConceptoServicio = ConceptoServicio
                    End If

                    ' Outside cancellation, the sign chooses the side: -300 becomes a credit of
                    ' 300, and a non-negative amount is a charge. Cancellation credits
                    ' MontoPagoTotal exactly as passed, with no sign check.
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
                ' Looks up the product by Clave in eProduct, with quotes doubled in the filter; no
                ' match throws before any line is built.
                Dim mclsProd As New CLS_BookDataset("eProduct", String.Format("Clave = '{0}'", If(CveCtaProd, "").Replace("'", "''")))
                If mclsProd.HeaderTable Is Nothing OrElse mclsProd.HeaderTable.Rows.Count <= 0 Then
                    Throw New Exception(String.Format("No fue posible encontrar el producto con clave [{0}] en eProduct.", CveCtaProd))
                End If
                ' The product's account is the base. A non-blank CveDeptoContable on the product
                ' overrides the department argument, while a DBNull converts to "" through
                ' ToString and leaves the argument untouched.
                Dim CveCtaProducto As String = mclsProd.HeaderTable.Rows(0)("CveCtaContable").ToString().Trim()
                If Not String.IsNullOrEmpty(mclsProd.HeaderTable.Rows(0)("CveDeptoContable").ToString.Trim) Then
                    CveDepartamentoContable = mclsProd.HeaderTable.Rows(0)("CveDeptoContable").ToString().Trim()
                End If

                'PONGO LA CTA.DEVENGAR COMO CTA DE PRODUCTO.
                If Not String.IsNullOrWhiteSpace(CveCtaProducto) Then
                    ' Replaces the first character of the account with "7": "4101-01" becomes
                    ' "7101-01", and a one-character account becomes just "7". A blank account is
                    ' left as it is.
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
                ' The department is chosen in order: the argument (already replaced above when the
                ' product has one), then the product's value, then "50" when both are blank.
                mclsPoliza.CveDepartamento = If(Not String.IsNullOrWhiteSpace(CveDepartamentoContable), CveDepartamentoContable, If(IsDBNull(mclsProd.HeaderTable.Rows(0)("CveDeptoContable")) OrElse String.IsNullOrWhiteSpace(mclsProd.HeaderTable.Rows(0)("CveDeptoContable")), "50", mclsProd.HeaderTable.Rows(0)("CveDeptoContable").ToString().Trim()))
                mclsPoliza.EstatusDet = 0
                Dim mclsCta As New CLS_CuentaContableBAL()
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
                mclsPoliza.NumMovimiento = If(NumMovimiento > 0, NumMovimiento, 1)
                If Not String.IsNullOrWhiteSpace(ConceptoServicio) Then
                    mclsPoliza.CopaConceptoServicio = ConceptoServicio
                End If

                ' Credit by default, the mirror of the accrual charge; a negative amount becomes a
                ' positive charge, so -300 gives a charge of 300. Cancellation charges
                ' CantidadAbonar as passed, and amounts here are not rounded.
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

                mclsPoliza.Moneda = Moneda
                mclsPoliza.Paridad = Paridad
                mclsPoliza.NumReferencia = NumFactura
                mclsPoliza.SerieReferencia = SerieFactura
                mclsPoliza.TipoMovimiento = "P"

                mclsPoliza.ReferPoliza = ""

                mclsPoliza.MesProceso = DateAndTime.Month(FechaPoliza)
                mclsPoliza.AnioProceso = DateAndTime.Year(FechaPoliza)
                ' UUIDxml must not be Nothing; calling ToString on Nothing throws a
                ' NullReferenceException, which the Catch passes on to the caller.
                mclsPoliza.UUIDxml = UUIDxml.ToString()
                Return mclsPoliza

            Catch ex As Exception
                Throw ex
            End Try

        End Function

    End Class


End Namespace
