' Loads one operation header by its document number and maps its row into a CLS_OperacionInfo,
' with its detail lines when a series is given. A master lookup first resolves which header table
' belongs to the operation book, then a single query reads that table and the first matching row
' is copied field by field. SQL nulls become fixed fallback values (zero, empty text, a single
' space, "." or "MXN"), or leave the property as it was. When SerieInfo is supplied, the series,
' book, voucher type and detail lines are also filled in, the detail last, from the completed
' header. When no row matches, the method returns Nothing.
Partial Public Class CLS_OperacionDAO

    Inherits CLS_BaseDataObject

#Region "Métodos Públicos"

    Public Function GetOperacionByComprobante(ByVal SerieInfo As CLS_SerieInfo,
                                        ByVal OperationBookId As Integer,
                                        ByVal OperationId As Integer) As CLS_OperacionInfo
        ' Any failure in the table lookup, the query or a type conversion below is rethrown to the
        ' caller, so a bad column value aborts the whole load instead of returning a partial
        ' result.
        Try
            ' Stays Nothing unless a row is found, which is how callers tell "not found" apart
            ' from a loaded operation.
            Dim Result As CLS_OperacionInfo = Nothing
            ' The master lookup gets this DAO's connection string, so the table name is resolved
            ' in the same database the query will run against.
            Dim MaestraDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            ' Each operation book keeps its headers in its own table. The query cannot be built
            ' until this name is known, and the same name is reused later as BookName.
            Dim HeaderTableName As String = MaestraDAO.GetHeaderTableName(OperationBookId)

            ' The num_doc > 0 condition means an OperationId of 0 or below never matches. For
            ' example, OperationId 0 returns Nothing even if a row with num_doc 0 exists.
            Dim Sql As String = String.Format("select * from {0} where (num_doc > 0) and (num_doc = {1})",
                                              HeaderTableName, OperationId)
            ' Both extra arguments are passed as Nothing, and the values are already placed in the
            ' SQL text.
            Dim Datos As DataTable = Me.ExecuteDatatable(Sql, Nothing, Nothing)
            ' Both a null table and an empty one lead straight to returning Nothing. Only the
            ' first row is read, so any further rows with the same num_doc are ignored.
            If Not Datos Is Nothing AndAlso Datos.Rows.Count > 0 Then
                Dim R As DataRow = Datos.Rows(0)
                Result = New CLS_OperacionInfo()
                ' num_doc and fha_alta are converted without a null check, so a DBNull in either
                ' one makes CType throw and the whole call fails.
                Result.Id = CType(R.Item("num_doc"), Integer)
                Result.FechaFactura = CType(R.Item("fha_alta"), Date)
                Result.FormaPago = CType(IIf(Not IsDBNull(R.Item("FormaDePago").ToString()), R.Item("FormaDePago").ToString(), "."), String)
                Result.CondicionesPago = CType(IIf(Not IsDBNull(R.Item("CondicionesPago").ToString()), R.Item("CondicionesPago").ToString(), "."), String)
                Result.MotivoDescuento = CType(IIf(Not IsDBNull(R.Item("MotivoDescuento").ToString()), R.Item("MotivoDescuento").ToString(), "."), String)
                Result.MetodoPago = CType(IIf(Not IsDBNull(R.Item("MetodoDePago").ToString()), R.Item("MetodoDePago").ToString(), "."), String)

                Result.NumeroOrden = CType(IIf(Not IsDBNull(R.Item("NoDeOrden").ToString()), R.Item("NoDeOrden").ToString(), "0"), String)

                ' Empty text or exactly "PESOS" maps to "MXN", and any other value is kept
                ' trimmed. For example, "" gives "MXN", "PESOS" gives "MXN" and " USD " gives
                ' "USD".
                Result.Moneda = CType(IIf(String.IsNullOrEmpty(R.Item("Moneda").ToString()) OrElse R.Item("Moneda").ToString() = "PESOS", "MXN", R.Item("Moneda").ToString().Trim()), String)
                ' A missing exchange rate becomes 0, which the Decimal conversion accepts.
                Result.Paridad = CType(IIf(Not IsDBNull(R.Item("Paridad")), R.Item("Paridad"), 0), Decimal)
                ' This value is replaced further down by the trimmed UUID text, so the later
                ' assignment is the one that holds.
                Result.UUID = CType(IIf(Not IsDBNull(R.Item("UUID")), R.Item("UUID"), ""), String)
                ' Issuing-place address parts fall back to a single space, not an empty string,
                ' when the column is DBNull.
                Result.ExpedidoEn.Nombre = CType(IIf(Not IsDBNull(R.Item("ExpedidoEn")), R.Item("ExpedidoEn").ToString(), " "), String)
                Result.ExpedidoEn.Calle = CType(IIf(Not IsDBNull(R.Item("ExpCalle")), R.Item("ExpCalle").ToString(), " "), String)
                Result.ExpedidoEn.NoExterior = CType(IIf(Not IsDBNull(R.Item("ExpNoExterior")), R.Item("ExpNoExterior").ToString(), " "), String)
                Result.ExpedidoEn.NoInterior = CType(IIf(Not IsDBNull(R.Item("ExpNoInterior")), R.Item("ExpNoInterior").ToString(), " "), String)
                Result.ExpedidoEn.Referencia = CType(IIf(Not IsDBNull(R.Item("ExpReferencia")), R.Item("ExpReferencia").ToString(), " "), String)
                Result.ExpedidoEn.Colonia = CType(IIf(Not IsDBNull(R.Item("ExpColonia")), R.Item("ExpColonia").ToString(), " "), String)
                Result.ExpedidoEn.Localidad = CType(IIf(Not IsDBNull(R.Item("ExpLocalidad")), R.Item("ExpLocalidad").ToString(), " "), String)
                Result.ExpedidoEn.Municipio = CType(IIf(Not IsDBNull(R.Item("ExpMunicipio")), R.Item("ExpMunicipio").ToString(), " "), String)
                Result.ExpedidoEn.Estado = CType(IIf(Not IsDBNull(R.Item("ExpEstado")), R.Item("ExpEstado").ToString(), " "), String)
                Result.ExpedidoEn.Pais = CType(IIf(Not IsDBNull(R.Item("ExpPais")), R.Item("ExpPais").ToString(), " "), String)
                Result.ExpedidoEn.CodigoPostal = CType(IIf(Not IsDBNull(R.Item("ExpCodigoPostal")), R.Item("ExpCodigoPostal").ToString(), " "), String)
                Result.ExpedidoEn.LugarExpedicion = CType(IIf(Not IsDBNull(R.Item("ExpLugarExpedicion")), R.Item("ExpLugarExpedicion").ToString(), " "), String)
                ' DBNull.ToString yields an empty string, so a null client key becomes "" after
                ' Trim instead of throwing.
                Result.Receptor.ClaveCliente = R.Item("ClaveCliente").ToString().Trim()
                Result.Receptor.Rfc = CType(IIf(Not IsDBNull(R.Item("RFC")), R.Item("RFC").ToString(), " "), String)
                Result.Receptor.NombreComercial = CType(IIf(Not IsDBNull(R.Item("NombreComercial")), R.Item("NombreComercial").ToString(), " "), String)
                Result.Receptor.RazonSocial = CType(IIf(Not IsDBNull(R.Item("RazonSocial")), R.Item("RazonSocial").ToString(), " "), String)
                ' The receiver's fiscal address follows the same rule as the issuing address: a
                ' single space when the column is null.
                Result.Receptor.DomicilioFical.Calle = CType(IIf(Not IsDBNull(R.Item("Calle")), R.Item("Calle").ToString(), " "), String)
                Result.Receptor.DomicilioFical.noExterior = CType(IIf(Not IsDBNull(R.Item("noExterior")), R.Item("noExterior").ToString(), " "), String)
                Result.Receptor.DomicilioFical.noInterior = CType(IIf(Not IsDBNull(R.Item("noInterior")), R.Item("noInterior").ToString(), " "), String)
                Result.Receptor.DomicilioFical.Referencia = CType(IIf(Not IsDBNull(R.Item("Referencia")), R.Item("Referencia").ToString(), " "), String)
                Result.Receptor.DomicilioFical.Colonia = CType(IIf(Not IsDBNull(R.Item("Colonia")), R.Item("Colonia").ToString(), " "), String)
                Result.Receptor.DomicilioFical.Localidad = CType(IIf(Not IsDBNull(R.Item("Localidad")), R.Item("Localidad").ToString(), " "), String)
                Result.Receptor.DomicilioFical.Municipio = CType(IIf(Not IsDBNull(R.Item("Municipio")), R.Item("Municipio").ToString(), " "), String)
                Result.Receptor.DomicilioFical.Estado = CType(IIf(Not IsDBNull(R.Item("Estado")), R.Item("Estado").ToString(), " "), String)
                Result.Receptor.DomicilioFical.Pais = CType(IIf(Not IsDBNull(R.Item("Pais")), R.Item("Pais").ToString(), " "), String)
                Result.Receptor.DomicilioFical.CodigoPostal = CType(IIf(Not IsDBNull(R.Item("CodigoPostal")), R.Item("CodigoPostal").ToString(), " "), String)
                ' Unlike the address fields, a null Email falls back to an empty string.
                Result.Receptor.Email = CType(IIf(Not IsDBNull(R.Item("Email")), R.Item("Email").ToString(), ""), String)
                ' Money and rate columns default to 0 when null. A voucher with no discount or
                ' withholdings therefore carries zeros in those fields, never an unset value.
                Result.Subtotal = CType(IIf(Not IsDBNull(R.Item("TOT_importe")), R.Item("TOT_importe"), 0), Decimal)
                Result.DescuentoImporte = CType(IIf(Not IsDBNull(R.Item("Descuento")), R.Item("Descuento"), 0), Decimal)
                Result.TasaIva = CType(IIf(Not IsDBNull(R.Item("numIVA")), R.Item("numIVA"), 0), Decimal)
                Result.TotalIva = CType(IIf(Not IsDBNull(R.Item("IvaCalculado")), R.Item("IvaCalculado"), 0), Decimal)
                Result.TotalImporte = CType(IIf(Not IsDBNull(R.Item("TotalAPagar")), R.Item("TotalAPagar"), 0), Decimal)
                Result.IsrRetenido = CType(IIf(Not IsDBNull(R.Item("RetencionISR")), R.Item("RetencionISR"), 0), Decimal)
                Result.IvaRetenido = CType(IIf(Not IsDBNull(R.Item("RetencionIVA")), R.Item("RetencionIVA"), 0), Decimal)
                'impuestos locales

                If Not IsDBNull(R.Item("ISHPorciento")) Then
                    Result.ISHPorciento = CType(R.Item("ISHPorciento"), Decimal)
                End If

                If Not IsDBNull(R.Item("ISHImporte")) Then
                    Result.ISHImporte = CType(R.Item("ISHImporte"), Decimal)
                End If

                If Not IsDBNull(R.Item("ImpLocRetenidoDesc")) Then
                    Result.ImpLocRetenidoDescripcion = CType(R.Item("ImpLocRetenidoDesc"), String)
                End If

                If Not IsDBNull(R.Item("ImpLocRetenidoTasa")) Then
                    Result.ImpLocRetenidoTasa = CType(R.Item("ImpLocRetenidoTasa"), Decimal)
                End If

                If Not IsDBNull(R.Item("ImpLocRetenidoImporte")) Then
                    Result.ImpLocRetenidoImporte = CType(R.Item("ImpLocRetenidoImporte"), Decimal)
                End If

                If Not IsDBNull(R.Item("ImpLocTrasladoDesc")) Then
                    Result.ImpLocTrasladoDescripcion = CType(R.Item("ImpLocTrasladoDesc"), String)
                End If

                If Not IsDBNull(R.Item("ImpLocTrasladoTasa")) Then
                    Result.ImpLocTrasladoTasa = CType(R.Item("ImpLocTrasladoTasa"), Decimal)
                End If

                If Not IsDBNull(R.Item("ImpLocTrasladoImporte")) Then
                    Result.ImpLocTrasladoImporte = CType(R.Item("ImpLocTrasladoImporte"), Decimal)
                End If


                ' A null IsGenerated is read as False.
                Result.IsGenerated = CType(IIf(Not IsDBNull(R.Item("IsGenerated")), R.Item("IsGenerated"), False), Boolean)
                ' A null control number leaves NumeroControl as Nothing, not empty text, so
                ' callers must handle Nothing here.
                Result.NumeroControl = CType(IIf(Not IsDBNull(R.Item("NoControl")), R.Item("NoControl").ToString(), Nothing), String)
                ' These original-folio text columns go through ToString and Trim with no null
                ' check, so a null becomes an empty string.
                Result.NumCtaPago = R.Item("NumCtaPago").ToString().Trim()
                Result.FolioFiscalOriginal = R.Item("FolioFiscalOrig").ToString().Trim()
                Result.SerieFolioFiscalOriginal = R.Item("SerieFolioFiscalOrig").ToString().Trim()
                ' The original folio's date and amount are copied only when present, since a
                ' DBNull cannot be converted to Date or Decimal.
                If Not IsDBNull(R.Item("FechaFolioFiscalOrig")) Then
                    Result.FechaFolioFiscalOriginal = CType(R.Item("FechaFolioFiscalOrig"), Date)
                End If
                If Not IsDBNull(R.Item("MontoFolioFiscalOrig")) Then
                    Result.MontoFolioFiscalOriginal = CType(R.Item("MontoFolioFiscalOrig"), Decimal)
                End If
                Result.Observaciones1 = CType(IIf(Not IsDBNull(R.Item("Observaciones").ToString()), R.Item("Observaciones").ToString(), ""), String)
                Result.Observaciones2 = CType(IIf(Not IsDBNull(R.Item("Observaciones2").ToString()), R.Item("Observaciones2").ToString(), ""), String)
                Result.Observaciones3 = CType(IIf(Not IsDBNull(R.Item("Observaciones3").ToString()), R.Item("Observaciones3").ToString(), ""), String)
                Result.Observaciones4 = CType(IIf(Not IsDBNull(R.Item("Observaciones4").ToString()), R.Item("Observaciones4").ToString(), ""), String)
                Result.Observaciones5 = CType(IIf(Not IsDBNull(R.Item("Observaciones5").ToString()), R.Item("Observaciones5").ToString(), ""), String)
                Result.Observaciones10 = CType(IIf(Not IsDBNull(R.Item("Observaciones10").ToString()), R.Item("Observaciones10").ToString(), ""), String)
                ' The extra numeric slots are copied one by one and only when not null, leaving
                ' the other properties untouched.
                If Not IsDBNull(R.Item("ExtraNumerico1")) Then
                    Result.ExtraNumerico1 = CType(R.Item("ExtraNumerico1"), Decimal)
                End If
                If Not IsDBNull(R.Item("ExtraNumerico2")) Then
                    Result.ExtraNumerico2 = CType(R.Item("ExtraNumerico2"), Decimal)
                End If
                If Not IsDBNull(R.Item("ExtraNumerico3")) Then
                    Result.ExtraNumerico3 = CType(R.Item("ExtraNumerico3"), Decimal)
                End If
                If Not IsDBNull(R.Item("ExtraNumerico4")) Then
                    Result.ExtraNumerico4 = CType(R.Item("ExtraNumerico4"), Decimal)
                End If
                If Not IsDBNull(R.Item("ExtraNumerico5")) Then
                    Result.ExtraNumerico5 = CType(R.Item("ExtraNumerico5"), Decimal)
                End If
                If Not IsDBNull(R.Item("ExtraNumerico10")) Then
                    Result.ExtraNumerico10 = CType(R.Item("ExtraNumerico10"), Decimal)
                End If
                ' Series-dependent data is filled only when a series is supplied. Without it,
                ' BookName, FolioSerie, FolioNumber, BookId and TipoComprobante are not set here.
                If Not IsNothing(SerieInfo) Then
                    ' BookName takes the resolved table name, not a display name, so it matches
                    ' the table the row came from.
                    Result.BookName = HeaderTableName
                    Result.FolioSerie = SerieInfo.Serie
                    ' FolioNumber is stored as text, and a null column becomes an empty string
                    ' through ToString.
                    Result.FolioNumber = CType(IIf(Not IsDBNull(R.Item("FolioNumber").ToString()), R.Item("FolioNumber").ToString(), 0), String)
                    Result.BookId = SerieInfo.BookId
                    Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL() With {.ConnectionString = Me.ConnectionString}
                    ' The voucher type is looked up from the series' OperationType through a new
                    ' business object on the same connection, not read from the header row.
                    Result.TipoComprobante = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)
                End If
                If Not IsDBNull(R.Item("Departamento")) Then
                    Result.Departamento = CType(R.Item("Departamento"), String)
                End If
                If Not IsDBNull(R.Item("CveCtaContable")) Then
                    ' The raw column value is assigned without an explicit conversion, so its type
                    ' is left to the property's own conversion.
                    Result.CveCtaContable = R.Item("CveCtaContable")
                End If

                If Not IsDBNull(R.Item("PDFFile")) Then
                    Result.PDFFile = CType(R.Item("PDFFile"), String)
                End If

                If Not IsDBNull(R.Item("TipoRelacionCFDIRelacionado")) Then
                    Result.TipoRelacionCFDIRelacionado = CType(R.Item("TipoRelacionCFDIRelacionado"), String)
                End If

                If Not IsDBNull(R.Item("UUIDCFDIRelacionado")) Then
                    Result.UUIDCFDIRelacionado = CType(R.Item("UUIDCFDIRelacionado"), String)
                End If

                If Not IsDBNull(R.Item("ResidenciaFiscal")) Then
                    Result.ResidenciaFiscal = CType(R.Item("ResidenciaFiscal"), String)
                End If

                If Not IsDBNull(R.Item("NumRegIdTrib")) Then
                    Result.NumRegIdTrib = CType(R.Item("NumRegIdTrib"), String)
                End If

                If Not IsDBNull(R.Item("UsoCFDI")) Then
                    Result.UsoCFDI = CType(R.Item("UsoCFDI"), String)
                End If

                ' This replaces the UUID set earlier with the trimmed text. A null column gives an
                ' empty string here as well.
                Result.UUID = R.Item("UUID").ToString().Trim()
                Result.cxcFolioPoliza = R.Item("cxcFolioPoliza").ToString().Trim()
                Result.CveCtaContablePago = R.Item("CveCtaContablePago").ToString().Trim()
                If Not IsDBNull(R.Item("Propina")) Then
                    Result.Propina = CType(R.Item("Propina"), Decimal)
                End If
                ' GranTotal is the one column whose presence is checked first. Every other column
                ' read in this method must exist in the header table, or R.Item throws
                ' ArgumentException.
                If R.Table.Columns.Contains("GranTotal") Then
                    If Not IsDBNull(R.Item("GranTotal")) Then
                        Result.GranTotal = CType(R.Item("GranTotal"), Decimal)
                    End If
                End If
                Result.Observaciones11 = CType(IIf(Not IsDBNull(R.Item("Observaciones11").ToString()), R.Item("Observaciones11").ToString(), ""), String)
                Result.Observaciones12 = CType(IIf(Not IsDBNull(R.Item("Observaciones12").ToString()), R.Item("Observaciones12").ToString(), ""), String)
                Result.Observaciones13 = CType(IIf(Not IsDBNull(R.Item("Observaciones13").ToString()), R.Item("Observaciones13").ToString(), ""), String)
                Result.Observaciones14 = CType(IIf(Not IsDBNull(R.Item("Observaciones14").ToString()), R.Item("Observaciones14").ToString(), ""), String)
                Result.Observaciones15 = CType(IIf(Not IsDBNull(R.Item("Observaciones15").ToString()), R.Item("Observaciones15").ToString(), ""), String)
                If Not IsDBNull(R.Item("GenNotaAnticipo")) Then
                    ' A stored 1 maps to True and any other non-null value maps to False. A null
                    ' leaves the property unchanged.
                    Result.GenNotaAnticipo = CType(IIf(R.Item("GenNotaAnticipo") = 1, True, False), Boolean)
                End If
                If Not IsDBNull(R.Item("EstadoPagado")) Then
                    Result.EstadoPagado = CType(R.Item("EstadoPagado"), Integer)
                End If
                ' The numeric client id is copied only when present, separately from the trimmed
                ' ClaveCliente text read earlier.
                If Not IsDBNull(R.Item("IDCliente")) Then
                    Result.IDCliente = CType(R.Item("IDCliente"), Integer)
                End If
                ' The environmental-tax rate and amount, like the local taxes above, are copied
                ' only when the column is not null.
                If Not IsDBNull(R.Item("ImpSanAmbientalPorciento")) Then
                    Result.ImpSanAmbientalPorciento = CType(R.Item("ImpSanAmbientalPorciento"), Decimal)
                End If
                If Not IsDBNull(R.Item("ImpSanAmbientalImporte")) Then
                    Result.ImpSanAmbientalImporte = CType(R.Item("ImpSanAmbientalImporte"), Decimal)
                End If
                If Not IsDBNull(R.Item("ImpuestosLocales")) Then
                    Result.ImpuestosLocales = CType(R.Item("ImpuestosLocales"), String)
                End If
                If Not IsDBNull(R.Item("quienvende")) Then
                    Result.quienvende = CType(R.Item("quienvende"), String)
                End If

                ' The fixed-invoice id is converted to Integer only when present, so a null column
                ' leaves IDFacturaFija as it was.
                If Not IsDBNull(R.Item("IDFacturaFija")) Then
                    Result.IDFacturaFija = CType(R.Item("IDFacturaFija"), Integer)
                End If
                If Not IsNothing(SerieInfo) Then
                    ' The detail lines are loaded last, so every header field is already populated
                    ' when Result is passed to GetOperacionDetail. This call is skipped when no
                    ' series is given, which leaves Detail unset.
                    Result.Detalle = Me.GetOperacionDetail(SerieInfo, Result)
                End If
            End If
            ' Returns the filled operation, or Nothing when the book table has no row with that
            ' positive document number.
            Return Result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
