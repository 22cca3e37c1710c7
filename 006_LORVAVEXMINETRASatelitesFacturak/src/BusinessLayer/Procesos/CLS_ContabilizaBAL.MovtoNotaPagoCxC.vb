' Builds accounting policy (póliza) lines for credit notes and for customer payment (CxC)
' receipts. The two private builders each return one CLS_PolizaInfo: one for the note's VAT and
' one for a single concept of the note. Both choose the lookup keys, reference text, date and
' debit or credit side from the note status, and both stamp the class field IdCapturaContable.
' ContabilizaPagoCxC checks the policy date against the system process period and reserves the
' next policy folio. It then gathers bank and customer lines, plus two VAT lines when
' configuration asks for them, and saves the whole set in one call. It returns the folio that was
' passed to every line builder.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.CFDI.CoreProcess.v3version
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks


Namespace BusinessLayer.Procesos
    Partial Public Class CLS_ContabilizaBAL


        'Inserta Poliza de la NotaC IPM
        Private Function InsertaMovto_NotaIVA(ByVal StatusNotaCredito As String, ByVal rowFactura As DataRow,
                                             ByVal CveCtaIVA As String, ByVal nextPolizaFolio As Integer) As CLS_PolizaInfo

            ' Status "C" switches the keys to CAN, the reference prefix to "CANCELA NOTA/", the
            ' date to the SAT cancellation date, and the amount from charge to credit. Any other
            ' status keeps the FAC values.
            Try
                Dim CtaIva = New CLS_PolizaInfo()

                With CtaIva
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

                    Dim ctaCtble = New CLS_CuentaContableBAL
                    ' The account description comes from the account catalog. If the lookup fails,
                    ' the catch below rethrows the error with this method's name added.
                    Dim cuenta = ctaCtble.GetCuentaInfo(CveCtaIVA)

                    .DescripCuenta = cuenta.Descripcion
                    ' Serie and number are joined with no separator, so serie "A" and number 15
                    ' give "NOTA/A15 IVA". The text is passed through StringLimit with a limit of
                    ' 150.
                    .ReferenciaMovto = Funciones.StringLimit("NOTA/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & _
                                                             " " & "IVA", 150)

                    If StatusNotaCredito = "C" Then
                        .ReferenciaMovto = Funciones.StringLimit("CANCELA NOTA/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & _
                                                             " " & "IVA", 150)

                    End If

                    ' The issuance (timbrado) date is the policy date unless the note is
                    ' cancelled.
                    .FechaPoliza = rowFactura("FechaTimbrado")
                    If StatusNotaCredito = "C" Then
                        .FechaPoliza = rowFactura("CancelledOnSAT")
                    End If

                    .FechaMovto = Now()
                    .FolioPoliza = nextPolizaFolio
                    .NumPoliza = rowFactura("FolioNumber")
                    .IdCapturaContable = IdCapturaContable
                    ' The VAT line is always movement 2, while concept lines take their number
                    ' from the caller.
                    .NumMovimiento = 2
                    ' The amount is rounded to two decimals, for example 160.456 becomes 160.46.
                    .Cargo = Math.Round(rowFactura("IVACalculado"), 2)
                    .Credito = 0
                    If StatusNotaCredito = "C" Then
                        .Cargo = 0
                        .Credito = Math.Round(rowFactura("IVACalculado"), 2)
                    End If
                    .NumReferencia = 0
                    .ReferPoliza = ""
                    ' Month and year always come from FechaTimbrado, even when the policy date
                    ' above is the cancellation date.
                    .MesProceso = Month(rowFactura("FechaTimbrado"))
                    .AnioProceso = Year(rowFactura("FechaTimbrado"))
                End With

                Return CtaIva


            Catch ex As Exception
                ' Errors are rethrown with the method name added to the message, so callers can
                ' tell which builder failed.
                Throw New Exception(String.Format("insertaMovto_NotaIVA:  {0}", ex.Message))
            End Try
        End Function

        Private Function InsertaMovto_NotaConcepto(ByVal StatusNotaCredito As String, ByVal rowFactura As DataRow,
                                            ByVal rowConcepto As DataRow, ByVal nextPolizaFolio As Integer,
                                            ByVal numMovto As Integer) As CLS_PolizaInfo

            Try
                Dim claveProducto As String = rowConcepto("ClaveProducto")
                ' The product row found by the concept's ClaveProducto supplies the account, the
                ' department and the description used below.
                Dim row As DataRow = ObtenProducto(claveProducto)

                Dim CtaSubT = New CLS_PolizaInfo()
                With CtaSubT
                    .CveBusqueda1 = "FAC"
                    .CveBusqueda2 = "FAC"
                    If StatusNotaCredito = "C" Then
                        .CveBusqueda1 = "CAN"
                        .CveBusqueda2 = "CAN"
                    End If
                    .Estatus = "P"
                    .CveCtaContable = row("CveCtaContable").ToString().Trim()
                    ' A blank or empty department falls back to "01".
                    .CveDepartamento = IIf(String.IsNullOrEmpty(row("CveDeptoContable").ToString().Trim()), _
                                           "01", row("CveDeptoContable").ToString().Trim())

                    .EstatusDet = 0
                    Dim ctaCtble = New CLS_CuentaContableBAL
                    Dim cuenta = ctaCtble.GetCuentaInfo(.CveCtaContable)

                    .DescripCuenta = cuenta.Descripcion

                    ' For product "P01" described as "Tornillo" on note A15, this gives "NOTA/A15
                    ' P01/Tornillo", passed through StringLimit with a limit of 150.
                    .ReferenciaMovto = Funciones.StringLimit("NOTA/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & _
                                                             " " & claveProducto & "/" & row("Descripcion").ToString().Trim(), 150)
                    If StatusNotaCredito = "C" Then
                        .ReferenciaMovto = Funciones.StringLimit("CANCELA NOTA/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & _
                                                             " " & claveProducto & "/" & row("Descripcion").ToString().Trim(), 150)

                    End If
                    .FechaPoliza = rowFactura("FechaTimbrado")
                    If StatusNotaCredito = "C" Then
                        .FechaPoliza = rowFactura("CancelledOnSAT")
                    End If

                    .FechaMovto = Now()
                    .FolioPoliza = nextPolizaFolio
                    .NumPoliza = rowFactura("FolioNumber")
                    .IdCapturaContable = IdCapturaContable
                    ' The caller numbers concept lines so that each one gets its own movement
                    ' number within the same policy.
                    .NumMovimiento = numMovto
                    ' The concept's own Importe is used, rounded to two decimals, and it moves to
                    ' the credit side on cancellation.
                    .Cargo = Math.Round(rowConcepto("Importe"), 2)
                    .Credito = 0
                    If StatusNotaCredito = "C" Then
                        .Cargo = 0
                        .Credito = Math.Round(rowConcepto("Importe"), 2)
                    End If
                    .NumReferencia = 0
                    .ReferPoliza = ""
                    .MesProceso = Month(rowFactura("FechaTimbrado"))
                    .AnioProceso = Year(rowFactura("FechaTimbrado"))
                End With

                Return CtaSubT

            Catch ex As Exception
                Throw New Exception(String.Format("insertaMovto_NotaConcepto:  {0}", ex.Message))
            End Try
        End Function

        Public Function ContabilizaPagoCxC(ByVal UUID As String, ByVal CveCtaCliente As String, ByVal NumFactura As Integer,
                                    ByVal CveCtaBanco As String, ByVal CantidadAbonar As Double, ByVal CantidadIvaTrasladado As Double,
                                    ByVal FechaPoliza As Date) As Integer

            Try
                Dim polizaCollection = New List(Of CLS_PolizaInfo)

                'Necesito el idCaptura para guardar la póliza de armado
                Dim idCaptura = ObtenIdCapturaDePoliza()

                ' Cargo el mes y año de proceso
                CargaMesAñoProceso()

                'Validamos que la fechaPoliza sea mayor igual a MesAñoProceso
                If Month(FechaPoliza) <> MesProceso OrElse Year(FechaPoliza) <> AnioProceso Then
                    ' Only dates in an earlier period are rejected. With a process period of
                    ' 5/2024, April 2024 and December 2023 throw, while May or June 2024 pass.
                    If Year(FechaPoliza) < AnioProceso OrElse (Year(FechaPoliza) = AnioProceso AndAlso Month(FechaPoliza) < MesProceso) Then
                        Throw New Exception("Fecha de Póliza no debe ser Anterior al Periodo Mes y Anio Proceso del Sistema ( Mes: " & MesProceso & " y Anio: " & AnioProceso & " ).")
                    End If
                End If

                'Necesito el siguiente FolioPoliza para el movimiento
                Dim book As CLS_Book_Document = New CLS_Book_Document(New CLS_Book().GetBook("eConfigGral"))
                ' This first lookup only confirms that document 1 of eConfigGral exists before a
                ' folio is reserved.
                book.SetNumDocto(1)
                If book.dtEnc Is Nothing OrElse book.dtEnc.Rows.Count <= 0 Then
                    Throw New Exception("No pude encontrar el documento [1] del book eConfigGral.")
                End If
                ' The folio sequence is keyed by the year and month of the policy date and by the
                ' capture id, not by the process period.
                Dim nextPolizaFolio As Long = New CLS_PolicyBAL With {.ConnectionString = ConnectionString}.GetNextFolio_Serie_AnioMesProceso(Year(FechaPoliza), Month(FechaPoliza), idCaptura)

                'Obtengo el Folio de la Factura para el Numero de poliza
                Dim seriefactura As Integer = NumFactura

                ' Obtengo las cuentas contables del IVA
                'Consigo el documento de BOOK que tiene las Cuentas Contables del los IVA
                Dim bookDocCfg As CLS_Book_Document = New CLS_Book_Document(New CLS_Book().GetBook("eConfigGral"))
                bookDocCfg.SetNumDocto(1)
                If bookDocCfg.dtEnc Is Nothing OrElse bookDocCfg.dtEnc.Rows.Count <= 0 Then
                    Throw New Exception("No encontré el documento [1] en el book eConfigGral.")
                End If
                ' Both VAT account keys come from the first header row of the configuration
                ' document.
                Dim CveCtaIva16 As String = bookDocCfg.dtEnc.Rows(0)("CveCtaIva16").ToString.Trim
                Dim CveCtaIvaTra As String = bookDocCfg.dtEnc.Rows(0)("CveCtaIvaTrasladado").ToString.Trim


                ' The bank charge and the customer credit both use the full CantidadAbonar, so
                ' these two lines balance each other.
                polizaCollection.Add(InsertaPagoFacturaCxC_CargoBANCO(CveCtaBanco, CantidadAbonar, seriefactura, FechaPoliza, idCaptura, nextPolizaFolio, False, "", "", 0))
                polizaCollection.Add(InsertaPagoFacturaCxC_CreditoCLIENTE(UUID.ToString.Trim, CveCtaCliente, NumFactura, CantidadAbonar, seriefactura, "", "", 0, FechaPoliza, nextPolizaFolio, idCaptura, False, "", "", 0))

                'Si tiene la bandera activada
                If String.Compare(bookDocCfg.dtEnc.Rows(0)("AfectaIVAenPagosCxC"), "S", True) = 0 Then
                    ' This is reached only when AfectaIVAenPagosCxC equals "S", compared without
                    ' regard to case. The same CantidadIvaTrasladado is charged to the 16% VAT
                    ' account and credited to the transferred VAT account, so the policy stays
                    ' balanced.
                    polizaCollection.Add(InsertaPagoFacturaCxC_CargoIVAxTrasladar(CveCtaCliente, NumFactura, CantidadIvaTrasladado, CveCtaIva16, seriefactura, FechaPoliza, nextPolizaFolio, idCaptura, False, "50"))
                    polizaCollection.Add(InsertaPagoFacturaCxC_CreditoIVAtrasladado(CveCtaCliente, NumFactura, CantidadIvaTrasladado, CveCtaIvaTra, seriefactura, FechaPoliza, nextPolizaFolio, idCaptura, "", False))

                End If
                Dim balPoliza = New CLS_PolizaBAL("ePoliza")
                ' Lines are only built in memory until this single save, so a failure earlier in
                ' the method leaves nothing saved by it.
                balPoliza.Save(polizaCollection, Nothing)

                ' The caller receives the reserved folio and can use it to find the saved policy.
                Return nextPolizaFolio

            Catch ex As Exception
                Throw ex
            End Try

        End Function



    End Class

End Namespace
