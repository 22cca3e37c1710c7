' Reads receipts from one or more Access databases and stores each as a document with line items
' through the inherited Insert. ImportDocuments gets the configuration rows (GetConfigurations,
' mapped by GetEntityObject) and opens each configuration's Access file. For each file it runs the
' header query from GetHeaderScript, which returns only receipts whose numeric folio is above the
' stored LastFolio. It then reads each receipt's line items with GetDetailScript and maps header
' and items into a CLS_InterfaseGenericOperationInfo. After each insert the folio is written back
' through UpdateLastFolio, so later runs start past it, and the configuration objects stay cached
' in m_Configurations between calls with their updated LastFolio.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.MSAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer.Interfaces
    ''' <summary>
    ''' Configuration rows live in the table that CLS_MAESTRA resolves for BookName, while the
    ''' receipts themselves are read from Access files named in those rows.
    ''' </summary>
    Public Class CLS_InterfaseBrararaDAO
        Inherits CLS_GenericSQLInterfaseDAO

#Region "Constants fields"

        ''' <summary>
        ''' Book key that GetDocumentId, GetConfigurations and UpdateLastFolio all pass to
        ''' CLS_MAESTRA.GetHeaderTableName to find the configuration table.
        ''' </summary>
        Public Const BookName As String = "InterfaseBrararaCfg"

#End Region

#Region "Private fields"

        ''' <summary>
        ''' Configuration cache shared by ImportDocuments and GetConfigurations. Only
        ''' ImportDocuments assigns it. While it holds any item, GetConfigurations returns it
        ''' without querying. As a result, LastFolio values set during one import carry into the
        ''' next import on the same instance, and later edits to the configuration table are not
        ''' picked up.
        ''' </summary>
        Dim m_Configurations As List(Of CLS_InterfaseBrararaInfo)

#End Region

#Region "Constructor Methods"

        ''' <summary>
        ''' Leaves the connection setup to the base class's parameterless constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Runs the import for every configuration in turn. Any exception, including a failed
        ''' conversion in a single row, ends the whole run. Calls already made to Insert and
        ''' UpdateLastFolio for earlier rows are not undone here.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                ' Assigning the result fills the cache, so a second call on this instance reuses
                ' these same objects and their in-memory LastFolio.
                m_Configurations = GetConfigurations()
                ' GetConfigurations returns Nothing when the table has no row with num_doc above
                ' 0. In that case nothing is imported and no error is raised.
                If (m_Configurations IsNot Nothing) AndAlso (m_Configurations.Count > 0) Then
                    Dim InterfaseConfiguration As CLS_InterfaseBrararaInfo
                    For Each InterfaseConfiguration In m_Configurations
                        ' A missing configuration, or one with Id 0 or less, throws. That stops
                        ' the configurations after it as well, because the throw leaves the outer
                        ' loop.
                        If InterfaseConfiguration IsNot Nothing AndAlso (InterfaseConfiguration.Id > 0) Then
                            ' Each configuration names its own Access file, and the header and
                            ' detail queries for that configuration both run against it.
                            Dim ConnectionString As String = AccessConnectionString(InterfaseConfiguration.DatabasePath, "")
                            Dim RowHeader As DataRow
                            ' Integer Nothing is 0, so both counters start at 0. The detail call
                            ' hands them to ExecuteDataTable in the opposite order.
                            Dim Records1 As Integer = Nothing
                            Dim Records2 As Integer = Nothing
                            ' Rows arrive ordered by numeric folio, all above this configuration's
                            ' LastFolio and limited to its IdEmpresa.
                            Dim DTHeader As DataTable = ExecuteDataTable(ConnectionString,
                                                                         GetHeaderScript(InterfaseConfiguration),
                                                                         Records1,
                                                                         Records2)

                            If (DTHeader IsNot Nothing) AndAlso (DTHeader.Rows.Count > 0) Then
                                For Each RowHeader In DTHeader.Rows
                                    ' NoDeControl is FolioRecibo converted with CLng, or 0 when it
                                    ' is null or empty. Rows at 0 are skipped here, and the header
                                    ' query's filter already drops them whenever LastFolio is 0 or
                                    ' more.
                                    If Not IsDBNull(RowHeader("NoDeControl")) AndAlso _
                                        IsNumeric(RowHeader("NoDeControl")) AndAlso _
                                        (CInt(RowHeader("NoDeControl")) > 0) Then
                                        ' Leamos el detalle pues ya tenemos el detalle.
                                        Dim DTDetail As DataTable = ExecuteDataTable(ConnectionString,
                                                                                     GetDetailScript(CInt(RowHeader("NoDeRemision"))),
                                                                                     Records2,
                                                                                     Records1)

                                        ' Line items are looked up by NoDeRemision, which both
                                        ' header queries fill from cveRecibo and GetDetailScript
                                        ' matches against PartidasRecibos.CveRecibo. A header with
                                        ' no line items is neither inserted nor used to move
                                        ' LastFolio.
                                        If (DTDetail IsNot Nothing) AndAlso (DTDetail.Rows.Count > 0) Then
                                            ' Importe el docuemntoi.
                                            Dim IntrafaseDocument As New CLS_InterfaseGenericOperationInfo
                                            ' Every CDec, CInt and CBool in this block converts
                                            ' the trimmed text of a column. A DBNull becomes an
                                            ' empty string, which fails to convert and aborts the
                                            ' import. CBool accepts the text '1' that both queries
                                            ' send for EsEditable and gives True.
                                            With IntrafaseDocument
                                                .TipoComprobante.Descripcion = RowHeader("TipoDocumento").ToString.Trim
                                                ' NoFactura is the constant '0' in both header
                                                ' queries.
                                                .FolioNumber = RowHeader("NoFactura").ToString.Trim
                                                ' The serie comes from the configuration's
                                                ' DefaultSerie. The query's own Serie column is
                                                ' never read.
                                                .FolioSerie = InterfaseConfiguration.DefaultSerie
                                                ' ClaveSucursal is the constant '1' in both header
                                                ' queries, so every imported document gets branch Id
                                                ' 1.
                                                .Sucursal.Id = CInt(RowHeader("ClaveSucursal").ToString.Trim)
                                                .FormaPago = RowHeader("FormaDePago").ToString.Trim
                                                .CondicionesPago = RowHeader("CondicionesDePago").ToString.Trim
                                                .MetodoPago = RowHeader("MetodoDePago").ToString.Trim
                                                .MotivoDescuento = RowHeader("MotivoDeDescuento").ToString.Trim
                                                .Moneda = RowHeader("Moneda").ToString.Trim
                                                ' The queries alias this column as TipodeCambio.
                                                ' DataRow lookup falls back to a case-insensitive
                                                ' match when no exact name exists, so this name
                                                ' still resolves.
                                                .Paridad = CDec(RowHeader("TipoDeCambio").ToString.Trim)
                                                ' NumeroControl keeps the folio as text. The same
                                                ' column is converted with CLng after the insert to
                                                ' become the new LastFolio.
                                                .NumeroControl = RowHeader("NoDeControl").ToString.Trim
                                                .NumeroOrden = RowHeader("NoDeOrden").ToString.Trim
                                                .NumeroRemision = RowHeader("NoDeRemision").ToString.Trim

                                                ' Depending on BrararaMode, the receiver fields come
                                                ' from Contrato with its colony, town and state
                                                ' tables, or from Clientes.
                                                .Receptor.ClaveCliente = RowHeader("ReceptorClave").ToString.Trim
                                                .Receptor.Rfc = RowHeader("ReceptorRFC").ToString.Trim
                                                .Receptor.NombreComercial = RowHeader("ReceptorNombreComercial").ToString.Trim
                                                .Receptor.RazonSocial = RowHeader("ReceptorRazonSocial").ToString.Trim
                                                .Receptor.DomicilioFical.Calle = RowHeader("ReceptorCalle").ToString.Trim
                                                .Receptor.DomicilioFical.noExterior = RowHeader("ReceptorNoExterior").ToString.Trim
                                                .Receptor.DomicilioFical.noInterior = RowHeader("ReceptorNoInterior").ToString.Trim
                                                .Receptor.DomicilioFical.Referencia = RowHeader("ReceptorReferencia").ToString.Trim
                                                .Receptor.DomicilioFical.Colonia = RowHeader("ReceptorColonia").ToString.Trim
                                                .Receptor.DomicilioFical.Localidad = RowHeader("ReceptorLocalidad").ToString.Trim
                                                .Receptor.DomicilioFical.Municipio = RowHeader("ReceptorMunicipio").ToString.Trim
                                                .Receptor.DomicilioFical.Estado = RowHeader("ReceptorEstado").ToString.Trim
                                                .Receptor.DomicilioFical.Pais = RowHeader("ReceptorPais").ToString.Trim
                                                .Receptor.DomicilioFical.CodigoPostal = RowHeader("ReceptorCodigoPostal").ToString.Trim
                                                .Receptor.Email = RowHeader("ReceptorEmail").ToString.Trim

                                                ' Both header queries send a single space for these
                                                ' four delivery fields, which Trim turns into an
                                                ' empty string.
                                                .EntregarA.NombreComercial = RowHeader("ReceptorEntregaANombre").ToString.Trim
                                                .EntregarA.RazonSocial = RowHeader("ReceptorEntregaARazonSocial").ToString.Trim
                                                .EntregarA.DomicilioFical.Calle = RowHeader("ReceptorEntregaADireccion").ToString.Trim
                                                .EntregarA.DomicilioFical.Estado = RowHeader("ReceptorEntregaAEstado").ToString.Trim

                                                ' Subtotal is Recibos.Importe as it stands; no
                                                ' discount is taken off it here.
                                                .Subtotal = CDec(RowHeader("Subtotal").ToString.Trim)
                                                .DescuentoPorciento = CDec(RowHeader("DescuentoPorcentaje").ToString.Trim)
                                                ' DescuentoImporte is Recibos.Descuento with its
                                                ' sign flipped, so a stored Descuento of -10 arrives
                                                ' as 10.
                                                .DescuentoImporte = CDec(RowHeader("DescuentoImporte").ToString.Trim)
                                                .IvaRetenido = CDec(RowHeader("IvaRetenido").ToString.Trim)
                                                .IsrRetenido = CDec(RowHeader("IsrRetenido").ToString.Trim)
                                                ' IvaPorcentaje is round(iva / Importe * 100), so
                                                ' iva 16 on Importe 100 gives 16. It is 0 whenever
                                                ' iva is 0 or less.
                                                .TasaIva = CDec(RowHeader("IvaPorcentaje").ToString.Trim)
                                                .TotalIva = CDec(RowHeader("IvaImporte").ToString.Trim)
                                                .ISHPorciento = CDec(RowHeader("ISHPorcentaje").ToString.Trim)
                                                .ISHImporte = CDec(RowHeader("ISHImporte").ToString.Trim)
                                                .TotalImporte = CDec(RowHeader("TotalFactura").ToString.Trim)
                                                ' Estatus is 'C' when the receipt has a
                                                ' CveUsuarioCancela above 0 and empty otherwise. The
                                                ' queries do not filter on it, so cancelled receipts
                                                ' are imported too.
                                                .Estatus = RowHeader("Estatus").ToString.Trim
                                                .Observaciones1 = RowHeader("Observaciones1").ToString.Trim
                                                .Observaciones2 = RowHeader("Observaciones2").ToString.Trim
                                                .Observaciones3 = RowHeader("Observaciones3").ToString.Trim
                                                .Observaciones4 = RowHeader("Observaciones4").ToString.Trim
                                                .Observaciones5 = RowHeader("Observaciones5").ToString.Trim
                                                ' Both header queries send 0 for every extra numeric
                                                ' field and empty text for the five observations.
                                                .ExtraNumerico1 = CDec(RowHeader("ExtraNumerico1").ToString.Trim)
                                                .ExtraNumerico2 = CDec(RowHeader("ExtraNumerico2").ToString.Trim)
                                                .ExtraNumerico3 = CDec(RowHeader("ExtraNumerico3").ToString.Trim)
                                                .ExtraNumerico4 = CDec(RowHeader("ExtraNumerico4").ToString.Trim)
                                                .ExtraNumerico5 = CDec(RowHeader("ExtraNumerico5").ToString.Trim)
                                                .esEditable = CBool(RowHeader("EsEditable").ToString.Trim)
                                                .IepsPorciento = CDec(RowHeader("IepsPorcentaje").ToString.Trim)
                                                .IepsImporte = CDec(RowHeader("IepsImporte").ToString.Trim)
                                            End With

                                            Dim RowDetail As DataRow
                                            ' One CLS_OperacionDetalleInfo is added per
                                            ' PartidasRecibos row, in the order the Access query
                                            ' returns them.
                                            For Each RowDetail In DTDetail.Rows
                                                Dim DetailPartida As New CLS_OperacionDetalleInfo
                                                With DetailPartida
                                                    ' The detail query fixes Cantidad at 1 and sends
                                                    ' ImportePartida as both ValorUnitario and Importe,
                                                    ' so each item's unit value is its whole amount.
                                                    .Cantidad = CDec(RowDetail("Cantidad").ToString.Trim)
                                                    .Unidades = RowDetail("Unidad").ToString.Trim
                                                    .Identificacion = RowDetail("NoIdentificacion").ToString.Trim
                                                    .Codigo = RowDetail("Codigo").ToString.Trim
                                                    .Descripcion = RowDetail("Descripcion").ToString.Trim
                                                    .ValorUnitario = CDec(RowDetail("ValorUnitario").ToString.Trim)
                                                    .DescuentoPorciento = CDec(RowDetail("DescuentoPorcentaje").ToString.Trim)
                                                    .DescuentoImporte = CDec(RowDetail("DescuentoImporte").ToString.Trim)
                                                    ' Per item, IvaPorciento is round(IvaPartida /
                                                    ' ImportePartida * 100), so 16 on 100 gives 16. The
                                                    ' query returns 0 for a zero ImportePartida instead
                                                    ' of dividing.
                                                    .IvaPorciento = CDec(RowDetail("IvaPorcentaje").ToString.Trim)
                                                    .IvaImporte = CDec(RowDetail("IvaImporte").ToString.Trim)
                                                    .Importe = CDec(RowDetail("Importe").ToString.Trim)
                                                    .Observaciones = RowDetail("Observacion").ToString.Trim
                                                    .Pedimento = RowDetail("Pedimento").ToString.Trim
                                                    ' FechaDePedimento is empty text from the query and
                                                    ' is stored as text, not parsed as a date.
                                                    .FhaPedimento = RowDetail("FechaDePedimento").ToString.Trim
                                                    .AduanaPedimento = RowDetail("Aduana").ToString.Trim
                                                    .IepsPorcentaje = CDec(RowDetail("IepsPorcentaje").ToString.Trim)
                                                    .IepsImporte = CDec(RowDetail("IepsImporte").ToString.Trim)
                                                    .Observaciones2 = RowDetail("Observacion2").ToString.Trim
                                                    .Observaciones3 = RowDetail("Observacion3").ToString.Trim
                                                    .Observaciones4 = RowDetail("Observacion4").ToString.Trim
                                                    .Observaciones5 = RowDetail("Observacion5").ToString.Trim
                                                    .ExtraNumerico1 = CDec(RowDetail("ExtraNumerico1").ToString.Trim)
                                                    .ExtraNumerico2 = CDec(RowDetail("ExtraNumerico2").ToString.Trim)
                                                    .ExtraNumerico3 = CDec(RowDetail("ExtraNumerico3").ToString.Trim)
                                                    .ExtraNumerico4 = CDec(RowDetail("ExtraNumerico4").ToString.Trim)
                                                    .ExtraNumerico5 = CDec(RowDetail("ExtraNumerico5").ToString.Trim)
                                                End With
                                                IntrafaseDocument.Detalle.Add(DetailPartida)
                                            Next

                                            ' Finalmente persistemos.
                                            Me.Insert(IntrafaseDocument)

                                            ' Actualizamos el ultimo folio leido, para que no lo lea de nuevo.
                                            InterfaseConfiguration.LastFolio = CLng(RowHeader("NoDeControl").ToString.Trim)
                                            ' Insert runs before the folio is saved, so if Insert
                                            ' throws, LastFolio keeps its previous value and this
                                            ' receipt is selected again on the next run. Rows come
                                            ' in ascending folio order, so with LastFolio 120 and
                                            ' receipts 121 and 125, the saved value goes to 121
                                            ' and then 125.
                                            Me.UpdateLastFolio(InterfaseConfiguration)

                                        End If

                                    End If

                                Next
                            End If
                        Else
                            Throw New Exception("No tengo la configuracion general de la interfaz de brarara.")
                        End If
                    Next
                End If

            Catch ex As Exception
                ' Each level adds its own method name before rethrowing a new Exception carrying
                ' only the text. An error from GetConfigurations therefore surfaces as
                ' 'CLS_InterfaseBrararaDAO.ImportDocuments:
                ' CLS_InterfaseBrararaDAO.GetConfigurations: ...'.
                Dim m_Message As String = String.Format("CLS_InterfaseBrararaDAO.ImportDocuments: {0}",
                                                        ex.Message)
                Console.WriteLine(m_Message)
                Throw New Exception(m_Message)
            End Try
        End Sub

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Builds the Access SQL that returns one header row per receipt, with each column
        ''' ImportDocuments reads aliased to the name it expects. IdEmpresa and LastFolio are
        ''' interpolated into the text as numbers.
        ''' </summary>
        Private Function GetHeaderScript(ByVal m_InterfaseConfigurationInfo As CLS_InterfaseBrararaInfo)
            Dim Builder As New StringBuilder

            ' A BrararaMode other than Brarara1 or Brarara2 yields an empty script.
            Select Case m_InterfaseConfigurationInfo.BrararaMode
                Case CLS_InterfaseBrararaInfo.eBrararaMode.Brarara1
                    ' Brarara1 takes the receiver from the rent contract and its colony, town and
                    ' state tables. A CveUnidadMoneda of 1 maps to MXN and any other value to USD.
                    Builder.AppendLine("Select 'F' as TipoDocumento, '0' as NoFactura,'A' as Serie, '1' as ClaveSucursal, 'PAGO EN UNA SOLA EXHIBICION' as FormaDePago, '.' as CondicionesDePago, '.' as MetodoDePago, '' as MotivoDeDescuento, IIF(CveUnidadMoneda =1,'MXN', 'USD') as Moneda, TipodeCambio as TipodeCambio, iif([FolioRecibo] is not null and FolioRecibo <> '', CLng(FolioRecibo), 0) as NoDeControl, '' as NoDeOrden, cveRecibo as NoDeRemision, Contrato.CveContrato as ReceptorClave,  Contrato.RFCInquilino as ReceptorRFC, Contrato.ApellidosInquilino+' '+Contrato.NombreInquilino as ReceptorNombreComercial, Contrato.ApellidosInquilino+' '+Contrato.NombreInquilino as ReceptorRazonSocial,  Contrato.DomicilioFiscal as ReceptorCalle, '.' as ReceptorNoExterior,' '  as ReceptorNoInterior, ' '  as ReceptorReferencia, Colonia.DescColonia as ReceptorColonia, ' '  as ReceptorLocalidad,  DescPoblacion as ReceptorMunicipio, Entidadfederativa.DescEntidadfederativa as ReceptorEstado, Entidadfederativa.Pais as ReceptorPais, Colonia.CodigoPostal as ReceptorCodigoPostal, ' ' as ReceptorEmail, ")
                    ' TotalFactura is Total + Descuento + IvaDescuento and IvaImporte is iva +
                    ' IvaDescuento. For example, Total 90, Descuento 10 and IvaDescuento 1.6 give
                    ' a TotalFactura of 101.6. The trailing Facturak and ERPProcesado columns are
                    ' selected but never read by ImportDocuments.
                    Builder.AppendLine("' ' as ReceptorEntregaANombre,' ' as ReceptorEntregaARazonSocial,' ' as ReceptorEntregaADireccion,' ' as ReceptorEntregaAEstado, Recibos.Importe as Subtotal, 0 as DescuentoPorcentaje, (Recibos.Descuento*-1)  as DescuentoImporte, 0 as IepsPorcentaje, 0 as IepsImporte, 0 as IvaRetenido, 0 as IsrRetenido, 0 as ISHPorcentaje, 0 as ISHImporte, iif(Recibos.iva <= 0, 0 , round((Recibos.iva/Recibos.Importe*100))) as IvaPorcentaje, (Recibos.iva+ Recibos.IvaDescuento) as IvaImporte,  (Recibos.Total+Recibos.Descuento+ Recibos.IvaDescuento  ) as TotalFactura, (Iif(Recibos.CveUsuarioCancela > 0,'C','')) as Estatus, '' as Observaciones1, '' as Observaciones2, '' as Observaciones3, '' as Observaciones4, '' as Observaciones5, 0 as ExtraNumerico1, 0 as ExtraNumerico2, 0 as ExtraNumerico3, 0 as ExtraNumerico4, 0 as ExtraNumerico5, 1 as EsEditable, 0 as FacturakProcesado, 0 as FacturakFolio, '' as FacturakSerie,  '' as FacturakSerieFolio, '' as FacturakXML, '' as FacturakFileNameTXT, 0 as ERPProcesado, '' as FacturakFhaHoraCFD")
                    ' Access SQL needs each join after the first wrapped in nested parentheses,
                    ' which is why the FROM clause opens three of them.
                    Builder.AppendLine("From ( ( ( Recibos")
                    Builder.AppendLine("inner join Contrato on (Recibos.CveContrato = Contrato.CveContrato) )")
                    Builder.AppendLine("inner join Colonia on (Contrato.CveColoniafiscal = Colonia.CveColonia) ) ")
                    Builder.AppendLine("inner join Poblacion on (Colonia.CvePoblacion = Poblacion.CvePoblacion) )")
                    Builder.AppendLine("inner join EntidadFederativa on (Poblacion.CveEntidadFederativa = EntidadFederativa.CveEntidadFederativa) ")
                    ' The folio expression treats a null or empty FolioRecibo as 0. With LastFolio
                    ' 120, a receipt with FolioRecibo '121' is selected and one with no folio
                    ' never is.
                    Builder.AppendLine($"where CveEmpresa = {m_InterfaseConfigurationInfo.IdEmpresa} and iif([FolioRecibo] is not null and FolioRecibo <> '', CLng(FolioRecibo), 0) > {m_InterfaseConfigurationInfo.LastFolio}")
                    ' The ordering is on the numeric folio. ImportDocuments saves
                    ' each row's folio in turn, so after the loop LastFolio holds the last row
                    ' processed.
                    Builder.AppendLine("order by iif([FolioRecibo] is not null and FolioRecibo <> '', CLng(FolioRecibo), 0)")

                Case CLS_InterfaseBrararaInfo.eBrararaMode.Brarara2
                    ' Brarara2 takes the receiver from Clientes instead of the contract tables, and
                    ' the country is fixed to 'Mexico'. Otherwise the columns and formulas are the
                    ' same as in Brarara1.
                    Builder.AppendLine("Select 'F' as TipoDocumento, '0' as NoFactura,'A' as Serie, '1' as ClaveSucursal, 'PAGO EN UNA SOLA EXHIBICION' as FormaDePago, '.' as CondicionesDePago, '.' as MetodoDePago, '' as MotivoDeDescuento, IIF(Recibos.CveUnidadMoneda =1,'MXN', 'USD') as Moneda, TipodeCambio as TipodeCambio, iif([FolioRecibo] is not null and FolioRecibo <> '', CLng(FolioRecibo), 0) as NoDeControl, '' as NoDeOrden, cveRecibo as NoDeRemision, Clientes.CveCliente as ReceptorClave,  Clientes.RFC as ReceptorRFC, Clientes.NombreCliente+' '+Clientes.ApellidoCliente as ReceptorNombreComercial, Clientes.NombreCliente+' '+Clientes.ApellidoCliente as ReceptorRazonSocial,  Clientes.DireccionCliente as ReceptorCalle, '.' as ReceptorNoExterior,' '  as ReceptorNoInterior, ' '  as ReceptorReferencia, Clientes.ColoniaCliente as ReceptorColonia, ' '  as ReceptorLocalidad,  Clientes.PoblacionCliente as ReceptorMunicipio, Clientes.EstadoCliente as ReceptorEstado, 'Mexico' as ReceptorPais, Clientes.CP as ReceptorCodigoPostal, ' ' as ReceptorEmail, ")
                    Builder.AppendLine("' ' as ReceptorEntregaANombre,' ' as ReceptorEntregaARazonSocial,' ' as ReceptorEntregaADireccion,' ' as ReceptorEntregaAEstado, Recibos.Importe as Subtotal, 0 as DescuentoPorcentaje, (Recibos.Descuento*-1)  as DescuentoImporte, 0 as IepsPorcentaje, 0 as IepsImporte, 0 as IvaRetenido, 0 as IsrRetenido, 0 as ISHPorcentaje, 0 as ISHImporte, iif(Recibos.iva <= 0, 0 , round((Recibos.iva/Recibos.Importe*100))) as IvaPorcentaje, (Recibos.iva+ Recibos.IvaDescuento) as IvaImporte,  (Recibos.Total+Recibos.Descuento+ Recibos.IvaDescuento  ) as TotalFactura, (Iif(Recibos.CveUsuarioCancela > 0,'C','')) as Estatus, '' as Observaciones1, '' as Observaciones2, '' as Observaciones3, '' as Observaciones4, '' as Observaciones5, 0 as ExtraNumerico1, 0 as ExtraNumerico2, 0 as ExtraNumerico3, 0 as ExtraNumerico4, 0 as ExtraNumerico5, 1 as EsEditable, 0 as FacturakProcesado, 0 as FacturakFolio, '' as FacturakSerie,  '' as FacturakSerieFolio, '' as FacturakXM, '' as FacturakFileNameTXT, 0 as ERPProcesado, '' as FacturakFhaHoraCFD")
                    Builder.AppendLine("From Recibos")
                    ' Inner join: a receipt with no matching Clientes row is not returned and so
                    ' is never imported.
                    Builder.AppendLine("inner join Clientes on Recibos.CveCliente = Clientes.CveCliente")
                    Builder.AppendLine($"where CveEmpresa = {m_InterfaseConfigurationInfo.IdEmpresa} and iif([FolioRecibo] is not null and FolioRecibo <> '', CLng(FolioRecibo), 0) > {m_InterfaseConfigurationInfo.LastFolio}")
                    Builder.AppendLine("order by iif([FolioRecibo] is not null and FolioRecibo <> '', CLng(FolioRecibo), 0)")

            End Select

            Return Builder.ToString
        End Function

        ''' <summary>
        ''' Builds the line-item query for one receipt. The parameter is compared with
        ''' PartidasRecibos.CveRecibo, and ImportDocuments passes the header's NoDeRemision
        ''' (cveRecibo), not its NoDeControl.
        ''' </summary>
        Private Function GetDetailScript(ByVal NoControl As Integer) As String
            Dim Builder As New StringBuilder

            ' NoPartida and NumeroDeSerie are selected but not read by ImportDocuments.
            Builder.AppendLine("Select CvePartidaRecibo as NoPartida, 1 as Cantidad, '.' as Unidad, CveConcepto as NoIdentificacion, CveConcepto as Codigo, DescripcionPartida as Descripcion, ImportePartida as ValorUnitario, 0 as DescuentoPorcentaje, 0 as DescuentoImporte, Iif(ImportePartida=0,0,round((IvaPartida/ImportePartida*100)))  as IvaPorcentaje, IvaPartida as IvaImporte, 0 as IepsPorcentaje, 0 as IepsImporte, ImportePartida as Importe, '' as NumeroDeSerie, '' as Pedimento, '' as FechaDePedimento, '' as Aduana, '' as Observacion")
            Builder.AppendLine(", '' as Observacion2, '' as Observacion3, '' as Observacion4, '' as Observacion5, 0 as ExtraNumerico1, 0 as ExtraNumerico2, 0 as ExtraNumerico3, 0 as ExtraNumerico4, 0 as ExtraNumerico5")
            Builder.AppendLine("From PartidasRecibos")
            Builder.AppendLine($"where CveRecibo = {NoControl} ")

            Return Builder.ToString
        End Function

        ''' <summary>
        ''' Returns one positive num_doc from the configuration table, or 0 when there is none. The
        ''' table name is resolved through Me.ConnectionString, while the query itself runs on
        ''' CONFIG.SystemConnectionString.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Try
                Dim m_Maestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim TableName As String = m_Maestra.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(TableName) Then
                    Dim Builder As New StringBuilder
                    ' The IF EXISTS ... ELSE batch is SQL Server syntax. It makes the scalar a 0
                    ' rather than no result when no row qualifies.
                    Builder.AppendLine($"if exists(select top 1 num_doc from {TableName} where num_Doc > 0)")
                    Builder.AppendLine($"select top 1 num_doc from {TableName} where num_Doc > 0;")
                    Builder.AppendLine("else")
                    Builder.AppendLine("select 0;")
                    Return CInt(SqlHelper.ExecuteScalar(Builder.ToString, CONFIG.SystemConnectionString))
                Else
                    ' This throw is caught just below and rethrown with the method-name prefix.
                    Throw New Exception($"No pude encontrar la tabla de encabezado del book {BookName}")
                End If
            Catch ex As Exception
                Dim m_Message As String = String.Format("CLS_InterfaseBrararaDAO.GetDocumentId: {0}",
                                                        ex.Message)
                Console.WriteLine(m_Message)
                Throw New Exception(m_Message)
            End Try
        End Function

        ''' <summary>
        ''' Maps one configuration row. A null num_doc, IdEmpresa, LastFolio or BrararaMode leaves
        ''' that property at the object's own default.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_InterfaseBrararaInfo
            Dim m_InterfaseBrararaInfo As New CLS_InterfaseBrararaInfo
            With m_InterfaseBrararaInfo
                If Not IsDBNull(Row("num_doc")) Then
                    .Id = CLng(Row("num_doc"))
                End If

                If Not IsDBNull(Row("IdEmpresa")) Then
                    .IdEmpresa = CInt(Row("IdEmpresa"))
                End If

                ' DatabasePath and DefaulSerie are read as trimmed text, so a null becomes an
                ' empty string rather than an error.
                .DatabasePath = Row("DatabasePath").ToString.Trim
                .DefaultSerie = Row("DefaulSerie").ToString.Trim

                If Not IsDBNull(Row("LastFolio")) Then
                    .LastFolio = CLng(Row("LastFolio"))
                End If

                If Not IsDBNull(Row("BrararaMode")) Then
                    ' The cast accepts any integer. A value matching neither Brarara1 nor Brarara2
                    ' leads GetHeaderScript to produce empty text for this configuration.
                    .BrararaMode = CType(CInt(Row("BrararaMode")), CLS_InterfaseBrararaInfo.eBrararaMode)
                End If
            End With
            Return m_InterfaseBrararaInfo
        End Function

#End Region

#Region "Public Modules"

        ''' <summary>
        ''' Returns the cached list when it has items. Otherwise it reads every row with num_doc
        ''' above 0 and maps each one through GetEntityObject. It does not store what it reads; only
        ''' ImportDocuments does. An empty result gives Nothing rather than an empty list, and an
        ''' unresolved table name throws.
        ''' </summary>
        Public Function GetConfigurations() As List(Of CLS_InterfaseBrararaInfo)
            Try
                Dim m_Value As List(Of CLS_InterfaseBrararaInfo) = Nothing
                If (m_Configurations Is Nothing) OrElse (m_Configurations.Count <= 0) Then
                    Dim m_Maestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                    Dim TableName As String = m_Maestra.GetHeaderTableName(BookName)
                    If Not String.IsNullOrEmpty(TableName) Then
                        Dim ScriptSQL As String = $"select * from {TableName} where num_doc > 0;"
                        ' Unlike GetDocumentId and UpdateLastFolio, this read runs on
                        ' Me.ConnectionString.
                        Dim DTRowsPointers As DataTable = SqlHelper.ExecuteDatatable(ScriptSQL, Me.ConnectionString)
                        If (DTRowsPointers IsNot Nothing) AndAlso (DTRowsPointers.Rows.Count > 0) Then
                            Dim Configurations As New List(Of CLS_InterfaseBrararaInfo)
                            Dim DataRowPointer As DataRow
                            For Each DataRowPointer In DTRowsPointers.Rows
                                Configurations.Add(GetEntityObject(DataRowPointer))
                            Next
                            m_Value = Configurations
                        End If
                    Else
                        Throw New Exception($"No encontre la tabla de encabezado del book {BookName}")
                    End If
                Else
                    m_Value = m_Configurations
                End If
                Return m_Value
            Catch ex As Exception
                Dim m_Message As String = String.Format("CLS_InterfaseBrararaDAO.GetConfigurations: {0}",
                                                        ex.Message)
                Console.WriteLine(m_Message)
                Throw New Exception(m_Message)
            End Try
        End Function

        ''' <summary>
        ''' Writes the configuration's LastFolio into the row whose num_doc equals its Id, then
        ''' returns 1. The count of changed rows is not used. It throws when the configuration is
        ''' missing or either Id or LastFolio is 0 or less. Its exceptions carry no method prefix of
        ''' their own; ImportDocuments adds its prefix when they pass through it.
        ''' </summary>
        Public Function UpdateLastFolio(ByVal m_InterfaseConfigurationInfo As CLS_InterfaseBrararaInfo) As Integer
            If (m_InterfaseConfigurationInfo IsNot Nothing) AndAlso (m_InterfaseConfigurationInfo.Id > 0) Then
                If (m_InterfaseConfigurationInfo.LastFolio > 0) Then
                    Dim m_Maestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                    Dim TableName As String = m_Maestra.GetHeaderTableName(BookName)
                    If Not String.IsNullOrEmpty(TableName) Then
                        ' The column names are inserted as literal strings, so Id 3 and LastFolio
                        ' 125 produce 'update <table> set LastFolio = 125 where num_doc = 3;'.
                        Dim ScriptSQL As String = $"update {TableName} set {"LastFolio"} = {m_InterfaseConfigurationInfo.LastFolio} where {"num_doc"} = {m_InterfaseConfigurationInfo.Id};"
                        ' Runs on CONFIG.SystemConnectionString, even though the table name was
                        ' resolved through Me.ConnectionString.
                        SqlHelper.ExecuteNonQuery(ScriptSQL, CONFIG.SystemConnectionString)
                        Return 1
                    Else
                        Throw New Exception($"No fue posible encontrar la tabla de encabezado del book {BookName}")
                    End If
                Else
                    Throw New Exception("El ultimo folio al cual desea actualizar es invalido.")
                End If
            Else
                Throw New Exception("No ha completado la configuracion general de la interface de Brarara. Favor de entrar a configuracion de interface.")
            End If
        End Function

#End Region

    End Class

End Namespace
