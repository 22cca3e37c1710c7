' Turns one DataRow of invoice operation data into a CLS_InterfaseGenericOperationInfo header for
' the rest of CLS_GenericSQLInterfaseDAO to use. GetSQLOperationHeader copies columns into the
' object and fills gaps with defaults: the only configured series, branch 1, or the current clock
' time. A CLS_Book instance checks whether the series, branch and document-type books exist, and
' each lookup runs only when its book exists. When the currency is neither PESOS nor MXN, amounts
' are multiplied by the exchange rate. Any failure is logged to the console and rethrown as a
' plain Exception whose message names the method.
Imports CFDLib
Imports LORVAVEX.MINETRA.Satelites.Facturak.BL
Imports formsCommon = LORVAVEX.MINETRA.Satelites.Facturak
Imports libFacturak = LORVAVEX.MINETRA.Satelites.Facturak

Namespace DataLayer.Interfaces
    Partial Public Class CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Only columns tested with Columns.Contains are optional; reading any other column that
        ''' the row's table lacks throws from the DataRow indexer and ends in the Catch below. Text
        ''' columns go through ToString.Trim, so a DBNull value becomes an empty string rather than
        ''' Nothing.
        ''' </summary>
        Private Function GetSQLOperationHeader(ByVal Row As DataRow) As formsCommon.EntityObjects.CLS_InterfaseGenericOperationInfo
            Try
                ' A Nothing row goes to the Else branch, whose exception is caught and rewrapped
                ' like any other failure.
                If Not Row Is Nothing Then
                    Dim operationInfo As New formsCommon.EntityObjects.CLS_InterfaseGenericOperationInfo()
                    With operationInfo
                        If Not IsDBNull(Row("Id")) Then
                            ' Val parses only the leading numeric part of the value's text and
                            ' returns a Double, so a value such as "12A" yields 12 instead of
                            ' failing.
                            .Id = Val(Row("Id"))
                        End If
                        If Not IsDBNull(Row("NoFacturaFolio")) Then
                            .FolioNumber = Val(Row("NoFacturaFolio"))
                        End If
                        ' The folio comes from NoFacturaFolio first; FacturakFolio is used only
                        ' when that value was DBNull or parsed to 0.
                        If .FolioNumber = 0 Then
                            If Not IsDBNull(Row("FacturakFolio")) Then
                                .FolioNumber = Val(Row("FacturakFolio"))
                            End If
                        End If
                        'Se valida que exista el libro para hacer la búsqueda del folio
                        Dim dao As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                        ' This one book object answers the three later existence checks (series,
                        ' branches, document types), so it needs the Facturak connection string
                        ' before its first use.
                        dao.ConnectionString = FacturakConnectionString
                        Dim sucursalID As Integer
                        ' An explicit Serie always wins. When it is blank, a series is inferred
                        ' only if the series book exists and its table has exactly one row; with
                        ' zero or several rows FolioSerie keeps its default.
                        If IsDBNull(Row("Serie")) OrElse Row("Serie").ToString.Trim = "" Then
                            'Se valida que exista el libro para hacer la búsqueda del folio
                            If dao.ChkifBookExists(CLS_SerieDAO.BookName) Then
                                Dim ds As DataTable
                                Dim bal As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
                                ds = bal.GetSeriesTable
                                If Not ds Is Nothing Then
                                    If ds.Rows.Count > 0 Then
                                        If ds.Rows.Count = 1 Then
                                            .FolioSerie = ds.Rows(0)("Series").ToString.Trim
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            .FolioSerie = Row("Serie").ToString.Trim
                        End If

                        If Not IsDBNull(Row("Version")) Then
                            ' SetCFDVersion gets the trimmed Version before the remaining fields
                            ' are read; the raw value is also stored in .Version further down.
                            SetCFDVersion(Row("Version").ToString.Trim)
                        End If

                        ' Branch resolution, traced: DBNull or "0" gives 1 (OrElse short-circuits,
                        ' so the second test is skipped); "" gives 1 through the second test; "5"
                        ' gives 5 through CInt; a non-empty, non-numeric text such as "A" reaches
                        ' CInt, throws, and is wrapped by the Catch.
                        If Not (Not IsDBNull(Row("ClaveSucursal")) AndAlso Row("ClaveSucursal").ToString.Trim <> "0") OrElse (Not IsNumeric(Row("ClaveSucursal").ToString.Trim) AndAlso Row("ClaveSucursal").ToString.Trim = "") Then
                            sucursalID = 1
                        Else
                            sucursalID = CInt(Row("ClaveSucursal"))
                        End If

                        ' The invoice date defaults to now and is replaced by Fecha when present.
                        .FechaFactura = Date.Now
                        If Not IsDBNull(Row("Fecha")) Then
                            .FechaFactura = CDate(Row("Fecha"))
                            ' A Fecha whose time part is exactly 00:00:00 is treated as date-only
                            ' and receives the current hour, minute and second, keeping its own
                            ' year, month and day.
                            If .FechaFactura.Hour = 0 AndAlso .FechaFactura.Minute = 0 AndAlso .FechaFactura.Second = 0 Then
                                .FechaFactura = New Date(.FechaFactura.Year, .FechaFactura.Month, .FechaFactura.Day, Now.Hour, Now.Minute, Now.Second)
                            End If
                        End If
                        .FormaPago = Row("FormaDePago").ToString.Trim
                        .CondicionesPago = Row("CondicionesDePago").ToString.Trim
                        .MetodoPago = Row("MetodoDePago").ToString.Trim
                        .MotivoDescuento = Row("MotivoDeDescuento").ToString.Trim
                        .Moneda = Row("Moneda").ToString.Trim
                        ' TipoDeCambio is parsed from its trimmed text with the current culture,
                        ' so DBNull (empty text) or any non-numeric text throws here; the column
                        ' must always hold a number.
                        .Paridad = Convert.ToDecimal(Row("TipoDeCambio").ToString.Trim)
                        .NumeroControl = Row("NoDeControl").ToString.Trim
                        .NumeroOrden = Row("NoDeOrden").ToString.Trim
                        .NumeroRemision = Row("NoDeRemision").ToString.Trim
                        ' The branch id is stored even when the branch book is missing; in that
                        ' case the branch address fields stay at their defaults.
                        .Sucursal.Id = sucursalID
                        If (dao.ChkifBookExists("eFact_Sucursales")) Then
                            Dim sucursalBAL As New formsCommon.BusinessLayer.CLS_SucursalBAL
                            sucursalBAL.ConnectionString = FacturakConnectionString
                            If sucursalBAL.ConnectionString Is Nothing Then
                                ' If the assigned connection string reads back as Nothing, the
                                ' class's general ConnectionString is used instead.
                                sucursalBAL.ConnectionString = ConnectionString
                            End If
                            Dim sucursal As formsCommon.EntityObjects.CLS_SurcursalInfo = sucursalBAL.GetSucursal(sucursalID)
                            If sucursal Is Nothing Then
                                ' With the branch book present, an id that GetSucursal cannot find
                                ' aborts the whole header, with the id in the message.
                                Throw New Exception(String.Format("No fue posible encontrar la sucursal [{0}].", sucursalID))
                            End If
                            ' Every address field, including LugarExpedicion, is copied one by one
                            ' from the catalog branch into the header's own Sucursal object.
                            .Sucursal.Nombre = sucursal.Nombre
                            .Sucursal.Calle = sucursal.Calle
                            .Sucursal.CodigoPostal = sucursal.CodigoPostal
                            .Sucursal.Colonia = sucursal.Colonia
                            .Sucursal.Estado = sucursal.Estado
                            .Sucursal.Localidad = sucursal.Localidad
                            .Sucursal.Municipio = sucursal.Municipio
                            .Sucursal.NoExterior = sucursal.NoExterior
                            .Sucursal.NoInterior = sucursal.NoInterior
                            .Sucursal.Pais = sucursal.Pais
                            .Sucursal.Referencia = sucursal.Referencia
                            .Sucursal.LugarExpedicion = sucursal.LugarExpedicion
                        End If
                        ' Receiver and delivery data are copied as trimmed text, so absent values
                        ' arrive as empty strings. The delivery address keeps only Colonia, taken
                        ' from the Direccion column, and Estado.
                        .Receptor.ClaveCliente = Row("ReceptorClave").ToString.Trim
                        .Receptor.Rfc = Row("ReceptorRFC").ToString.Trim
                        .Receptor.NombreComercial = Row("ReceptorNombreComercial").ToString.Trim
                        .Receptor.RazonSocial = Row("ReceptorRazonSocial").ToString.Trim
                        .Receptor.RegimenFiscalReceptor = Row("RegimenFiscalReceptor").ToString.Trim
                        .Receptor.DomicilioFical.Calle = Row("ReceptorCalle").ToString.Trim
                        .Receptor.DomicilioFical.noExterior = Row("ReceptorNoExterior").ToString.Trim
                        .Receptor.DomicilioFical.noInterior = Row("ReceptorNoInterior").ToString.Trim
                        .Receptor.DomicilioFical.Referencia = Row("ReceptorReferencia").ToString.Trim
                        .Receptor.DomicilioFical.Colonia = Row("ReceptorColonia").ToString.Trim
                        .Receptor.DomicilioFical.Localidad = Row("ReceptorLocalidad").ToString.Trim
                        .Receptor.DomicilioFical.Municipio = Row("ReceptorMunicipio").ToString.Trim
                        .Receptor.DomicilioFical.Estado = Row("ReceptorEstado").ToString.Trim
                        .Receptor.DomicilioFical.Pais = Row("ReceptorPais").ToString.Trim
                        .Receptor.DomicilioFical.CodigoPostal = Row("ReceptorCodigoPostal").ToString.Trim
                        .Receptor.Email = Row("ReceptorEmail").ToString.Trim
                        .Receptor.ResidenciaFiscal = Row("ReceptorResidenciaFiscal").ToString.Trim

                        .EntregarA.NombreComercial = Row("ReceptorEntregarANombre").ToString.Trim
                        .EntregarA.RazonSocial = Row("ReceptorEntregarARazonSocial").ToString.Trim
                        .EntregarA.DomicilioFical.Colonia = Row("ReceptorEntregarADireccion").ToString.Trim
                        .EntregarA.DomicilioFical.Estado = Row("ReceptorEntregarAEstado").ToString.Trim
                        ' Monetary and rate fields are set only when the column is not DBNull;
                        ' otherwise they keep whatever value the new object starts with. Only the
                        ' IEPS columns may be missing from the table.
                        If Not IsDBNull(Row("SubTotal")) Then
                            .Subtotal = Convert.ToDecimal(Row("SubTotal"))
                        End If
                        If Not IsDBNull(Row("DescuentoPorcentaje")) Then
                            .DescuentoPorciento = Convert.ToDecimal(Row("DescuentoPorcentaje"))
                        End If
                        If Not IsDBNull(Row("DescuentoImporte")) Then
                            .DescuentoImporte = Convert.ToDecimal(Row("DescuentoImporte"))
                        End If
                        If Not IsDBNull(Row("IvaRetenido")) Then
                            .IvaRetenido = Convert.ToDecimal(Row("IvaRetenido"))
                        End If
                        If Not IsDBNull(Row("IsrRetenido")) Then
                            .IsrRetenido = Convert.ToDecimal(Row("IsrRetenido"))
                        End If
                        If Row.Table.Columns.Contains("IepsImporte") AndAlso Not IsDBNull(Row("IepsImporte")) Then
                            .IepsImporte = Convert.ToDecimal(Row("IepsImporte"))
                        End If
                        If Row.Table.Columns.Contains("IepsPorcentaje") AndAlso Not IsDBNull(Row("IepsPorcentaje")) Then
                            .IepsPorciento = Convert.ToDecimal(Row("IepsPorcentaje"))
                        End If
                        If Not IsDBNull(Row("IvaPorcentaje")) Then
                            .TasaIva = Convert.ToDecimal(Row("IvaPorcentaje"))
                        End If
                        If Not IsDBNull(Row("IvaImporte")) Then
                            .TotalIva = Convert.ToDecimal(Row("IvaImporte"))
                        End If
                        If Not IsDBNull(Row("IshImporte")) Then
                            .ISHImporte = Convert.ToDecimal(Row("IshImporte"))
                        End If
                        If Not IsDBNull(Row("IshPorcentaje")) Then
                            .ISHPorciento = Convert.ToDecimal(Row("IshPorcentaje"))
                        End If
                        If Not IsDBNull(Row("TotalFactura")) Then
                            .TotalImporte = Convert.ToDecimal(Row("TotalFactura"))
                        End If

                        'Se validan los importes en función del tipo de cambio
                        If String.Compare(.Moneda.Trim, "PESOS", True) <> 0 AndAlso String.Compare(.Moneda.Trim, "MXN", True) <> 0 Then
                            ' Foreign-currency amounts are converted with Paridad, for example
                            ' Moneda "USD", Paridad 17.5 and Subtotal 100 give 1750. The
                            ' comparison ignores case, so "mxn" or "Pesos" skip the conversion.
                            ' Percentages (discount, IVA, IEPS, ISH) are not scaled, and values
                            ' left unset by DBNull stay as they were.
                            .Subtotal *= .Paridad
                            .DescuentoImporte *= .Paridad
                            .IvaRetenido *= .Paridad
                            .IsrRetenido *= .Paridad
                            .IepsImporte *= .Paridad
                            .TotalIva *= .Paridad
                            .TotalImporte *= .Paridad
                            .ISHImporte *= .Paridad
                        End If

                        ' Estatus, cancellation and substitution data come next; the cancellation
                        ' fields are set only when not DBNull.
                        .Estatus = Row("Estatus").ToString.Trim
                        If Not IsDBNull(Row("MotivoCancelacion")) Then
                            .MotivoCancelacion = CStr(Row("MotivoCancelacion"))
                        End If
                        If Not IsDBNull(Row("FolioSustitucion")) Then
                            .FolioSustitucion = CStr(Row("FolioSustitucion"))
                        End If

                        If Not IsDBNull(Row("FacturakFolio")) Then
                            ' FacturakFolio is assigned the raw column object here, while
                            ' FolioNumber above used Val on the same column only as a fallback.
                            .FacturakFolio = Row("FacturakFolio")
                        End If
                        .FacturakSerie = Row("FacturakSerie").ToString.Trim
                        .FacturakSerieFolio = Row("FacturakSerieFolio").ToString.Trim
                        ' Observaciones1 to 10 are required columns copied as trimmed text; 11 to
                        ' 25 follow further down with the same rule.
                        .Observaciones1 = Row("Observaciones1").ToString.Trim
                        .Observaciones2 = Row("Observaciones2").ToString.Trim
                        .Observaciones3 = Row("Observaciones3").ToString.Trim
                        .Observaciones4 = Row("Observaciones4").ToString.Trim
                        .Observaciones5 = Row("Observaciones5").ToString.Trim
                        .Observaciones6 = Row("Observaciones6").ToString.Trim
                        .Observaciones7 = Row("Observaciones7").ToString.Trim
                        .Observaciones8 = Row("Observaciones8").ToString.Trim
                        .Observaciones9 = Row("Observaciones9").ToString.Trim
                        .Observaciones10 = Row("Observaciones10").ToString.Trim
                        If Not IsDBNull(Row("ExtraNumerico1")) Then
                            ' Each ExtraNumerico is parsed with Val only when not DBNull;
                            ' ExtraNumerico1 can be overwritten later in the tip branch.
                            .ExtraNumerico1 = Val(Row("ExtraNumerico1"))
                        End If
                        If Not IsDBNull(Row("ExtraNumerico2")) Then
                            .ExtraNumerico2 = Val(Row("ExtraNumerico2"))
                        End If
                        If Not IsDBNull(Row("ExtraNumerico3")) Then
                            .ExtraNumerico3 = Val(Row("ExtraNumerico3"))
                        End If
                        If Not IsDBNull(Row("ExtraNumerico4")) Then
                            .ExtraNumerico4 = Val(Row("ExtraNumerico4"))
                        End If
                        If Not IsDBNull(Row("ExtraNumerico5")) Then
                            .ExtraNumerico5 = Val(Row("ExtraNumerico5"))
                        End If
                        If Not IsDBNull(Row("ExtraNumerico6")) Then
                            .ExtraNumerico6 = Val(Row("ExtraNumerico6"))
                        End If
                        If Not IsDBNull(Row("ExtraNumerico7")) Then
                            .ExtraNumerico7 = Val(Row("ExtraNumerico7"))
                        End If
                        If Not IsDBNull(Row("ExtraNumerico8")) Then
                            .ExtraNumerico8 = Val(Row("ExtraNumerico8"))
                        End If
                        If Not IsDBNull(Row("ExtraNumerico9")) Then
                            .ExtraNumerico9 = Val(Row("ExtraNumerico9"))
                        End If
                        If Not IsDBNull(Row("ExtraNumerico10")) Then
                            .ExtraNumerico10 = Val(Row("ExtraNumerico10"))
                        End If
                        ' PDFFile is optional: it is read only when the column exists and is not
                        ' DBNull.
                        If Row.Table.Columns.Contains("PDFFile") AndAlso Not IsDBNull(Row("PDFFile")) Then
                            .PDFFile = Row("PDFFile").ToString.Trim
                        End If
                        .NumCtaPago = Row("NumCtaPago").ToString.Trim
                        ' The original fiscal folio data is copied here, with its amount and date
                        ' set only when not DBNull.
                        If Not IsDBNull(Row("MontoFolioFiscalOriginal")) Then
                            .MontoFolioFiscalOriginal = Val(Row("MontoFolioFiscalOriginal"))
                        End If
                        .SerieFolioFiscalOriginal = Row("SerieFolioFiscalOriginal").ToString.Trim
                        .FolioFiscalOriginal = Row("FolioFiscalOriginal").ToString.Trim
                        If Not IsDBNull(Row("FechaFolioFiscalOriginal")) Then
                            .FechaFolioFiscalOriginal = CDate(Row("FechaFolioFiscalOriginal"))
                        End If
                        'Se valida la existencia de la tabla de tipos de comprobante
                        'antes de hacer cualquier proceso que lo requiera.
                        If dao.ChkifBookExists(CLS_TipoComprobanteDAO.BookName) Then
                            ' The document type is looked up by the trimmed TipoDocumento key, and
                            ' its kind selects the print copies from gSystemConfig. Egreso also
                            ' gets relation type "01". Any other kind leaves Impresiones
                            ' unchanged.
                            Dim tipoComprobanteBAL As New CLS_TipoComprobanteBAL
                            tipoComprobanteBAL.ConnectionString = FacturakConnectionString
                            Dim tipoComprobanteInfo As CLS_TipoComprobanteInfo = tipoComprobanteBAL.GetTipoComprobanteByClave(Row("TipoDocumento").ToString.Trim)
                            .TipoComprobante = tipoComprobanteInfo
                            Select Case .TipoComprobante.TipoCfd
                                Case libFacturak.TypeCFD.Egreso
                                    .Impresiones = gSystemConfig.NumberOfCopiesNotas
                                    .TipoRelacionCFDIRelacionado = "01"
                                Case libFacturak.TypeCFD.Ingreso
                                    .Impresiones = gSystemConfig.NumberOfCopiesFactura
                            End Select
                        End If
                        ' CBool accepts a boolean, a number (nonzero is True) or the text
                        ' "True"/"False"; other text throws and ends in the Catch.
                        If Not IsDBNull(Row("esEditable")) Then
                            .esEditable = CBool(Row("esEditable"))
                        End If
                        ' Unlike the neighbouring optional columns, this one has no DBNull test,
                        ' because ToString turns DBNull into an empty string.
                        If Row.Table.Columns.Contains("FacturakFileNameTXT") Then
                            .FacturakFileNameTXT = Row("FacturakFileNameTXT").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("RFC") AndAlso Not IsDBNull(Row("RFC")) Then
                            ' Issuer RFC, company name, tax regime and FacAtrAdquirente are
                            ' optional and assigned as raw column objects when present and not
                            ' DBNull.
                            .RfcEmisor = Row("RFC")
                        End If
                        If Row.Table.Columns.Contains("RazonSocial") AndAlso Not IsDBNull(Row("RazonSocial")) Then
                            .RazonSocial = Row("RazonSocial")
                        End If
                        If Row.Table.Columns.Contains("RegimenFiscal") AndAlso Not IsDBNull(Row("RegimenFiscal")) Then
                            .RegimenFiscal = Row("RegimenFiscal")
                        End If

                        If Row.Table.Columns.Contains("FacAtrAdquirente") AndAlso Not IsDBNull(Row("FacAtrAdquirente")) Then
                            .FacAtrAdquirente = Row("FacAtrAdquirente")
                        End If

                        ' Version is read again without a DBNull guard; DBNull becomes an empty
                        ' string here even though SetCFDVersion was skipped for it above.
                        .Version = Row("Version").ToString.Trim
                        .UsoCFDI = Row("UsoCFDI").ToString.Trim

                        ' This runs after the document-type block, so a non-empty TipoRelacion
                        ' column replaces the "01" set for Egreso documents; a missing, DBNull or
                        ' empty value keeps that default.
                        If Row.Table.Columns.Contains("TipoRelacion") AndAlso Not IsDBNull(Row("TipoRelacion")) AndAlso Not Row("TipoRelacion") = "" Then
                            .TipoRelacionCFDIRelacionado = Row("TipoRelacion").ToString.Trim
                        End If

                        If Row.Table.Columns.Contains("CFDIsRelacionados") AndAlso Not IsDBNull(Row("CFDIsRelacionados")) AndAlso Not Row("CFDIsRelacionados") = "" Then
                            ' Related UUIDs and their amounts are stored as the trimmed text of
                            ' the column, with no splitting or parsing here.
                            .UUIDCFDIRelacionado = Row("CFDIsRelacionados").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("MontoCFDisRelacionados") AndAlso Not IsDBNull(Row("MontoCFDisRelacionados")) AndAlso Not Row("MontoCFDisRelacionados") = "" Then
                            .MontoCFDisRelacionados = Row("MontoCFDisRelacionados").ToString.Trim
                        End If

                        If Row.Table.Columns.Contains("ReceptorResidenciaFiscal") AndAlso Not IsDBNull(Row("ReceptorResidenciaFiscal")) AndAlso Not Row("ReceptorResidenciaFiscal") = "" Then
                            ' ResidenciaFiscal is also stored on the header itself, apart from
                            ' Receptor.ResidenciaFiscal set earlier from the same column.
                            .ResidenciaFiscal = Row("ReceptorResidenciaFiscal").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("ReceptorNumRegIdTrib") AndAlso Not IsDBNull(Row("ReceptorNumRegIdTrib")) AndAlso Not Row("ReceptorNumRegIdTrib") = "" Then
                            .NumRegIdTrib = Row("ReceptorNumRegIdTrib").ToString.Trim
                        End If

                        ' These later Observaciones columns are required just like 1 to 10: a
                        ' table without them fails here.
                        .Observaciones11 = Row("Observaciones11").ToString.Trim
                        .Observaciones12 = Row("Observaciones12").ToString.Trim
                        .Observaciones13 = Row("Observaciones13").ToString.Trim
                        .Observaciones14 = Row("Observaciones14").ToString.Trim
                        .Observaciones15 = Row("Observaciones15").ToString.Trim
                        .Observaciones16 = Row("Observaciones16").ToString.Trim
                        .Observaciones17 = Row("Observaciones17").ToString.Trim
                        .Observaciones18 = Row("Observaciones18").ToString.Trim
                        .Observaciones19 = Row("Observaciones19").ToString.Trim
                        .Observaciones20 = Row("Observaciones20").ToString.Trim
                        .Observaciones21 = Row("Observaciones21").ToString.Trim
                        .Observaciones22 = Row("Observaciones22").ToString.Trim
                        .Observaciones23 = Row("Observaciones23").ToString.Trim
                        .Observaciones24 = Row("Observaciones24").ToString.Trim
                        .Observaciones25 = Row("Observaciones25").ToString.Trim

                        ''Totalgravado0 = GranTotal
                        ''Paridad= TipoDeCambio
                        If gGeneralConfig.TipoPagoClientes = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.Propina Then
                            ' In tip mode, ExtraNumerico1 is overwritten with Propina,
                            ' TotalGravado0 takes GranTotal, and Paridad is reassigned from the
                            ' raw TipoDeCambio value. DBNull becomes 0 in each case.
                            .ExtraNumerico1 = IIf(Not IsDBNull(Row("Propina")), Row("Propina"), 0)
                            .TotalGravado0 = IIf(Not IsDBNull(Row("GranTotal")), Row("GranTotal"), 0)
                            .Paridad = IIf(Not IsDBNull(Row("TipoDeCambio")), Row("TipoDeCambio"), 0)

                            'Se validan los importes en función del tipo de cambio
                            If String.Compare(.Moneda.Trim, "PESOS", True) <> 0 AndAlso String.Compare(.Moneda.Trim, "MXN", True) <> 0 Then
                                ' The same currency test as above converts the tip and gross
                                ' total, for example Propina 10 with Paridad 17.5 gives 175; in
                                ' MXN or PESOS they stay as read.
                                .ExtraNumerico1 *= .Paridad
                                .TotalGravado0 *= .Paridad
                            End If
                        End If

                        ' These trailing fields default to 0 or an empty string when DBNull.
                        ' IDCliente, ImpuestosLocales and Anio are assigned without trimming.
                        .IDCliente = If(Not IsDBNull(Row("IDCliente")), Row("IDCliente"), 0)
                        .ImpuestosLocales = If(Not IsDBNull(Row("ImpuestosLocales")), Row("ImpuestosLocales"), "")
                        .PeriodicidadSAT = If(Not IsDBNull(Row("Periodicidad")), Row("Periodicidad").ToString.Trim, "")
                        .MesesSAT = If(Not IsDBNull(Row("Meses")), Row("Meses").ToString.Trim, "")
                        .Anio = If(Not IsDBNull(Row("Anio")), Row("Anio"), 0)
                        .Exportacion = If(Not IsDBNull(Row("Exportacion")), Row("Exportacion").ToString.Trim, "")

                    End With

                    ' The fully populated object is returned only when every step above succeeded;
                    ' there is no partial result.
                    Return operationInfo
                Else
                    ' This message is prefixed with the method name by the Catch, like every other
                    ' error.
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception

                Dim msg As String
                ' Any failure, including conversion errors and missing columns, is reduced to its
                ' message, prefixed with the class and method name, and written to the console.
                ' Callers then receive a new plain Exception carrying only that text, so the
                ' original exception type is not visible to them.
                msg = String.Format("CLS_GenericSQLInterfaseDAO.GetSQLOperationHeader: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

    End Class
End Namespace
