' Reads one saved document header from the table for its book and builds a new operation object
' from it, with its detail lines attached. GetOperacion asks CLS_MAESTRA for the header table
' name, using the book id of the caller's series. It then selects the row whose document number
' matches the caller's Id and copies the columns into a fresh CLS_OperacionInfo, putting defaults
' in place of database nulls. Finally it hands that filled object to GetOperacionDetail. The DAO's
' ConnectionString is used for both the table lookup and the query, so both read the same
' database.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess


Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' The caller must supply OperacionInfo with Serie and Id set, because Serie.BookId picks the
    ''' table and Id picks the row. TipoInfo is used only by the detail load. The method returns
    ''' Nothing when no row matches.
    ''' </summary>
    Public Function GetOperacion(TipoInfo As CLS_TipoComprobanteInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Try
            Dim info As CLS_OperacionInfo = Nothing
            ' The helper gets this DAO's connection string, so the table name comes from the same
            ' database that is then queried.
            Dim Maestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim TableName As String = Maestra.GetHeaderTableName(OperacionInfo.Serie.BookId)
            ' The num_doc>0 guard means an Id of 0 or below never matches. For example, Id 0 gives
            ' "num_doc>0 and num_doc=0", which no row can satisfy, so the method returns Nothing.
            Dim qry As String = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", TableName, OperacionInfo.Id)
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(qry, Me.ConnectionString)
            ' Only the first returned row is mapped. An empty or missing result leaves info as
            ' Nothing.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim oRow As DataRow = dt.Rows(0)
                info = New CLS_OperacionInfo
                info.Id = oRow("num_doc")
                info.FechaFactura = oRow("fha_alta")
                ' ToString turns a DBNull into an empty string, so null text columns become ""
                ' instead of failing the assignment.
                info.FormaPago = oRow("FormaDePago").ToString
                info.CondicionesPago = oRow("CondicionesPago").ToString
                info.MotivoDescuento = oRow("MotivoDescuento").ToString
                info.MetodoPago = oRow("MetodoDePago").ToString
                info.Moneda = oRow("Moneda").ToString.Trim()
                ' A null Paridad becomes 0. IIf returns an Object, which is converted when it is
                ' assigned to the property.
                info.Paridad = IIf(Not IsDBNull(oRow("Paridad")), oRow("Paridad"), 0)

                ' These lines write into ExpedidoEn without creating it, so a fresh
                ' CLS_OperacionInfo must already hold that object, or these assignments throw.
                info.ExpedidoEn.Nombre = oRow("ExpedidoEn").ToString
                info.ExpedidoEn.Calle = oRow("ExpCalle").ToString
                info.ExpedidoEn.NoExterior = oRow("ExpNoExterior").ToString
                info.ExpedidoEn.NoInterior = oRow("ExpNoInterior").ToString
                info.ExpedidoEn.Referencia = oRow("ExpReferencia").ToString
                info.ExpedidoEn.Colonia = oRow("ExpColonia").ToString
                info.ExpedidoEn.Localidad = oRow("ExpLocalidad").ToString
                info.ExpedidoEn.Municipio = oRow("ExpMunicipio").ToString
                info.ExpedidoEn.Estado = oRow("ExpEstado").ToString
                info.ExpedidoEn.Pais = oRow("ExpPais").ToString
                info.ExpedidoEn.CodigoPostal = oRow("ExpCodigoPostal").ToString
                info.ExpedidoEn.LugarExpedicion = oRow("ExpLugarExpedicion").ToString

                ' Receptor values are trimmed to remove padding. The same writes into Receptor and
                ' DomicilioFical need those nested objects to exist already.
                info.Receptor.ClaveCliente = oRow("ClaveCliente").ToString.Trim()
                info.Receptor.Rfc = oRow("RFC").ToString.Trim()
                info.Receptor.NombreComercial = oRow("NombreComercial").ToString.Trim()
                info.Receptor.RazonSocial = oRow("RazonSocial").ToString.Trim()

                info.Receptor.DomicilioFical.Calle = oRow("Calle").ToString.Trim()
                info.Receptor.DomicilioFical.noExterior = oRow("noExterior").ToString.Trim()
                info.Receptor.DomicilioFical.noInterior = oRow("noInterior").ToString.Trim()
                info.Receptor.DomicilioFical.Referencia = oRow("Referencia").ToString.Trim()
                info.Receptor.DomicilioFical.Colonia = oRow("Colonia").ToString.Trim()
                info.Receptor.DomicilioFical.Localidad = oRow("Localidad").ToString.Trim()
                info.Receptor.DomicilioFical.Municipio = oRow("Municipio").ToString.Trim()
                info.Receptor.DomicilioFical.Estado = oRow("Estado").ToString.Trim()
                info.Receptor.DomicilioFical.Pais = oRow("Pais").ToString.Trim()
                info.Receptor.DomicilioFical.CodigoPostal = oRow("CodigoPostal").ToString.Trim()
                info.Receptor.Email = oRow("Email").ToString.Trim()


                ' Totals and rates default to 0 when the column is null, so callers always get a
                ' number for these fields.
                info.Subtotal = IIf(Not IsDBNull(oRow("TOT_importe")), oRow("TOT_importe"), 0)
                info.DescuentoImporte = IIf(Not IsDBNull(oRow("Descuento")), oRow("Descuento"), 0)
                info.TasaIva = IIf(Not IsDBNull(oRow("numIVA")), oRow("numIVA"), 0)
                info.TotalIva = IIf(Not IsDBNull(oRow("IvaCalculado")), oRow("IvaCalculado"), 0)
                info.TotalImporte = IIf(Not IsDBNull(oRow("TotalAPagar")), oRow("TotalAPagar"), 0)
                info.IvaRetenido = IIf(Not IsDBNull(oRow("RetencionIVA")), oRow("RetencionIVA"), 0)
                info.IsrRetenido = IIf(Not IsDBNull(oRow("RetencionISR")), oRow("RetencionISR"), 0)
                ' These optional fields are assigned only when the column has a value. Otherwise
                ' they keep whatever value a new CLS_OperacionInfo starts with.
                If Not IsDBNull(oRow("ISHPorciento")) Then info.ISHPorciento = oRow("ISHPorciento")
                If Not IsDBNull(oRow("ImpLocRetenidoDesc")) Then info.ImpLocRetenidoDescripcion = CType(oRow("ImpLocRetenidoDesc"), String)
                If Not IsDBNull(oRow("ImpLocRetenidoTasa")) Then info.ImpLocRetenidoTasa = CType(oRow("ImpLocRetenidoTasa"), Decimal)
                If Not IsDBNull(oRow("ImpLocRetenidoImporte")) Then info.ImpLocRetenidoImporte = CType(oRow("ImpLocRetenidoImporte"), Decimal)
                If Not IsDBNull(oRow("ImpLocTrasladoDesc")) Then info.ImpLocTrasladoDescripcion = CType(oRow("ImpLocTrasladoDesc"), String)
                If Not IsDBNull(oRow("ImpLocTrasladoTasa")) Then info.ImpLocTrasladoTasa = CType(oRow("ImpLocTrasladoTasa"), Decimal)
                If Not IsDBNull(oRow("ImpLocTrasladoImporte")) Then info.ImpLocTrasladoImporte = CType(oRow("ImpLocTrasladoImporte"), Decimal)

                ' A null IsGenerated is read as False.
                info.IsGenerated = IIf(Not IsDBNull(oRow("IsGenerated")), oRow("IsGenerated"), False)
                ' Serie, FolioSerie and TipoComprobante come from the caller's object, not from
                ' the row. BookId is taken from the same series that chose the table, so it always
                ' matches the table that was queried.
                info.Serie = OperacionInfo.Serie
                info.FolioSerie = OperacionInfo.FolioSerie
                info.BookId = OperacionInfo.Serie.BookId
                info.TipoComprobante = OperacionInfo.TipoComprobante
                info.NumCtaPago = oRow("NumCtaPago").ToString.Trim
                info.FolioFiscalOriginal = oRow("FolioFiscalOrig").ToString.Trim
                info.SerieFolioFiscalOriginal = oRow("SerieFolioFiscalOrig").ToString.Trim
                If Not IsDBNull(oRow("FechaFolioFiscalOrig")) Then info.FechaFolioFiscalOriginal = CType(oRow("FechaFolioFiscalOrig"), DateTime)
                If Not IsDBNull(oRow("MontoFolioFiscalOrig")) Then info.MontoFolioFiscalOriginal = CType(oRow("MontoFolioFiscalOrig"), Decimal)
                If Not IsDBNull(oRow("Departamento")) Then info.Departamento = CType(oRow("Departamento"), String)
                If Not IsDBNull(oRow("CveCtaContable")) Then info.CveCtaContable = CType(oRow("CveCtaContable"), String)

                If Not IsDBNull(oRow("TipoRelacionCFDIRelacionado")) Then info.TipoRelacionCFDIRelacionado = CType(oRow("TipoRelacionCFDIRelacionado"), String)
                If Not IsDBNull(oRow("UUIDCFDIRelacionado")) Then info.UUIDCFDIRelacionado = CType(oRow("UUIDCFDIRelacionado"), String)
                If Not IsDBNull(oRow("ResidenciaFiscal")) Then info.ResidenciaFiscal = CType(oRow("ResidenciaFiscal"), String)
                If Not IsDBNull(oRow("NumRegIdTrib")) Then info.NumRegIdTrib = CType(oRow("NumRegIdTrib"), String)
                If Not IsDBNull(oRow("UsoCFDI")) Then info.UsoCFDI = CType(oRow("UsoCFDI"), String)
                info.UUID = oRow("UUID").ToString.Trim
                info.cxcFolioPoliza = oRow("cxcFolioPoliza").ToString.Trim
                info.cxcFolioPolizaCanc = oRow("cxcFolioPolizaCanc").ToString.Trim
                info.CveCtaContablePago = oRow("CveCtaContablePago").ToString.Trim
                If Not IsDBNull(oRow("Propina")) Then info.Propina = CType(oRow("Propina"), Decimal)
                ' IsCancelled is converted from its trimmed text, and a null or blank column
                ' leaves the default in place. For example, "True" becomes True, but text that
                ' cannot convert to Boolean throws.
                If Not String.IsNullOrEmpty(oRow("IsCancelled").ToString.Trim) Then info.IsCancelled = CType(oRow("IsCancelled").ToString.Trim, Boolean)
                If Not IsDBNull(oRow("IDCliente")) Then info.IDCliente = CType(oRow("IDCliente"), Integer)
                If Not IsDBNull(oRow("ImpSanAmbientalPorciento")) Then info.ImpSanAmbientalPorciento = CType(oRow("ImpSanAmbientalPorciento"), Decimal)
                If Not IsDBNull(oRow("ImpSanAmbientalImporte")) Then info.ImpSanAmbientalImporte = CType(oRow("ImpSanAmbientalImporte"), Decimal)
                If Not IsDBNull(oRow("ImpuestosLocales")) Then info.ImpuestosLocales = CType(oRow("ImpuestosLocales"), String)
                If Not IsDBNull(oRow("quienvende")) Then info.quienvende = CType(oRow("quienvende"), String)
                If Not IsDBNull(oRow("IDFacturaFija")) Then info.IDFacturaFija = CType(oRow("IDFacturaFija"), Integer)


                ' The detail load runs last so that GetOperacionDetail receives the header with
                ' its Id, Serie and BookId already filled in.
                info.Detalle = GetOperacionDetail(TipoInfo, info)
            End If
            Return info
        Catch ex As Exception
            ' Any failure in the lookup, query, conversion or detail load reaches the caller, and
            ' no partly built object is returned.
            Throw ex
        End Try
    End Function

End Class
