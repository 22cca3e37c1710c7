' Reads the stored header of one operation and turns it into a new CLS_OperacionInfo with its
' detail lines attached. The header table is chosen per book: CLS_MAESTRA maps the BookId of the
' caller's Serie to a table name, and the row is then looked up by OperacionInfo.ID. Column values
' are copied onto the new object. Serie, FolioSerie, BookId and TipoComprobante are taken from the
' caller's object rather than the row. The detail is loaded last through GetOperacionDetail, so it
' sees an object whose identity and series fields are already set.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region "Metodos"

#Region "Metodos Publicos"

#End Region 'Metodos Publicos

#Region "Metodos no publicos"

    Public Function GetOperacion(ByVal TipoInfo As CLS_TipoComprobanteInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Try
            Dim infoType As CLS_OperacionInfo = Nothing
            ' The lookup object gets this DAO's connection string, so the table name is resolved
            ' against the same database the query then runs on.
            Dim maestraDAO As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            maestraDAO.ConnectionString = ConnectionString
            ' OperacionInfo.Serie must be set, since its BookId picks which header table is read.
            Dim nameTable As String = maestraDAO.GetHeaderTableName(OperacionInfo.Serie.BookId)
            ' ID is formatted straight into the text. Because of the num_doc>0 test, an ID of 0 or
            ' below matches no row, and the method returns Nothing.
            Dim strSQL As String = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", nameTable, OperacionInfo.ID)
            Dim dtDatos As DataTable = SqlHelper.ExecuteDatatable(strSQL, Me.ConnectionString)
            ' Only the first row is used; any further rows with the same num_doc are ignored. With
            ' no row, infoType stays Nothing and no detail is loaded.
            If (Not dtDatos Is Nothing) AndAlso (dtDatos.Rows.Count > 0) Then
                Dim drTempo As DataRow = dtDatos.Rows(0)
                infoType = New CLS_OperacionInfo
                ' num_doc is converted to Int32 and CDate on the next line, with no null check on
                ' either. A DBNull there throws InvalidCastException, which the Catch rethrows.
                infoType.ID = CType(drTempo.Item("num_doc"), Int32)
                infoType.FechaFactura = CDate(drTempo.Item("fha_alta"))
                ' ToString turns a DBNull into an empty string, so these text properties are never
                ' Nothing. Their stored padding is kept except where Trim is applied.
                infoType.FormaPago = drTempo.Item("FormaDePago").ToString
                infoType.CondicionesPago = drTempo.Item("CondicionesPago").ToString
                infoType.MotivoDescuento = drTempo.Item("MotivoDescuento").ToString
                infoType.MetodoPago = drTempo.Item("MetodoDePago").ToString
                infoType.Moneda = drTempo.Item("Moneda").ToString.Trim
                ' Numeric columns read through IIf fall back to 0 when null. For example, a null
                ' Paridad gives 0 and a stored 17.5 gives 17.5. IIf returns Object, so the value
                ' is converted implicitly when it is assigned to the property.
                infoType.Paridad = IIf(Not IsDBNull(drTempo.Item("Paridad")), drTempo.Item("Paridad"), 0)
                ' These assignments go straight into ExpedidoEn, and the block below into Receptor
                ' and its DomicilioFical, so they rely on New CLS_OperacionInfo having created
                ' those objects.
                infoType.ExpedidoEn.Nombre = drTempo.Item("ExpedidoEn").ToString
                infoType.ExpedidoEn.Calle = drTempo.Item("ExpCalle").ToString
                infoType.ExpedidoEn.NoExterior = drTempo.Item("ExpNoExterior").ToString
                infoType.ExpedidoEn.NoInterior = drTempo.Item("ExpNoInterior").ToString
                infoType.ExpedidoEn.Referencia = drTempo.Item("ExpReferencia").ToString
                infoType.ExpedidoEn.Colonia = drTempo.Item("ExpColonia").ToString
                infoType.ExpedidoEn.Localidad = drTempo.Item("ExpLocalidad").ToString
                infoType.ExpedidoEn.Municipio = drTempo.Item("ExpMunicipio").ToString
                infoType.ExpedidoEn.Estado = drTempo.Item("ExpEstado").ToString
                infoType.ExpedidoEn.Pais = drTempo.Item("ExpPais").ToString
                infoType.ExpedidoEn.CodigoPostal = drTempo.Item("ExpCodigoPostal").ToString
                infoType.ExpedidoEn.LugarExpedicion = drTempo.Item("ExpLugarExpedicion").ToString
                ' Customer and fiscal-address fields are trimmed, unlike the ExpedidoEn fields
                ' above, which keep their stored spacing.
                infoType.Receptor.ClaveCliente = drTempo.Item("ClaveCliente").ToString.Trim
                infoType.Receptor.Rfc = drTempo.Item("RFC").ToString.Trim
                infoType.Receptor.NombreComercial = drTempo.Item("NombreComercial").ToString.Trim
                infoType.Receptor.RazonSocial = drTempo.Item("RazonSocial").ToString.Trim
                infoType.Receptor.DomicilioFical.Calle = drTempo.Item("Calle").ToString.Trim
                infoType.Receptor.DomicilioFical.noExterior = drTempo.Item("noExterior").ToString.Trim
                infoType.Receptor.DomicilioFical.noInterior = drTempo.Item("noInterior").ToString.Trim
                infoType.Receptor.DomicilioFical.Referencia = drTempo.Item("Referencia").ToString.Trim
                infoType.Receptor.DomicilioFical.Colonia = drTempo.Item("Colonia").ToString.Trim
                infoType.Receptor.DomicilioFical.Localidad = drTempo.Item("Localidad").ToString.Trim
                infoType.Receptor.DomicilioFical.Municipio = drTempo.Item("Municipio").ToString.Trim
                infoType.Receptor.DomicilioFical.Estado = drTempo.Item("Estado").ToString.Trim
                infoType.Receptor.DomicilioFical.Pais = drTempo.Item("Pais").ToString.Trim
                infoType.Receptor.DomicilioFical.CodigoPostal = drTempo.Item("CodigoPostal").ToString.Trim
                infoType.Receptor.Email = drTempo.Item("Email").ToString.Trim
                infoType.Subtotal = IIf(Not IsDBNull(drTempo.Item("TOT_importe")), drTempo.Item("TOT_importe"), 0)
                infoType.DescuentoImporte = IIf(Not IsDBNull(drTempo.Item("Descuento")), drTempo.Item("Descuento"), 0)
                infoType.TasaIva = IIf(Not IsDBNull(drTempo.Item("numIVA")), drTempo.Item("numIVA"), 0)
                infoType.TotalIva = IIf(Not IsDBNull(drTempo.Item("IvaCalculado")), drTempo.Item("IvaCalculado"), 0)
                infoType.TotalImporte = IIf(Not IsDBNull(drTempo.Item("TotalAPagar")), drTempo.Item("TotalAPagar"), 0)
                infoType.IvaRetenido = IIf(Not IsDBNull(drTempo.Item("RetencionIVA")), drTempo.Item("RetencionIVA"), 0)
                infoType.IsrRetenido = IIf(Not IsDBNull(drTempo.Item("RetencionISR")), drTempo.Item("RetencionISR"), 0)
                ' From here, most nullable columns are assigned only when not null. A null leaves
                ' the property at whatever value the new object already holds, instead of forcing
                ' 0.
                If Not IsDBNull(drTempo.Item("ISHPorciento")) Then
                    infoType.ISHPorciento = drTempo.Item("ISHPorciento")
                End If
                If Not IsDBNull(drTempo.Item("ImpLocRetenidoDesc")) Then
                    infoType.ImpLocRetenidoDescripcion = drTempo.Item("ImpLocRetenidoDesc")
                End If
                If Not IsDBNull(drTempo.Item("ImpLocRetenidoTasa")) Then
                    infoType.ImpLocRetenidoTasa = drTempo.Item("ImpLocRetenidoTasa")
                End If
                If Not IsDBNull(drTempo.Item("ImpLocRetenidoImporte")) Then
                    infoType.ImpLocRetenidoImporte = drTempo.Item("ImpLocRetenidoImporte")
                End If
                If Not IsDBNull(drTempo.Item("ImpLocTrasladoDesc")) Then
                    infoType.ImpLocTrasladoDescripcion = drTempo.Item("ImpLocTrasladoDesc")
                End If
                If Not IsDBNull(drTempo.Item("ImpLocTrasladoTasa")) Then
                    infoType.ImpLocTrasladoTasa = drTempo.Item("ImpLocTrasladoTasa")
                End If
                If Not IsDBNull(drTempo.Item("ImpLocTrasladoImporte")) Then
                    infoType.ImpLocTrasladoImporte = drTempo.Item("ImpLocTrasladoImporte")
                End If
                ' A null IsGenerated is read as False.
                infoType.IsGenerated = IIf(Not IsDBNull(drTempo.Item("IsGenerated")), drTempo.Item("IsGenerated"), False)
                ' These four values come from the caller, not the row. The returned object
                ' therefore carries the caller's series, folio and type even though the row may
                ' hold other data.
                infoType.Serie = OperacionInfo.Serie
                infoType.FolioSerie = OperacionInfo.FolioSerie
                infoType.BookId = OperacionInfo.Serie.BookId
                infoType.TipoComprobante = OperacionInfo.TipoComprobante
                infoType.NumCtaPago = drTempo.Item("NumCtaPago").ToString.Trim
                infoType.FolioFiscalOriginal = drTempo.Item("FolioFiscalOrig").ToString.Trim
                infoType.SerieFolioFiscalOriginal = drTempo.Item("SerieFolioFiscalOrig").ToString.Trim
                If Not IsDBNull(drTempo.Item("FechaFolioFiscalOrig")) Then
                    infoType.FechaFolioFiscalOriginal = drTempo.Item("FechaFolioFiscalOrig")
                End If
                If Not IsDBNull(drTempo.Item("MontoFolioFiscalOrig")) Then
                    infoType.MontoFolioFiscalOriginal = drTempo.Item("MontoFolioFiscalOrig")
                End If
                If Not IsDBNull(drTempo.Item("Departamento")) Then
                    infoType.Departamento = drTempo.Item("Departamento")
                End If
                If Not IsDBNull(drTempo.Item("CveCtaContable")) Then
                    infoType.CveCtaContable = drTempo.Item("CveCtaContable")
                End If
                If Not IsDBNull(drTempo.Item("TipoRelacionCFDIRelacionado")) Then
                    infoType.TipoRelacionCFDIRelacionado = drTempo.Item("TipoRelacionCFDIRelacionado")
                End If
                If Not IsDBNull(drTempo.Item("UUIDCFDIRelacionado")) Then
                    infoType.UUIDCFDIRelacionado = drTempo.Item("UUIDCFDIRelacionado")
                End If
                If Not IsDBNull(drTempo.Item("ResidenciaFiscal")) Then
                    infoType.ResidenciaFiscal = drTempo.Item("ResidenciaFiscal")
                End If
                If Not IsDBNull(drTempo.Item("NumRegIdTrib")) Then
                    infoType.NumRegIdTrib = drTempo.Item("NumRegIdTrib")
                End If
                If Not IsDBNull(drTempo.Item("UsoCFDI")) Then
                    infoType.UsoCFDI = drTempo.Item("UsoCFDI")
                End If
                ' UUID and the following cxc and payment-account fields are always set; a null
                ' column becomes an empty string.
                infoType.UUID = drTempo.Item("UUID").ToString.Trim
                infoType.cxcFolioPoliza = drTempo.Item("cxcFolioPoliza").ToString.Trim
                infoType.cxcFolioPolizaCanc = drTempo.Item("cxcFolioPolizaCanc").ToString.Trim
                infoType.CveCtaContablePago = drTempo.Item("CveCtaContablePago").ToString.Trim
                If Not IsDBNull(drTempo.Item("Propina")) Then
                    infoType.Propina = drTempo.Item("Propina")
                End If
                ' IsCancelled is converted from its text form. A null or blank value skips the
                ' assignment, and text such as "True" or "False" becomes the Boolean. Text that
                ' cannot be converted throws InvalidCastException, which the Catch rethrows.
                If Not (String.IsNullOrEmpty(drTempo.Item("IsCancelled").ToString.Trim)) Then infoType.IsCancelled = CType(drTempo.Item("IsCancelled").ToString.Trim, Boolean)
                If Not (IsDBNull(drTempo.Item("IDCliente"))) Then
                    infoType.IDCliente = drTempo.Item("IDCliente")
                End If
                If Not (IsDBNull(drTempo.Item("ImpSanAmbientalPorciento"))) Then
                    infoType.ImpSanAmbientalPorciento = drTempo.Item("ImpSanAmbientalPorciento")
                End If
                If Not (IsDBNull(drTempo.Item("ImpSanAmbientalImporte"))) Then
                    infoType.ImpSanAmbientalImporte = drTempo.Item("ImpSanAmbientalImporte")
                End If
                ' ImpuestosLocales, like the neighbouring columns, is copied only when present.
                If Not (IsDBNull(drTempo.Item("ImpuestosLocales"))) Then infoType.ImpuestosLocales = drTempo.Item("ImpuestosLocales")
                If Not IsDBNull(drTempo.Item("quienvende")) Then
                    infoType.quienvende = drTempo.Item("quienvende")
                End If
                If Not IsDBNull(drTempo.Item("IDFacturaFija")) Then
                    infoType.IDFacturaFija = drTempo.Item("IDFacturaFija")
                End If
                ' The detail query gets TipoInfo plus the object just built, so it can use that
                ' object's ID, Serie and BookId. TipoInfo is used nowhere else in this method.
                infoType.Detalle = GetOperacionDetail(TipoInfo, infoType)
            End If
            ' The caller receives Nothing when no header row matched, and must check for it.
            Return infoType
        Catch ex As Exception
            ' Any failure, from the table-name lookup, the query, a missing column or a failed
            ' conversion, is passed on to the caller.
            Throw ex
        End Try
    End Function

#End Region 'Metodos no publicos

#End Region 'Metodos

End Class
