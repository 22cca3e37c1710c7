' Builds the payment (CFDI) document that goes with an invoice, and posts received payments to the
' accounting books. CreateOperacionPago resolves or creates the payment series from the general
' configuration. It then copies receiver and extra fields from the source invoice operation into a
' zero-amount document with one concept line. The GenerarPolizaPago methods resolve the client and
' its ledger account, fill a CLS_BookDataset header table with one row per related document, and
' pass it to a CLS_ContabilizaBAL that posts the entry. They need the class's ConnectionString set
' first, and they log each posting that returns a positive number to the Bitacora under the
' current global user.
Imports EntityObjects = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports DataLayer = LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LogicLayer = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LogicLayerBook = LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports EntityObjectsBook = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports System.Collections.Generic

Namespace BusinessLayer.Complementos
    Partial Public Class CLS_RecepcionPagosBAL

        ''' <summary>
        ''' Returns a new, unsaved payment operation built from the invoice operation in
        ''' OperacionFacturaInfo, which supplies the postal code, receiver, related UUID and extra
        ''' fields. NoDeControl and SeriePago apply only when they are non-empty. When no matching
        ''' series exists, the series lookup below may save a new series, so calling this can change
        ''' the series catalog.
        ''' </summary>
        Public Function CreateOperacionPago(OperacionFacturaInfo As CLS_OperacionInfo, Optional NoDeControl As String = "", Optional SeriePago As String = "") As CLS_OperacionInfo

            Dim Operacion As New CLS_OperacionInfo
            Dim SerieInfo As New CLS_SerieInfo
            Dim SerieBAL As New LogicLayer.CLS_SerieBAL
            Dim ConfiguracionBAL As New LogicLayer.CLS_GeneralConfigBAL
            Dim ConfiguracionInfo As New EntityObjectsBook.Facturak.CLS_GeneralConfigInfo
            ' The loaded configuration is only read here. The default series code set below stays
            ' in this local copy and is never saved back.
            ConfiguracionInfo = ConfiguracionBAL.LoadGeneralConfiguracion

            ' With no configured default, the payment series code falls back to "PAG". Both the
            ' search and any series created below use that code.
            If String.IsNullOrEmpty(ConfiguracionInfo.SeriePAGDefault) Then
                ConfiguracionInfo.SeriePAGDefault = "PAG"
            End If

            '2. Buscar numero de serie
            For Each info In SerieBAL.GetSeries
                ' Picks the first series whose code matches the default, ignoring case, and whose
                ' tipo de comprobante has the payment TipoCfd. A series with the right code but
                ' another type is skipped.
                If String.Compare(info.Serie, ConfiguracionInfo.SeriePAGDefault, True) = 0 AndAlso _
                  (New CLS_TipoComprobanteBAL).GetTipoComprobante(info.OperationType).TipoCfd = eCFD.TypeCFD.Pago Then
                    SerieInfo = info
                    Exit For
                End If
            Next

            ' In VB a Nothing string compares equal to "", so an unset Serie of either kind counts
            ' as not found and leads to the creation branch.
            If SerieInfo.Serie = "" Then
                '2. Buscar numero de serie con que generar los pagos.
                Dim TipoOperacionBAL As New CLS_TipoOperacionBAL
                ' Resolves the operation type tied to payments, then the tipos de comprobante
                ' registered under that operation with the payment TipoCfd.
                Dim TipOperInfo As CLS_TipoOperacionInfo = TipoOperacionBAL.GetTipoOperacionByTypeCFD(eCFD.TypeCFD.Pago)
                '3.- Si esta activa la opcion Facturacion Sin Serie y/o Folio debera buscar una serie que genere todo tipo de CFDI menos facturas
                Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                Dim TipoComprobanteInfo As New CLS_TipoComprobanteInfo
                TipoComprobanteInfo.TipoOperacion = TipOperInfo.Id
                TipoComprobanteInfo.TipoCfd = eCFD.TypeCFD.Pago
                Dim TiposComprobante = TipoComprobanteBAL.FindBy(TipoComprobanteInfo)

                ' When at least one such tipo exists, a series is built under the default code
                ' with the first tipo's Id, NextFolio 1 and one approval range covering folios 1
                ' to 9999999. It is saved so later calls find it in the loop above. With no tipo,
                ' SerieInfo stays unfilled and the operation takes its serie and folio from it.
                If TiposComprobante.Count > 0 Then
                    SerieInfo.Serie = ConfiguracionInfo.SeriePAGDefault
                    SerieInfo.NextFolio = 1
                    SerieInfo.OperationType = TiposComprobante(0).Id
                    SerieInfo.Active = True
                    SerieInfo.IsRetencion = False
                    SerieInfo.TimbraFactura = "1"
                    SerieInfo.OmitirFactura = False
                    Dim foliosarray As New List(Of CLS_FoliosInfo)
                    Dim nuevofolio As New CLS_FoliosInfo
                    nuevofolio.ApprovalNumber = 1234
                    nuevofolio.ApprovalYear = 2017
                    nuevofolio.FirstFolio = 1
                    nuevofolio.LastFolio = 9999999
                    nuevofolio.SerialKey = "ABCD"
                    foliosarray.Add(nuevofolio)
                    SerieInfo.Folios = foliosarray
                    ' Saving happens before the SeriePago override below, so the stored series
                    ' keeps the default code.
                    SerieBAL.Save(SerieInfo)
                End If
            End If

            ' The override only renames SerieInfo's code after the lookup, so NextFolio and
            ' OperationType still come from the series found or created. Operacion.Serie is later
            ' set to this same object, so the new code shows in both FolioSerie and Serie.
            If (Not String.IsNullOrEmpty(SeriePago)) Then
                SerieInfo.Serie = SeriePago
            End If

            If (Not String.IsNullOrEmpty(NoDeControl)) Then
                Operacion.NumeroControl = NoDeControl
            End If

            ' Header amounts are fixed at zero, and the currency is "XXX", the ISO 4217 code for
            ' transactions without a currency.
            Operacion.FechaFactura = Now
            ' The folio is read from NextFolio; this method does not advance it.
            Operacion.FolioNumber = SerieInfo.NextFolio
            Operacion.FolioSerie = SerieInfo.Serie
            Operacion.Subtotal = 0
            Operacion.Moneda = "XXX"
            Operacion.TotalImporte = 0
            ' Looks the tipo de comprobante up again from the series' OperationType. For a series
            ' created above, that is the first payment tipo found.
            Operacion.TipoComprobante = (New CLS_TipoComprobanteBAL).GetTipoComprobante(SerieInfo.OperationType)
            Operacion.ExpedidoEn = New CLS_SurcursalInfo
            ' Only the postal code is copied, into a fresh sucursal object, so the payment does
            ' not share the invoice's ExpedidoEn instance.
            Operacion.ExpedidoEn.CodigoPostal = OperacionFacturaInfo.ExpedidoEn.CodigoPostal

            '1. Buscar numero de serie
            Operacion.Serie = SerieInfo

            ' Because Nothing also equals "" here, the relation type and related UUID are set only
            ' when the invoice carries a non-empty UUIDCFDIRelacionado. Otherwise both keep the
            ' operation's defaults.
            If OperacionFacturaInfo.UUIDCFDIRelacionado <> "" Then
                Operacion.TipoRelacionCFDIRelacionado = "04"
                Operacion.UUIDCFDIRelacionado = OperacionFacturaInfo.UUIDCFDIRelacionado
            End If

            ' A new receiver object gets four fields copied one by one, so later edits to the
            ' payment's receiver do not reach the invoice's receiver.
            Operacion.Receptor = New CLS_ClienteInfo
            Operacion.Receptor.Rfc = OperacionFacturaInfo.Receptor.Rfc
            Operacion.Receptor.RazonSocial = OperacionFacturaInfo.Receptor.RazonSocial
            Operacion.Receptor.DomicilioFical = OperacionFacturaInfo.Receptor.DomicilioFical
            Operacion.Receptor.RegimenFiscalReceptor = OperacionFacturaInfo.Receptor.RegimenFiscalReceptor
            '---------SOLO SI ES TIPO "COMP"
            Operacion.ResidenciaFiscal = OperacionFacturaInfo.ResidenciaFiscal
            Operacion.NumRegIdTrib = OperacionFacturaInfo.NumRegIdTrib
            ' Reads the global MOD_General.gGeneralConfig, not the configuration loaded above.
            ' Version 5 sets UsoCFDI and ExportacionSAT, version 4 sets only UsoCFDI, and any
            ' other value leaves both unset.
            If MOD_General.gGeneralConfig.CFDVersion = 5 Then
                Operacion.UsoCFDI = "CP01"
                Operacion.ExportacionSAT = "01" 'CLAVE GENERGICA
            ElseIf MOD_General.gGeneralConfig.CFDVersion = 4 Then
                Operacion.UsoCFDI = "P01"
            End If
            Operacion.Detalle = New List(Of CLS_OperacionDetalleInfo)

            ' Exactly one concept line is added, with quantity 1 and zero value and amount, in
            ' line with the zero header totals.
            Operacion.Detalle.Add(New CLS_OperacionDetalleInfo With {.ClaveProdServ = "84111506", .Cantidad = 1, .ClaveUnidad = "ACT", _
                                                                               .Descripcion = "Pago", .ValorUnitario = 0, .Importe = 0, .ObjetoImp = "01"})

            ' Ten Observaciones fields and ten ExtraNumerico fields are copied pairwise, plus
            ' Propina, GranTotal and IDCliente. None of them is changed on the way.
            If OperacionFacturaInfo IsNot Nothing Then
                'agregado para corregir bug cuando el usuario cambia un campo extra desde celdas editables
                Operacion.Observaciones1 = OperacionFacturaInfo.Observaciones1
                Operacion.Observaciones2 = OperacionFacturaInfo.Observaciones2
                Operacion.Observaciones3 = OperacionFacturaInfo.Observaciones3
                Operacion.Observaciones4 = OperacionFacturaInfo.Observaciones4
                Operacion.Observaciones5 = OperacionFacturaInfo.Observaciones5
                Operacion.Observaciones6 = OperacionFacturaInfo.Observaciones6
                Operacion.Observaciones7 = OperacionFacturaInfo.Observaciones7
                Operacion.Observaciones8 = OperacionFacturaInfo.Observaciones8
                Operacion.Observaciones9 = OperacionFacturaInfo.Observaciones9
                Operacion.Observaciones10 = OperacionFacturaInfo.Observaciones10

                Operacion.ExtraNumerico1 = OperacionFacturaInfo.ExtraNumerico1
                Operacion.ExtraNumerico2 = OperacionFacturaInfo.ExtraNumerico2
                Operacion.ExtraNumerico3 = OperacionFacturaInfo.ExtraNumerico3
                Operacion.ExtraNumerico4 = OperacionFacturaInfo.ExtraNumerico4
                Operacion.ExtraNumerico5 = OperacionFacturaInfo.ExtraNumerico5
                Operacion.ExtraNumerico6 = OperacionFacturaInfo.ExtraNumerico6
                Operacion.ExtraNumerico7 = OperacionFacturaInfo.ExtraNumerico7
                Operacion.ExtraNumerico8 = OperacionFacturaInfo.ExtraNumerico8
                Operacion.ExtraNumerico9 = OperacionFacturaInfo.ExtraNumerico9
                Operacion.ExtraNumerico10 = OperacionFacturaInfo.ExtraNumerico10

                Operacion.Propina = OperacionFacturaInfo.Propina
                Operacion.GranTotal = OperacionFacturaInfo.GranTotal

                'Posiblemente quitar despues, solo se usa como filtro en las consultas de Recepcion de Facturas en ConsultaComprobantesDataSelectPage.vb
                Operacion.IDCliente = OperacionFacturaInfo.IDCliente
            End If

            Return Operacion
        End Function

        ''' <summary>
        ''' Passes Id to _RecepcionPagosDAO.CuentaPago and returns its result unchanged.
        ''' </summary>
        Public Function CuentaPago(ByVal Id As Integer) As String
            Return _RecepcionPagosDAO.CuentaPago(Id)
        End Function

        ''' <summary>
        ''' Posts one accounting entry for a single payment and returns its number as text, or ""
        ''' when Pago is Nothing or the posting returns no positive number. IDCliente selects among
        ''' clients that share an RFC, dtTableAux supplies optional search keys per document, and
        ''' fechaTimbrado is passed straight to the posting.
        ''' </summary>
        Public Function GenerarPolizaPago(ByVal Pago As EntityObjects.Complementos.CLS_Pago, Optional ByVal EsCancelacion As Boolean = False, Optional ByVal IDCliente As Integer = 0, Optional dtTableAux As DataTable = Nothing, Optional fechaTimbrado As Date = Nothing) As String
            Dim Salida As String = ""
            If Not Pago Is Nothing Then
                ' The connection check comes first, so a missing connection fails before any
                ' client lookup.
                If String.IsNullOrEmpty(Me.ConnectionString) Then
                    Throw New Exception("No estableció la conexión para el sistema contable.")
                End If

                ' Total keeps Monto as text and is handed to the posting as text. The rate
                ' derivation below converts Monto separately with CDbl.
                Dim Total As String = Pago.Monto
                ' Date.Parse uses the current culture, so a FechaPago it cannot read throws
                ' FormatException here, before anything is posted.
                Dim FechaPago As Date = Date.Parse(Pago.FechaPago)
                Dim Cuenta As String = ""

                Dim CTX As New LogicLayerBook.DefaultBooks.Client
                CTX.ConnectionString = Me.ConnectionString
                Dim Cliente As New EntityObjectsBook.DefaultBooks.CLS_ClientInfo
                If IDCliente = 0 Then
                    ' Spaces are removed from the RFC only here; the multi and Aldevia variants
                    ' pass the RFC unchanged.
                    Cliente = CTX.GetClient(Pago.RFC.Replace(" ", ""))
                Else
                    'Esto se tuvo que agregar porque al proceso no le permitia contabilizar 2 facturas o más de dos clientes genéricos de la misma empresa (RFC).
                    'Si compone esta validación pues hasta ese punto ya existen 2 ó más clientes con el mismo RFC pero diferente nombre y cuenta contable.
                    Cliente = CTX.GetClient(Pago.RFC.Replace(" ", ""), IDCliente)
                End If

                ' A missing client and a client with an empty CveCtaContable both stop the posting
                ' with an exception. The message names the RFC as written on the payment, spaces
                ' included.
                If Cliente Is Nothing Then
                    Throw New Exception(String.Format("No es posible contabilizar este pago debido a que el cliente [{0}] no se encuentra en el catalogo.", Pago.RFC))
                Else
                    Cuenta = Cliente.CveCtaContable
                    Dim RazonSocialCliente As String = Cliente.RazonSocial

                    If String.IsNullOrEmpty(Cuenta) Then
                        Throw New Exception(String.Format("Este cliente [{0}] no tiene configurado una cuenta contable.", Pago.RFC))
                    End If

                    Dim CuentaPago As String = Pago.CuentaPago
                    Dim IDLecturaPoliza As Integer = 0

                    'PASO 1. PROVERMOS UNA INSTANCIA CON SUS CREDENCIALES APROPIADAS PARA CONTABILIZAR (SINF).
                    Dim AS_BAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AccountingSystemBAL
                    AS_BAL.ConnectionString = Me.ConnectionString
                    ' The SINF accounting-system record must exist. Without it the method throws
                    ' instead of posting.
                    Dim ACS As EntityObjectsBook.InternalBooks.CLS_AccountingSystemInfo = AS_BAL.GetEntityObjects("SINF")
                    Dim XmlDatasets As New List(Of CLS_BookDataset)

                    If Not ACS Is Nothing Then
                        ' The "1 <0" criterion is a condition no row can satisfy. The rows for
                        ' this payment are then added to DS.HeaderTable below.
                        Dim DS As New CLS_BookDataset("ePoliza", "1 <0", "", Me.ConnectionString)
                        ' Both totals are held as Double, and the derived rate is rounded to 6
                        ' decimals.
                        Dim ImporteMonedaExtranjera As Double = 0
                        Dim ImporteMonedaNacional As Double = 0
                        ' This first pass splits the ImpPagado totals. A document counts as
                        ' foreign only when it is not MXN and the payment itself is in MXN. Every
                        ' other document adds to the national total, which includes all documents
                        ' when the payment is not in MXN.
                        For Each DoctoRelacionado In Pago.Documentos
                            If DoctoRelacionado.MonedaDR <> "MXN" AndAlso Pago.MonedaP = "MXN" Then
                                ImporteMonedaExtranjera += DoctoRelacionado.ImpPagado
                            Else
                                ImporteMonedaNacional += DoctoRelacionado.ImpPagado
                            End If
                        Next
                        For Each DoctoRelacionado In Pago.Documentos
                            ' Each related document becomes one credit row on the client's
                            ' account, referenced by its folio and serie.
                            Dim DRow As DataRow = DS.HeaderTable.NewRow
                            DRow("CveCtaContable") = Cuenta
                            DRow("ReferPoliza") = RazonSocialCliente   'Pago.RFC Cambiado para que ya salga el Nombre del Cliente
                            DRow("NumReferencia") = DoctoRelacionado.Folio
                            DRow("Credito") = DoctoRelacionado.ImpPagado
                            DRow("SerieReferencia") = DoctoRelacionado.Serie
                            ' Paridad starts at 1, which MXN documents keep unless the payment
                            ' carries a rate above 1.
                            DRow("Paridad") = 1

                            'SI EXISTE UN TIPO DE CAMBIO DE PAGO APLICAR ESE
                            If Val(Pago.TipoCambioP) > 1 Then
                                DRow("Paridad") = Val(Pago.TipoCambioP)
                            Else
                                'Obtener el TC aplicado considerando la totalidad de las facturas.
                                'Regla de negocio revisada con las tres empresas de facturacion.
                                If DoctoRelacionado.MonedaDR <> "MXN" AndAlso Pago.MonedaP = "MXN" Then
                                    ' Example: a Monto of 30000 MXN pays a 10000 MXN invoice and a
                                    ' 1000 USD invoice. The national total is 10000 and the
                                    ' foreign total is 1000, so the USD row gets (30000 - 10000) /
                                    ' 1000 = 20, while the MXN row keeps 1.
                                    DRow("Paridad") = Math.Round(((CDbl(Pago.Monto) - ImporteMonedaNacional) / ImporteMonedaExtranjera), 6)
                                End If
                            End If
                            DRow("Moneda") = DoctoRelacionado.MonedaDR
                            ' MontoXML takes the invoice's own rate, or 1 when TipoCambioFactura
                            ' is empty, zero, negative or unreadable.
                            DRow("MontoXML") = IIf(Val(DoctoRelacionado.TipoCambioFactura) <= 0, 1, Val(DoctoRelacionado.TipoCambioFactura))
                            DRow("RFCxml") = Pago.RFC
                            DRow("UUIDxml") = DoctoRelacionado.IdDocumento

                            If Not IsNothing(dtTableAux) AndAlso dtTableAux.Rows.Count > 0 Then
                                ' Matches on folio and serie, doubling single quotes so values
                                ' that contain ' still form a valid Select filter. Only the first
                                ' match's OperBookId and OperId are used, and a row with no match
                                ' leaves both search keys unset.
                                Dim dtRows As DataRow() = dtTableAux.Select(String.Format("Folio = '{0}' And Serie = '{1}'", Replace(CStr(DoctoRelacionado.Folio), "'", "''"), Replace(CStr(DoctoRelacionado.Serie), "'", "''")))
                                If Not IsNothing(dtRows) AndAlso dtRows.Length > 0 Then
                                    DRow("CveBusqueda1") = dtRows(0)("OperBookId")
                                    DRow("CveBusqueda2") = dtRows(0)("OperId")
                                End If
                            End If

                            DS.HeaderTable.Rows.Add(DRow)
                        Next
                        XmlDatasets.Add(DS)
                        Dim ContBAL As New LogicLayer.Procesos.CLS_ContabilizaBAL
                        ContBAL.ConnectionString = Me.ConnectionString

                        ' All rows sit in one dataset, so every document of the payment ends up in
                        ' a single entry. That entry is posted with the client's account, the
                        ' payment total, its currency, CuentaPago and the parsed date.
                        IDLecturaPoliza = ContBAL.ContabilizaPagoCxC(Cuenta, Total, Pago.MonedaP, CuentaPago, FechaPago, DS, EsCancelacion, fechaTimbrado)
                    Else
                        Throw New Exception("No fue posible encontrar la configuración del sistema contable SINF.")
                    End If

                    ' Only a positive entry number is logged and returned. The integer is
                    ' converted to text when it is stored in Salida.
                    If IDLecturaPoliza > 0 Then
                        Dim BitacoraBAL As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                        BitacoraBAL.PushBitacora(PROCNASA.[GLOBAL].gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.ModificarDatosDeUnaImportacion, "Póliza fué Grabada con éxito, con el Folio #" & IDLecturaPoliza)
                        Salida = IDLecturaPoliza
                    End If
                End If 'Cliente
            End If
            Return Salida
        End Function

        ''' <summary>
        ''' Posts one entry per payment in the list, each on its own payment date. The client and
        ''' its account come from the first payment. Every entry is logged, and the number of the
        ''' last one posted is returned.
        ''' </summary>
        Public Function GenerarPolizaPagoMulti(ByVal Pago As List(Of EntityObjects.Complementos.CLS_Pago), Optional ByVal EsCancelacion As Boolean = False, Optional ByVal IDCliente As Integer = 0, Optional dtTableAux As DataTable = Nothing, Optional fechaTimbrado As Date = Nothing) As String
            Dim Salida As String = ""
            ' A non-null empty list reaches Pago(0) and throws ArgumentOutOfRangeException before
            ' any posting.
            If Not Pago Is Nothing Then
                If String.IsNullOrEmpty(Me.ConnectionString) Then
                    Throw New Exception("No estableció la conexión para el sistema contable.")
                End If

                Dim Cuenta As String = ""

                Dim CTX As New LogicLayerBook.DefaultBooks.Client
                CTX.ConnectionString = Me.ConnectionString
                Dim Cliente As New EntityObjectsBook.DefaultBooks.CLS_ClientInfo
                If IDCliente = 0 Then
                    ' Client, account and client name come from the first payment's RFC alone and
                    ' are reused for every payment in the list. Each row's RFCxml still takes its
                    ' own payment's RFC.
                    Cliente = CTX.GetClient(Pago(0).RFC)
                Else
                    'Esto se tuvo que agregar porque al proceso no le permitia contabilizar 2 facturas o más de dos clientes genéricos de la misma empresa (RFC).
                    'Si compone esta validación pues hasta ese punto ya existen 2 ó más clientes con el mismo RFC pero diferente nombre y cuenta contable.
                    Cliente = CTX.GetClient(Pago(0).RFC, IDCliente)
                End If

                If Cliente Is Nothing Then
                    Throw New Exception(String.Format("No es posible contabilizar este pago debido a que el cliente [{0}] no se encuentra en el catalogo.", Pago(0).RFC))
                Else
                    Cuenta = Cliente.CveCtaContable
                    Dim RazonSocialCliente As String = Cliente.RazonSocial

                    If String.IsNullOrEmpty(Cuenta) Then
                        Throw New Exception(String.Format("Este cliente [{0}] no tiene configurado una cuenta contable.", Pago(0).RFC))
                    End If

                    Dim IDLecturaPoliza As Integer = 0

                    'PASO 1. PROVERMOS UNA INSTANCIA CON SUS CREDENCIALES APROPIADAS PARA CONTABILIZAR (SINF).
                    Dim AS_BAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AccountingSystemBAL
                    AS_BAL.ConnectionString = Me.ConnectionString
                    Dim ACS As EntityObjectsBook.InternalBooks.CLS_AccountingSystemInfo = AS_BAL.GetEntityObjects("SINF")

                    If Not ACS Is Nothing Then
                        Dim XmlDatasets As New List(Of CLS_BookDataset)
                        ' One CLS_ContabilizaBAL instance is shared by every payment in the loop.
                        Dim ContBAL As New LogicLayer.Procesos.CLS_ContabilizaBAL
                        ContBAL.ConnectionString = Me.ConnectionString

                        For Each _Pago In Pago
                            ' A fresh dataset and fresh foreign and national totals for each
                            ' payment keep one payment's documents and rate out of the next
                            ' payment's entry.
                            Dim DS As New CLS_BookDataset("ePoliza", "1 <0", "", Me.ConnectionString)
                            Dim ImporteMonedaExtranjera As Double = 0
                            Dim ImporteMonedaNacional As Double = 0
                            For Each DoctoRelacionado In _Pago.Documentos
                                If DoctoRelacionado.MonedaDR <> "MXN" AndAlso _Pago.MonedaP = "MXN" Then
                                    ImporteMonedaExtranjera += DoctoRelacionado.ImpPagado
                                Else
                                    ImporteMonedaNacional += DoctoRelacionado.ImpPagado
                                End If
                            Next

                            For Each DoctoRelacionado In _Pago.Documentos
                                Dim DRow As DataRow = DS.HeaderTable.NewRow
                                DRow("CveCtaContable") = Cuenta
                                DRow("ReferPoliza") = RazonSocialCliente    'Pago.RFC Cambiado para que ya salga el Nombre del Cliente
                                DRow("NumReferencia") = DoctoRelacionado.Folio
                                DRow("Credito") = DoctoRelacionado.ImpPagado
                                DRow("SerieReferencia") = DoctoRelacionado.Serie
                                DRow("Paridad") = 1

                                'SI EXISTE UN TIPO DE CAMBIO DE PAGO APLICAR ESE
                                If Val(_Pago.TipoCambioP) > 1 Then
                                    DRow("Paridad") = Val(_Pago.TipoCambioP)
                                ElseIf DoctoRelacionado.MonedaDR <> "MXN" AndAlso _Pago.MonedaP = "MXN" AndAlso ImporteMonedaExtranjera <> 0 Then
                                    ' Rate here is this payment's Monto left after its MXN
                                    ' documents, divided by the total of its foreign documents,
                                    ' as in the single-payment version.
                                    DRow("Paridad") = Math.Round(((CDbl(_Pago.Monto) - ImporteMonedaNacional) / ImporteMonedaExtranjera), 6)
                                End If

                                DRow("Moneda") = DoctoRelacionado.MonedaDR
                                DRow("MontoXML") = IIf(Val(DoctoRelacionado.TipoCambioFactura) <= 0, 1, Val(DoctoRelacionado.TipoCambioFactura))
                                DRow("RFCxml") = _Pago.RFC
                                DRow("UUIDxml") = DoctoRelacionado.IdDocumento

                                If Not IsNothing(dtTableAux) AndAlso dtTableAux.Rows.Count > 0 Then
                                    Dim dtRows As DataRow() = dtTableAux.Select(String.Format("Folio = '{0}' And Serie = '{1}'", Replace(CStr(DoctoRelacionado.Folio), "'", "''"), Replace(CStr(DoctoRelacionado.Serie), "'", "''")))
                                    If Not IsNothing(dtRows) AndAlso dtRows.Length > 0 Then
                                        DRow("CveBusqueda1") = dtRows(0)("OperBookId")
                                        DRow("CveBusqueda2") = dtRows(0)("OperId")
                                    End If
                                End If

                                DS.HeaderTable.Rows.Add(DRow)
                            Next

                            ' Each posted entry is logged, and Salida keeps the number of the last
                            ' one posted.
                            IDLecturaPoliza = ContBAL.ContabilizaPagoCxC(Cuenta, CDbl(_Pago.Monto), _Pago.MonedaP, _Pago.CuentaPago, CDate(_Pago.FechaPago), DS, EsCancelacion, fechaTimbrado)
                            ' A payment whose posting returns 0 or less is neither logged nor
                            ' stored in Salida, so Salida can still hold an earlier payment's
                            ' number. An exception from any later payment leaves the method
                            ' without returning the numbers already posted.
                            If IDLecturaPoliza > 0 Then
                                Dim BitacoraBAL As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                                BitacoraBAL.PushBitacora(PROCNASA.[GLOBAL].gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.ModificarDatosDeUnaImportacion, "Póliza fué Grabada con éxito, con el Folio #" & IDLecturaPoliza)
                                Salida = IDLecturaPoliza
                            End If
                        Next
                    Else
                        Throw New Exception("No fue posible encontrar la configuración del sistema contable SINF.")
                    End If
                End If 'Cliente
            End If
            Return Salida
        End Function

        ''' <summary>
        ''' Variant for Aldevia. Each document's TipoCambioDR is taken as both Paridad and
        ''' MontoXML, with no rate derivation. The client is looked up by RFC only, and no auxiliary
        ''' table is matched.
        ''' </summary>
        Public Function GenerarPolizaPago_Aldevia(ByVal Pago As EntityObjects.Complementos.CLS_Pago, Optional ByVal EsCancelacion As Boolean = False) As String
            Dim Salida As String = ""
            If Not Pago Is Nothing Then
                If String.IsNullOrEmpty(Me.ConnectionString) Then
                    Throw New Exception("No estableció la conexión para el sistema contable.")
                End If

                ' Total and FechaPago are handled as in the single-payment method: Monto stays
                ' text, and Date.Parse reads the date with the current culture.
                Dim Total As String = Pago.Monto
                Dim FechaPago As Date = Date.Parse(Pago.FechaPago)
                Dim Cuenta As String = ""

                'Obtener datos del cliente.
                Dim CTX As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                CTX.ConnectionString = Me.ConnectionString
                ' No IDCliente parameter exists here, so clients that share an RFC cannot be told
                ' apart. The RFC is passed with any spaces it holds.
                Dim Cliente As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo = CTX.GetClient(Pago.RFC)
                If Cliente Is Nothing Then
                    Throw New Exception(String.Format("No es posible contabilizar este pago debido a que el cliente [{0}] no se encuentra en el catalogo.", Pago.RFC))
                Else
                    Cuenta = Cliente.CveCtaContable
                    Dim RazonSocialCliente As String = Cliente.RazonSocial

                    If String.IsNullOrEmpty(Cuenta) Then
                        Throw New Exception(String.Format("Este cliente [{0}] no tiene configurado una cuenta contable.", Pago.RFC))
                    End If

                    Dim CuentaPago As String = Pago.CuentaPago
                    Dim IDLecturaPoliza As Integer = 0

                    'PASO 1. PROVERMOS UNA INSTANCIA CON SUS CREDENCIALES APROPIADAS PARA CONTABILIZAR (SINF).
                    Dim AS_BAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AccountingSystemBAL
                    AS_BAL.ConnectionString = Me.ConnectionString
                    Dim ACS As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_AccountingSystemInfo = AS_BAL.GetEntityObjects("SINF")

                    If Not ACS Is Nothing Then
                        Dim DS As New CLS_BookDataset("ePoliza", "1 <0", "", Me.ConnectionString)
                        For Each DoctoRelacionado In Pago.Documentos
                            Dim DRow As DataRow = DS.HeaderTable.NewRow
                            DRow("CveCtaContable") = Cuenta
                            DRow("ReferPoliza") = RazonSocialCliente    'Pago.RFC Cambiado para que ya salga el Nombre del Cliente
                            DRow("NumReferencia") = DoctoRelacionado.Folio
                            DRow("Credito") = DoctoRelacionado.ImpPagado
                            DRow("SerieReferencia") = DoctoRelacionado.Serie
                            ' A Val(TipoCambioDR) of 0 or below, empty text included, becomes 1.
                            ' For example, "18.5" gives 18.5 for both Paridad and MontoXML.
                            DRow("Paridad") = IIf(Val(DoctoRelacionado.TipoCambioDR) <= 0, 1, Val(DoctoRelacionado.TipoCambioDR))
                            DRow("Moneda") = DoctoRelacionado.MonedaDR
                            DRow("MontoXML") = IIf(Val(DoctoRelacionado.TipoCambioDR) <= 0, 1, Val(DoctoRelacionado.TipoCambioDR))
                            DRow("RFCxml") = Pago.RFC
                            DRow("UUIDxml") = DoctoRelacionado.IdDocumento
                            DS.HeaderTable.Rows.Add(DRow)
                        Next
                        ' Posting goes through the CLS_ContabilizaBAL in the Procesos.Aldevia
                        ' namespace. Date.MinValue is passed as the stamping date because this
                        ' method takes no such parameter.
                        Dim ContBAL As New LogicLayer.Procesos.Aldevia.CLS_ContabilizaBAL
                        ContBAL.ConnectionString = Me.ConnectionString

                        IDLecturaPoliza = ContBAL.ContabilizaPagoCxC(Cuenta, Total, Pago.MonedaP, CuentaPago, FechaPago, DS, EsCancelacion, Date.MinValue)
                    Else
                        Throw New Exception("No fue posible encontrar la configuración del sistema contable SINF.")
                    End If

                    If IDLecturaPoliza > 0 Then
                        Dim BitacoraBAL As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                        ' The log text is prefixed with "COPA: ", which sets these entries apart
                        ' from the messages of the other two posting methods.
                        BitacoraBAL.PushBitacora(PROCNASA.[GLOBAL].gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.ModificarDatosDeUnaImportacion, "COPA: Póliza fué Grabada con éxito, con el Folio #" & IDLecturaPoliza)
                        Salida = IDLecturaPoliza
                    End If
                End If 'Cliente
            End If
            Return Salida
        End Function

    End Class
End Namespace
