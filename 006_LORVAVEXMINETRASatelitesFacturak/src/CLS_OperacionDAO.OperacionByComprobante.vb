' Loads one operation record by its document number from the header table of a given book and maps
' its columns onto a CLS_OperacionInfo. GetOperacionByComprobante first asks CLS_MAESTRA for the
' header table name, queries that table, and copies the first matching row field by field, using a
' default for many null columns. When a series is supplied, it also fills the book fields and
' resolves TipoComprobante through CLS_TipoComprobanteBAL. As the last step, it loads the detail
' lines with GetOperacionDetail. Every helper object is created with this DAO's ConnectionString,
' so all reads go to the same database.
Imports LORVAVEX.MINETRA.Core.Utilities
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Core.Messages
Imports LORVAVEX.MINETRA.Core.Cryptography

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Returns Nothing when no row matches, or otherwise a new CLS_OperacionInfo built from the
    ''' first matching row. OperationBookId selects the table and OperationId is matched against
    ''' num_doc. SerieInfo may be Nothing, and in that case BookName, FolioSerie, FolioNumber,
    ''' BookId, TipoComprobante and Detalle are not assigned here.
    ''' </summary>
    Public Function GetOperacionByComprobante(SerieInfo As CLS_SerieInfo, OperationBookId As Integer, OperationId As Integer) As CLS_OperacionInfo
        Try
            Dim Operacion As CLS_OperacionInfo = Nothing
            Dim sqlstr As String
            Dim Data As DataTable
            ' Built with the same ConnectionString so that the table name lookup reads the same
            ' database as the query below.
            Dim Maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim BookName As String
            ' The resolved name is placed into the SQL text and later copied to
            ' Operacion.BookName, so both refer to the same table.
            BookName = Maestra.GetHeaderTableName(OperationBookId)
            ' Because of the num_doc > 0 condition, an OperationId of zero or below never matches.
            ' For example, OperationId 0 gives num_doc > 0 and num_doc = 0, an empty result and a
            ' Nothing return. OperationId is an Integer, so it is formatted as a plain number.
            sqlstr = String.Format("select * from {0} where (num_doc > 0) and (num_doc = {1})", BookName, OperationId)
            Data = ExecuteDatatable(sqlstr, Nothing, Nothing)
            ' A Nothing table and an empty table are handled the same way. Only Rows(0) is read,
            ' so if several rows share the same num_doc, the rest are ignored.
            If Not Data Is Nothing AndAlso Data.Rows.Count > 0 Then
                ' Every column read through .Item in this block must exist in the table, because
                ' DataRow.Item throws for an unknown column name; only GranTotal is checked with
                ' Columns.Contains first. IIf evaluates both branches, so a column is read even
                ' when its fallback is chosen.
                With Data.Rows(0)
                    Operacion = New CLS_OperacionInfo
                    ' num_doc and fha_alta are converted without a null check, so a DBNull in
                    ' either one makes CInt or CDate throw, and the exception leaves through the
                    ' Catch.
                    Operacion.Id = CInt(.Item("num_doc"))
                    Operacion.FechaFactura = CDate(.Item("fha_alta"))
                    ' The null test is applied to the result of ToString, which is a String, so
                    ' the stored value is the column text and a DBNull column yields an empty
                    ' string. The Observaciones fields and FolioNumber use the same pattern.
                    Operacion.FormaPago = CStr(IIf(Not IsDBNull(.Item("FormaDePago").ToString), .Item("FormaDePago").ToString, "."))
                    Operacion.CondicionesPago = CStr(IIf(Not IsDBNull(.Item("CondicionesPago").ToString), .Item("CondicionesPago").ToString, "."))
                    Operacion.MotivoDescuento = CStr(IIf(Not IsDBNull(.Item("MotivoDescuento").ToString), .Item("MotivoDescuento").ToString, "."))
                    Operacion.MetodoPago = CStr(IIf(Not IsDBNull(.Item("MetodoDePago").ToString), .Item("MetodoDePago").ToString, "."))
                    Operacion.NumeroOrden = CStr(IIf(Not IsDBNull(.Item("NoDeOrden").ToString), .Item("NoDeOrden").ToString, "0"))
                    ' Empty text, including a DBNull column, and the exact text PESOS both map to
                    ' MXN; any other value is trimmed and kept. For example, DBNull gives MXN and
                    ' " USD " gives USD. The PESOS comparison runs on the untrimmed text, so
                    ' "PESOS " with a trailing space is stored as PESOS.
                    Operacion.Moneda = CStr(IIf(String.IsNullOrEmpty(.Item("Moneda").ToString) OrElse .Item("Moneda").ToString = "PESOS", "MXN", .Item("Moneda").ToString.Trim))
                    ' Numeric values default to 0 when the column is DBNull, so the property never
                    ' receives a null.
                    Operacion.Paridad = CDec(IIf(Not IsDBNull(.Item("Paridad")), .Item("Paridad"), 0))
                    ' This value is replaced further down by the trimmed UUID assignment.
                    Operacion.UUID = CStr(IIf(Not IsDBNull(.Item("UUID")), .Item("UUID"), ""))
                    ' The issuing-location fields default to a single space, not an empty string,
                    ' when DBNull. These assignments need ExpedidoEn to be non-Nothing on a new
                    ' CLS_OperacionInfo, or a NullReferenceException is raised.
                    Operacion.ExpedidoEn.Nombre = CStr(IIf(Not IsDBNull(.Item("ExpedidoEn")), .Item("ExpedidoEn").ToString, " "))
                    Operacion.ExpedidoEn.Calle = CStr(IIf(Not IsDBNull(.Item("ExpCalle")), .Item("ExpCalle").ToString, " "))
                    Operacion.ExpedidoEn.NoExterior = CStr(IIf(Not IsDBNull(.Item("ExpNoExterior")), .Item("ExpNoExterior").ToString, " "))
                    Operacion.ExpedidoEn.NoInterior = CStr(IIf(Not IsDBNull(.Item("ExpNoInterior")), .Item("ExpNoInterior").ToString, " "))
                    Operacion.ExpedidoEn.Referencia = CStr(IIf(Not IsDBNull(.Item("ExpReferencia")), .Item("ExpReferencia").ToString, " "))
                    Operacion.ExpedidoEn.Colonia = CStr(IIf(Not IsDBNull(.Item("ExpColonia")), .Item("ExpColonia").ToString, " "))
                    Operacion.ExpedidoEn.Localidad = CStr(IIf(Not IsDBNull(.Item("ExpLocalidad")), .Item("ExpLocalidad").ToString, " "))
                    Operacion.ExpedidoEn.Municipio = CStr(IIf(Not IsDBNull(.Item("ExpMunicipio")), .Item("ExpMunicipio").ToString, " "))
                    Operacion.ExpedidoEn.Estado = CStr(IIf(Not IsDBNull(.Item("ExpEstado")), .Item("ExpEstado").ToString, " "))
                    Operacion.ExpedidoEn.Pais = CStr(IIf(Not IsDBNull(.Item("ExpPais")), .Item("ExpPais").ToString, " "))
                    Operacion.ExpedidoEn.CodigoPostal = CStr(IIf(Not IsDBNull(.Item("ExpCodigoPostal")), .Item("ExpCodigoPostal").ToString, " "))
                    Operacion.ExpedidoEn.LugarExpedicion = CStr(IIf(Not IsDBNull(.Item("ExpLugarExpedicion")), .Item("ExpLugarExpedicion").ToString, " "))
                    ' ToString.Trim turns a DBNull client key into an empty string and strips
                    ' surrounding spaces. The receiver fields below likewise need Receptor and its
                    ' DomicilioFical to exist on the new object.
                    Operacion.Receptor.ClaveCliente = .Item("ClaveCliente").ToString.Trim
                    Operacion.Receptor.Rfc = CStr(IIf(Not IsDBNull(.Item("RFC")), .Item("RFC").ToString, " "))
                    Operacion.Receptor.NombreComercial = CStr(IIf(Not IsDBNull(.Item("NombreComercial")), .Item("NombreComercial").ToString, " "))
                    Operacion.Receptor.RazonSocial = CStr(IIf(Not IsDBNull(.Item("RazonSocial")), .Item("RazonSocial").ToString, " "))
                    Operacion.Receptor.DomicilioFical.Calle = CStr(IIf(Not IsDBNull(.Item("Calle")), .Item("Calle").ToString, " "))
                    Operacion.Receptor.DomicilioFical.noExterior = CStr(IIf(Not IsDBNull(.Item("noExterior")), .Item("noExterior").ToString, " "))
                    Operacion.Receptor.DomicilioFical.noInterior = CStr(IIf(Not IsDBNull(.Item("noInterior")), .Item("noInterior").ToString, " "))
                    Operacion.Receptor.DomicilioFical.Referencia = CStr(IIf(Not IsDBNull(.Item("Referencia")), .Item("Referencia").ToString, " "))
                    Operacion.Receptor.DomicilioFical.Colonia = CStr(IIf(Not IsDBNull(.Item("Colonia")), .Item("Colonia").ToString, " "))
                    Operacion.Receptor.DomicilioFical.Localidad = CStr(IIf(Not IsDBNull(.Item("Localidad")), .Item("Localidad").ToString, " "))
                    Operacion.Receptor.DomicilioFical.Municipio = CStr(IIf(Not IsDBNull(.Item("Municipio")), .Item("Municipio").ToString, " "))
                    Operacion.Receptor.DomicilioFical.Estado = CStr(IIf(Not IsDBNull(.Item("Estado")), .Item("Estado").ToString, " "))
                    Operacion.Receptor.DomicilioFical.Pais = CStr(IIf(Not IsDBNull(.Item("Pais")), .Item("Pais").ToString, " "))
                    Operacion.Receptor.DomicilioFical.CodigoPostal = CStr(IIf(Not IsDBNull(.Item("CodigoPostal")), .Item("CodigoPostal").ToString, " "))
                    ' Email, unlike the address fields above, falls back to an empty string.
                    Operacion.Receptor.Email = CStr(IIf(Not IsDBNull(.Item("Email")), .Item("Email").ToString, ""))
                    ' Subtotal, discount, VAT rate, VAT amount, total and both withheld taxes are
                    ' each assigned, with 0 for any DBNull column.
                    Operacion.Subtotal = CDec(IIf(Not IsDBNull(.Item("TOT_importe")), .Item("TOT_importe"), 0))
                    Operacion.DescuentoImporte = CDec(IIf(Not IsDBNull(.Item("Descuento")), .Item("Descuento"), 0))
                    Operacion.TasaIva = CDec(IIf(Not IsDBNull(.Item("numIVA")), .Item("numIVA"), 0))
                    Operacion.TotalIva = CDec(IIf(Not IsDBNull(.Item("IvaCalculado")), .Item("IvaCalculado"), 0))
                    Operacion.TotalImporte = CDec(IIf(Not IsDBNull(.Item("TotalAPagar")), .Item("TotalAPagar"), 0))
                    Operacion.IsrRetenido = CDec(IIf(Not IsDBNull(.Item("RetencionISR")), .Item("RetencionISR"), 0))
                    Operacion.IvaRetenido = CDec(IIf(Not IsDBNull(.Item("RetencionIVA")), .Item("RetencionIVA"), 0))
                    ' These optional tax fields are assigned only when the column holds a value,
                    ' so a DBNull leaves whatever value the property already has on the new
                    ' object.
                    If Not IsDBNull(.Item("ISHPorciento")) Then Operacion.ISHPorciento = CDec(.Item("ISHPorciento"))
                    If Not IsDBNull(.Item("ISHImporte")) Then Operacion.ISHImporte = CDec(.Item("ISHImporte"))
                    If Not IsDBNull(.Item("ImpLocRetenidoDesc")) Then Operacion.ImpLocRetenidoDescripcion = CStr(.Item("ImpLocRetenidoDesc"))
                    If Not IsDBNull(.Item("ImpLocRetenidoTasa")) Then Operacion.ImpLocRetenidoTasa = CDec(.Item("ImpLocRetenidoTasa"))
                    If Not IsDBNull(.Item("ImpLocRetenidoImporte")) Then Operacion.ImpLocRetenidoImporte = CDec(.Item("ImpLocRetenidoImporte"))
                    If Not IsDBNull(.Item("ImpLocTrasladoDesc")) Then Operacion.ImpLocTrasladoDescripcion = CStr(.Item("ImpLocTrasladoDesc"))
                    If Not IsDBNull(.Item("ImpLocTrasladoTasa")) Then Operacion.ImpLocTrasladoTasa = CDec(.Item("ImpLocTrasladoTasa"))
                    If Not IsDBNull(.Item("ImpLocTrasladoImporte")) Then Operacion.ImpLocTrasladoImporte = CDec(.Item("ImpLocTrasladoImporte"))
                    ' A DBNull flag counts as not generated.
                    Operacion.IsGenerated = CBool(IIf(IsDBNull(.Item("IsGenerated")), False, .Item("IsGenerated")))
                    ' Unlike the text fields above, a DBNull control number becomes Nothing, since
                    ' CStr(Nothing) is Nothing.
                    Operacion.NumeroControl = CStr(IIf(IsDBNull(.Item("NoControl")), Nothing, .Item("NoControl").ToString))
                    ' These three use ToString.Trim directly, so DBNull becomes an empty string
                    ' and surrounding spaces are removed.
                    Operacion.NumCtaPago = .Item("NumCtaPago").ToString.Trim
                    Operacion.FolioFiscalOriginal = .Item("FolioFiscalOrig").ToString.Trim
                    Operacion.SerieFolioFiscalOriginal = .Item("SerieFolioFiscalOrig").ToString.Trim
                    ' The original folio date and amount keep their defaults when DBNull, because
                    ' CDate and CDec would throw on it.
                    If Not IsDBNull(.Item("FechaFolioFiscalOrig")) Then Operacion.FechaFolioFiscalOriginal = CDate(.Item("FechaFolioFiscalOrig"))
                    If Not IsDBNull(.Item("MontoFolioFiscalOrig")) Then Operacion.MontoFolioFiscalOriginal = CDec(.Item("MontoFolioFiscalOrig"))
                    Operacion.Observaciones1 = CStr(IIf(Not IsDBNull(.Item("Observaciones").ToString), .Item("Observaciones").ToString, ""))
                    Operacion.Observaciones2 = CStr(IIf(Not IsDBNull(.Item("Observaciones2").ToString), .Item("Observaciones2").ToString, ""))
                    Operacion.Observaciones3 = CStr(IIf(Not IsDBNull(.Item("Observaciones3").ToString), .Item("Observaciones3").ToString, ""))
                    Operacion.Observaciones4 = CStr(IIf(Not IsDBNull(.Item("Observaciones4").ToString), .Item("Observaciones4").ToString, ""))
                    Operacion.Observaciones5 = CStr(IIf(Not IsDBNull(.Item("Observaciones5").ToString), .Item("Observaciones5").ToString, ""))
                    Operacion.Observaciones10 = CStr(IIf(Not IsDBNull(.Item("Observaciones10").ToString), .Item("Observaciones10").ToString, ""))
                    ' The extra numeric slots keep their existing value when the column is DBNull.
                    If Not IsDBNull(.Item("ExtraNumerico1")) Then Operacion.ExtraNumerico1 = CDec(.Item("ExtraNumerico1"))
                    If Not IsDBNull(.Item("ExtraNumerico2")) Then Operacion.ExtraNumerico2 = CDec(.Item("ExtraNumerico2"))
                    If Not IsDBNull(.Item("ExtraNumerico3")) Then Operacion.ExtraNumerico3 = CDec(.Item("ExtraNumerico3"))
                    If Not IsDBNull(.Item("ExtraNumerico4")) Then Operacion.ExtraNumerico4 = CDec(.Item("ExtraNumerico4"))
                    If Not IsDBNull(.Item("ExtraNumerico5")) Then Operacion.ExtraNumerico5 = CDec(.Item("ExtraNumerico5"))
                    If Not IsDBNull(.Item("ExtraNumerico10")) Then Operacion.ExtraNumerico10 = CDec(.Item("ExtraNumerico10"))
                    ' --  Datos del Libro al que pertenece la Operación
                    If Not IsNothing(SerieInfo) Then
                        Operacion.BookName = BookName
                        Operacion.FolioSerie = SerieInfo.Serie
                        ' FolioNumber is stored as text, and a DBNull column gives an empty
                        ' string.
                        Operacion.FolioNumber = CStr(IIf(Not IsDBNull(.Item("FolioNumber").ToString), .Item("FolioNumber").ToString, 0))
                        Operacion.BookId = SerieInfo.BookId
                        ' A separate CLS_TipoComprobanteBAL on the same ConnectionString resolves
                        ' TipoComprobante from the series' OperationType.
                        Dim tipodet As New CLS_TipoComprobanteBAL With {.ConnectionString = ConnectionString}
                        Operacion.TipoComprobante = tipodet.GetTipoComprobante(SerieInfo.OperationType)
                    End If
                    If Not IsDBNull(.Item("Departamento")) Then Operacion.Departamento = CStr(.Item("Departamento"))
                    If Not IsDBNull(.Item("CveCtaContable")) Then Operacion.CveCtaContable = CStr(.Item("CveCtaContable"))
                    If Not IsDBNull(.Item("PDFFile")) Then Operacion.PDFFile = CStr(.Item("PDFFile"))
                    If Not IsDBNull(.Item("TipoRelacionCFDIRelacionado")) Then Operacion.TipoRelacionCFDIRelacionado = CStr(.Item("TipoRelacionCFDIRelacionado"))
                    If Not IsDBNull(.Item("UUIDCFDIRelacionado")) Then Operacion.UUIDCFDIRelacionado = CStr(.Item("UUIDCFDIRelacionado"))
                    If Not IsDBNull(.Item("ResidenciaFiscal")) Then Operacion.ResidenciaFiscal = CStr(.Item("ResidenciaFiscal"))
                    If Not IsDBNull(.Item("NumRegIdTrib")) Then Operacion.NumRegIdTrib = CStr(.Item("NumRegIdTrib"))
                    If Not IsDBNull(.Item("UsoCFDI")) Then Operacion.UsoCFDI = CStr(.Item("UsoCFDI"))
                    ' Overwrites the UUID set earlier with the trimmed column text, so the final
                    ' value has no surrounding spaces and a DBNull becomes an empty string.
                    ' cxcFolioPoliza and CveCtaContablePago follow the same rule.
                    Operacion.UUID = .Item("UUID").ToString.Trim
                    Operacion.cxcFolioPoliza = .Item("cxcFolioPoliza").ToString.Trim
                    Operacion.CveCtaContablePago = .Item("CveCtaContablePago").ToString.Trim

                    If Not IsDBNull(.Item("Propina")) Then Operacion.Propina = CDec(.Item("Propina"))
                    ' GranTotal is the only column tested for existence, so header tables without
                    ' it are still accepted and GranTotal keeps its default.
                    If Data.Columns.Contains("GranTotal") Then
                        If Not IsDBNull(.Item("GranTotal")) Then Operacion.GranTotal = CDec(.Item("GranTotal"))
                    End If
                    Operacion.Observaciones11 = CStr(IIf(Not IsDBNull(.Item("Observaciones11").ToString), .Item("Observaciones11").ToString, ""))
                    Operacion.Observaciones12 = CStr(IIf(Not IsDBNull(.Item("Observaciones12").ToString), .Item("Observaciones12").ToString, ""))
                    Operacion.Observaciones13 = CStr(IIf(Not IsDBNull(.Item("Observaciones13").ToString), .Item("Observaciones13").ToString, ""))
                    Operacion.Observaciones14 = CStr(IIf(Not IsDBNull(.Item("Observaciones14").ToString), .Item("Observaciones14").ToString, ""))
                    Operacion.Observaciones15 = CStr(IIf(Not IsDBNull(.Item("Observaciones15").ToString), .Item("Observaciones15").ToString, ""))
                    ' Only a stored value equal to 1 sets True; for example, 0 or 2 gives False,
                    ' and DBNull leaves the property untouched. The comparison is made on the
                    ' Object value through late binding.
                    If Not IsDBNull(.Item("GenNotaAnticipo")) Then Operacion.GenNotaAnticipo = CBool(IIf(.Item("GenNotaAnticipo") = 1, True, False))
                    If Not IsDBNull(.Item("EstadoPagado")) Then Operacion.EstadoPagado = CInt(.Item("EstadoPagado"))

                    ' The customer id and the environmental and local tax fields follow the
                    ' optional pattern: each is set only from a non-null column.
                    If Not IsDBNull(.Item("IDCliente")) Then Operacion.IDCliente = CInt(.Item("IDCliente"))
                    If Not IsDBNull(.Item("ImpSanAmbientalPorciento")) Then Operacion.ImpSanAmbientalPorciento = CDec(.Item("ImpSanAmbientalPorciento"))
                    If Not IsDBNull(.Item("ImpSanAmbientalImporte")) Then Operacion.ImpSanAmbientalImporte = CDec(.Item("ImpSanAmbientalImporte"))
                    If Not IsDBNull(.Item("ImpuestosLocales")) Then Operacion.ImpuestosLocales = CStr(.Item("ImpuestosLocales"))

                    If Not IsDBNull(.Item("quienvende")) Then Operacion.quienvende = CStr(.Item("quienvende"))
                    ' IDFacturaFija is converted with CInt, so a non-null value that cannot
                    ' convert to an integer throws.
                    If Not IsDBNull(.Item("IDFacturaFija")) Then Operacion.IDFacturaFija = CInt(.Item("IDFacturaFija"))
                    If Not IsDBNull(.Item("Version")) Then Operacion.Version = CStr(.Item("Version"))
                    ' --  Cargando el detalle
                    If Not IsNothing(SerieInfo) Then Operacion.Detalle = GetOperacionDetail(SerieInfo, Operacion)

                End With
            End If
            ' Nothing here means no row matched the book and number.
            Return Operacion
        Catch ex As Exception
			' Any failure, including a missing column or a failed conversion, reaches the caller.
			' Throw ex restarts the exception's stack trace at this line.
			Throw ex
        End Try
    End Function

End Class
