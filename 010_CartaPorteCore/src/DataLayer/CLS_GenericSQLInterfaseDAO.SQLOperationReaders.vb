' Maps rows of the invoice and payment interface tables into Facturak entities: invoice headers,
' invoice lines, payment headers and the documents a payment relates to. Text columns are trimmed,
' most numeric columns are skipped when DBNull, and lookups in Facturak books fill the branch
' address, the voucher type and a missing product key. Invoice amounts in a currency other than
' PESOS or MXN are multiplied by the exchange rate, and the line reader takes the currency and
' rate as arguments rather than from its row. Reading a header also sets the shared
' gGeneralConfig.CFDVersion, so later code sees the version of the last header that carried one.
Imports CLS_GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace DataLayer
    ' 017's fork of Facturak's interface DAO calls these members of Facturak's class, which the fork lacks: ported from
    ' 006's CLS_GenericSQLInterfaseDAO.SQLOperationHeader/HeaderPago/Detail and .InterfaseFieldsEditables (the copy the lib
    ' builds), unchanged.
    Partial Public Class CLS_GenericSQLInterfaseDAO
        ''' <summary>
        ''' Only IepsImporte, IepsPorcentaje, PDFFile, FacturakFileNameTXT, RFC, RazonSocial,
        ''' RegimenFiscal, FacAtrAdquirente, TipoRelacion, CFDIsRelacionados, MontoCFDisRelacionados
        ''' and ReceptorNumRegIdTrib are optional. Every other column read here must exist in the
        ''' row's table, or Row.Item throws and the whole header fails. In the ExtraFields mode,
        ''' Propina and GranTotal are required as well.
        ''' </summary>
        Private Function GetSQLOperationHeader(ByVal Row As DataRow) As CLS_InterfaseGenericOperationInfo
            Try

                If Row Is Nothing = False Then
                    Dim oInterfaseGenericOperationInfo As New CLS_InterfaseGenericOperationInfo
                    With oInterfaseGenericOperationInfo

                        ' Val reads only the leading number of the text, so an Id of "15A" gives
                        ' 15 and text with no leading digits gives 0 instead of an error.
                        If Not IsDBNull(Row.Item("Id")) Then .Id = Val(Row.Item("Id"))

                        ' NoFacturaFolio is used unless it yields 0, which happens for a null, an
                        ' empty value, a zero or text with no leading number; only then is
                        ' FacturakFolio tried. Example: a null NoFacturaFolio and a FacturakFolio
                        ' of 230 give FolioNumber 230.
                        If Not IsDBNull(Row.Item("NoFacturaFolio")) Then .FolioNumber = Val(Row.Item("NoFacturaFolio"))
                        If .FolioNumber = 0 Then
                            If Not IsDBNull(Row.Item("FacturakFolio")) Then .FolioNumber = Val(Row.Item("FacturakFolio"))
                        End If

                        ' This book object checks which books exist on the Facturak connection.
                        ' The series, branch and voucher-type lookups below are each skipped when
                        ' their book is missing.
                        Dim oBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book : oBook.ConnectionString = FacturakConnectionString
                        ' When the row has no Serie, the series comes from the series book only if
                        ' that book holds exactly one series. With no series or several,
                        ' FolioSerie keeps the new entity's default.
                        If IsDBNull(Row("Serie")) OrElse Row("Serie").ToString.Trim = "" Then
                            If oBook.ChkifBookExists(CLS_SerieDAO.BookName) Then
                                Dim oSerieBAL As New CLS_SerieBAL()
                                Dim oSeriesTable = oSerieBAL.GetSeriesTable
                                If oSeriesTable IsNot Nothing AndAlso oSeriesTable.Rows.Count > 0 Then
                                    If oSeriesTable.Rows.Count = 1 Then
                                        .FolioSerie = oSeriesTable.Rows(0).Item("Series").ToString.Trim
                                    End If
                                End If
                            End If
                        Else
                            .FolioSerie = Row("Serie").ToString.Trim
                        End If

                        ' Changes the shared configuration's CFD version before the rest of the
                        ' row is read. A null or empty Version leaves the version set by an
                        ' earlier row in place.
                        If Not IsDBNull(Row.Item("Version")) Then SetCFDVersion(Row.Item("Version").ToString.Trim)

                        Dim branchWarehouseCode As Integer
                        ' Null, "0" and empty text all mean branch 1. Any other value goes to the
                        ' Else branch and is converted to Integer there, so text that is not a
                        ' number fails the header.
                        If IsDBNull(Row.Item("ClaveSucursal")) OrElse Row.Item("ClaveSucursal").ToString.Trim = "0" OrElse
                            (Not IsNumeric(Row.Item("ClaveSucursal").ToString.Trim) AndAlso Row.Item("ClaveSucursal").ToString.Trim = "") Then
                            branchWarehouseCode = 1
                        Else
                            branchWarehouseCode = Row.Item("ClaveSucursal")
                        End If

                        ' A null Fecha means now. A stored value whose time is exactly 00:00:00
                        ' gets the current time of day, so a date-only value read at 14:05:30
                        ' becomes that day at 14:05:30. Any other time is kept.
                        .FechaFactura = Now()
                        If Not IsDBNull(Row.Item("Fecha")) Then
                            .FechaFactura = Row.Item("Fecha")

                            If .FechaFactura.Hour = 0 AndAlso .FechaFactura.Minute = 0 AndAlso .FechaFactura.Second = 0 Then
                                .FechaFactura = New Date(.FechaFactura.Year, .FechaFactura.Month, .FechaFactura.Day, Now.Hour, Now.Minute, Now.Second)
                            End If
                        End If
                        ' DBNull.ToString returns an empty string, so these unguarded text reads
                        ' turn nulls into "" and fail only when the column itself is absent.
                        .FormaPago = Row.Item("FormaDePago").ToString.Trim
                        .CondicionesPago = Row.Item("CondicionesDePago").ToString.Trim
                        .MetodoPago = Row.Item("MetodoDePago").ToString.Trim
                        .MotivoDescuento = Row.Item("MotivoDeDescuento").ToString.Trim
                        .Moneda = Row.Item("Moneda").ToString.Trim
                        .Paridad = Row.Item("TipoDeCambio").ToString.Trim
                        .NumeroControl = Row.Item("NoDeControl").ToString.Trim
                        .NumeroOrden = Row.Item("NoDeOrden").ToString.Trim
                        .NumeroRemision = Row.Item("NoDeRemision").ToString.Trim

                        ' The Id is set even when the branch book is missing; in that case the
                        ' address fields are left unset.
                        .Sucursal.Id = branchWarehouseCode
                        If oBook.ChkifBookExists("eFact_Sucursales") Then
                            ' Uses the Facturak connection, and falls back to this DAO's own
                            ' connection when that one is Nothing or empty.
                            Dim oSucursalBAL As New CLS_SucursalBAL : oSucursalBAL.ConnectionString = FacturakConnectionString
                            If String.IsNullOrEmpty(oSucursalBAL.ConnectionString) Then oSucursalBAL.ConnectionString = ConnectionString
                            Dim oSucursalInfo = oSucursalBAL.GetSucursal(branchWarehouseCode)
                            If oSucursalInfo Is Nothing Then
                                ' When the branch book exists, an unknown branch number stops the
                                ' whole header, and the message includes the number.
                                Throw New Exception(String.Format("No fue posible encontrar la sucursal [{0}].", branchWarehouseCode))
                            Else
                                .Sucursal.Nombre = oSucursalInfo.Nombre
                                .Sucursal.Calle = oSucursalInfo.Calle
                                .Sucursal.CodigoPostal = oSucursalInfo.CodigoPostal
                                .Sucursal.Colonia = oSucursalInfo.Colonia
                                .Sucursal.Estado = oSucursalInfo.Estado
                                .Sucursal.Localidad = oSucursalInfo.Localidad
                                .Sucursal.Municipio = oSucursalInfo.Municipio
                                .Sucursal.NoExterior = oSucursalInfo.NoExterior
                                .Sucursal.NoInterior = oSucursalInfo.NoInterior
                                .Sucursal.Pais = oSucursalInfo.Pais
                                .Sucursal.Referencia = oSucursalInfo.Referencia
                                .Sucursal.LugarExpedicion = oSucursalInfo.LugarExpedicion
                            End If
                        End If

                        ' The receptor columns are all required, and null values become empty
                        ' strings.
                        .Receptor.ClaveCliente = Row.Item("ReceptorClave").ToString.Trim
                        .Receptor.Rfc = Row.Item("ReceptorRFC").ToString.Trim
                        .Receptor.NombreComercial = Row.Item("ReceptorNombreComercial").ToString.Trim
                        .Receptor.RazonSocial = Row.Item("ReceptorRazonSocial").ToString.Trim
                        .Receptor.RegimenFiscalReceptor = Row.Item("RegimenFiscalReceptor").ToString.Trim
                        .Receptor.DomicilioFical.Calle = Row.Item("ReceptorCalle").ToString.Trim
                        .Receptor.DomicilioFical.noExterior = Row.Item("ReceptorNoExterior").ToString.Trim
                        .Receptor.DomicilioFical.noInterior = Row.Item("ReceptorNoInterior").ToString.Trim
                        .Receptor.DomicilioFical.Referencia = Row.Item("ReceptorReferencia").ToString.Trim
                        .Receptor.DomicilioFical.Colonia = Row.Item("ReceptorColonia").ToString.Trim
                        .Receptor.DomicilioFical.Localidad = Row.Item("ReceptorLocalidad").ToString.Trim
                        .Receptor.DomicilioFical.Municipio = Row.Item("ReceptorMunicipio").ToString.Trim
                        .Receptor.DomicilioFical.Estado = Row.Item("ReceptorEstado").ToString.Trim
                        .Receptor.DomicilioFical.Pais = Row.Item("ReceptorPais").ToString.Trim
                        .Receptor.DomicilioFical.CodigoPostal = Row.Item("ReceptorCodigoPostal").ToString.Trim
                        .Receptor.Email = Row.Item("ReceptorEmail").ToString.Trim
                        .Receptor.ResidenciaFiscal = Row.Item("ReceptorResidenciaFiscal").ToString.Trim

                        ' Only four delivery columns are read: the delivery address text is stored
                        ' whole in the Colonia field, and the state goes in Estado.
                        .EntregarA.NombreComercial = Row.Item("ReceptorEntregarANombre").ToString.Trim
                        .EntregarA.RazonSocial = Row.Item("ReceptorEntregarARazonSocial").ToString.Trim
                        .EntregarA.DomicilioFical.Colonia = Row.Item("ReceptorEntregarADireccion").ToString.Trim
                        .EntregarA.DomicilioFical.Estado = Row.Item("ReceptorEntregarAEstado").ToString.Trim

                        ' These totals are assigned only when not null, with implicit conversion
                        ' to the property types. A null leaves the value the new entity starts
                        ' with.
                        If Not IsDBNull(Row.Item("SubTotal")) Then .Subtotal = Row.Item("SubTotal")
                        If Not IsDBNull(Row.Item("DescuentoPorcentaje")) Then .DescuentoPorciento = Row.Item("DescuentoPorcentaje")
                        If Not IsDBNull(Row.Item("DescuentoImporte")) Then .DescuentoImporte = Row.Item("DescuentoImporte")
                        If Not IsDBNull(Row.Item("IvaRetenido")) Then .IvaRetenido = Row.Item("IvaRetenido")
                        If Not IsDBNull(Row.Item("IsrRetenido")) Then .IsrRetenido = Row.Item("IsrRetenido")

                        ' The IEPS columns are optional. A table without them, or a null value,
                        ' leaves the IEPS amount and rate unset.
                        If Row.Table.Columns.Contains("IepsImporte") AndAlso Not IsDBNull(Row.Item("IepsImporte")) Then
                            .IepsImporte = CDec(Row.Item("IepsImporte"))
                        End If

                        If Row.Table.Columns.Contains("IepsPorcentaje") AndAlso Not IsDBNull(Row.Item("IepsPorcentaje")) Then
                            .IepsPorciento = CDec(Row.Item("IepsPorcentaje"))
                        End If


                        ' IvaPorcentaje goes into TasaIva and IvaImporte into TotalIva. Like the
                        ' other rates, TasaIva is not scaled by the exchange rate further down.
                        If Not IsDBNull(Row.Item("IvaPorcentaje")) Then .TasaIva = Row.Item("IvaPorcentaje")
                        If Not IsDBNull(Row.Item("IvaImporte")) Then .TotalIva = Row.Item("IvaImporte")
                        If Not IsDBNull(Row.Item("IshImporte")) Then .ISHImporte = Row.Item("IshImporte")
                        If Not IsDBNull(Row.Item("IshPorcentaje")) Then .ISHPorciento = Row.Item("IshPorcentaje")
                        If Not IsDBNull(Row.Item("TotalFactura")) Then .TotalImporte = Row.Item("TotalFactura")
                        .Estatus = Row.Item("Estatus").ToString.Trim
                        If Not IsDBNull(Row.Item("MotivoCancelacion")) Then .MotivoCancelacion = (Row.Item("MotivoCancelacion"))
                        If Not IsDBNull(Row.Item("FolioSustitucion")) Then .FolioSustitucion = (Row.Item("FolioSustitucion"))
                        ' FacturakFolio is also stored in its own field, separately from the
                        ' fallback above that may have copied it into FolioNumber.
                        If Not IsDBNull(Row.Item("FacturakFolio")) Then .FacturakFolio = Row.Item("FacturakFolio")
                        .FacturakSerie = Row.Item("FacturakSerie").ToString.Trim
                        .FacturakSerieFolio = Row.Item("FacturakSerieFolio").ToString.Trim
                        .Observaciones1 = Row.Item("Observaciones1").ToString.Trim
                        .Observaciones2 = Row.Item("Observaciones2").ToString.Trim
                        .Observaciones3 = Row.Item("Observaciones3").ToString.Trim
                        .Observaciones4 = Row.Item("Observaciones4").ToString.Trim
                        .Observaciones5 = Row.Item("Observaciones5").ToString.Trim
                        .Observaciones6 = Row.Item("Observaciones6").ToString.Trim
                        .Observaciones7 = Row.Item("Observaciones7").ToString.Trim
                        .Observaciones8 = Row.Item("Observaciones8").ToString.Trim
                        .Observaciones9 = Row.Item("Observaciones9").ToString.Trim
                        .Observaciones10 = Row.Item("Observaciones10").ToString.Trim
                        ' ExtraNumerico1 to 10 go through Val. In the ExtraFields payment mode,
                        ' ExtraNumerico1 is later overwritten with the Propina column.
                        If Not IsDBNull(Row.Item("ExtraNumerico1")) Then .ExtraNumerico1 = Val(Row.Item("ExtraNumerico1"))
                        If Not IsDBNull(Row.Item("ExtraNumerico2")) Then .ExtraNumerico2 = Val(Row.Item("ExtraNumerico2"))
                        If Not IsDBNull(Row.Item("ExtraNumerico3")) Then .ExtraNumerico3 = Val(Row.Item("ExtraNumerico3"))
                        If Not IsDBNull(Row.Item("ExtraNumerico4")) Then .ExtraNumerico4 = Val(Row.Item("ExtraNumerico4"))
                        If Not IsDBNull(Row.Item("ExtraNumerico5")) Then .ExtraNumerico5 = Val(Row.Item("ExtraNumerico5"))
                        If Not IsDBNull(Row.Item("ExtraNumerico6")) Then .ExtraNumerico6 = Val(Row.Item("ExtraNumerico6"))
                        If Not IsDBNull(Row.Item("ExtraNumerico7")) Then .ExtraNumerico7 = Val(Row.Item("ExtraNumerico7"))
                        If Not IsDBNull(Row.Item("ExtraNumerico8")) Then .ExtraNumerico8 = Val(Row.Item("ExtraNumerico8"))
                        If Not IsDBNull(Row.Item("ExtraNumerico9")) Then .ExtraNumerico9 = Val(Row.Item("ExtraNumerico9"))
                        If Not IsDBNull(Row.Item("ExtraNumerico10")) Then .ExtraNumerico10 = Val(Row.Item("ExtraNumerico10"))
                        ' PDFFile is optional, and a null value leaves the path unset instead of
                        ' storing an empty string.
                        If Row.Table.Columns.Contains("PDFFile") AndAlso Not IsDBNull(Row.Item("PDFFile")) Then
                            .PDFFile = Row.Item("PDFFile").ToString.Trim
                        End If
                        .NumCtaPago = Row.Item("NumCtaPago").ToString.Trim
                        ' MontoFolioFiscalOriginal uses Val, and the original fiscal folio's date
                        ' is assigned only when not null.
                        If Not IsDBNull(Row.Item("MontoFolioFiscalOriginal")) Then .MontoFolioFiscalOriginal = Val(Row.Item("MontoFolioFiscalOriginal"))
                        .SerieFolioFiscalOriginal = Row.Item("SerieFolioFiscalOriginal").ToString.Trim
                        .FolioFiscalOriginal = Row.Item("FolioFiscalOriginal").ToString.Trim
                        If Not IsDBNull(Row.Item("FechaFolioFiscalOriginal")) Then .FechaFolioFiscalOriginal = Row.Item("FechaFolioFiscalOriginal")

                        ' The voucher type comes from the TipoDocumento key. Ingreso takes the
                        ' configured invoice copy count. Egreso takes the notes copy count plus
                        ' relation type "01", which a non-empty TipoRelacion column further down
                        ' replaces. Other types get neither.
                        If oBook.ChkifBookExists(CLS_TipoComprobanteDAO.BookName) Then
                            Dim oTipoComprobanteBAL As New CLS_TipoComprobanteBAL : oTipoComprobanteBAL.ConnectionString = FacturakConnectionString
                            .TipoComprobante = oTipoComprobanteBAL.GetTipoComprobanteByClave(Row.Item("TipoDocumento").ToString.Trim)
                            Select Case .TipoComprobante.TipoCfd
                                Case TypeCFD.Ingreso
                                    .Impresiones = gSystemConfig.NumberOfCopiesFactura
                                Case TypeCFD.Egreso
                                    .Impresiones = gSystemConfig.NumberOfCopiesNotas
                                    .TipoRelacionCFDIRelacionado = "01"
                            End Select
                        End If

                        If Not IsDBNull(Row.Item("esEditable")) Then .esEditable = Row.Item("esEditable")
                        ' FacturakFileNameTXT is read only if the column exists, but a null value
                        ' then becomes an empty string.
                        If Row.Table.Columns.Contains("FacturakFileNameTXT") Then .FacturakFileNameTXT = Row.Item("FacturakFileNameTXT").ToString.Trim
                        ' The issuer columns are optional and are copied only when present and not
                        ' null.
                        If Row.Table.Columns.Contains("RFC") AndAlso Not IsDBNull(Row.Item("RFC")) Then .RfcEmisor = Row.Item("RFC")
                        If Row.Table.Columns.Contains("RazonSocial") AndAlso Not IsDBNull(Row.Item("RazonSocial")) Then .RazonSocial = Row.Item("RazonSocial")
                        If Row.Table.Columns.Contains("RegimenFiscal") AndAlso Not IsDBNull(Row.Item("RegimenFiscal")) Then .RegimenFiscal = Row.Item("RegimenFiscal")
                        If Row.Table.Columns.Contains("FacAtrAdquirente") AndAlso Not IsDBNull(Row.Item("FacAtrAdquirente")) Then .FacAtrAdquirente = Row.Item("FacAtrAdquirente")
                        ' Version is read again as text. Unlike the version check above, a null
                        ' here becomes an empty string.
                        .Version = Row.Item("Version").ToString.Trim
                        .UsoCFDI = Row.Item("UsoCFDI").ToString.Trim
                        ' Each related-CFDI column must exist, be non-null and be non-empty before
                        ' it overwrites the current value. The comparison with "" is made on the
                        ' raw column value.
                        If Row.Table.Columns.Contains("TipoRelacion") AndAlso Not IsDBNull(Row.Item("TipoRelacion")) AndAlso Not Row.Item("TipoRelacion") = "" Then
                            .TipoRelacionCFDIRelacionado = Row.Item("TipoRelacion").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("CFDIsRelacionados") AndAlso Not IsDBNull(Row.Item("CFDIsRelacionados")) AndAlso Not Row.Item("CFDIsRelacionados") = "" Then
                            .UUIDCFDIRelacionado = Row.Item("CFDIsRelacionados").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("MontoCFDisRelacionados") AndAlso Not IsDBNull(Row.Item("MontoCFDisRelacionados")) AndAlso Not Row.Item("MontoCFDisRelacionados") = "" Then
                            ' Holds comma-separated amounts as text. The currency step below
                            ' splits them, scales each one and joins them again.
                            .MontoCFDisRelacionados = Row.Item("MontoCFDisRelacionados").ToString.Trim
                        End If
                        ' The receptor's fiscal residence also goes to the header's own
                        ' ResidenciaFiscal, but only when it is non-empty.
                        ' Receptor.ResidenciaFiscal above is always set.
                        If Row.Table.Columns.Contains("ReceptorResidenciaFiscal") AndAlso Not IsDBNull(Row.Item("ReceptorResidenciaFiscal")) AndAlso Not Row.Item("ReceptorResidenciaFiscal") = "" Then
                            .ResidenciaFiscal = Row.Item("ReceptorResidenciaFiscal").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("ReceptorNumRegIdTrib") AndAlso Not IsDBNull(Row.Item("ReceptorNumRegIdTrib")) AndAlso Not Row.Item("ReceptorNumRegIdTrib") = "" Then
                            .NumRegIdTrib = Row.Item("ReceptorNumRegIdTrib").ToString.Trim
                        End If
                        ' Observaciones11 to 25 are required columns, just like 1 to 10.
                        .Observaciones11 = Row.Item("Observaciones11").ToString.Trim
                        .Observaciones12 = Row.Item("Observaciones12").ToString.Trim
                        .Observaciones13 = Row.Item("Observaciones13").ToString.Trim
                        .Observaciones14 = Row.Item("Observaciones14").ToString.Trim
                        .Observaciones15 = Row.Item("Observaciones15").ToString.Trim
                        .Observaciones16 = Row.Item("Observaciones16").ToString.Trim
                        .Observaciones17 = Row.Item("Observaciones17").ToString.Trim
                        .Observaciones18 = Row.Item("Observaciones18").ToString.Trim
                        .Observaciones19 = Row.Item("Observaciones19").ToString.Trim
                        .Observaciones20 = Row.Item("Observaciones20").ToString.Trim
                        .Observaciones21 = Row.Item("Observaciones21").ToString.Trim
                        .Observaciones22 = Row.Item("Observaciones22").ToString.Trim
                        .Observaciones23 = Row.Item("Observaciones23").ToString.Trim
                        .Observaciones24 = Row.Item("Observaciones24").ToString.Trim
                        .Observaciones25 = Row.Item("Observaciones25").ToString.Trim

                        ' The test trims and ignores case, so PESOS, pesos and MXN count as local
                        ' currency and nothing is scaled. Otherwise each monetary total is
                        ' multiplied by Paridad; with Paridad 17.5, Subtotal 100 becomes 1750.
                        ' Rates, ExtraNumerico values and TotalGravado0 are not scaled here.
                        If String.Compare(.Moneda.Trim(), "PESOS", True) <> 0 AndAlso String.Compare(.Moneda.Trim(), "MXN", True) <> 0 Then
                            .Subtotal = .Subtotal * .Paridad
                            .DescuentoImporte = .DescuentoImporte * .Paridad
                            .IvaRetenido = .IvaRetenido * .Paridad
                            .IsrRetenido = .IsrRetenido * .Paridad
                            .IepsImporte = .IepsImporte * .Paridad
                            .TotalIva = .TotalIva * .Paridad
                            .TotalImporte = .TotalImporte * .Paridad
                            .ISHImporte = .ISHImporte * .Paridad
                            If (.MontoCFDisRelacionados IsNot Nothing) Then
                                ' Example: "10,20" with Paridad 17.5 becomes "175,350". Each part
                                ' must convert with CDbl, so an empty part between two commas
                                ' fails the header.
                                Dim rss As List(Of String) = .MontoCFDisRelacionados.Split(",").ToList()
                                .MontoCFDisRelacionados = ""
                                For Each item As String In rss
                                    If String.IsNullOrEmpty(.MontoCFDisRelacionados) = False Then
                                        .MontoCFDisRelacionados += "," + (CDbl(item) * .Paridad).ToString
                                    Else
                                        .MontoCFDisRelacionados = (CDbl(item) * .Paridad).ToString
                                    End If

                                Next
                            End If
                        End If
                        ' Only in the ExtraFields payment mode: the tip replaces ExtraNumerico1,
                        ' GranTotal goes to TotalGravado0, and Paridad is read again, with nulls
                        ' becoming 0. This runs after the scaling above, so these two values are
                        ' scaled here with the same currency test.
                        If gGeneralConfig.TipoPagoClientes = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.ExtraFields Then
                            .ExtraNumerico1 = IIf(Not IsDBNull(Row.Item("Propina")), Row.Item("Propina"), 0)
                            .TotalGravado0 = IIf(Not IsDBNull(Row.Item("GranTotal")), Row.Item("GranTotal"), 0)
                            .Paridad = IIf(Not IsDBNull(Row.Item("TipoDeCambio")), Row.Item("TipoDeCambio"), 0)
                            If String.Compare(.Moneda.Trim(), "PESOS", True) <> 0 AndAlso String.Compare(.Moneda.Trim(), "MXN", True) <> 0 Then
                                .ExtraNumerico1 = .ExtraNumerico1 * .Paridad
                                .TotalGravado0 = .TotalGravado0 * .Paridad
                            End If
                        End If

                        ' These columns are required, and a null gets a default: 0 for IDCliente
                        ' and Anio, and an empty string for the others.
                        .IDCliente = If(Not IsDBNull(Row.Item("IDCliente")), Row.Item("IDCliente"), 0)
                        .ImpuestosLocales = If(Not IsDBNull(Row.Item("ImpuestosLocales")), Row.Item("ImpuestosLocales"), "")

                        .PeriodicidadSAT = If(Not IsDBNull(Row.Item("Periodicidad")), Row.Item("Periodicidad").ToString.Trim, "")
                        .MesesSAT = If(Not IsDBNull(Row.Item("Meses")), Row.Item("Meses").ToString.Trim, "")
                        .Anio = If(Not IsDBNull(Row.Item("Anio")), Row.Item("Anio"), 0)
                        .Exportacion = If(Not IsDBNull(Row.Item("Exportacion")), Row.Item("Exportacion").ToString.Trim, "")

                    End With
                    Return oInterfaseGenericOperationInfo
                Else
                    ' This exception is thrown inside the Try, so the handler below rethrows it
                    ' with the method prefix like any other failure.
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If

            Catch ex As Exception
                ' Every failure is written to the console and replaced by a new exception that
                ' carries only the prefixed message. The original exception is not attached as the
                ' inner exception.
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetSQLOperationHeader: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Builds a payment from a payment header row. CuentaPago, RFC, FormaDePagoP, MonedaP and
        ''' TipoCambioP are read as text without a null check. Every column read in the current mode
        ''' must exist in the row's table.
        ''' </summary>
        Private Function GetSQLOperationHeaderPago(ByVal Row As DataRow) As CLS_Pago
            Dim oPago As New CLS_Pago

            Try
                If Row IsNot Nothing Then

                    With oPago
                        ' Val is applied before CInt, so a NUM_DOC of "42.6" gives 42.6 and rounds
                        ' to 43. A null leaves Id unset.
                        If Not IsDBNull(Row.Item("NUM_DOC")) Then .Id = CInt(Val(Row.Item("NUM_DOC")))
                        .CuentaPago = Row.Item("CuentaPago").ToString.Trim

                        .RFC = Row.Item("RFC").ToString.Trim
                        ' Without a FechaPago value, the current time is used. Both the current
                        ' time and a stored date are turned into the "yyyy-MM-ddTHH:mm:ss" form.
                        .FechaPago = DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss")
                        If Not IsDBNull(Row.Item("FechaPago")) Then
                            .FechaPago = Row.Item("FechaPago").ToString.Trim
                            ' Text that Convert.ToDateTime cannot parse throws and fails the whole
                            ' payment.
                            .FechaPago = Convert.ToDateTime(.FechaPago).ToString("yyyy-MM-ddTHH:mm:ss")
                        End If

                        Dim oBookDAO As New Global.LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {
                                        .ConnectionString = Me.ConnectionString
                                    }

                        .FormaDePagoP = Row.Item("FormaDePagoP").ToString.Trim

                        .MonedaP = Row.Item("MonedaP").ToString.Trim

                        ' For a currency other than MXN, a null or empty rate becomes "", which
                        ' makes Convert.ToDecimal throw and aborts the whole row.
                        If .MonedaP.ToString <> "MXN" Then
                            .TipoCambioP = CStr(Convert.ToDecimal(Row.Item("TipoCambioP").ToString.Trim))
                        ' The MXN test is exact and case-sensitive, so "mxn" takes the branch
                        ' above and needs a rate. For MXN, an empty rate becomes "1"; any other
                        ' value is parsed to Decimal and turned back into text, so non-numeric
                        ' text throws here as well.
                        ElseIf .MonedaP.ToString = "MXN" Then
                            If String.IsNullOrEmpty(Row.Item("TipoCambioP").ToString.Trim) Then
                                .TipoCambioP = CStr(1)
                            Else
                                .TipoCambioP = CStr(Convert.ToDecimal(Row.Item("TipoCambioP").ToString.Trim))
                            End If
                        End If

                        ' Monto is kept as text, and so are the tip totals below.
                        If Not IsDBNull(Row.Item("Monto")) Then .Monto = CStr(Row.Item("Monto"))

                        If Not IsDBNull(Row.Item("NumOperacion")) Then .NumOperacion = Row.Item("NumOperacion").ToString.Trim
                        If Not IsDBNull(Row.Item("RfcEmisorCtaOrd")) Then .RfcEmisorCtaOrd = Row.Item("RfcEmisorCtaOrd").ToString.Trim

                        If Not IsDBNull(Row.Item("NomBancoOrdExt")) Then .NomBancoOrdExt = Row.Item("NomBancoOrdExt").ToString.Trim

                        If Not IsDBNull(Row.Item("CtaOrdenante")) Then .CtaOrdenante = Row.Item("CtaOrdenante").ToString.Trim

                        If Not IsDBNull(Row.Item("RfcEmisorCtaBen")) Then .RfcEmisorCtaBen = Row.Item("RfcEmisorCtaBen").ToString.Trim

                        If Not IsDBNull(Row.Item("CtaBeneficiario")) Then .CtaBeneficiario = Row.Item("CtaBeneficiario").ToString.Trim

                        If Not IsDBNull(Row.Item("TipoCadPago")) Then .TipoCadPago = Row.Item("TipoCadPago").ToString.Trim
                        If Not IsDBNull(Row.Item("CertPago")) Then .CertPago = Row.Item("CertPago").ToString.Trim
                        If Not IsDBNull(Row.Item("CadPago")) Then .CadPago = Row.Item("CadPago").ToString.Trim
                        If Not IsDBNull(Row.Item("SelloPago")) Then .SelloPago = Row.Item("SelloPago").ToString.Trim
                        If Not IsDBNull(Row.Item("NoDeControl")) Then .NoDeControl = Row.Item("NoDeControl").ToString.Trim


                        ' The tip totals are read in every payment mode except RECIBO_PAGOS, so
                        ' their columns must exist in those modes.
                        If gGeneralConfig.TipoPagoClientes <> CLS_GeneralConfigInfo.eTipoClientePago.RECIBO_PAGOS Then

                            If Not IsDBNull(Row.Item("TotalPropina")) Then .TotalPropina = CStr(Row.Item("TotalPropina"))
                            If Not IsDBNull(Row.Item("GranTotalPago")) Then .GranTotalPago = CStr(Row.Item("GranTotalPago"))


                        End If
                        ' The Observaciones and Extranumerico columns are all required. The
                        ' numeric ones go through CDec, so non-numeric text fails the payment.
                        If Not IsDBNull(Row.Item("Observaciones")) Then .Observaciones = CStr(Row.Item("Observaciones"))
                        If Not IsDBNull(Row.Item("Observaciones2")) Then .Observaciones2 = CStr(Row.Item("Observaciones2"))
                        If Not IsDBNull(Row.Item("Observaciones3")) Then .Observaciones3 = CStr(Row.Item("Observaciones3"))
                        If Not IsDBNull(Row.Item("Observaciones4")) Then .Observaciones4 = CStr(Row.Item("Observaciones4"))
                        If Not IsDBNull(Row.Item("Observaciones5")) Then .Observaciones5 = CStr(Row.Item("Observaciones5"))
                        If Not IsDBNull(Row.Item("Observaciones6")) Then .Observaciones6 = CStr(Row.Item("Observaciones6"))
                        If Not IsDBNull(Row.Item("Observaciones7")) Then .Observaciones7 = CStr(Row.Item("Observaciones7"))
                        If Not IsDBNull(Row.Item("Observaciones8")) Then .Observaciones8 = CStr(Row.Item("Observaciones8"))
                        If Not IsDBNull(Row.Item("Observaciones9")) Then .Observaciones9 = CStr(Row.Item("Observaciones9"))
                        If Not IsDBNull(Row.Item("Observaciones10")) Then .Observaciones10 = CStr(Row.Item("Observaciones10"))
                        If Not IsDBNull(Row.Item("Extranumerico")) Then .Extranumerico = CDec(Row.Item("Extranumerico"))
                        If Not IsDBNull(Row.Item("Extranumerico2")) Then .Extranumerico2 = CDec(Row.Item("Extranumerico2"))
                        If Not IsDBNull(Row.Item("Extranumerico3")) Then .Extranumerico3 = CDec(Row.Item("Extranumerico3"))
                        If Not IsDBNull(Row.Item("Extranumerico4")) Then .Extranumerico4 = CDec(Row.Item("Extranumerico4"))
                        If Not IsDBNull(Row.Item("Extranumerico5")) Then .Extranumerico5 = CDec(Row.Item("Extranumerico5"))
                        If Not IsDBNull(Row.Item("Extranumerico6")) Then .Extranumerico6 = CDec(Row.Item("Extranumerico6"))
                        If Not IsDBNull(Row.Item("Extranumerico7")) Then .Extranumerico7 = CDec(Row.Item("Extranumerico7"))
                        If Not IsDBNull(Row.Item("Extranumerico8")) Then .Extranumerico8 = CDec(Row.Item("Extranumerico8"))
                        If Not IsDBNull(Row.Item("Extranumerico9")) Then .Extranumerico9 = CDec(Row.Item("Extranumerico9"))
                        If Not IsDBNull(Row.Item("Extranumerico10")) Then .Extranumerico10 = CDec(Row.Item("Extranumerico10"))

                        If Not IsDBNull(Row.Item("TipoRelacionCFDIRelacionado")) Then .TipoRelacionCFDIRelacionado = CStr(Row.Item("TipoRelacionCFDIRelacionado"))
                        If Not IsDBNull(Row.Item("UUIDCFDIRelacionado")) Then .UUIDCFDIRelacionado = CStr(Row.Item("UUIDCFDIRelacionado"))
                        ' IDCliente goes through Val and then CInt, the same as NUM_DOC.
                        If Not IsDBNull(Row.Item("IDCliente")) Then .IDCliente = CInt(Val(Row.Item("IDCliente")))

                        ' Spaces anywhere in the RFC are removed after all other fields are read;
                        ' for example, "AB C" becomes "ABC".
                        If .RFC.Contains(" ") Then
                            .RFC = .RFC.Replace(" ", "")
                        End If

                    End With

                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If

            Catch Ex As Exception
                Dim sMensaje As String = $"CLS_GenericSQLInterfaseDAO.GetSQLOperationHeader: {Ex.Message}"

                Console.WriteLine(sMensaje)
                Throw New Exception(sMensaje)
            End Try

            Return oPago
        End Function


        ''' <summary>
        ''' Does nothing for a Nothing or empty version. Otherwise it loads the shared general
        ''' configuration with this DAO's connection if none is loaded yet. It then maps the exact
        ''' text: "4.0" to CFDI40, "3.3" to CFDI33, and anything else, such as "4" or "3.2", to
        ''' CFDI32. The caller ignores the Boolean result.
        ''' </summary>
        Private Function SetCFDVersion(ByVal VersionDelArchivo As String) As Boolean

            If Not String.IsNullOrEmpty(VersionDelArchivo) Then

                ' The configuration is loaded only once; later calls reuse the one already held in
                ' gGeneralConfig.
                If IsNothing(gGeneralConfig) Then
                    Dim oDAO As New CLS_GeneralConfigDAO With {
                                    .ConnectionString = Me.ConnectionString
                                }
                    gGeneralConfig = oDAO.GetGeneralConfiguracion()
                End If

                ' If loading returned Nothing, the version is left unchanged.
                If Not IsNothing(gGeneralConfig) Then

                    Select Case VersionDelArchivo
                        Case "4.0"
                            gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40
                        Case "3.3"
                            gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                        Case Else
                            gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32
                    End Select

                End If
            End If

        End Function

        ''' <summary>
        ''' Builds one invoice line. moneda and paridad come from the caller, not from this row, and
        ''' moneda must not be Nothing because it is trimmed below. Only IEPS, Observaciones2 to 10,
        ''' ExtraNumerico1 to 10, the two exclusion flags, GeneraISH and ObjetoImpuesto are
        ''' optional. Every other column read here must exist.
        ''' </summary>
        Private Function GetSQLOperationDetail(ByVal Row As DataRow, ByVal moneda As String, ByVal paridad As Double) As CLS_OperacionDetalleInfo
            Try
                If (Row IsNot Nothing) Then
                    Dim NewLine As New CLS_OperacionDetalleInfo
                    With NewLine
                        ' If skips Val for a null value. Val reads only the leading numeric part of
                        ' the value's text.
                        .Cantidad = If(Not IsDBNull(Row("Cantidad")), Val(Row("Cantidad")), 0)
                        ' Unit, identification, code and description are required text.
                        ' NoIdentificacion later serves as the key for the product lookup.
                        .Unidades = Row("Unidad").ToString.Trim
                        .Identificacion = Row("NoIdentificacion").ToString.Trim
                        .Codigo = Row("Codigo").ToString.Trim
                        .Descripcion = Row("Descripcion").ToString.Trim

                        ' Amounts and rates use CDec when not null, so non-numeric text fails the
                        ' line. A null keeps the new entity's default.
                        If (Not IsDBNull(Row("ValorUnitario"))) Then
                            .ValorUnitario = CDec(Row("ValorUnitario"))
                        End If
                        If (Not IsDBNull(row("DescuentoPorcentaje"))) Then
                            .DescuentoPorciento = CDec(row("DescuentoPorcentaje"))
                        End If

                        If (Not IsDBNull(Row("DescuentoImporte"))) Then
                            .DescuentoImporte = CDec(Row("DescuentoImporte"))
                        End If

                        If (Not IsDBNull(Row("IvaPorcentaje"))) Then
                            .IvaPorciento = CDec(Row("IvaPorcentaje"))
                        End If
                        If (Not IsDBNull(Row("IvaImporte"))) Then
                            .IvaImporte = CDec(Row("IvaImporte"))
                        End If
                        If (Not IsDBNull(Row("IVARetenidoPorcentaje"))) Then
                            .IVARetPorcentaje = CDec(Row("IVARetenidoPorcentaje"))
                        End If
                        If (Not IsDBNull(Row("IVARetenidoImporte"))) Then
                            .IVARetImporte = CDec(Row("IVARetenidoImporte"))
                        End If
                        If (Not IsDBNull(Row("ISRPorcentaje"))) Then
                            .ISRRetPorcentaje = CDec(Row("ISRPorcentaje"))
                        End If
                        If (Not IsDBNull(Row("ISRImporte"))) Then
                            .ISRRetImporte = CDec(Row("ISRImporte"))
                        End If
                        ' The IEPS columns may be absent, and then both IEPS values stay unset.
                        If Row.Table.Columns.Contains("IepsImporte") Then
                            If (Not IsDBNull(Row("IepsImporte"))) Then
                                .IepsImporte = CDec(Row("IepsImporte"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("IepsPorcentaje") Then
                            If (Not IsDBNull(Row("IepsPorcentaje"))) Then
                                .IepsPorcentaje = CDec(Row("IepsPorcentaje"))
                            End If
                        End If

                        If (Not IsDBNull(Row("Importe"))) Then
                            .Importe = CDec(Row("Importe"))
                        End If
                        If (Not IsDBNull(Row("TipoIVATrasladado"))) Then
                            .TipoIVATrasladado = CStr(Row("TipoIVATrasladado"))
                        End If
                        If (Not IsDBNull(Row("TipoIEPSTrasladado"))) Then
                            .TipoIEPSTrasladado = CStr(Row("TipoIEPSTrasladado"))
                        End If
                        ' The Observacion column fills Observaciones, and Aduana fills
                        ' AduanaPedimento. FhaPedimento is kept as text and is not parsed as a
                        ' date.
                        .Observaciones = Row("Observacion").ToString.Trim
                        .Pedimento = Row("Pedimento").ToString.Trim
                        .FhaPedimento = Row("FhaPedimento").ToString.Trim
                        .AduanaPedimento = Row("Aduana").ToString.Trim
                        .CuentaPredial = Row("CuentaPredial").ToString.Trim
                        ' Observaciones2 to 10 are optional, but when the column exists, a null
                        ' becomes an empty string.
                        If Row.Table.Columns.Contains("Observaciones2") Then
                            .Observaciones2 = Row("Observaciones2").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("Observaciones3") Then
                            .Observaciones3 = Row("Observaciones3").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("Observaciones4") Then
                            .Observaciones4 = Row("Observaciones4").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("Observaciones5") Then
                            .Observaciones5 = Row("Observaciones5").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("Observaciones6") Then
                            .Observaciones6 = Row("Observaciones6").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("Observaciones7") Then
                            .Observaciones7 = Row("Observaciones7").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("Observaciones8") Then
                            .Observaciones8 = Row("Observaciones8").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("Observaciones9") Then
                            .Observaciones9 = Row("Observaciones9").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("Observaciones10") Then
                            .Observaciones10 = Row("Observaciones10").ToString.Trim
                        End If

                        ' ExtraNumerico1 to 10 are optional. Unlike the header's, they are
                        ' converted with CDec, so non-numeric text fails the line instead of
                        ' becoming 0.
                        If Row.Table.Columns.Contains("ExtraNumerico1") Then
                            If (Not IsDBNull(Row("ExtraNumerico1"))) Then
                                .ExtraNumerico1 = CDec(Row("ExtraNumerico1"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExtraNumerico2") Then
                            If (Not IsDBNull(Row("ExtraNumerico2"))) Then
                                .ExtraNumerico2 = CDec(Row("ExtraNumerico2"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExtraNumerico3") Then
                            If (Not IsDBNull(Row("ExtraNumerico3"))) Then
                                .ExtraNumerico3 = CDec(Row("ExtraNumerico3"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExtraNumerico4") Then
                            If (Not IsDBNull(Row("ExtraNumerico4"))) Then
                                .ExtraNumerico4 = CDec(Row("ExtraNumerico4"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExtraNumerico5") Then
                            If (Not IsDBNull(Row("ExtraNumerico5"))) Then
                                .ExtraNumerico5 = CDec(Row("ExtraNumerico5"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExtraNumerico6") Then
                            If (Not IsDBNull(Row("ExtraNumerico6"))) Then
                                .ExtraNumerico6 = CDec(Row("ExtraNumerico6"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExtraNumerico7") Then
                            If (Not IsDBNull(Row("ExtraNumerico7"))) Then
                                .ExtraNumerico7 = CDec(Row("ExtraNumerico7"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExtraNumerico8") Then
                            If (Not IsDBNull(Row("ExtraNumerico8"))) Then
                                .ExtraNumerico8 = CDec(Row("ExtraNumerico8"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExtraNumerico9") Then
                            If (Not IsDBNull(Row("ExtraNumerico9"))) Then
                                .ExtraNumerico9 = CDec(Row("ExtraNumerico9"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExtraNumerico10") Then
                            If (Not IsDBNull(Row("ExtraNumerico10"))) Then
                                .ExtraNumerico10 = CDec(Row("ExtraNumerico10"))
                            End If
                        End If
                        ' Both flags use CBool when present and not null. ExcluirDelCFD also
                        ' decides, below, whether a missing product key is looked up.
                        If Row.Table.Columns.Contains("ExcluirDelCfd") Then
                            If (Not IsDBNull(Row("ExcluirDelCfd"))) Then
                                .ExcluirDelCFD = CBool(Row("ExcluirDelCfd"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExcluirDeImpresion") Then
                            If (Not IsDBNull(Row("ExcluirDeImpresion"))) Then
                                .ExcluirDeImpresion = CBool(Row("ExcluirDeImpresion"))
                            End If
                        End If
                        ' Uses the same local-currency test as the header. Otherwise
                        ' ValorUnitario, DescuentoImporte, IvaImporte, Importe and the IEPS,
                        ' retained-IVA and retained-ISR amounts are multiplied by paridad, while
                        ' Cantidad and all rates stay as read. Example: with paridad 17.5,
                        ' ValorUnitario 2 and Importe 6 become 35 and 105.
                        If String.Compare(moneda.Trim, "PESOS", True) <> 0 AndAlso _
                            String.Compare(moneda.Trim, "MXN", True) <> 0 Then
                            .ValorUnitario = CDec(CDec(.ValorUnitario) * paridad)
                            .DescuentoImporte = CDec(CDec(.DescuentoImporte) * paridad)
                            .IvaImporte = CDec(CDec(.IvaImporte) * paridad)
                            .Importe = CDec(CDec(.Importe) * paridad)
                            .IepsImporte = CDec(.IepsImporte * paridad)
                            .IVARetImporte = CDec(.IVARetImporte * paridad)
                            .ISRRetImporte = CDec(.ISRRetImporte * paridad)
                        End If
                        ' ClaveProdServ and ClaveUnidad are required columns. An empty
                        ' ClaveProdServ is filled from the product book below.
                        .ClaveProdServ = Row("ClaveProdServ").ToString.Trim
                        .ClaveUnidad = Row("ClaveUnidad").ToString.Trim

                        If Row.Table.Columns.Contains("GeneraISH") Then
                            If (Not IsDBNull(Row("GeneraISH"))) Then
                                .GeneraISH = CBool(Row("GeneraISH"))
                            End If
                        End If

                        ' ObjetoImpuesto is stored in ObjetoImp only when the column exists and is
                        ' not null.
                        If Row.Table.Columns.Contains("ObjetoImpuesto") Then
                            If (Not IsDBNull(Row("ObjetoImpuesto"))) Then
                                .ObjetoImp = CStr(Row("ObjetoImpuesto"))
                            End If
                        End If

                    End With
                    ' Runs only for a line that goes into the CFD and has no ClaveProdServ. The
                    ' product whose key is the line's NoIdentificacion supplies the value.
                    If (Not NewLine.ExcluirDelCFD AndAlso String.IsNullOrEmpty(NewLine.ClaveProdServ)) Then
                        Dim oDAO As New CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_ProductDAO()
                        oDAO.ConnectionString = Me.FacturakConnectionString
                        ' Unlike the branch lookup, this fallback applies only when the Facturak
                        ' connection is Nothing; an empty one is kept.
                        If (oDAO.ConnectionString Is Nothing) Then
                            oDAO.ConnectionString = Me.ConnectionString
                        End If

                        Dim oProduct As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo = oDAO.GetEntityObject(NewLine.Identificacion)

                        If (oProduct IsNot Nothing) Then
                            NewLine.ClaveProdServ = oProduct.ClaveProdServ
                        End If
                        ' A product that is not found, or has no key, only produces a console
                        ' message. The line is still returned with an empty ClaveProdServ.
                        If (String.IsNullOrEmpty(NewLine.ClaveProdServ)) Then
                            Console.WriteLine(String.Format("El Producto {0} no esta Referenciado al Catalogo del SAT", NewLine.Identificacion))
                        End If
                    End If
                    Return NewLine
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
                End If
            Catch Ex As Exception
                Dim ErrDescription As String = String.Format("CLS_GenericSQLInterfaseDAO.GetSQLOperationDetail: {0}", Ex.Message)
                Console.WriteLine(ErrDescription)
                Throw New Exception(ErrDescription)
            End Try
        End Function
        ''' <summary>
        ''' Builds one document a payment relates to. NUM_DOC goes through CInt without a null
        ''' check, so a null fails the row. Folio, TipoCambioDR, NumParcialidad and the three
        ''' balance amounts are assigned as read, and implicit conversion to their property types
        ''' applies.
        ''' </summary>
        Private Function GetSQLOperationDetailPago(ByVal Row As DataRow) As CLS_DoctoRelacionado
            Try
                If (Row IsNot Nothing) Then
                    Dim NewLine As New CLS_DoctoRelacionado
                    With NewLine
                        .Id = CInt(Row("NUM_DOC"))
                        ' A null IdDocumento or NoDeControl becomes an empty string, and a
                        ' non-null value is trimmed.
                        .IdDocumento = IIf(Not IsDBNull(Row("IdDocumento")), Row("IdDocumento").ToString.Trim, "")
                        .Serie = Row("Serie").ToString.Trim
                        .Folio = Row("Folio")
                        .MonedaDR = Row("MonedaDR").ToString.Trim
                        .TipoCambioDR = Row("TipoCambioDR")
                        .MetodoDePagoDR = Row("MetodoDePagoDR").ToString.Trim
                        .NumParcialidad = Row("NumParcialidad")
                        .ImpSaldoAnt = Row("ImpSaldoAnt")
                        .ImpPagado = Row("ImpPagado")
                        .ImpSaldoInsoluto = Row("ImpSaldoInsoluto")
                        .NoControl = IIf(Not IsDBNull(Row("NoDeControl")), Row("NoDeControl").ToString.Trim, "")
                        ' The four tip fields are read in every mode except PagoCliente_Normal,
                        ' which is a different test from the payment header's RECIBO_PAGOS test.
                        ' In those modes the columns must exist, and nulls become empty strings.
                        If MOD_General.gGeneralConfig.TipoPagoClientes <> CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.PagoCliente_Normal Then
                            .PropinaAnt = IIf(Not IsDBNull(Row("PropinaAnt")), Row("PropinaAnt"), "")
                            .PropinaPagada = IIf(Not IsDBNull(Row("PropinaPagada")), Row("PropinaPagada"), "")
                            .PropinaInsoluto = IIf(Not IsDBNull(Row("PropinaInsoluto")), Row("PropinaInsoluto"), "")
                            .GranTotal = IIf(Not IsDBNull(Row("GranTotal")), Row("GranTotal"), "")
                        End If
                    End With
                    Return NewLine
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
                End If
            Catch Ex As Exception
                Dim ErrDescription As String = String.Format("CLS_GenericSQLInterfaseDAO.GetSQLOperationDetail: {0}", Ex.Message)
                Console.WriteLine(ErrDescription)
                Throw New Exception(ErrDescription)
            End Try
        End Function

        ''' <summary>
        ''' Returns the first row of header table dbENC&lt;BookId&gt; whose NoControl equals the
        ''' argument and whose num_doc is above 0. Single quotes in NoControl are doubled before it
        ''' goes into the SQL text, so for BookId 12 the value A'B is matched as 'A''B' in dbENC12.
        ''' ConnString is used when not blank; otherwise this DAO's ConnectionString is used.
        ''' </summary>
        Public Function getFacturaRelByNoControl(ByVal NoControl As String, ByVal BookId As Integer, Optional ConnString As String = "") As DataRow
            Try
                Dim Consulta = String.Format("select * from dbENC{0} where NoControl = '{1}' and num_doc > 0", BookId, Replace(NoControl, "'", "''"))
                Dim dtENC As DataTable = SqlHelper.ExecuteDatatable(Consulta, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, ConnectionString))
                ' The query has no ORDER BY, so the server decides which of several matching rows
                ' comes first. No match throws, and the handler below rethrows that exception with
                ' the method prefix.
                If dtENC IsNot Nothing AndAlso dtENC.Rows.Count > 0 Then Return dtENC.Rows(0)
                Throw New Exception("No se encontró Ningúna factura.")
            Catch ex As Exception
                Dim Mensaje = String.Format("CLS_GenericSQLInterfaseDAO.getFacturaRelByNoControl: {0}", ex.Message)
                Console.WriteLine(Mensaje)
                Throw New Exception(Mensaje)
            End Try
        End Function
    End Class
End Namespace
