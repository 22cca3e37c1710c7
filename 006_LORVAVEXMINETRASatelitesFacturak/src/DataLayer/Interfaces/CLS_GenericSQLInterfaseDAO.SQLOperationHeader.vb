' Builds one invoice header object from a single DataRow of an invoice-header table. Most columns
' are copied straight across. A few are filled from lookups, each run only when CLS_Book reports
' that its backing book exists against FacturakConnectionString: the default series, branch
' details and document type. After reading, amounts in a currency other than PESOS or MXN are
' multiplied by the exchange rate, and the ExtraFields payment mode can override two fields.
' Shared state read here includes FacturakConnectionString, ConnectionString, gSystemConfig and
' gGeneralConfig, and the method also calls SetCFDVersion. Option Strict Off lets the many untyped
' Row.Item values convert implicitly at run time.
Option Strict Off
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer.Interfaces
    Partial Public Class CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Maps one header row to a CLS_InterfaseGenericOperationInfo, or throws. Any failure,
        ''' including a required column missing from the row's table, surfaces as a plain Exception
        ''' whose message starts with this class and method name.
        ''' </summary>
        Private Function GetSQLOperationHeader(ByVal Row As DataRow) As CLS_InterfaseGenericOperationInfo
            Try

                ' A Nothing row skips all mapping and reaches the throw in the Else branch, which
                ' the Catch below then wraps like any other error.
                If Row Is Nothing = False Then
                    Dim oInterfaseGenericOperationInfo As New CLS_InterfaseGenericOperationInfo
                    With oInterfaseGenericOperationInfo

                        ' Val takes the leading numeric part of the text and returns 0 when there
                        ' is none, so "12abc" gives 12 and "abc" gives 0.
                        If Not IsDBNull(Row.Item("Id")) Then .Id = Val(Row.Item("Id"))

                        ' NoFacturaFolio wins; FacturakFolio is used only when NoFacturaFolio is
                        ' null or parses to 0. For example, NoFacturaFolio null and FacturakFolio
                        ' 345 gives FolioNumber 345.
                        If Not IsDBNull(Row.Item("NoFacturaFolio")) Then .FolioNumber = Val(Row.Item("NoFacturaFolio"))
                        If .FolioNumber = 0 Then
                            If Not IsDBNull(Row.Item("FacturakFolio")) Then .FolioNumber = Val(Row.Item("FacturakFolio"))
                        End If

                        ' This single CLS_Book instance is reused for the existence checks on the
                        ' series, branch and document-type books further down.
                        Dim oBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book : oBook.ConnectionString = FacturakConnectionString
                        ' A blank series is filled only when the series book exists and holds
                        ' exactly one row. With zero rows or with several rows, FolioSerie is left
                        ' as the object created it.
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

                        ' SetCFDVersion runs only for a non-null Version. The same column is
                        ' copied into .Version again near the end, where a null becomes an empty
                        ' string.
                        If Not IsDBNull(Row.Item("Version")) Then SetCFDVersion(Row.Item("Version").ToString.Trim)

                        Dim branchWarehouseCode As Integer
                        ' Null, "0" or empty text all fall back to branch 1. Any other value is
                        ' converted implicitly to Integer, so "7" gives 7, while a non-numeric
                        ' value such as "A1" throws and ends the whole mapping.
                        If IsDBNull(Row.Item("ClaveSucursal")) OrElse Row.Item("ClaveSucursal").ToString.Trim = "0" OrElse
                            (Not IsNumeric(Row.Item("ClaveSucursal").ToString.Trim) AndAlso Row.Item("ClaveSucursal").ToString.Trim = "") Then
                            branchWarehouseCode = 1
                        Else
                            branchWarehouseCode = Row.Item("ClaveSucursal")
                        End If

                        ' The invoice date defaults to the current moment when the Fecha column is
                        ' null.
                        .FechaFactura = Now()
                        If Not IsDBNull(Row.Item("Fecha")) Then
                            .FechaFactura = Row.Item("Fecha")

                            ' A value whose time is exactly 00:00:00 is treated as date-only and
                            ' gets the current clock time. If it is 14:05:30 now, the stored day
                            ' becomes that day at 14:05:30. Any non-midnight time is kept as read.
                            If .FechaFactura.Hour = 0 AndAlso .FechaFactura.Minute = 0 AndAlso .FechaFactura.Second = 0 Then
                                .FechaFactura = New Date(.FechaFactura.Year, .FechaFactura.Month, .FechaFactura.Day, Now.Hour, Now.Minute, Now.Second)
                            End If
                        End If
                        ' For the plain text columns, DBNull.ToString yields an empty string, so
                        ' nulls become "" rather than failing. A column absent from the table
                        ' still throws.
                        .FormaPago = Row.Item("FormaDePago").ToString.Trim
                        .CondicionesPago = Row.Item("CondicionesDePago").ToString.Trim
                        .MetodoPago = Row.Item("MetodoDePago").ToString.Trim
                        .MotivoDescuento = Row.Item("MotivoDeDescuento").ToString.Trim
                        .Moneda = Row.Item("Moneda").ToString.Trim
                        ' Paridad is read as trimmed text here and later used as a multiplier.
                        ' That relies on the implicit numeric conversion allowed by Option Strict
                        ' Off.
                        .Paridad = Row.Item("TipoDeCambio").ToString.Trim
                        .NumeroControl = Row.Item("NoDeControl").ToString.Trim
                        .NumeroOrden = Row.Item("NoDeOrden").ToString.Trim
                        .NumeroRemision = Row.Item("NoDeRemision").ToString.Trim

                        ' The branch Id is set even when the branch book is missing, in which case
                        ' the name and address fields stay unfilled.
                        .Sucursal.Id = branchWarehouseCode
                        If oBook.ChkifBookExists("eFact_Sucursales") Then
                            Dim oSucursalBAL As New CLS_SucursalBAL : oSucursalBAL.ConnectionString = FacturakConnectionString
                            ' The branch lookup falls back to the class-wide ConnectionString when
                            ' the Facturak connection string is empty.
                            If String.IsNullOrEmpty(oSucursalBAL.ConnectionString) Then oSucursalBAL.ConnectionString = ConnectionString
                            Dim oSucursalInfo = oSucursalBAL.GetSucursal(branchWarehouseCode)
                            ' When the branch book exists, a code with no matching branch is fatal
                            ' rather than leaving the address blank.
                            If oSucursalInfo Is Nothing Then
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

                        ' Receptor fields are copied verbatim as trimmed text; null columns become
                        ' empty strings.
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

                        .EntregarA.NombreComercial = Row.Item("ReceptorEntregarANombre").ToString.Trim
                        .EntregarA.RazonSocial = Row.Item("ReceptorEntregarARazonSocial").ToString.Trim
                        ' The single delivery-address column is stored in the Colonia field of the
                        ' delivery address.
                        .EntregarA.DomicilioFical.Colonia = Row.Item("ReceptorEntregarADireccion").ToString.Trim
                        .EntregarA.DomicilioFical.Estado = Row.Item("ReceptorEntregarAEstado").ToString.Trim

                        ' Numeric amounts are assigned only when non-null, so a null column leaves
                        ' the property at whatever value the new object started with.
                        If Not IsDBNull(Row.Item("SubTotal")) Then .Subtotal = Row.Item("SubTotal")
                        If Not IsDBNull(Row.Item("DescuentoPorcentaje")) Then .DescuentoPorciento = Row.Item("DescuentoPorcentaje")
                        If Not IsDBNull(Row.Item("DescuentoImporte")) Then .DescuentoImporte = Row.Item("DescuentoImporte")
                        If Not IsDBNull(Row.Item("IvaRetenido")) Then .IvaRetenido = Row.Item("IvaRetenido")
                        If Not IsDBNull(Row.Item("IsrRetenido")) Then .IsrRetenido = Row.Item("IsrRetenido")

                        ' The IEPS columns, like the others guarded with Columns.Contains, are
                        ' optional. Unguarded columns must exist in the table or Row.Item throws.
                        If Row.Table.Columns.Contains("IepsImporte") AndAlso Not IsDBNull(Row.Item("IepsImporte")) Then
                            .IepsImporte = CDec(Row.Item("IepsImporte"))
                        End If

                        If Row.Table.Columns.Contains("IepsPorcentaje") AndAlso Not IsDBNull(Row.Item("IepsPorcentaje")) Then
                            .IepsPorciento = CDec(Row.Item("IepsPorcentaje"))
                        End If


                        If Not IsDBNull(Row.Item("IvaPorcentaje")) Then .TasaIva = Row.Item("IvaPorcentaje")
                        If Not IsDBNull(Row.Item("IvaImporte")) Then .TotalIva = Row.Item("IvaImporte")
                        If Not IsDBNull(Row.Item("IshImporte")) Then .ISHImporte = Row.Item("IshImporte")
                        If Not IsDBNull(Row.Item("IshPorcentaje")) Then .ISHPorciento = Row.Item("IshPorcentaje")
                        If Not IsDBNull(Row.Item("TotalFactura")) Then .TotalImporte = Row.Item("TotalFactura")
                        .Estatus = Row.Item("Estatus").ToString.Trim
                        If Not IsDBNull(Row.Item("MotivoCancelacion")) Then .MotivoCancelacion = (Row.Item("MotivoCancelacion"))
                        If Not IsDBNull(Row.Item("FolioSustitucion")) Then .FolioSustitucion = (Row.Item("FolioSustitucion"))
                        ' FacturakFolio is stored separately, even when it has already served as
                        ' the FolioNumber fallback above.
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
                        ' Each extra numeric column goes through Val, so non-numeric text becomes
                        ' 0 instead of throwing.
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
                        If Row.Table.Columns.Contains("PDFFile") AndAlso Not IsDBNull(Row.Item("PDFFile")) Then
                            .PDFFile = Row.Item("PDFFile").ToString.Trim
                        End If
                        .NumCtaPago = Row.Item("NumCtaPago").ToString.Trim
                        ' Unlike the other amounts, MontoFolioFiscalOriginal is parsed with Val
                        ' and is not scaled by the exchange rate below.
                        If Not IsDBNull(Row.Item("MontoFolioFiscalOriginal")) Then .MontoFolioFiscalOriginal = Val(Row.Item("MontoFolioFiscalOriginal"))
                        .SerieFolioFiscalOriginal = Row.Item("SerieFolioFiscalOriginal").ToString.Trim
                        .FolioFiscalOriginal = Row.Item("FolioFiscalOriginal").ToString.Trim
                        If Not IsDBNull(Row.Item("FechaFolioFiscalOriginal")) Then .FechaFolioFiscalOriginal = Row.Item("FechaFolioFiscalOriginal")

                        ' The document type is resolved from the TipoDocumento code. Ingreso takes
                        ' the invoice copy count and Egreso takes the credit-note copy count. Any
                        ' other type leaves Impresiones untouched.
                        If oBook.ChkifBookExists(CLS_TipoComprobanteDAO.BookName) Then
                            Dim oTipoComprobanteBAL As New CLS_TipoComprobanteBAL : oTipoComprobanteBAL.ConnectionString = FacturakConnectionString
                            .TipoComprobante = oTipoComprobanteBAL.GetTipoComprobanteByClave(Row.Item("TipoDocumento").ToString.Trim)
                            Select Case .TipoComprobante.TipoCfd
                                Case TypeCFD.Ingreso
                                    .Impresiones = gSystemConfig.NumberOfCopiesFactura
                                Case TypeCFD.Egreso
                                    .Impresiones = gSystemConfig.NumberOfCopiesNotas
                                    ' Egreso documents get relation type "01" by default. The
                                    ' TipoRelacion check below runs later, so a non-empty
                                    ' TipoRelacion column overrides this default.
                                    .TipoRelacionCFDIRelacionado = "01"
                            End Select
                        End If

                        If Not IsDBNull(Row.Item("esEditable")) Then .esEditable = Row.Item("esEditable")
                        ' This column is optional but not null-checked; a DBNull value still ends
                        ' up as "" through ToString.
                        If Row.Table.Columns.Contains("FacturakFileNameTXT") Then .FacturakFileNameTXT = Row.Item("FacturakFileNameTXT").ToString.Trim
                        If Row.Table.Columns.Contains("RFC") AndAlso Not IsDBNull(Row.Item("RFC")) Then .RfcEmisor = Row.Item("RFC")
                        If Row.Table.Columns.Contains("RazonSocial") AndAlso Not IsDBNull(Row.Item("RazonSocial")) Then .RazonSocial = Row.Item("RazonSocial")
                        If Row.Table.Columns.Contains("RegimenFiscal") AndAlso Not IsDBNull(Row.Item("RegimenFiscal")) Then .RegimenFiscal = Row.Item("RegimenFiscal")
                        If Row.Table.Columns.Contains("FacAtrAdquirente") AndAlso Not IsDBNull(Row.Item("FacAtrAdquirente")) Then .FacAtrAdquirente = Row.Item("FacAtrAdquirente")
                        .Version = Row.Item("Version").ToString.Trim
                        .UsoCFDI = Row.Item("UsoCFDI").ToString.Trim
                        ' Each optional text column here is applied only when present, non-null
                        ' and non-empty. Otherwise the earlier value, such as the Egreso default
                        ' above, is kept.
                        If Row.Table.Columns.Contains("TipoRelacion") AndAlso Not IsDBNull(Row.Item("TipoRelacion")) AndAlso Not Row.Item("TipoRelacion") = "" Then
                            .TipoRelacionCFDIRelacionado = Row.Item("TipoRelacion").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("CFDIsRelacionados") AndAlso Not IsDBNull(Row.Item("CFDIsRelacionados")) AndAlso Not Row.Item("CFDIsRelacionados") = "" Then
                            .UUIDCFDIRelacionado = Row.Item("CFDIsRelacionados").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("MontoCFDisRelacionados") AndAlso Not IsDBNull(Row.Item("MontoCFDisRelacionados")) AndAlso Not Row.Item("MontoCFDisRelacionados") = "" Then
                            .MontoCFDisRelacionados = Row.Item("MontoCFDisRelacionados").ToString.Trim
                        End If
                        ' The same ReceptorResidenciaFiscal column was already copied to
                        ' Receptor.ResidenciaFiscal; this also sets the header-level property, but
                        ' only when the value is non-empty.
                        If Row.Table.Columns.Contains("ReceptorResidenciaFiscal") AndAlso Not IsDBNull(Row.Item("ReceptorResidenciaFiscal")) AndAlso Not Row.Item("ReceptorResidenciaFiscal") = "" Then
                            .ResidenciaFiscal = Row.Item("ReceptorResidenciaFiscal").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("ReceptorNumRegIdTrib") AndAlso Not IsDBNull(Row.Item("ReceptorNumRegIdTrib")) AndAlso Not Row.Item("ReceptorNumRegIdTrib") = "" Then
                            .NumRegIdTrib = Row.Item("ReceptorNumRegIdTrib").ToString.Trim
                        End If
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

                        ' The currency check ignores case, so "mxn" or "Pesos" is left
                        ' unconverted. For any other currency, amounts become pesos, e.g. Moneda
                        ' "USD", Paridad 17.5, Subtotal 100 gives 1750. Percentages, rates and
                        ' ExtraNumerico values are not scaled.
                        If String.Compare(.Moneda.Trim(), "PESOS", True) <> 0 AndAlso String.Compare(.Moneda.Trim(), "MXN", True) <> 0 Then
                            .Subtotal = .Subtotal * .Paridad
                            .DescuentoImporte = .DescuentoImporte * .Paridad
                            .IvaRetenido = .IvaRetenido * .Paridad
                            .IsrRetenido = .IsrRetenido * .Paridad
                            .IepsImporte = .IepsImporte * .Paridad
                            .TotalIva = .TotalIva * .Paridad
                            .TotalImporte = .TotalImporte * .Paridad
                            .ISHImporte = .ISHImporte * .Paridad
                            ' MontoCFDisRelacionados is a comma-separated list. It is rebuilt item
                            ' by item with each amount multiplied, so "10,20" at a rate of 17.5
                            ' becomes "175,350". Every item must convert with CDbl or the mapping
                            ' throws.
                            If (.MontoCFDisRelacionados IsNot Nothing) Then
                                Dim rss As List(Of String) = .MontoCFDisRelacionados.Split(",").ToList()
                                .MontoCFDisRelacionados = ""
                                For Each item As String In rss
                                    ' The first item is written without a leading comma; later
                                    ' items are appended with one.
                                    If String.IsNullOrEmpty(.MontoCFDisRelacionados) = False Then
                                        .MontoCFDisRelacionados += "," + (CDbl(item) * .Paridad).ToString
                                    Else
                                        .MontoCFDisRelacionados = (CDbl(item) * .Paridad).ToString
                                    End If

                                Next
                            End If
                        End If
                        ' In ExtraFields payment mode, the tip goes into ExtraNumerico1 and the
                        ' grand total goes into TotalGravado0. Paridad is read again with 0 for
                        ' null. Because these two fields are set after the conversion block above,
                        ' they get their own currency conversion here.
                        If gGeneralConfig.TipoPagoClientes = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.ExtraFields Then
                            ' IIf evaluates both of its value arguments before choosing one,
                            ' unlike the If operator used below.
                            .ExtraNumerico1 = IIf(Not IsDBNull(Row.Item("Propina")), Row.Item("Propina"), 0)
                            .TotalGravado0 = IIf(Not IsDBNull(Row.Item("GranTotal")), Row.Item("GranTotal"), 0)
                            .Paridad = IIf(Not IsDBNull(Row.Item("TipoDeCambio")), Row.Item("TipoDeCambio"), 0)
                            If String.Compare(.Moneda.Trim(), "PESOS", True) <> 0 AndAlso String.Compare(.Moneda.Trim(), "MXN", True) <> 0 Then
                                .ExtraNumerico1 = .ExtraNumerico1 * .Paridad
                                .TotalGravado0 = .TotalGravado0 * .Paridad
                            End If
                        End If

                        ' The If operator picks one branch only, so each null column becomes the
                        ' default shown, 0 or "".
                        .IDCliente = If(Not IsDBNull(Row.Item("IDCliente")), Row.Item("IDCliente"), 0)
                        .ImpuestosLocales = If(Not IsDBNull(Row.Item("ImpuestosLocales")), Row.Item("ImpuestosLocales"), "")

                        ' Periodicidad, Meses and Exportacion are trimmed; Anio and
                        ' ImpuestosLocales are assigned as read.
                        .PeriodicidadSAT = If(Not IsDBNull(Row.Item("Periodicidad")), Row.Item("Periodicidad").ToString.Trim, "")
                        .MesesSAT = If(Not IsDBNull(Row.Item("Meses")), Row.Item("Meses").ToString.Trim, "")
                        .Anio = If(Not IsDBNull(Row.Item("Anio")), Row.Item("Anio"), 0)
                        .Exportacion = If(Not IsDBNull(Row.Item("Exportacion")), Row.Item("Exportacion").ToString.Trim, "")

                    End With
                    Return oInterfaseGenericOperationInfo
                Else
                    ' This exception carries a fixed message and is rewrapped by the Catch below,
                    ' so callers see it with the method prefix.
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If

            Catch ex As Exception
                ' Only the message survives the wrap: the new exception has no inner exception, so
                ' the original type and stack trace are lost to the caller. The message is also
                ' written to the console before being rethrown.
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetSQLOperationHeader: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

    End Class
End Namespace
