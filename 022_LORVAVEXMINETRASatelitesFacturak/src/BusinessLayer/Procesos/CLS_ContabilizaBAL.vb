' Turns one invoice, or its cancellation, into journal entries and saves them as a single póliza.
' ContabilizaFactura loads the general receivables configuration if needed, then runs a chain of
' validations. It resolves the client's ledger account and, when the Aldevia process applies, a
' department and service. It then builds a list of CLS_PolizaInfo lines and adds an adjustment
' line if charges and credits differ. Finally it saves the list through CLS_PolizaBAL and writes
' the folio back onto the invoice header. The instance fields ConnectionString, ConfigGralCxCInfo
' and IdCapturaContable carry state from one call to the next.
Imports LORVAVEX.CFD.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Sinf
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.CLS_SecurityBAL
Imports LORVAVEX.MINETRA.CoreFoundation.Data
Imports LORVAVEX.PROCNASA

Namespace BusinessLayer.Procesos
    Partial Public Class CLS_ContabilizaBAL
        Public Const ProgramName As String = "Polizas"
        Public Const SectionName As String = "Polizas"

        Protected MesProceso As Integer
        Protected AnioProceso As Integer
        Protected IdCapturaContable As Integer = 0
        ''' <summary>
        ''' Compared with the configuration's CxCContabilizaCtasOrden flag in ContabilizaFactura;
        ''' only the value "S" turns on the order-account pair of entries.
        ''' </summary>
        Private CxCContabilizaOrdenPoliza As String = "S"

        Public Const versPoliza As String = "20191117"


        ''' <summary>
        ''' Defaults to the global system connection string in the constructor and is handed on to
        ''' the Aldevia helper and to CLS_PolizaBAL, so a caller can point both at another database
        ''' by setting it after construction.
        ''' </summary>
        Public Property ConnectionString As String
        ''' <summary>
        ''' Loaded lazily: ContabilizaFactura reloads it whenever it is Nothing or its Id is zero or
        ''' negative, so a caller may preset a valid configuration to skip the load.
        ''' </summary>
        Public Property ConfigGralCxCInfo As CLS_GeneralConfigInfo

        ''' <summary>
        ''' Leaves ConnectionString as Nothing when the global configuration or its system
        ''' connection string is missing or empty.
        ''' </summary>
        Public Sub New()
            If IsNothing([GLOBAL].CONFIG) = False Then
                If String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) = False Then
                    ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
                End If
            End If
        End Sub
        ''' <summary>
        ''' Contabiliza una factura
        ''' </summary>
        ''' <param name="StatusFactura">F = Factura, C = canceladas</param>
        Overridable Function ContabilizaFactura(ByVal StatusFactura As String, ByVal FacturaBookDocument As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document) As String
            Try
                ' The header table must hold at least one row; an empty dtEnc throws here, and the
                ' catch block wraps the error.
                Dim FacturaRow As DataRow = FacturaBookDocument.dtEnc.Rows(0)

                ' The second operand uses AndAlso, so Id is only read when the object exists, even
                ' though the outer Or evaluates both sides.
                If IsNothing(ConfigGralCxCInfo) = True Or (IsNothing(ConfigGralCxCInfo) = False AndAlso ConfigGralCxCInfo.Id <= 0) Then
                    ConfigGralCxCInfo = CargaConfiguracionGeneralCxC()
                End If

                CargaMesAñoProceso()

                Dim result As String = ""
                'Obtener el ID de Captura
                IdCapturaContable = ObtenIdCapturaDePoliza()

                ' Status "F" checks that the invoice has no póliza yet and "C" checks its
                ' cancellation; any other status skips both checks but still builds entries.
                If StatusFactura = "F" Then
                    result = ValidaExiste_FacturaEnPolizas(FacturaBookDocument)
                    If result <> "" Then Return result
                End If
                If StatusFactura = "C" Then
                    result = ValidaExiste_CancelacionDeFacturaEnPolizas(FacturaBookDocument)
                    If result <> "" Then Return result
                End If
                ' Each validation returns an empty string on success; the first non-empty message
                ' is returned as the result and nothing is saved.
                result = Valida_Descuentos(FacturaRow)
                If result <> "" Then Return result
                result = Valida_ISH(FacturaRow)
                If result <> "" Then Return result
                result = Valida_ISR(FacturaBookDocument)
                If result <> "" Then Return result
                result = Valida_IVARetenido(FacturaBookDocument)
                If result <> "" Then Return result
                result = Valida_PropinaFront(FacturaRow)
                If result <> "" Then Return result
                result = Valida_CuentaAjuste()
                If result <> "" Then Return result

                result = Valida_ImpDerecho(FacturaRow)
                If result <> "" Then Return result


                result = Valida_CuentaCliente(FacturaRow)
                If result <> "" Then Return result
                result = valida_ConceptosFactura(FacturaBookDocument)
                If result <> "" Then Return result
                Dim PolizasColl As New List(Of CLS_PolizaInfo)
                Dim MesPoliza As Integer = Month(FacturaRow("FechaTimbrado"))
                Dim AnioPoliza As Integer = Year(FacturaRow("FechaTimbrado"))
                'para cancelacion de facturas
                Dim FechaFacturaOriginalRefact As Date = If(FacturaRow.IsNull("FHAFacturaOriginalRefact") = False, FacturaRow("FHAFacturaOriginalRefact"), Nothing)
                Dim EmisionAnioAnterior As Boolean = False
                Dim TotalCargos As Double = 0
                Dim TotalAbonos As Double = 0
                ' Single quotes are doubled because the RFC is spliced into a SQL filter literal;
                ' for example O'R becomes O''R.
                Dim RFCCliente As String = FacturaRow("RFC").ToString().Replace("'", "''")
                ' A null or zero IdCliente filters by RFC alone; otherwise num_doc must also
                ' match, e.g. RFC = 'ABC' and num_doc = 42.
                Dim whereClient As String = IIf(Information.IsDBNull(FacturaRow("IdCliente")) OrElse FacturaRow("IdCliente") = 0, String.Format("RFC = '{0}'", RFCCliente), String.Format("RFC = '{0}' and num_doc = {1}", RFCCliente, FacturaRow("IdCliente")))
                Dim ClienteBookData As New CLS_BookDataset("eClient", whereClient)
                ' Takes the first matching client; if none matches, Rows(0) throws and the error
                ' surfaces through the catch block.
                Dim CveCteContable As String = ClienteBookData.HeaderTable.Rows(0).Item("CveCtaContable").ToString().Trim()
                Dim FolioSerie As String = FacturaRow("FolioSerie")
                Dim FolioNumber As Integer = FacturaRow("FolioNumber")
                Dim Departamento As String = ""
                Dim Servicio As String = ""
                Dim DeptoServicio As String = ""
                Dim SerieServicio As String = ""

                ' The filter 1 > 2 is never true, so this loads no rows; the dataset is only used
                ' to see whether the ePoliza schema has the CopaConceptoSer column.
                Dim datosBook As New CLS_BookDataset("ePoliza", "1 > 2")
                '
                ' Realizo la busquedad de la configuracion del Costo Extra
                '
                If IsNothing(datosBook) = False Then
                    If datosBook.HeaderTable.Columns.Contains("CopaConceptoSer") = True Then
                        ' On the Aldevia path the department and service come from the helper,
                        ' with per-serie fallbacks when they are blank; a service of "." counts as
                        ' blank.
                        If ProcesoAldevia() = True Then
                            Dim AldeviaContabiliza As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.Aldevia.CLS_ContabilizaBAL With {.ConnectionString = ConnectionString}
                            Departamento = AldeviaContabiliza.ObtenDeptoContable(AldeviaContabiliza.DepartamentoFactura)
                            If Departamento.ToString().Trim() = "" Then
                                Departamento = AldeviaContabiliza.ObtenDeptoVacio(FolioSerie)
                            End If
                            DeptoServicio = Departamento
                            Servicio = AldeviaContabiliza.ServicioFactura
                            If Servicio.ToString().Trim() = "" Or Servicio.ToString().Trim() = "." Then
                                Servicio = AldeviaContabiliza.ObtenServicioVacio(FolioSerie)
                            End If
                            SerieServicio = Servicio
                            If (StatusFactura = "C") Then
                                ' Set only for cancellations whose Observaciones25 is "BAJA"; the
                                ' 1 or 0 converts to True or False, and this flag chooses the baja
                                ' branch below instead of concept lines.
                                EmisionAnioAnterior = If(IsDBNull(FacturaRow("Observaciones25")) = False AndAlso FacturaRow("Observaciones25") = "BAJA", 1, 0)
                            End If
                        End If
                    End If
                End If

                ' The first entry always goes to the client's ledger account and receives the
                ' original refacturation date; a null date column yields the default Date value.
                PolizasColl.Add(InsertaCargo("F", StatusFactura, FacturaRow, CveCteContable, FolioNumber, Departamento, Servicio, FechaFacturaOriginalRefact))
                FechaFacturaOriginalRefact = Nothing

                Dim IVA As Double = IIf(Information.IsDBNull(FacturaRow("IVACalculado")), 0, FacturaRow("IVACalculado"))
                If IVA <> 0 Then
                    ' Only a numIVA of exactly 16 selects the 16% IVA account; a null or any other
                    ' rate, such as 8, falls to CveCtaIva11.
                    PolizasColl.Add(Inserta_IVA(StatusFactura, FacturaRow, IIf(Information.IsDBNull(FacturaRow("numIVA")) = False AndAlso FacturaRow("numIVA") = 16, ConfigGralCxCInfo.CveCtaIva16, ConfigGralCxCInfo.CveCtaIva11), FolioNumber))
                End If
                '
                ' Para facturas que no son por Costo Extra
                '
                If EmisionAnioAnterior = False Then
                    If Not FacturaBookDocument.dtDet Is Nothing Then
                        If FacturaBookDocument.dtDet.Rows.Count > 0 Then
                            Dim NumPartida As Integer = 3 ' hay que comenzar en 3
                            ' Partida numbers advance only for included rows, so numbering has no
                            ' gaps; with three rows where the second is excluded, the rows get 3
                            ' and 4.
                            For Each FacturaDetRow As DataRow In FacturaBookDocument.dtDet.Rows

                                If IsNothing(datosBook) = False Then
                                    If datosBook.HeaderTable.Columns.Contains("CopaConceptoSer") = True Then
                                        If ProcesoAldevia() = True Then
                                            Dim AldeviaContabiliza As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.Aldevia.CLS_ContabilizaBAL With {.ConnectionString = ConnectionString}
                                            Dim ClaveProducto As String = FacturaDetRow("ClaveProducto").ToString().Trim()

                                            ' Each detail row overwrites Servicio with its own
                                            ' product key, while Departamento keeps the header
                                            ' value and is only filled when still blank.
                                            Servicio = ClaveProducto

                                            If Departamento.ToString().Trim() = "" Then
                                                Departamento = AldeviaContabiliza.ObtenDeptoVacio(FolioSerie)
                                            End If

                                            If Servicio.ToString().Trim() = "" Or Servicio.ToString().Trim() = "." Then
                                                Servicio = AldeviaContabiliza.ObtenServicioVacio(FolioSerie)
                                            End If

                                        End If
                                    End If
                                End If
                                Dim ExcluirDelCFD As Boolean = False

                                If Information.IsDBNull(FacturaDetRow("ExcluirDelCFD")) = False Then
                                    ' The text is converted to Boolean, so "True", "False" and
                                    ' numeric strings work, but other text throws and aborts the
                                    ' whole póliza.
                                    ExcluirDelCFD = FacturaDetRow("ExcluirDelCFD").ToString().Trim()
                                End If

                                If ExcluirDelCFD = False Then
                                    PolizasColl.Add(Inserta_Concepto(StatusFactura, FacturaRow, FacturaDetRow, NumPartida, FolioNumber, Servicio))
                                    NumPartida = NumPartida + 1
                                End If
                            Next
                        End If
                    End If
                Else
                    '
                    'Para facturas de costo extra
                    '
                    Dim AldeviaContabilizaBaja As New Aldevia.CLS_ContabilizaBAL
                    ' In this branch no concept lines are written; the only extra line is a charge
                    ' to the configured baja account, and EmisionAnioAnterior can only be True for
                    ' status "C".
                    If Departamento.ToString().Trim() = "" Then
                        Departamento = AldeviaContabilizaBaja.ObtenDeptoVacio(FolioSerie)
                    End If

                    If Servicio.ToString().Trim() = "" Or Servicio.ToString().Trim() = "." Then
                        Servicio = AldeviaContabilizaBaja.ObtenServicioVacio(FolioSerie)
                    End If

                    Dim ConfigAldeviaBal As New CLS_GeneralConfigBAL
                    Dim AldeviaBajaCta As String = ConfigAldeviaBal.GetCtaBajaAldevia()
                    If String.IsNullOrEmpty(AldeviaBajaCta) = False Then
                        If StatusFactura = "C" Then
                            PolizasColl.Add(InsertaCargoCtaBaja("F", StatusFactura, FacturaRow, AldeviaBajaCta, FolioNumber, Departamento, Servicio, Nothing))
                        End If
                    End If
                End If

                ' A discount is posted through InsertaCargo with the "D" kind and no department or
                ' service.
                Dim Descuento As Double = IIf(Information.IsDBNull(FacturaRow("Descuento")), 0, FacturaRow("Descuento"))
                If Descuento <> 0 Then
                    PolizasColl.Add(InsertaCargo("D", StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaDescuento, FolioNumber, "", "", Nothing))
                End If

                Dim ISHimporte As Double = IIf(Information.IsDBNull(FacturaRow("ISHimporte")), 0, FacturaRow("ISHimporte"))
                If ISHimporte <> 0 Then
                    ' Tax, tip and local-tax lines use the stamping date for invoices and the SAT
                    ' cancellation date for cancellations; other statuses add none of these lines.
                    If StatusFactura = "F" Then
                        PolizasColl.Add(Inserta_ISH(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaISH, FacturaRow("FechaTimbrado").ToString().Trim(), FolioNumber))
                    End If
                    If StatusFactura = "C" Then
                        PolizasColl.Add(Inserta_ISH(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaISH, FacturaRow("CancelledOnSAT").ToString().Trim(), FolioNumber))
                    End If
                End If

                Dim ImpLtoTraslado As Double = IIf(Information.IsDBNull(FacturaRow("ImpLocTrasladoImporte")), 0, FacturaRow("ImpLocTrasladoImporte"))
                If ImpLtoTraslado <> 0 Then
                    If StatusFactura = "F" Then
                        PolizasColl.Add(Inserta_ImpDerecho(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaImpDerecho, FacturaRow("FechaTimbrado").ToString().Trim(), FolioNumber))
                    End If
                    If StatusFactura = "C" Then
                        PolizasColl.Add(Inserta_ImpDerecho(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaImpDerecho, FacturaRow("CancelledOnSAT").ToString().Trim(), FolioNumber))
                    End If
                End If


                Dim RetencionISR As Double = IIf(Information.IsDBNull(FacturaRow("RetencionISR")), 0, FacturaRow("RetencionISR"))
                If RetencionISR <> 0 Then
                    If StatusFactura = "F" Then
                        PolizasColl.Add(Inserta_ISR(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaISR, FacturaRow("FechaTimbrado").ToString().Trim(), FolioNumber))
                    End If
                    If StatusFactura = "C" Then
                        PolizasColl.Add(Inserta_ISR(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaISR, FacturaRow("CancelledOnSAT").ToString().Trim(), FolioNumber))
                    End If
                End If

                Dim RetencionIVA As Double = IIf(Information.IsDBNull(FacturaRow("RetencionIVA")), 0, FacturaRow("RetencionIVA"))
                If RetencionIVA <> 0 Then
                    If StatusFactura = "F" Then
                        PolizasColl.Add(Inserta_IVARetenido(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaIvaRetenido, FacturaRow("FechaTimbrado").ToString().Trim(), FolioNumber))
                    End If
                    If StatusFactura = "C" Then
                        PolizasColl.Add(Inserta_IVARetenido(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaIvaRetenido, FacturaRow("CancelledOnSAT").ToString().Trim(), FolioNumber))
                    End If
                End If

                Dim PropinaFront As Double = IIf(Information.IsDBNull(FacturaRow("Propina")), 0, FacturaRow("Propina"))
                If PropinaFront <> 0 Then
                    If StatusFactura = "F" Then
                        PolizasColl.Add(Inserta_PropinaFront(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaPropinaFront, FacturaRow("FechaTimbrado").ToString().Trim(), FolioNumber))
                    End If
                    If StatusFactura = "C" Then
                        PolizasColl.Add(Inserta_PropinaFront(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaPropinaFront, FacturaRow("CancelledOnSAT").ToString().Trim(), FolioNumber))
                    End If
                End If

                If Not ConfigGralCxCInfo Is Nothing Then
                    With ConfigGralCxCInfo
                        '
                        ' Control para manejar si se contabilizan las cuentas de orden ya sea por permanencia o por orden
                        '
                        If .CxCContabilizaCtasOrden = CxCContabilizaOrdenPoliza Then
                            If Information.IsDBNull(.CtaClienteOrden) = False Then
                                PolizasColl.Add(InsertaCargo("F", StatusFactura, FacturaRow, .CtaClienteOrden, "", SerieServicio, "", Nothing))
                                If Information.IsDBNull(.CtaDevengarOrden) = False Then
                                    PolizasColl.Add(InsertaCreditoDevengarOrden("F", StatusFactura, FacturaRow, .CtaDevengarOrden, "", SerieServicio))
                                Else
                                    Throw New Exception("No se declaró una cuenta devengar orden, favor de configurar.")
                                End If
                            Else
                                Throw New Exception("No se declaró una cuenta de cliente orden, favor de configurar.")
                            End If
                        End If
                    End With
                End If

                '
                ' Valida si existe Graba una cuenta de ajuste para evitar incosistencias
                '
                If Not PolizasColl Is Nothing Then
                    If PolizasColl.Count > 0 Then
                        ' Totals are summed over every line built so far, including the
                        ' order-account pair, so the balance check covers the whole póliza.
                        For Each item As CLS_PolizaInfo In PolizasColl
                            TotalCargos = TotalCargos + item.Cargo
                            TotalAbonos = TotalAbonos + item.Credito
                        Next
                    End If
                End If

                ' The Doubles are compared exactly, so any rounding gap adds an adjustment line;
                ' for example, charges of 1160.00 and credits of 1159.99 trigger Inserta_Ajuste,
                ' which receives the full list.
                If TotalCargos <> TotalAbonos Then
                    If StatusFactura = "F" Then
                        PolizasColl.Add(Inserta_Ajuste(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaAjuste, FacturaRow("FechaTimbrado").ToString().Trim(), PolizasColl))
                    End If
                    If StatusFactura = "C" Then
                        PolizasColl.Add(Inserta_Ajuste(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaAjuste, FacturaRow("CancelledOnSAT").ToString().Trim(), PolizasColl))
                    End If
                End If

                Dim polBll As New CLS_PolizaBAL("ePoliza") With {.ConnectionString = ConnectionString}
                ' Save reports failure as text rather than an exception; in that case the text is
                ' returned and the invoice header is not updated.
                Dim PolizaError As String = polBll.Save(PolizasColl, Nothing)
                If String.IsNullOrEmpty(PolizaError) = False Then Return PolizaError
                ' On success the stored value is the folio number.
                Dim PolizaImportada As String = FolioNumber

                ' The folio goes to cxcFolioPoliza for invoices and to cxcFolioPolizaCanc for
                ' cancellations, and the book document is saved at once so the header records that
                ' the póliza exists.
                If StatusFactura = "F" Then
                    If FacturaBookDocument.dtEnc.Rows.Count > 0 Then
                        FacturaBookDocument.dtEnc.Rows(0)("cxcFolioPoliza") = PolizaImportada
                        FacturaBookDocument.Save()
                    End If
                End If
                If StatusFactura = "C" Then
                    If FacturaBookDocument.dtEnc.Rows.Count > 0 Then
                        FacturaBookDocument.dtEnc.Rows(0)("cxcFolioPolizaCanc") = PolizaImportada
                        FacturaBookDocument.Save()
                    End If
                End If

                ' The "<SI>" prefix lets callers tell success from the plain validation messages;
                ' folio 1523 returns "<SI> Importada Folio: 1523".
                result = "<SI> Importada Folio: " & PolizaImportada
                Return result

            Catch ex As Exception
                ' Any failure is rethrown with the method name prepended to the message, for
                ' example "ContabilizaFactura: " followed by the original text; the original
                ' exception is not attached as the inner exception.
                Throw New Exception(String.Format("ContabilizaFactura: {0}", ex.Message))
            End Try
        End Function

    End Class
End Namespace
