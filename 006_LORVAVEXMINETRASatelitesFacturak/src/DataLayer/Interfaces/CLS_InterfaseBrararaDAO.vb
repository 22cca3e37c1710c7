' Reads receipts and their line items from each configured Access database, turns each new receipt
' into an invoice operation and inserts it, then stores that receipt's folio as the
' configuration's LastFolio. ImportDocuments drives the flow. GetConfigurations loads the
' configuration rows through GetEntityObject, and ImportDocuments caches them in m_Configurations.
' GetHeaderScript and GetDetailScript build the Access queries, and UpdateLastFolio writes the new
' folio back to the book's header table. Because the header query filters on LastFolio, each run
' picks up only receipts beyond the last stored folio. Any error is printed to the console and
' rethrown with the failing method's name, which ends the whole run.
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports System.Text
Namespace DataLayer.Interfaces
''' <summary>
''' Imports receipts from an Access database into invoice operations, once per configuration row
''' held in the header table of the InterfaseBrararaCfg book. Each configuration carries the company
''' id, the database path, the default series, the query mode and the last folio already imported.
''' </summary>
Public Class CLS_InterfaseBrararaDAO
    Inherits CLS_GenericSQLInterfaseDAO

    ''' <summary>
    ''' Libro capaz de gestionar la configuracion de la empresa a utilizar 
    ''' para generar un documento en minetra, utilizando los datos del 
    ''' nuevo documento a importar.
    ''' </summary>
    Public Const BookName = "InterfaseBrararaCfg"

    ''' <summary>
    ''' Se encarga de validar todas las empresas y posteriormente tomar los datos de los documentos,
    ''' para deszpues importarlos hacia Minetra.
    ''' </summary>
    Public Sub ImportDocuments()
        Try

            ' When the list is already cached, it is reused. A second run on the same instance
            ' therefore starts from the LastFolio values set in memory by the previous run, not
            ' from values re-read from the table.
            m_Configurations = Me.GetConfigurations
            If m_Configurations IsNot Nothing AndAlso m_Configurations.Count > 0 Then
                For Each interfaceConfg As CLS_InterfaseBrararaInfo In m_Configurations
                    ' A configuration without a positive Id stops the whole import through the
                    ' exception below, so configurations later in the list are not processed
                    ' either.
                    If interfaceConfg IsNot Nothing AndAlso interfaceConfg.Id > 0 Then
                        ' Each configuration names its own Access file through DatabasePath, and
                        ' every query for that configuration uses this connection.
                        Dim connectionString As String = DataAccess.MSAccess.AccessConnectionString(interfaceConfg.DatabasePath, "")
                        ' The header query returns only receipts whose folio is greater than
                        ' LastFolio, sorted by the numeric folio. Each insert below moves LastFolio
                        ' forward in that order.
                        Dim _headers As DataTable = DataAccess.MSAccess.ExecuteDataTable(connectionString, Me.GetHeaderScript(interfaceConfg), 0, 0)

                        ' When there are no new receipts, nothing is inserted and LastFolio keeps
                        ' its value.
                        If _headers IsNot Nothing AndAlso _headers.Rows.Count > 0 Then
                            For Each _row As DataRow In _headers.Rows
                                ' The query turns a null or empty FolioRecibo into 0, so those
                                ' receipts are skipped here. The positive check also ensures that
                                ' UpdateLastFolio's rule of LastFolio > 0 holds for every folio
                                ' written below.
                                If Not IsDBNull(_row.Item("NoDeControl")) AndAlso IsNumeric(_row.Item("NoDeControl")) AndAlso CInt(_row.Item("NoDeControl")) > 0 Then

                                    ' Line items are fetched by NoDeRemision, which the query
                                    ' takes from cveRecibo, and not by the folio. GetDetailScript
                                    ' takes an Integer, so the value is converted on the call.
                                    Dim _details As DataTable = DataAccess.MSAccess.ExecuteDataTable(connectionString, Me.GetDetailScript(_row.Item("NoDeRemision")), 0, 0)


                                    ' A receipt with no line items is neither inserted nor used to
                                    ' move LastFolio. Once a later receipt in the same batch is
                                    ' inserted, LastFolio passes it and the header query will not
                                    ' return it again.
                                    If _details IsNot Nothing AndAlso _details.Rows.Count > 0 Then
                                        Dim op As New CLS_InterfaseGenericOperationInfo
                                        With op

                                            ' Both query modes send constants for TipoDocumento
                                            ' ('F'), NoFactura ('0'), ClaveSucursal ('1') and the
                                            ' payment texts, so these fields come out the same for
                                            ' every receipt.
                                            .TipoComprobante.Descripcion = _row.Item("TipoDocumento").ToString.Trim
                                            .FolioNumber = _row.Item("NoFactura").ToString.Trim()
                                            ' The series comes from the configuration; the query's
                                            ' own Serie column is never read.
                                            .FolioSerie = interfaceConfg.DefaultSerie
                                            ' The query always sends '1' here, so the branch Id
                                            ' becomes 1.
                                            .Sucursal.Id = CInt(_row.Item("ClaveSucursal").ToString.Trim())

                                            .FormaPago = _row.Item("FormaDePago").ToString.Trim()
                                            .CondicionesPago = _row.Item("CondicionesDePago").ToString.Trim()
                                            .MetodoPago = _row.Item("MetodoDePago").ToString.Trim()

                                            .MotivoDescuento = _row.Item("MotivoDeDescuento").ToString.Trim()
                                            .Moneda = _row.Item("Moneda").ToString.Trim()
                                            ' Numeric columns go through ToString before CDec. A
                                            ' DBNull becomes an empty string, and CDec of an empty
                                            ' string throws, which aborts the entire import.
                                            .Paridad = CDec(_row.Item("TipoDeCambio").ToString.Trim())
                                            .NumeroControl = _row.Item("NoDeControl").ToString.Trim()
                                            .NumeroOrden = _row.Item("NoDeOrden").ToString.Trim()

                                            .NumeroRemision = _row.Item("NoDeRemision").ToString.Trim

                                            .Receptor.ClaveCliente = _row.Item("ReceptorClave").ToString.Trim
                                            .Receptor.Rfc = _row.Item("ReceptorRFC").ToString.Trim
                                            .Receptor.NombreComercial = _row.Item("ReceptorNombreComercial").ToString.Trim
                                            .Receptor.RazonSocial = _row.Item("ReceptorRazonSocial").ToString.Trim()
                                            .Receptor.DomicilioFical.Calle = _row.Item("ReceptorCalle").ToString.Trim()
                                            .Receptor.DomicilioFical.noExterior = _row.Item("ReceptorNoExterior").ToString.Trim()
                                            .Receptor.DomicilioFical.noInterior = _row.Item("ReceptorNoInterior").ToString.Trim()
                                            .Receptor.DomicilioFical.Referencia = _row.Item("ReceptorReferencia").ToString.Trim()
                                            .Receptor.DomicilioFical.Colonia = _row.Item("ReceptorColonia").ToString.Trim()
                                            .Receptor.DomicilioFical.Localidad = _row.Item("ReceptorLocalidad").ToString.Trim()
                                            .Receptor.DomicilioFical.Municipio = _row.Item("ReceptorMunicipio").ToString.Trim()
                                            .Receptor.DomicilioFical.Estado = _row.Item("ReceptorEstado").ToString.Trim()
                                            .Receptor.DomicilioFical.Pais = _row.Item("ReceptorPais").ToString.Trim()
                                            .Receptor.DomicilioFical.CodigoPostal = _row.Item("ReceptorCodigoPostal").ToString.Trim()
                                            .Receptor.Email = _row.Item("ReceptorEmail").ToString.Trim()

                                            .EntregarA.NombreComercial = _row.Item("ReceptorEntregaANombre").ToString.Trim
                                            .EntregarA.RazonSocial = _row.Item("ReceptorEntregaARazonSocial").ToString.Trim
                                            .EntregarA.DomicilioFical.Calle = _row.Item("ReceptorEntregaADireccion").ToString.Trim
                                            .EntregarA.DomicilioFical.Estado = _row.Item("ReceptorEntregaAEstado").ToString.Trim

                                            ' Subtotal is Recibos.Importe. DescuentoImporte is
                                            ' Recibos.Descuento with its sign flipped, so a
                                            ' Descuento of -50 gives a DescuentoImporte of 50.
                                            .Subtotal = CDec(_row.Item("Subtotal").ToString.Trim())
                                            .DescuentoPorciento = CDec(_row.Item("DescuentoPorcentaje").ToString.Trim())
                                            .DescuentoImporte = CDec(_row.Item("DescuentoImporte").ToString.Trim())

                                            .IvaRetenido = CDec(_row.Item("IvaRetenido").ToString.Trim())
                                            .IsrRetenido = CDec(_row.Item("IsrRetenido").ToString.Trim())

                                            ' The query computes IvaPorcentaje as round(iva /
                                            ' Importe * 100): an iva of 160 over an Importe of
                                            ' 1000 gives 16, and zero or negative iva gives 0.
                                            ' IvaImporte is iva plus IvaDescuento.
                                            .TasaIva = CDec(_row.Item("IvaPorcentaje").ToString.Trim())
                                            .TotalIva = CDec(_row.Item("IvaImporte").ToString.Trim())

                                            .ISHPorciento = CDec(_row.Item("ISHPorcentaje").ToString.Trim)
                                            .ISHImporte = CDec(_row.Item("ISHImporte").ToString.Trim)

                                            ' TotalFactura is Total + Descuento + IvaDescuento as
                                            ' computed in the query. For example, Total 1060 with
                                            ' Descuento -50 and IvaDescuento 8 gives 1018.
                                            .TotalImporte = CDec(_row.Item("TotalFactura").ToString.Trim)
                                            ' Estatus is 'C' when the receipt has a cancelling
                                            ' user (CveUsuarioCancela > 0), and empty otherwise.
                                            .Estatus = _row.Item("Estatus").ToString.Trim
                                            .Observaciones1 = _row.Item("Observaciones1").ToString.Trim
                                            .Observaciones2 = _row.Item("Observaciones2").ToString.Trim
                                            .Observaciones3 = _row.Item("Observaciones3").ToString.Trim
                                            .Observaciones4 = _row.Item("Observaciones4").ToString.Trim
                                            .Observaciones5 = _row.Item("Observaciones5").ToString.Trim

                                            .ExtraNumerico1 = CDec(_row.Item("ExtraNumerico1").ToString.Trim)
                                            .ExtraNumerico2 = CDec(_row.Item("ExtraNumerico2").ToString.Trim)
                                            .ExtraNumerico3 = CDec(_row.Item("ExtraNumerico3").ToString.Trim)
                                            .ExtraNumerico4 = CDec(_row.Item("ExtraNumerico4").ToString.Trim)
                                            .ExtraNumerico5 = CDec(_row.Item("ExtraNumerico5").ToString.Trim)

                                            ' The query always sends 1, and CBool reads the string
                                            ' '1' as True.
                                            .esEditable = CBool(_row.Item("EsEditable").ToString.Trim)
                                            .IepsPorciento = CDec(_row.Item("IepsPorcentaje").ToString.Trim)
                                            .IepsImporte = CDec(_row.Item("IepsImporte").ToString.Trim)

                                            ' Each detail row becomes one line item, added in the
                                            ' order the detail query returns the rows.
                                            For Each _detail As DataRow In _details.Rows
                                                Dim partida As New CLS_OperacionDetalleInfo
                                                With partida
                                                    ' Cantidad is always 1, and both ValorUnitario and
                                                    ' Importe equal ImportePartida, so quantity times
                                                    ' unit price matches the line amount.
                                                    .Cantidad = CDec(_detail.Item("Cantidad").ToString.Trim())
                                                    .Unidades = _detail.Item("Unidad").ToString.Trim
                                                    .Identificacion = _detail.Item("NoIdentificacion").ToString.Trim
                                                    .Codigo = _detail.Item("Codigo").ToString.Trim
                                                    .Descripcion = _detail.Item("Descripcion").ToString.Trim()
                                                    .ValorUnitario = CDec(_detail.Item("ValorUnitario").ToString.Trim())
                                                    .DescuentoPorciento = CDec(_detail.Item("DescuentoPorcentaje").ToString.Trim())
                                                    .DescuentoImporte = CDec(_detail.Item("DescuentoImporte").ToString.Trim())
                                                    .IvaPorciento = CDec(_detail.Item("IvaPorcentaje").ToString.Trim())
                                                    .IvaImporte = CDec(_detail.Item("IvaImporte").ToString.Trim())
                                                    .Importe = CDec(_detail.Item("Importe").ToString.Trim())
                                                    .Observaciones = _detail.Item("Observacion").ToString.Trim
                                                    .Pedimento = _detail.Item("Pedimento").ToString.Trim
                                                    .FhaPedimento = _detail.Item("FechaDePedimento").ToString.Trim
                                                    .AduanaPedimento = _detail.Item("Aduana").ToString.Trim

                                                    ' The detail query sends IEPS values as 0, matching
                                                    ' the zero IEPS totals in the header.
                                                    .IepsPorcentaje = CDec(_detail.Item("IepsPorcentaje").ToString.Trim)
                                                    .IepsImporte = CDec(_detail.Item("IepsImporte").ToString.Trim)

                                                    .Observaciones2 = _detail.Item("Observacion2").ToString.Trim
                                                    .Observaciones3 = _detail.Item("Observacion3").ToString.Trim
                                                    .Observaciones4 = _detail.Item("Observacion4").ToString.Trim
                                                    .Observaciones5 = _detail.Item("Observacion5").ToString.Trim

                                                    .ExtraNumerico1 = CDec(_detail.Item("ExtraNumerico1").ToString.Trim)
                                                    .ExtraNumerico2 = CDec(_detail.Item("ExtraNumerico2").ToString.Trim)
                                                    .ExtraNumerico3 = CDec(_detail.Item("ExtraNumerico3").ToString.Trim)
                                                    .ExtraNumerico4 = CDec(_detail.Item("ExtraNumerico4").ToString.Trim)
                                                    .ExtraNumerico5 = CDec(_detail.Item("ExtraNumerico5").ToString.Trim)
                                                End With
                                                ' Here .Detalle resolves to op, the outer With
                                                ' target, because partida's With block has already
                                                ' ended.
                                                .Detalle.Add(partida)
                                            Next

                                        End With
                                        ' Insert runs before the folio update. If Insert throws,
                                        ' LastFolio keeps its previous value and the next run
                                        ' reads this receipt again.
                                        Me.Insert(op)

                                        'Actualizamos el ultimo folio. 
                                        interfaceConfg.LastFolio = CLng(_row.Item("NoDeControl").ToString.Trim)
                                        ' interfaceConfg is the same object held in
                                        ' m_Configurations, so a later ImportDocuments call on
                                        ' this instance starts from the new folio without
                                        ' re-reading the table.
                                        Me.UpdateLastFolio(interfaceConfg)
                                    End If

                                End If
                            Next

                        End If

                    Else
                        ' This is raised inside the Try, so the Catch below wraps it with the
                        ' method name like any other failure.
                        Throw New Exception("No tengo la configuracion general de la interfaz de brarara.")
                    End If
                Next
            End If

        Catch ex As Exception
            ' The new exception carries only the prefixed message; the original exception is not
            ' attached as its InnerException.
            Dim msg = String.Format("CLS_InterfaseBrararaDAO.ImportDocuments: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Sub
    ''' <summary>
    ''' Configuration cache that ImportDocuments fills through GetConfigurations. While it holds
    ''' items, GetConfigurations returns it instead of querying the book table.
    ''' </summary>
    Private m_Configurations As List(Of CLS_InterfaseBrararaInfo)


    ''' <summary>
    ''' Builds the Access (Jet SQL) header query. Both modes return the same column names that
    ''' ImportDocuments reads. Any mode other than Brarara1 or Brarara2 yields an empty string.
    ''' </summary>
    Private Function GetHeaderScript(m_InterfaseConfigurationInfo As CLS_InterfaseBrararaInfo)
        Dim sqlScript As New StringBuilder

        ' BrararaMode comes from the configuration row, cast from its stored integer in
        ' GetEntityObject.
        Select Case m_InterfaseConfigurationInfo.BrararaMode
            Case CLS_InterfaseBrararaInfo.eBrararaMode.Brarara1

                ' In Brarara1 the receiver comes from the contract tenant, and the address is
                ' resolved through colonia, town and state. The inner joins leave out receipts
                ' whose contract lacks any of these.
                sqlScript.AppendLine("Select 'F' as TipoDocumento, '0' as NoFactura,'A' as Serie, '1' as ClaveSucursal, 'PAGO EN UNA SOLA EXHIBICION' as FormaDePago, '.' as CondicionesDePago, '.' as MetodoDePago, '' as MotivoDeDescuento, IIF(CveUnidadMoneda =1,'MXN', 'USD') as Moneda, TipodeCambio as TipodeCambio, iif([FolioRecibo] is not null and FolioRecibo <> '', CLng(FolioRecibo), 0) as NoDeControl, '' as NoDeOrden, cveRecibo as NoDeRemision, Contrato.CveContrato as ReceptorClave,  Contrato.RFCInquilino as ReceptorRFC, Contrato.ApellidosInquilino+' '+Contrato.NombreInquilino as ReceptorNombreComercial, Contrato.ApellidosInquilino+' '+Contrato.NombreInquilino as ReceptorRazonSocial,  Contrato.DomicilioFiscal as ReceptorCalle, '.' as ReceptorNoExterior,' '  as ReceptorNoInterior, ' '  as ReceptorReferencia, Colonia.DescColonia as ReceptorColonia, ' '  as ReceptorLocalidad,  DescPoblacion as ReceptorMunicipio, Entidadfederativa.DescEntidadfederativa as ReceptorEstado, Entidadfederativa.Pais as ReceptorPais, Colonia.CodigoPostal as ReceptorCodigoPostal, ' ' as ReceptorEmail, ")
                sqlScript.AppendLine("' ' as ReceptorEntregaANombre,' ' as ReceptorEntregaARazonSocial,' ' as ReceptorEntregaADireccion,' ' as ReceptorEntregaAEstado, Recibos.Importe as Subtotal, 0 as DescuentoPorcentaje, (Recibos.Descuento*-1)  as DescuentoImporte, 0 as IepsPorcentaje, 0 as IepsImporte, 0 as IvaRetenido, 0 as IsrRetenido, 0 as ISHPorcentaje, 0 as ISHImporte, iif(Recibos.iva <= 0, 0 , round((Recibos.iva/Recibos.Importe*100))) as IvaPorcentaje, (Recibos.iva+ Recibos.IvaDescuento) as IvaImporte,  (Recibos.Total+Recibos.Descuento+ Recibos.IvaDescuento  ) as TotalFactura, (Iif(Recibos.CveUsuarioCancela > 0,'C','')) as Estatus, '' as Observaciones1, '' as Observaciones2, '' as Observaciones3, '' as Observaciones4, '' as Observaciones5, 0 as ExtraNumerico1, 0 as ExtraNumerico2, 0 as ExtraNumerico3, 0 as ExtraNumerico4, 0 as ExtraNumerico5, 1 as EsEditable, 0 as FacturakProcesado, 0 as FacturakFolio, '' as FacturakSerie,  '' as FacturakSerieFolio, '' as FacturakXML, '' as FacturakFileNameTXT, 0 as ERPProcesado, '' as FacturakFhaHoraCFD")
                ' Access SQL needs each additional join wrapped in parentheses, which is why the
                ' joins nest around Recibos.
                sqlScript.AppendLine("From ( ( ( Recibos")
                sqlScript.AppendLine("inner join Contrato on (Recibos.CveContrato = Contrato.CveContrato) )")
                sqlScript.AppendLine("inner join Colonia on (Contrato.CveColoniafiscal = Colonia.CveColonia) ) ")
                sqlScript.AppendLine("inner join Poblacion on (Colonia.CvePoblacion = Poblacion.CvePoblacion) )")
                sqlScript.AppendLine("inner join EntidadFederativa on (Poblacion.CveEntidadFederativa = EntidadFederativa.CveEntidadFederativa) ")
                ' The company id and LastFolio are formatted directly into the SQL text. With
                ' LastFolio 120, only receipts with folio 121 and higher are returned, and
                ' receipts with an empty folio (mapped to 0) never pass while LastFolio is 0 or
                ' more.
                sqlScript.AppendLine(String.Format("where CveEmpresa = {0} and iif([FolioRecibo] is not null and FolioRecibo <> '', CLng(FolioRecibo), 0) > {1}", m_InterfaseConfigurationInfo.IdEmpresa, m_InterfaseConfigurationInfo.LastFolio))
                ' Sorting by the same numeric folio expression makes the folios ascend row by row,
                ' so the last receipt inserted in a batch carries the highest folio written to
                ' LastFolio.
                sqlScript.AppendLine("order by iif([FolioRecibo] is not null and FolioRecibo <> '', CLng(FolioRecibo), 0)")

            Case CLS_InterfaseBrararaInfo.eBrararaMode.Brarara2

                ' In Brarara2 the receiver comes straight from Clientes, and the country is always
                ' 'Mexico'. Receipts whose client is missing from Clientes are left out by the
                ' inner join.
                sqlScript.AppendLine("Select 'F' as TipoDocumento, '0' as NoFactura,'A' as Serie, '1' as ClaveSucursal, 'PAGO EN UNA SOLA EXHIBICION' as FormaDePago, '.' as CondicionesDePago, '.' as MetodoDePago, '' as MotivoDeDescuento, IIF(Recibos.CveUnidadMoneda =1,'MXN', 'USD') as Moneda, TipodeCambio as TipodeCambio, iif([FolioRecibo] is not null and FolioRecibo <> '', CLng(FolioRecibo), 0) as NoDeControl, '' as NoDeOrden, cveRecibo as NoDeRemision, Clientes.CveCliente as ReceptorClave,  Clientes.RFC as ReceptorRFC, Clientes.NombreCliente+' '+Clientes.ApellidoCliente as ReceptorNombreComercial, Clientes.NombreCliente+' '+Clientes.ApellidoCliente as ReceptorRazonSocial,  Clientes.DireccionCliente as ReceptorCalle, '.' as ReceptorNoExterior,' '  as ReceptorNoInterior, ' '  as ReceptorReferencia, Clientes.ColoniaCliente as ReceptorColonia, ' '  as ReceptorLocalidad,  Clientes.PoblacionCliente as ReceptorMunicipio, Clientes.EstadoCliente as ReceptorEstado, 'Mexico' as ReceptorPais, Clientes.CP as ReceptorCodigoPostal, ' ' as ReceptorEmail, ")
                sqlScript.AppendLine("' ' as ReceptorEntregaANombre,' ' as ReceptorEntregaARazonSocial,' ' as ReceptorEntregaADireccion,' ' as ReceptorEntregaAEstado, Recibos.Importe as Subtotal, 0 as DescuentoPorcentaje, (Recibos.Descuento*-1)  as DescuentoImporte, 0 as IepsPorcentaje, 0 as IepsImporte, 0 as IvaRetenido, 0 as IsrRetenido, 0 as ISHPorcentaje, 0 as ISHImporte, iif(Recibos.iva <= 0, 0 , round((Recibos.iva/Recibos.Importe*100))) as IvaPorcentaje, (Recibos.iva+ Recibos.IvaDescuento) as IvaImporte,  (Recibos.Total+Recibos.Descuento+ Recibos.IvaDescuento  ) as TotalFactura, (Iif(Recibos.CveUsuarioCancela > 0,'C','')) as Estatus, '' as Observaciones1, '' as Observaciones2, '' as Observaciones3, '' as Observaciones4, '' as Observaciones5, 0 as ExtraNumerico1, 0 as ExtraNumerico2, 0 as ExtraNumerico3, 0 as ExtraNumerico4, 0 as ExtraNumerico5, 1 as EsEditable, 0 as FacturakProcesado, 0 as FacturakFolio, '' as FacturakSerie,  '' as FacturakSerieFolio, '' as FacturakXM, '' as FacturakFileNameTXT, 0 as ERPProcesado, '' as FacturakFhaHoraCFD")
                sqlScript.AppendLine("From Recibos")
                ' A single join needs no parentheses in Access SQL, unlike the nested joins of
                ' Brarara1.
                sqlScript.AppendLine("inner join Clientes on Recibos.CveCliente = Clientes.CveCliente")
                ' The filter matches Brarara1, so both modes advance LastFolio in the same way.
                sqlScript.AppendLine(String.Format("where CveEmpresa = {0} and iif([FolioRecibo] is not null and FolioRecibo <> '', CLng(FolioRecibo), 0) > {1}", m_InterfaseConfigurationInfo.IdEmpresa, m_InterfaseConfigurationInfo.LastFolio))
                sqlScript.AppendLine("order by iif([FolioRecibo] is not null and FolioRecibo <> '', CLng(FolioRecibo), 0)")

        End Select

        Return sqlScript.ToString()

    End Function

    ''' <summary>
    ''' Builds the Access query that returns a receipt's line items from PartidasRecibos, filtered
    ''' by the receipt key passed in. The IVA rate avoids division by zero: IvaPartida 16 over
    ''' ImportePartida 100 gives 16, and an ImportePartida of 0 gives 0. NoPartida and NumeroDeSerie
    ''' are selected, but ImportDocuments does not read them.
    ''' </summary>
    Private Function GetDetailScript(NoControl As Integer) As String
        Dim sqlScript As New StringBuilder
        sqlScript.AppendLine("Select CvePartidaRecibo as NoPartida, 1 as Cantidad, '.' as Unidad, CveConcepto as NoIdentificacion, CveConcepto as Codigo, DescripcionPartida as Descripcion, ImportePartida as ValorUnitario, 0 as DescuentoPorcentaje, 0 as DescuentoImporte, Iif(ImportePartida=0,0,round((IvaPartida/ImportePartida*100)))  as IvaPorcentaje, IvaPartida as IvaImporte, 0 as IepsPorcentaje, 0 as IepsImporte, ImportePartida as Importe, '' as NumeroDeSerie, '' as Pedimento, '' as FechaDePedimento, '' as Aduana, '' as Observacion")
        sqlScript.AppendLine(", '' as Observacion2, '' as Observacion3, '' as Observacion4, '' as Observacion5, 0 as ExtraNumerico1, 0 as ExtraNumerico2, 0 as ExtraNumerico3, 0 as ExtraNumerico4, 0 as ExtraNumerico5")
        sqlScript.AppendLine("From PartidasRecibos")
        sqlScript.AppendLine(String.Format("where CveRecibo = {0} ", NoControl))

        Return sqlScript.ToString()
    End Function


    ''' <summary>
    ''' Returns the num_doc of one header row with num_doc &gt; 0, or 0 when there is none. The
    ''' table name is looked up through Me.ConnectionString, but the batch itself runs on the system
    ''' connection string. Because there is no ORDER BY, the server decides which row top 1 returns.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Try
            Dim _bro As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim tableName As String = _bro.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(tableName) Then
                Dim sqlScript As New StringBuilder
                ' The if exists / else batch is SQL Server syntax, and it makes the scalar 0
                ' instead of an empty result when no row qualifies.
                sqlScript.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", tableName))
                sqlScript.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", tableName))
                sqlScript.AppendLine("else")
                sqlScript.AppendLine("select 0;")
                Return CInt(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sqlScript.ToString(), PROCNASA.[GLOBAL].CONFIG.SystemConnectionString))
            Else
                Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
            End If

        Catch ex As Exception
            Dim msg = String.Format("CLS_InterfaseBrararaDAO.GetDocumentId: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Maps one book header row to a configuration. Null values leave Id, IdEmpresa, LastFolio and
    ''' BrararaMode unset, while DatabasePath and DefaultSerie become empty strings. The series is
    ''' read from the column named DefaulSerie.
    ''' </summary>
    Public Function GetEntityObject(Row As DataRow) As CLS_InterfaseBrararaInfo
        Dim obj As New CLS_InterfaseBrararaInfo
        With obj
            If Not IsDBNull(Row.Item("num_doc")) Then .Id = CLng(Row.Item("num_doc"))
            If Not IsDBNull(Row.Item("IdEmpresa")) Then .IdEmpresa = CInt(Row.Item("IdEmpresa"))
            .DatabasePath = Row.Item("DatabasePath").ToString.Trim
            .DefaultSerie = Row.Item("DefaulSerie").ToString.Trim
            If Not IsDBNull(Row.Item("LastFolio")) Then .LastFolio = CLng(Row.Item("LastFolio"))
            ' A value that matches neither Brarara1 nor Brarara2 still casts, and GetHeaderScript
            ' then builds an empty query for it.
            If Not IsDBNull(Row.Item("BrararaMode")) Then .BrararaMode = CType(CInt(Row.Item("BrararaMode")), CLS_InterfaseBrararaInfo.eBrararaMode)
        End With
        Return obj
    End Function


    ''' <summary>
    ''' Returns the cached list while it holds any items; otherwise reads every header row with
    ''' num_doc &gt; 0. This method does not store its result in m_Configurations; ImportDocuments
    ''' does.
    ''' </summary>
    Public Function GetConfigurations() As List(Of CLS_InterfaseBrararaInfo)
        Try
            ' This preset return value is what the caller gets when the table has no qualifying
            ' rows, and ImportDocuments treats it as nothing to import.
            GetConfigurations = Nothing
            If m_Configurations Is Nothing OrElse m_Configurations.Count <= 0 Then
                Dim _bro As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim tableName As String = _bro.GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(tableName) Then
                    Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("select * from {0} where num_doc > 0;", tableName), Me.ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Dim objList As New List(Of CLS_InterfaseBrararaInfo)
                        For Each Row As DataRow In dt.Rows
                            objList.Add(Me.GetEntityObject(Row))
                        Next
                        Return objList
                    End If
                Else
                    ' A book without a header table is treated as an error rather than as an empty
                    ' configuration list.
                    Throw New Exception(String.Format("No encontre la tabla de encabezado del book {0}", BookName))
                End If

            Else
                Return m_Configurations
            End If

        Catch ex As Exception
            Dim msg = String.Format("CLS_InterfaseBrararaDAO.GetConfigurations: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Writes the configuration's LastFolio into the header row whose num_doc equals its Id, and
    ''' returns 1; every failure throws instead. The configuration check runs first. For example, Id
    ''' 3 with LastFolio 125 gives "update T set LastFolio = 125 where num_doc = 3;", where T is the
    ''' book's header table.
    ''' </summary>
    Public Function UpdateLastFolio(m_InterfaseConfigurationInfo As CLS_InterfaseBrararaInfo) As Integer
        If m_InterfaseConfigurationInfo Is Nothing OrElse m_InterfaseConfigurationInfo.Id <= 0 Then
            Throw New Exception("No ha completado la configuracion general de la interface de Brarara. Favor de entrar a configuracion de interface.")
        End If

        ' Folio 0 or below is rejected, so the stored LastFolio only ever takes positive values
        ' from this method.
        If Not m_InterfaseConfigurationInfo.LastFolio > 0 Then
            Throw New Exception("El ultimo folio al cual desea actualizar es invalido.")
        End If

        Dim _bro As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
        Dim tableName As String = _bro.GetHeaderTableName(BookName)

        If Not String.IsNullOrEmpty(tableName) Then
            Dim sqlScript As String = String.Format("update {0} set {1} = {2} where {3} = {4};", tableName, "LastFolio", m_InterfaseConfigurationInfo.LastFolio, "num_doc", m_InterfaseConfigurationInfo.Id)
            ' The update runs on the system connection string, while the table name was resolved
            ' through Me.ConnectionString.
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sqlScript, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
            Return 1
        Else
            Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", BookName))
        End If
    End Function


    ''' <summary>
    ''' Both constructors only forward to the base class; apart from the configuration cache, this
    ''' class keeps no state of its own.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(SQLConnString As String)
        MyBase.New(SQLConnString)
    End Sub

End Class
End Namespace
