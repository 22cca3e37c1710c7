' Builds the SQL text of the gMaestra reports and runs the monthly tax, credit-note and lookup
' queries. Report methods only return SQL strings; they are composed from F, which resolves each
' column name from a caller's FieldNames object by reflection, and from Tabla and MaestraTabla,
' which ask CLS_MAESTRA for the physical table of a book. Shared WHERE fragments (Vivos,
' FiltroPagos, FiltroFechasOrigen) and the shape builders Ranking, Pareto and Anual let several
' reports share one pattern. The Queries region executes against this instance's ConnectionString,
' or against a caller's connection when a # table must outlive one call. GetDTbyMesAñoCalculado
' must run first on that connection, because GetNCDtByUUIDsCalculado and GetDtTotalesCalculado
' read the #MAESTRA it leaves there.
Imports System.Reflection
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Data
    ''' <summary>
    ''' The gMaestra reports: the SQL of the reports CLS_gMaestraBAL registers (stored with the report;
    ''' its @ names are the report's questions, filled when it runs), the tax and credit-note queries by
    ''' month, and the book's indexes. Satellite 0 (Zalrevik) reads gMaestra, any other (AuditaNET)
    ''' gMaestraSAT; the invoice, line, payroll and payment books are the same for both. Columns are
    ''' the ones the caller's FieldNames give (the property of the same name), or the default names.
    ''' </summary>
    Partial Public Class CLS_gMaestraDAL

        Private Const Clientes As String = "Clientes"
        Private Const Proveedores As String = "Proveedores"
        ''' <summary>
        ''' The accented text survives because Texto emits an N'' Unicode literal rather than a
        ''' plain varchar one.
        ''' </summary>
        Private Const Nomina As String = "Recibos de Nómina"

        ' The column FieldNames gives for Name (bracketed), else Name.
        Private Shared Function F(FieldNames As Object, Name As String) As String
            ' Without a FieldNames object every report uses the default column names, which is how
            ' GetReporteGetVentasProducto_100 and Lineas(Nothing) work.
            If FieldNames IsNot Nothing Then
                ' The lookup ignores case, so F(FM, "uuid") finds a property named UUID. Only
                ' public instance properties are considered.
                Dim p = FieldNames.GetType().GetProperty(Name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                ' Only a plain String property without index parameters counts. A property of
                ' another type, or one that isn't there, falls back to the default name.
                If p IsNot Nothing AndAlso p.PropertyType Is GetType(String) AndAlso p.GetIndexParameters().Length = 0 Then
                    Dim v = CStr(p.GetValue(FieldNames))
                    ' An empty or null property value also falls back. For example, a Total
                    ' property holding "ImporteTotal" gives [ImporteTotal], while one holding ""
                    ' gives [Total]. The brackets let mapped names with spaces or reserved words
                    ' stand in SQL.
                    If Not String.IsNullOrEmpty(v) Then Return $"[{v}]"
                End If
            End If
            Return $"[{Name}]"
        End Function

        ''' <summary>
        ''' Resolves the physical table of a book on this instance's connection. With Detalle set it
        ''' returns the book's detail table, which is how the gComprobanteENC concept lines are
        ''' reached.
        ''' </summary>
        Private Function Tabla(Book As String, Optional Detalle As Boolean = False) As String
            Dim m As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Return If(Detalle, m.GetDetailTableName(Book), m.GetHeaderTableName(Book))
        End Function

        ''' <summary>
        ''' Satellite 0 reads this instance's own BookName, and any other value reads gMaestraSAT.
        ''' GetReporteEmpresaVsSATAnualGenericScript relies on that by passing 0 and 1 for its two
        ''' sides.
        ''' </summary>
        Private Function MaestraTabla(Satellite As Integer) As String
            Return Tabla(If(Satellite = 0, BookName, "gMaestraSAT"))
        End Function

        ' A fixed text inside the report's SQL.
        Private Shared Function Texto(v As String) As String
            ' Null becomes N'', and each single quote is doubled. For example, O'Neil gives
            ' N'O''Neil'.
            Return "N'" & If(v, "").Replace("'", "''") & "'"
        End Function

        ' The amount in pesos, negative where it lowers the company's balance (see VerifyDefaultFunctions).
        Private Shared Function Convertido(FM As Object, Alias_ As String, Campo As String) As String
            ' Campo normally arrives already bracketed from F. Convertido(FM, "M", "[Total]")
            ' yields dbo.FN_GETVALUECONVERTED(M.[Origen], M.[TipoComprobante], M.[Moneda],
            ' M.[TipoDeCambio], M.[Total]).
            Return ConvertidoValor(FM, Alias_, $"{Alias_}.{Campo}")
        End Function

        ' The same for a value of another table (a concept line's amount).
        Private Shared Function ConvertidoValor(FM As Object, Alias_ As String, Valor As String) As String
            ' Origin, kind, currency and exchange rate always come from the header alias, even
            ' when Valor is a concept line's amount. A line is therefore converted at its record's
            ' rate.
            Return $"dbo.FN_GETVALUECONVERTED({Alias_}.{F(FM, "Origen")}, {Alias_}.{F(FM, "TipoComprobante")}, {Alias_}.{F(FM, "Moneda")}, {Alias_}.{F(FM, "TipoDeCambio")}, {Valor})"
        End Function

        ''' <summary>
        ''' Live records: NUM_DOC above zero and not cancelled. A null Cancelado counts as not
        ''' cancelled because of the ISNULL.
        ''' </summary>
        Private Shared Function Vivos(FM As Object, Alias_ As String) As String
            Return $"{Alias_}.NUM_DOC > 0 AND ISNULL({Alias_}.{F(FM, "Cancelado")}, 0) = 0"
        End Function

#Region "Reports"
        ''' <summary>Payroll receipts stamped twice for the same employee and period (@FHAINI, @FHAFIN).</summary>
        Public Function GetRecibosDuplicados(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, FieldsRecibo As CLS_ReciboInfo.FieldNames) As String
            ' The short aliases keep the interpolated lines readable. Each F call falls back to
            ' the default name when its FieldNames is Nothing.
            Dim FM = FieldsMaestra, FC = FieldsComprobante, FR = FieldsRecibo
            Dim sql As New StringBuilder
            sql.AppendLine("SELECT * FROM (")
            sql.AppendLine($"  SELECT M.{F(FM, "uuid")} AS UUID, M.{F(FM, "Serie")} AS Serie, M.{F(FM, "Folio")} AS Folio, M.{F(FM, "FechaTimbrado")} AS FechaTimbrado,")
            sql.AppendLine($"         M.{F(FM, "RFCReceptor")} AS RFCEmpleado, M.{F(FM, "RazonSocialReceptor")} AS Empleado, R.NumEmpleado, R.FechaInicialPago, R.FechaFinalPago, M.{F(FM, "Total")} AS Total,")
            ' The window count runs over employee RFC and pay period before the outer filter. Two
            ' receipts for one RFC covering the same period both get Veces 2, and a lone receipt
            ' gets 1.
            sql.AppendLine($"         COUNT(*) OVER (PARTITION BY M.{F(FM, "RFCReceptor")}, R.FechaInicialPago, R.FechaFinalPago) AS Veces")
            sql.AppendLine($"  FROM {MaestraTabla(Satellite)} M")
            ' DISTINCT collapses a receipt's many gRecibos lines (perceptions and deductions) to
            ' one row per receipt and period. Without it, a single receipt with five lines would
            ' count as five and be reported as duplicated.
            sql.AppendLine($"  INNER JOIN (SELECT DISTINCT C.{F(FC, "IdgMaestra")} AS IdgMaestra, R.{F(FR, "NumEmpleado")} AS NumEmpleado, R.{F(FR, "FechaInicialPago")} AS FechaInicialPago, R.{F(FR, "FechaFinalPago")} AS FechaFinalPago")
            ' The derived table renames its columns, so the outer query reads R.NumEmpleado and
            ' the pay dates by those fixed names rather than through F.
            sql.AppendLine($"              FROM {Tabla("gComprobanteENC")} C INNER JOIN {Tabla("gRecibos")} R ON R.ComprobanteId = C.NUM_DOC WHERE C.NUM_DOC > 0 AND R.NUM_DOC > 0) R ON R.IdgMaestra = M.NUM_DOC")
            sql.AppendLine($"  WHERE {Vivos(FM, "M")} AND M.{F(FM, "Origen")} = {Texto(Nomina)}")
            ' The end bound is the day after @FHAFIN, exclusive. A stamp late in the evening of
            ' the end day still falls inside the range, whatever time part @FHAFIN carries.
            sql.AppendLine($"    AND M.{F(FM, "FechaTimbrado")} >= @FHAINI AND M.{F(FM, "FechaTimbrado")} < DATEADD(DAY, 1, @FHAFIN)) T")
            ' Veces is filtered outside the derived table because a window function's result
            ' cannot be tested in the WHERE of the same SELECT.
            sql.AppendLine("WHERE T.Veces > 1 ORDER BY T.RFCEmpleado, T.FechaInicialPago, T.FechaTimbrado")
            Return sql.ToString()
        End Function

        ''' <summary>The payroll receipts and their perceptions and deductions, one line each (@FECHA_I, @FECHA_F).</summary>
        Public Function GetNominaExcel(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, FieldsRecibo As CLS_ReciboInfo.FieldNames) As String
            ' The result has one row per gRecibos line, so the receipt's header columns and
            ' TotalRecibo repeat on each line. A sum of TotalRecibo over rows counts a receipt
            ' once per line.
            Dim FM = FieldsMaestra, FC = FieldsComprobante, FR = FieldsRecibo
            Dim sql As New StringBuilder
            sql.AppendLine($"SELECT M.{F(FM, "uuid")} AS UUID, M.{F(FM, "Serie")} AS Serie, M.{F(FM, "Folio")} AS Folio, M.{F(FM, "FechaTimbrado")} AS FechaTimbrado, M.{F(FM, "RFCEmisor")} AS RFCPatron,")
            sql.AppendLine($"       M.{F(FM, "RFCReceptor")} AS RFCEmpleado, M.{F(FM, "RazonSocialReceptor")} AS Empleado, R.{F(FR, "NumEmpleado")} AS NumEmpleado, R.{F(FR, "CURP")} AS CURP,")
            sql.AppendLine($"       R.{F(FR, "NumSeguridadSocial")} AS NSS, R.{F(FR, "Departamento")} AS Departamento, R.{F(FR, "Puesto")} AS Puesto, R.{F(FR, "FechaPago")} AS FechaPago,")
            sql.AppendLine($"       R.{F(FR, "FechaInicialPago")} AS FechaInicialPago, R.{F(FR, "FechaFinalPago")} AS FechaFinalPago, R.{F(FR, "NumDiasPagados")} AS DiasPagados,")
            sql.AppendLine($"       R.{F(FR, "TipoPercepcion_Deduccion")} AS Tipo, R.{F(FR, "Clave")} AS Clave, R.{F(FR, "Concepto")} AS Concepto,")
            sql.AppendLine($"       R.{F(FR, "ImporteGravado")} AS ImporteGravado, R.{F(FR, "ImporteExento")} AS ImporteExento, M.{F(FM, "Total")} AS TotalRecibo")
            sql.AppendLine($"FROM {MaestraTabla(Satellite)} M")
            sql.AppendLine($"INNER JOIN {Tabla("gComprobanteENC")} C ON C.{F(FC, "IdgMaestra")} = M.NUM_DOC AND C.NUM_DOC > 0")
            ' The inner joins drop receipts without a header or without lines.
            sql.AppendLine($"INNER JOIN {Tabla("gRecibos")} R ON R.ComprobanteId = C.NUM_DOC AND R.NUM_DOC > 0")
            sql.AppendLine($"WHERE {Vivos(FM, "M")} AND M.{F(FM, "Origen")} = {Texto(Nomina)}")
            sql.AppendLine($"  AND M.{F(FM, "FechaTimbrado")} >= @FECHA_I AND M.{F(FM, "FechaTimbrado")} < DATEADD(DAY, 1, @FECHA_F)")
            ' The ordering keeps each employee's receipts together by stamp date, with perceptions
            ' and deductions grouped by kind and key inside a receipt.
            sql.AppendLine($"ORDER BY M.{F(FM, "RFCReceptor")}, M.{F(FM, "FechaTimbrado")}, R.{F(FR, "TipoPercepcion_Deduccion")}, R.{F(FR, "Clave")}")
            Return sql.ToString()
        End Function

        ' The filters shared by the payment reports: year and month (@AN_ACT, @MES) of the payment date
        ' when @PORFECHAPAGO is S, else of the record; cancelled records only when @VERCANCELADOS is S.
        Private Shared Function FiltroPagos(FM As Object, FP As Object, Origen As String) As String
            ' The caller must alias the payment table P and the book M. Unlike Vivos, cancelled
            ' records pass when @VERCANCELADOS is S. A null @PORFECHAPAGO falls to the
            ' record-period branch through ISNULL. In that branch, both the stored Mes and @MES
            ' pass through dbo.FN_GETMONTH_NUMNAME, so they are compared in the same form.
            Return $"WHERE M.NUM_DOC > 0 AND M.{F(FM, "Origen")} = {Texto(Origen)}" & vbCrLf &
                   $"  AND (@VERCANCELADOS = 'S' OR ISNULL(M.{F(FM, "Cancelado")}, 0) = 0)" & vbCrLf &
                   $"  AND ((@PORFECHAPAGO = 'S' AND YEAR(P.{F(FP, "FechaPago")}) = @AN_ACT AND MONTH(P.{F(FP, "FechaPago")}) = @MES)" & vbCrLf &
                   $"    OR (ISNULL(@PORFECHAPAGO, 'N') <> 'S' AND M.{F(FM, "Año")} = @AN_ACT AND dbo.FN_GETMONTH_NUMNAME(M.{F(FM, "Mes")}) = dbo.FN_GETMONTH_NUMNAME(CAST(@MES AS NVARCHAR(20)))))"
        End Function

        ''' <summary>The payment complements received (Origen Proveedores) or issued, with the documents each pays.</summary>
        Public Function GetPagosProveedoresClientes(Satellite As Integer, Origen As String, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsPagosPago As CLS_Pago.FieldNames, FieldsDocumenRel As CLS_DoctoRelacionado.FieldNames) As String
            ' The payment-date branch tests each P row on its own, so a record whose payments span
            ' two months shows only the payments of the month asked for.
            Dim FM = FieldsMaestra, FP = FieldsPagosPago, FD = FieldsDocumenRel
            Dim sql As New StringBuilder
            sql.AppendLine($"SELECT M.{F(FM, "uuid")} AS UUID, M.{F(FM, "Serie")} AS Serie, M.{F(FM, "Folio")} AS Folio, M.{F(FM, "FechaTimbrado")} AS FechaTimbrado,")
            sql.AppendLine($"       M.{F(FM, "RFCEmisor")} AS RFCEmisor, M.{F(FM, "RazonSocialEmisor")} AS Emisor, M.{F(FM, "RFCReceptor")} AS RFCReceptor, M.{F(FM, "RazonSocialReceptor")} AS Receptor,")
            sql.AppendLine($"       P.{F(FP, "FechaPago")} AS FechaPago, P.{F(FP, "FormaDePagoP")} AS FormaDePago, P.{F(FP, "MonedaP")} AS Moneda, P.{F(FP, "TipoCambioP")} AS TipoCambio, P.{F(FP, "Monto")} AS Monto,")
            sql.AppendLine($"       P.{F(FP, "NumOperacion")} AS NumOperacion, D.{F(FD, "IdDocumento")} AS UUIDDocumento, D.{F(FD, "Serie")} AS SerieDocumento, D.{F(FD, "Folio")} AS FolioDocumento,")
            sql.AppendLine($"       D.{F(FD, "MonedaDR")} AS MonedaDocumento, D.{F(FD, "NumParcialidad")} AS Parcialidad, D.{F(FD, "ImpSaldoAnt")} AS SaldoAnterior, D.{F(FD, "ImpPagado")} AS ImportePagado,")
            sql.AppendLine($"       D.{F(FD, "ImpSaldoInsoluto")} AS SaldoInsoluto, ISNULL(M.{F(FM, "Cancelado")}, 0) AS Cancelado")
            sql.AppendLine($"FROM {MaestraTabla(Satellite)} M")
            ' The inner join keeps only records that carry a payment complement.
            sql.AppendLine($"INNER JOIN {Tabla("ComplementosPagosPago")} P ON P.{F(FP, "OperacionId")} = M.NUM_DOC AND P.NUM_DOC > 0")
            ' The left join keeps a payment with no related documents as one row whose D columns
            ' are null. Otherwise there is one row per related document, and Monto repeats on
            ' each.
            sql.AppendLine($"LEFT OUTER JOIN {Tabla("ComplementosPagosDoctoRelacionado")} D ON D.{F(FD, "OperacionId")} = P.NUM_DOC AND D.NUM_DOC > 0")
            sql.AppendLine(FiltroPagos(FM, FP, Origen))
            sql.AppendLine($"ORDER BY P.{F(FP, "FechaPago")}, M.{F(FM, "uuid")}")
            Return sql.ToString()
        End Function

        ''' <summary>The invoices received (Origen Proveedores) or issued that payment complements pay, with each payment.</summary>
        Public Function GetFacturasPagosProveedoresClientesScript(Satellite As Integer, Origen As String, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsPagosPago As CLS_Pago.FieldNames, FieldsDocumenRel As CLS_DoctoRelacionado.FieldNames) As String
            ' Starts from the payment record M and reaches the paid invoice F back in the same
            ' book.
            Dim FM = FieldsMaestra, FP = FieldsPagosPago, FD = FieldsDocumenRel
            Dim sql As New StringBuilder
            sql.AppendLine($"SELECT F.{F(FM, "uuid")} AS UUIDFactura, F.{F(FM, "Serie")} AS SerieFactura, F.{F(FM, "Folio")} AS FolioFactura, F.{F(FM, "FechaFacturacion")} AS FechaFactura,")
            sql.AppendLine($"       F.{F(FM, "RFCEmisor")} AS RFCEmisor, F.{F(FM, "RazonSocialEmisor")} AS Emisor, F.{F(FM, "RFCReceptor")} AS RFCReceptor, F.{F(FM, "RazonSocialReceptor")} AS Receptor,")
            sql.AppendLine($"       F.{F(FM, "Moneda")} AS MonedaFactura, F.{F(FM, "Total")} AS TotalFactura, M.{F(FM, "uuid")} AS UUIDPago, P.{F(FP, "FechaPago")} AS FechaPago,")
            sql.AppendLine($"       D.{F(FD, "NumParcialidad")} AS Parcialidad, D.{F(FD, "ImpSaldoAnt")} AS SaldoAnterior, D.{F(FD, "ImpPagado")} AS ImportePagado, D.{F(FD, "ImpSaldoInsoluto")} AS SaldoInsoluto,")
            sql.AppendLine($"       ISNULL(M.{F(FM, "Cancelado")}, 0) AS PagoCancelado")
            sql.AppendLine($"FROM {MaestraTabla(Satellite)} M")
            sql.AppendLine($"INNER JOIN {Tabla("ComplementosPagosPago")} P ON P.{F(FP, "OperacionId")} = M.NUM_DOC AND P.NUM_DOC > 0")
            sql.AppendLine($"INNER JOIN {Tabla("ComplementosPagosDoctoRelacionado")} D ON D.{F(FD, "OperacionId")} = P.NUM_DOC AND D.NUM_DOC > 0")
            ' The invoice is matched by its UUID against IdDocumento in the same book, so a paid
            ' document the book doesn't hold drops out. FiltroPagos then filters the payment
            ' record M, not F. The invoice's own origin and cancelled mark don't filter rows.
            sql.AppendLine($"INNER JOIN {MaestraTabla(Satellite)} F ON F.{F(FM, "uuid")} = D.{F(FD, "IdDocumento")} AND F.NUM_DOC > 0")
            sql.AppendLine(FiltroPagos(FM, FP, Origen))
            sql.AppendLine($"ORDER BY F.{F(FM, "uuid")}, P.{F(FP, "FechaPago")}")
            Return sql.ToString()
        End Function

        ''' <summary>The records stamped between @FHAINI and @FHAFIN of the origins in @ORIGEN (a list), with the invoice header; the seals only when @SELLOS is S.</summary>
        Public Function GetGenericScriptComprobantes(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As String
            ' Cancelled records are kept here, with their mark in the Cancelado column.
            Dim FM = FieldsMaestra, FC = FieldsComprobante
            Dim sql As New StringBuilder
            sql.AppendLine($"SELECT M.{F(FM, "Origen")} AS Origen, M.{F(FM, "TipoComprobante")} AS TipoComprobante, M.{F(FM, "uuid")} AS UUID, M.{F(FM, "Serie")} AS Serie, M.{F(FM, "Folio")} AS Folio,")
            sql.AppendLine($"       M.{F(FM, "FechaFacturacion")} AS FechaFacturacion, M.{F(FM, "FechaTimbrado")} AS FechaTimbrado, M.{F(FM, "RFCEmisor")} AS RFCEmisor, M.{F(FM, "RazonSocialEmisor")} AS Emisor,")
            sql.AppendLine($"       M.{F(FM, "RFCReceptor")} AS RFCReceptor, M.{F(FM, "RazonSocialReceptor")} AS Receptor, M.{F(FM, "Moneda")} AS Moneda, M.{F(FM, "TipoDeCambio")} AS TipoCambio,")
            sql.AppendLine($"       M.{F(FM, "Subtotal")} AS Subtotal, M.{F(FM, "Descuento")} AS Descuento, M.{F(FM, "Iva")} AS Iva, M.{F(FM, "Total")} AS Total, M.{F(FM, "FormaDePago")} AS FormaDePago,")
            sql.AppendLine($"       M.{F(FM, "MetodoDePago")} AS MetodoDePago, C.{F(FC, "ReceptorUsoCFDI")} AS UsoCFDI, C.{F(FC, "NoCertificadoSAT")} AS NoCertificadoSAT, ISNULL(M.{F(FM, "Cancelado")}, 0) AS Cancelado,")
            ' Both seals are selected only when @SELLOS is S. Any other value, or null, gives null
            ' columns and keeps large text out of the result.
            sql.AppendLine($"       CASE WHEN @SELLOS = 'S' THEN C.{F(FC, "SelloCFD")} ELSE NULL END AS SelloCFD, CASE WHEN @SELLOS = 'S' THEN C.{F(FC, "SelloSAT")} ELSE NULL END AS SelloSAT")
            sql.AppendLine($"FROM {MaestraTabla(Satellite)} M")
            ' The left join keeps records that have no invoice header, with nulls in UsoCFDI,
            ' NoCertificadoSAT and the seals.
            sql.AppendLine($"LEFT OUTER JOIN {Tabla("gComprobanteENC")} C ON C.{F(FC, "IdgMaestra")} = M.NUM_DOC AND C.NUM_DOC > 0")
            sql.AppendLine($"WHERE M.NUM_DOC > 0 AND M.{F(FM, "FechaTimbrado")} >= @FHAINI AND M.{F(FM, "FechaTimbrado")} < DATEADD(DAY, 1, @FHAFIN)")
            ' @ORIGEN is matched as a substring. 'Clientes,Proveedores' admits both origins, and a
            ' null or empty @ORIGEN admits all. An Origen that is contained in a listed value is
            ' also admitted.
            sql.AppendLine($"  AND (ISNULL(@ORIGEN, '') = '' OR CHARINDEX(M.{F(FM, "Origen")}, @ORIGEN) > 0)")
            sql.AppendLine($"ORDER BY M.{F(FM, "FechaTimbrado")}")
            Return sql.ToString()
        End Function

        ' Records of @ORIGEN (a list) stamped between @FECHA_I and @FECHA_F.
        Private Shared Function FiltroFechasOrigen(FM As Object) As String
            ' Live records only, by stamp date. The end day is included whole through the DATEADD
            ' bound. @ORIGEN is matched as a substring, as in GetGenericScriptComprobantes.
            Return $"WHERE {Vivos(FM, "M")} AND M.{F(FM, "FechaTimbrado")} >= @FECHA_I AND M.{F(FM, "FechaTimbrado")} < DATEADD(DAY, 1, @FECHA_F)" & vbCrLf &
                   $"  AND (ISNULL(@ORIGEN, '') = '' OR CHARINDEX(M.{F(FM, "Origen")}, @ORIGEN) > 0)"
        End Function

        ''' <summary>The invoices and their concept lines (@FECHA_I, @FECHA_F, @ORIGEN).</summary>
        Public Function GetFacturasDetallado(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As String
            ' The result has one row per concept line, so TotalComprobante repeats across a
            ' record's lines.
            Dim FM = FieldsMaestra, FC = FieldsComprobante, FD = FieldsComprobanteDet
            Dim sql As New StringBuilder
            sql.AppendLine($"SELECT M.{F(FM, "Origen")} AS Origen, M.{F(FM, "uuid")} AS UUID, M.{F(FM, "Serie")} AS Serie, M.{F(FM, "Folio")} AS Folio, M.{F(FM, "FechaFacturacion")} AS Fecha,")
            sql.AppendLine($"       M.{F(FM, "RFCEmisor")} AS RFCEmisor, M.{F(FM, "RazonSocialEmisor")} AS Emisor, M.{F(FM, "RFCReceptor")} AS RFCReceptor, M.{F(FM, "RazonSocialReceptor")} AS Receptor,")
            sql.AppendLine($"       M.{F(FM, "Moneda")} AS Moneda, M.{F(FM, "TipoDeCambio")} AS TipoCambio, D.{F(FD, "ClaveProdServ")} AS ClaveProdServ, D.{F(FD, "NoIdentificacion")} AS NoIdentificacion,")
            sql.AppendLine($"       D.{F(FD, "Descripcion")} AS Descripcion, D.{F(FD, "ClaveUnidad")} AS ClaveUnidad, D.{F(FD, "Unidad")} AS Unidad, D.{F(FD, "Cantidad")} AS Cantidad,")
            sql.AppendLine($"       D.{F(FD, "ValorUnitario")} AS ValorUnitario, D.{F(FD, "DescuentoC")} AS Descuento, D.{F(FD, "Importe")} AS Importe, D.{F(FD, "Tras_Importe")} AS ImpuestoTrasladado,")
            sql.AppendLine($"       D.{F(FD, "Ret_Importe")} AS ImpuestoRetenido, M.{F(FM, "Total")} AS TotalComprobante")
            sql.AppendLine($"FROM {MaestraTabla(Satellite)} M")
            sql.AppendLine($"INNER JOIN {Tabla("gComprobanteENC")} C ON C.{F(FC, "IdgMaestra")} = M.NUM_DOC AND C.NUM_DOC > 0")
            ' Detail rows share their header's NUM_DOC, so matching C.NUM_DOC, which is already
            ' required above zero, is enough.
            sql.AppendLine($"INNER JOIN {Tabla("gComprobanteENC", True)} D ON D.NUM_DOC = C.NUM_DOC")
            sql.AppendLine(FiltroFechasOrigen(FM))
            sql.AppendLine($"ORDER BY M.{F(FM, "FechaFacturacion")}, M.{F(FM, "uuid")}")
            Return sql.ToString()
        End Function

        ''' <summary>One line per invoice with its amounts (@FECHA_I, @FECHA_F, @ORIGEN).</summary>
        Public Function GetReporteFacturasResumen(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As String
            ' The one-row-per-invoice report keeps records without a header through the left join.
            ' TotalPesos is the converted total, beside the original currency amount.
            Dim FM = FieldsMaestra, FC = FieldsComprobante
            Dim sql As New StringBuilder
            sql.AppendLine($"SELECT M.{F(FM, "Origen")} AS Origen, M.{F(FM, "TipoComprobante")} AS TipoComprobante, M.{F(FM, "uuid")} AS UUID, M.{F(FM, "Serie")} AS Serie, M.{F(FM, "Folio")} AS Folio,")
            sql.AppendLine($"       M.{F(FM, "FechaFacturacion")} AS Fecha, M.{F(FM, "RFCEmisor")} AS RFCEmisor, M.{F(FM, "RazonSocialEmisor")} AS Emisor, M.{F(FM, "RFCReceptor")} AS RFCReceptor,")
            sql.AppendLine($"       M.{F(FM, "RazonSocialReceptor")} AS Receptor, C.{F(FC, "ReceptorUsoCFDI")} AS UsoCFDI, M.{F(FM, "FormaDePago")} AS FormaDePago, M.{F(FM, "MetodoDePago")} AS MetodoDePago,")
            sql.AppendLine($"       M.{F(FM, "Moneda")} AS Moneda, M.{F(FM, "TipoDeCambio")} AS TipoCambio, M.{F(FM, "Subtotal")} AS Subtotal, M.{F(FM, "Descuento")} AS Descuento, M.{F(FM, "Iva")} AS Iva,")
            sql.AppendLine($"       M.{F(FM, "Total")} AS Total, {Convertido(FM, "M", F(FM, "Total"))} AS TotalPesos")
            sql.AppendLine($"FROM {MaestraTabla(Satellite)} M")
            sql.AppendLine($"LEFT OUTER JOIN {Tabla("gComprobanteENC")} C ON C.{F(FC, "IdgMaestra")} = M.NUM_DOC AND C.NUM_DOC > 0")
            sql.AppendLine(FiltroFechasOrigen(FM))
            sql.AppendLine($"ORDER BY M.{F(FM, "FechaFacturacion")}")
            Return sql.ToString()
        End Function

        ' A ranking: the Grupo's totals in pesos between @Ini and @Fin, each with its share of the whole.
        Private Function Ranking(Satellite As Integer, FM As Object, Origen As String, Grupo As String, Importe As String, Joins As String, Ini As String, Fin As String) As String
            ' Grupo is a list of select items ("expr AS alias", comma-separated) and is reused for
            ' GROUP BY. Importe is the SQL expression summed. Joins must use the aliases C and D
            ' when Importe reads line columns. Ini and Fin are parameter names, not values.
            Dim sql As New StringBuilder
            ' The share is taken over the whole result. Totals of 600, 300 and 100 give 60, 30 and
            ' 10. The 100.0 keeps the division decimal, and an all-zero total gives 0 instead of
            ' dividing by zero.
            sql.AppendLine("SELECT T.*, CASE WHEN SUM(T.Total) OVER () = 0 THEN 0 ELSE T.Total * 100.0 / SUM(T.Total) OVER () END AS Porcentaje FROM (")
            ' ABS ranks each amount by size whatever sign the conversion gave it. COUNT(DISTINCT
            ' NUM_DOC) counts a record once even when several of its lines fall in the same
            ' product.
            sql.AppendLine($"  SELECT {Grupo}, COUNT(DISTINCT M.NUM_DOC) AS Comprobantes, SUM(ABS({Importe})) AS Total")
            sql.AppendLine($"  FROM {MaestraTabla(Satellite)} M {Joins}")
            sql.AppendLine($"  WHERE {Vivos(FM, "M")} AND M.{F(FM, "Origen")} = {Texto(Origen)}")
            ' Rankings filter by invoice date (FechaFacturacion), not stamp date. The end day is
            ' included whole.
            sql.AppendLine($"    AND M.{F(FM, "FechaFacturacion")} >= {Ini} AND M.{F(FM, "FechaFacturacion")} < DATEADD(DAY, 1, {Fin})")
            ' GROUP BY is built by cutting each Grupo item at its " AS ". For example,
            ' "M.[RFCEmisor] AS RFC, M.[RazonSocialEmisor] AS Proveedor" becomes "M.[RFCEmisor],
            ' M.[RazonSocialEmisor]". A Grupo expression containing a comma of its own would be
            ' split wrongly.
            sql.AppendLine($"  GROUP BY {String.Join(", ", Grupo.Split(","c).Select(Function(g) g.Substring(0, If(g.ToUpperInvariant().IndexOf(" AS ") > 0, g.ToUpperInvariant().IndexOf(" AS "), g.Length)).Trim()))}) T")
            ' Pareto removes this exact ORDER BY text, so the two must stay identical.
            sql.AppendLine("ORDER BY T.Total DESC")
            Return sql.ToString()
        End Function

        ' The 80-20 (Pareto) classification of a ranking: A up to 80% of the accumulated total, B the rest.
        Private Shared Function Pareto(RankingSql As String) As String
            ' The ranking's ORDER BY is stripped because SQL Server rejects ORDER BY in a derived
            ' table without TOP; the order is applied outside instead. A row is class A when the
            ' share accumulated before it is under 80. For shares 60, 30 and 10, the accumulations
            ' before each row are 0, 60 and 90, giving A, A and B. The row that crosses 80 stays
            ' A.
            Return "SELECT R.*, SUM(R.Porcentaje) OVER (ORDER BY R.Total DESC ROWS UNBOUNDED PRECEDING) AS PorcentajeAcumulado," & vbCrLf &
                   "       CASE WHEN SUM(R.Porcentaje) OVER (ORDER BY R.Total DESC ROWS UNBOUNDED PRECEDING) - R.Porcentaje < 80 THEN 'A' ELSE 'B' END AS Clase" & vbCrLf &
                   "FROM (" & RankingSql.Replace("ORDER BY T.Total DESC", "") & ") R ORDER BY R.Total DESC"
        End Function

        ''' <summary>
        ''' The fixed aliases C and D are the ones Producto and ImporteLinea read. With FC Nothing,
        ''' the default IdgMaestra column name is used.
        ''' </summary>
        Private Function Lineas(FC As Object, Optional Detalle As Boolean = False) As String
            Dim j = $"INNER JOIN {Tabla("gComprobanteENC")} C ON C.{F(FC, "IdgMaestra")} = M.NUM_DOC AND C.NUM_DOC > 0"
            If Detalle Then j &= $" INNER JOIN {Tabla("gComprobanteENC", True)} D ON D.NUM_DOC = C.NUM_DOC"
            Return j
        End Function

        ''' <summary>
        ''' Products group by both code and description, so one code sold under two descriptions
        ''' ranks as two rows.
        ''' </summary>
        Private Shared Function Producto(FD As Object) As String
            Return $"D.{F(FD, "NoIdentificacion")} AS Producto, D.{F(FD, "Descripcion")} AS Descripcion"
        End Function

        ''' <summary>
        ''' A line amount is converted with its record's currency and exchange rate, through
        ''' ConvertidoValor's header alias M.
        ''' </summary>
        Private Shared Function ImporteLinea(FM As Object, FD As Object) As String
            Return ConvertidoValor(FM, "M", $"D.{F(FD, "Importe")}")
        End Function

        ''' <summary>Sales by client, each with its share of the total (@FECHAINICIAL, @FECHAFINAL).</summary>
        Public Function GetReporteGetVentasCliente_100(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As String
            ' Sales come from the Clientes origin and are grouped by receiver. The purchase
            ' reports below use Proveedores and group by issuer.
            Dim FM = FieldsMaestra
            Return Ranking(Satellite, FM, Clientes, $"M.{F(FM, "RFCReceptor")} AS RFC, M.{F(FM, "RazonSocialReceptor")} AS Cliente", Convertido(FM, "M", F(FM, "Total")), "", "@FECHAINICIAL", "@FECHAFINAL")
        End Function

        ''' <summary>Purchases by supplier, each with its share of the total (@FECHAINICIAL, @FECHAFINAL).</summary>
        Public Function GetReporteGetComprasProveedor_100(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As String
            Dim FM = FieldsMaestra
            Return Ranking(Satellite, FM, Proveedores, $"M.{F(FM, "RFCEmisor")} AS RFC, M.{F(FM, "RazonSocialEmisor")} AS Proveedor", Convertido(FM, "M", F(FM, "Total")), "", "@FECHAINICIAL", "@FECHAFINAL")
        End Function

        ''' <summary>Purchases by product, each with its share of the total (@FECHAINICIAL, @FECHAFINAL).</summary>
        Public Function GetReporteGetComprasProducto_100(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As String
            Dim FM = FieldsMaestra
            Return Ranking(Satellite, FM, Proveedores, Producto(FieldsComprobanteDet), ImporteLinea(FM, FieldsComprobanteDet), Lineas(FieldsComprobante, True), "@FECHAINICIAL", "@FECHAFINAL")
        End Function

        ''' <summary>Sales by product, each with its share of the total (@FECHAINICIAL, @FECHAFINAL).</summary>
        Public Function GetReporteGetVentasProducto_100(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames) As String
            Dim FM = FieldsMaestra
            ' Nothing as FieldNames makes the product columns and the join use default names,
            ' unlike the purchase version, which maps them.
            Return Ranking(Satellite, FM, Clientes, Producto(Nothing), ImporteLinea(FM, Nothing), Lineas(Nothing, True), "@FECHAINICIAL", "@FECHAFINAL")
        End Function

        ''' <summary>The live records that share issuer, series and folio with another one.</summary>
        Public Function GetReporteGetFacturasDuplicadas(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames) As String
            ' Duplicates are counted per issuer, series and folio, across every origin and
            ' receiver.
            Dim FM = FieldsMaestra
            Dim sql As New StringBuilder
            sql.AppendLine("SELECT * FROM (")
            sql.AppendLine($"  SELECT M.{F(FM, "Origen")} AS Origen, M.{F(FM, "RFCEmisor")} AS RFCEmisor, M.{F(FM, "RazonSocialEmisor")} AS Emisor, M.{F(FM, "Serie")} AS Serie, M.{F(FM, "Folio")} AS Folio,")
            sql.AppendLine($"         M.{F(FM, "uuid")} AS UUID, M.{F(FM, "FechaFacturacion")} AS Fecha, M.{F(FM, "RFCReceptor")} AS RFCReceptor, M.{F(FM, "Total")} AS Total,")
            ' ISNULL folds a null series and an empty series into one group, so the same folio
            ' without a series and with an empty one counts twice.
            sql.AppendLine($"         COUNT(*) OVER (PARTITION BY M.{F(FM, "RFCEmisor")}, ISNULL(M.{F(FM, "Serie")}, ''), M.{F(FM, "Folio")}) AS Veces")
            ' Records without a folio are left out, so folio-less records don't all fall into one
            ' big group.
            sql.AppendLine($"  FROM {MaestraTabla(Satellite)} M WHERE {Vivos(FM, "M")} AND ISNULL(M.{F(FM, "Folio")}, '') <> '') T")
            sql.AppendLine("WHERE T.Veces > 1 ORDER BY T.RFCEmisor, T.Serie, T.Folio")
            Return sql.ToString()
        End Function

        ' The year's (@ANIO) totals in pesos by Grupo and month, one column per month.
        Private Function Anual(Satellite As Integer, FM As Object, Origen As String, Grupo As String, Importe As String, Joins As String) As String
            ' The month column is chosen by comparing dbo.FN_GETMONTH_NUMNAME's result with a
            ' two-digit number, a dash and the month name built here. The third entry gives
            ' '03-Marzo'.
            Dim meses = {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"}
            ' Unlike Ranking, amounts here are summed with their sign, so the month columns and
            ' the Total can net out.
            Dim cols = String.Join(", ", meses.Select(Function(m, i) $"SUM(CASE WHEN dbo.FN_GETMONTH_NUMNAME(M.{F(FM, "Mes")}) = '{(i + 1).ToString("00")}-{m}' THEN {Importe} ELSE 0 END) AS [{m}]"))
            ' The GROUP BY keys come from Grupo by cutting each item at " AS ", as in Ranking.
            Dim keys = String.Join(", ", Grupo.Split(","c).Select(Function(g) g.Substring(0, If(g.ToUpperInvariant().IndexOf(" AS ") > 0, g.ToUpperInvariant().IndexOf(" AS "), g.Length)).Trim()))
            Dim sql As New StringBuilder
            sql.AppendLine($"SELECT {Grupo}, {cols}, SUM({Importe}) AS Total")
            sql.AppendLine($"FROM {MaestraTabla(Satellite)} M {Joins}")
            ' An Origen of Nothing admits every record that has an origin. The year is the book's
            ' Año column, not a date range.
            sql.AppendLine($"WHERE {Vivos(FM, "M")} AND M.{F(FM, "Origen")}{If(Origen Is Nothing, " IS NOT NULL", " = " & Texto(Origen))} AND M.{F(FM, "Año")} = @ANIO")
            sql.AppendLine($"GROUP BY {keys} ORDER BY Total DESC")
            Return sql.ToString()
        End Function

        ''' <summary>The year's sales by client and month (@ANIO).</summary>
        Public Function GerReporteVentasAnualScript(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames, FieldComprobante As CLS_gComprobanteInfo.FieldNames) As String
            Dim FM = FieldMaestra
            Return Anual(Satellite, FM, Clientes, $"M.{F(FM, "RFCReceptor")} AS RFC, M.{F(FM, "RazonSocialReceptor")} AS Cliente", Convertido(FM, "M", F(FM, "Total")), "")
        End Function

        ''' <summary>The year's purchases by supplier and month (@ANIO).</summary>
        Public Function GerReporteComprasAnualScript(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames, FieldComprobante As CLS_gComprobanteInfo.FieldNames) As String
            Dim FM = FieldMaestra
            Return Anual(Satellite, FM, Proveedores, $"M.{F(FM, "RFCEmisor")} AS RFC, M.{F(FM, "RazonSocialEmisor")} AS Proveedor", Convertido(FM, "M", F(FM, "Total")), "")
        End Function

        ''' <summary>Clients in 80-20 classes (@FechaInicial, @FechaFinal).</summary>
        Public Function GerReporteVentasClientes8020GenericScript(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames) As String
            Dim FM = FieldMaestra
            Return Pareto(Ranking(Satellite, FM, Clientes, $"M.{F(FM, "RFCReceptor")} AS RFC, M.{F(FM, "RazonSocialReceptor")} AS Cliente", Convertido(FM, "M", F(FM, "Total")), "", "@FechaInicial", "@FechaFinal"))
        End Function

        ''' <summary>Suppliers in 80-20 classes (@FechaInicial, @FechaFinal).</summary>
        Public Function GerReporteComprasProveedores8020GenericScript(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames, FieldComprobante As CLS_gComprobanteInfo.FieldNames) As String
            Dim FM = FieldMaestra
            Return Pareto(Ranking(Satellite, FM, Proveedores, $"M.{F(FM, "RFCEmisor")} AS RFC, M.{F(FM, "RazonSocialEmisor")} AS Proveedor", Convertido(FM, "M", F(FM, "Total")), "", "@FechaInicial", "@FechaFinal"))
        End Function

        ''' <summary>Purchased products in 80-20 classes (@FechaInicial, @FechaFinal).</summary>
        Public Function GerReporteComprasProductos8020GenericScript(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames, FieldComprobante As CLS_gComprobanteInfo.FieldNames, FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As String
            Dim FM = FieldMaestra
            Return Pareto(Ranking(Satellite, FM, Proveedores, Producto(FieldsComprobanteDet), ImporteLinea(FM, FieldsComprobanteDet), Lineas(FieldComprobante, True), "@FechaInicial", "@FechaFinal"))
        End Function

        ''' <summary>Sold products in 80-20 classes (@FechaInicial, @FechaFinal).</summary>
        Public Function GerReporteVentasProductos8020GenericScript(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As String
            Dim FM = FieldMaestra
            Return Pareto(Ranking(Satellite, FM, Clientes, Producto(FieldsComprobanteDet), ImporteLinea(FM, FieldsComprobanteDet), Lineas(Nothing, True), "@FechaInicial", "@FechaFinal"))
        End Function

        ''' <summary>The year's products by month (@ANIO) of the origins in @ORIGEN (a list).</summary>
        Public Function GerReporteProductsAnual2GenericScript(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames, FieldComprobante As CLS_gComprobanteInfo.FieldNames, FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As String
            Dim FM = FieldMaestra
            ' The @ORIGEN substring filter is inserted by replacing the "GROUP BY" text of Anual's
            ' output. That only works while Anual emits that text once and nowhere inside Grupo or
            ' the joins.
            Return Anual(Satellite, FM, Nothing, $"M.{F(FM, "Origen")} AS Origen, {Producto(FieldsComprobanteDet)}", ImporteLinea(FM, FieldsComprobanteDet), Lineas(FieldComprobante, True)).
                Replace("GROUP BY", $"AND (ISNULL(@ORIGEN, '') = '' OR CHARINDEX(M.{F(FM, "Origen")}, @ORIGEN) > 0)" & vbCrLf & "GROUP BY")
        End Function

        ''' <summary>The year's (@ANIO) totals by client or supplier (of @ORIGEN) and month, the source of the client-supplier cube.</summary>
        Public Function GerReporteClientSuplierGenericScript(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames) As String
            ' One row per origin, year, month, kind of CFDI and counterpart, with converted and
            ' signed sums.
            Dim FM = FieldMaestra
            Dim sql As New StringBuilder
            sql.AppendLine($"SELECT M.{F(FM, "Origen")} AS Origen, M.{F(FM, "Año")} AS Anio, dbo.FN_GETMONTH_NUMNAME(M.{F(FM, "Mes")}) AS Mes, M.{F(FM, "TipoComprobante")} AS TipoComprobante,")
            ' The counterpart is the issuer for supplier records and the receiver for every other
            ' origin.
            sql.AppendLine($"       CASE WHEN M.{F(FM, "Origen")} = {Texto(Proveedores)} THEN M.{F(FM, "RFCEmisor")} ELSE M.{F(FM, "RFCReceptor")} END AS RFC,")
            sql.AppendLine($"       CASE WHEN M.{F(FM, "Origen")} = {Texto(Proveedores)} THEN M.{F(FM, "RazonSocialEmisor")} ELSE M.{F(FM, "RazonSocialReceptor")} END AS Nombre,")
            sql.AppendLine($"       COUNT(*) AS Comprobantes, SUM({Convertido(FM, "M", F(FM, "Subtotal"))}) AS Subtotal, SUM({Convertido(FM, "M", F(FM, "Iva"))}) AS Iva, SUM({Convertido(FM, "M", F(FM, "Total"))}) AS Total")
            sql.AppendLine($"FROM {MaestraTabla(Satellite)} M")
            sql.AppendLine($"WHERE {Vivos(FM, "M")} AND M.{F(FM, "Año")} = @ANIO AND (ISNULL(@ORIGEN, '') = '' OR CHARINDEX(M.{F(FM, "Origen")}, @ORIGEN) > 0)")
            ' The CASE expressions are repeated in GROUP BY because SQL Server doesn't accept
            ' select aliases there.
            sql.AppendLine($"GROUP BY M.{F(FM, "Origen")}, M.{F(FM, "Año")}, dbo.FN_GETMONTH_NUMNAME(M.{F(FM, "Mes")}), M.{F(FM, "TipoComprobante")},")
            sql.AppendLine($"         CASE WHEN M.{F(FM, "Origen")} = {Texto(Proveedores)} THEN M.{F(FM, "RFCEmisor")} ELSE M.{F(FM, "RFCReceptor")} END,")
            sql.AppendLine($"         CASE WHEN M.{F(FM, "Origen")} = {Texto(Proveedores)} THEN M.{F(FM, "RazonSocialEmisor")} ELSE M.{F(FM, "RazonSocialReceptor")} END")
            ' Mes sorts as the text dbo.FN_GETMONTH_NUMNAME returns.
            sql.AppendLine("ORDER BY Origen, Mes, Total DESC")
            Return sql.ToString()
        End Function

        ''' <summary>The company's records against the SAT's (gMaestraSAT) for the year (@ANIO), by month, of @ORIGEN (a list); @INICIALES names the user asking.</summary>
        Public Function GetReporteEmpresaVsSATAnualGenericScript() As String
            ' Unlike the other reports, this one reads fixed column names (Origen, Anio, Mes,
            ' UUID, Total, TipoCambio, Cancelado) in both books. Both tables must have them as
            ' named.
            Dim sql As New StringBuilder
            ' Each side contributes one row per live record of the year, labelled by Fuente, with
            ' its converted total.
            Dim parte = Function(Fuente As String, Tabla_ As String) $"SELECT {Texto(Fuente)} AS Fuente, M.Origen, M.Anio, dbo.FN_GETMONTH_NUMNAME(M.Mes) AS Mes, M.UUID, dbo.FN_GETVALUECONVERTED(M.Origen, M.TipoComprobante, M.Moneda, M.TipoCambio, M.Total) AS Total FROM {Tabla_} M WHERE M.NUM_DOC > 0 AND ISNULL(M.Cancelado, 0) = 0 AND M.Anio = @ANIO AND (ISNULL(@ORIGEN, '') = '' OR CHARINDEX(M.Origen, @ORIGEN) > 0)"
            sql.AppendLine("SELECT X.Origen, X.Anio, X.Mes,")
            sql.AppendLine("       SUM(CASE WHEN X.Fuente = 'Empresa' THEN 1 ELSE 0 END) AS ComprobantesEmpresa, SUM(CASE WHEN X.Fuente = 'SAT' THEN 1 ELSE 0 END) AS ComprobantesSAT,")
            sql.AppendLine("       SUM(CASE WHEN X.Fuente = 'Empresa' THEN X.Total ELSE 0 END) AS TotalEmpresa, SUM(CASE WHEN X.Fuente = 'SAT' THEN X.Total ELSE 0 END) AS TotalSAT,")
            ' Diferencia is the company total minus the SAT total. A month with 1000 against 900
            ' gives 100, and one present only in the SAT book gives a negative figure.
            sql.AppendLine("       SUM(CASE WHEN X.Fuente = 'Empresa' THEN X.Total ELSE -X.Total END) AS Diferencia, @INICIALES AS Usuario")
            sql.AppendLine($"FROM ({parte("Empresa", MaestraTabla(0))}")
            ' Side 0 is this instance's own book and side 1 is gMaestraSAT, per MaestraTabla.
            ' UNION ALL keeps records both books hold, so each source counts them.
            sql.AppendLine($"      UNION ALL {parte("SAT", MaestraTabla(1))}) X")
            sql.AppendLine("GROUP BY X.Origen, X.Anio, X.Mes ORDER BY X.Origen, X.Mes")
            Return sql.ToString()
        End Function
#End Region

#Region "Queries"
        ''' <summary>The XML of the record of UUID, looked for in gMaestra and then in gMaestraSAT.</summary>
        Public Function GetGenericXML(UUID As String) As String
            ' GetXML's result is used whenever it isn't null or empty. Only then is gMaestraSAT
            ' searched.
            Dim xml = GetXML(UUID)
            If Not String.IsNullOrEmpty(xml) Then Return xml
            ' TOP 1 returns the first live match, and ISNULL turns a null Xml column into "".
            Dim r = ExecuteScalar($"select top 1 isnull(Xml,'') from {MaestraTabla(1)} where NUM_DOC > 0 and UUID = @UUID", {"@UUID"}, {If(UUID, "")})
            ' With no matching row, ExecuteScalar gives nothing, and the result is "".
            Return If(r Is Nothing OrElse IsDBNull(r), "", CStr(r))
        End Function

        ''' <summary>Writes the XML text to a file of its own in the temporary folder and returns its path.</summary>
        Public Function DownloadXml(XML As String) As String
            ' A new GUID name keeps concurrent downloads apart. The file stays in the temp folder
            ' for the caller to remove.
            Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
            ' A null XML writes an empty file. The encoding writes UTF-8 without a byte-order
            ' mark.
            IO.File.WriteAllText(path, If(XML, ""), New UTF8Encoding(False))
            Return path
        End Function

        ''' <summary>The records stamped between the two dates (whole days), of the origins in Origen (a list).</summary>
        Public Function GetEntityObjectsbyFechas2(FechaInicial As Date, FechaFinal As Date, FieldName As CLS_gMaestraInfo.FieldNames, Origen As String) As List(Of CLS_gMaestraInfo)
            Dim m = Map(FieldName)
            Dim names As New List(Of String) From {"@Ini", "@Fin"}
            ' The end date moves to the next midnight and is compared with <, so the whole final
            ' day is included whatever time the arguments carry.
            Dim values As New List(Of Object) From {FechaInicial.Date, FechaFinal.Date.AddDays(1)}
            Dim where = $" and {Col(m, "FechaTimbrado")} >= @Ini and {Col(m, "FechaTimbrado")} < @Fin"
            If Not String.IsNullOrWhiteSpace(Origen) Then
                ' Origins are trimmed of spaces and single quotes, so "'Clientes','Proveedores'"
                ' and "Clientes, Proveedores" both give @O0 and @O1. The match is exact through
                ' IN, unlike the report filters' substring test.
                Dim o = Origen.Split(","c).Select(Function(x) x.Trim().Trim("'"c)).ToList()
                Dim ps = o.Select(Function(x, i) $"@O{i}").ToList()
                where &= $" and {Col(m, "Origen")} in ({String.Join(",", ps)})" : names.AddRange(ps) : values.AddRange(o)
            End If
            Return List(m, Table(m, where, names.ToArray(), values.ToArray(), False))
        End Function

        ' The month's (name or number) and year's live records of the origins (a list), as a where clause on M.
        Private Function FiltroMes(m As Dictionary(Of String, String), Mes As String, Anio As Integer, Origen As String, names As List(Of String), values As List(Of Object)) As String
            ' FiltroMes appends its parameters to the caller's lists. The caller must pass the
            ' same lists to the query it runs, and anything added later must keep names and values
            ' aligned. Year and month are compared through dbo.FN_GETMONTH_NUMNAME on both sides.
            Dim where = $"M.NUM_DOC > 0 and isnull(M.{Col(m, "Cancelado")},0) = 0 and M.{Col(m, "Año")} = @Anio and dbo.FN_GETMONTH_NUMNAME(M.{Col(m, "Mes")}) = dbo.FN_GETMONTH_NUMNAME(@Mes)"
            ' A null Mes is sent as "".
            names.AddRange({"@Anio", "@Mes"}) : values.AddRange({CObj(Anio), CObj(If(Mes, ""))})
            If Not String.IsNullOrWhiteSpace(Origen) Then
                Dim o = Origen.Split(","c).Select(Function(x) x.Trim().Trim("'"c)).ToList()
                Dim ps = o.Select(Function(x, i) $"@O{i}").ToList()
                where &= $" and M.{Col(m, "Origen")} in ({String.Join(",", ps)})" : names.AddRange(ps) : values.AddRange(o)
            End If
            Return where
        End Function

        ' Each tax of the month's records: from gTraslados/gRetenciones (PorConcepto False) or from the
        ' invoices' concept lines (CFDI 3.3); per record, or summed by origin, kind, tax and rate.
        Private Function Impuestos(Mes As String, Anio As Integer, Origen As String, PorConcepto As Boolean, ConFacturas As Boolean, Sumar As Boolean) As DataTable
            ' Columns supplies this instance's column mapping for the WHERE clause.
            Dim names As New List(Of String), values As New List(Of Object)
            Dim where = FiltroMes(Columns, Mes, Anio, Origen, names, values)
            Dim taxes As String
            If PorConcepto Then
                Dim enc = Tabla("gComprobanteENC"), det = Tabla("gComprobanteENC", True)
                ' The concept-line source carries each line's base and rate and keeps only nonzero
                ' taxes. A line with both a transferred and a withheld tax yields two rows.
                taxes = $"select C.IdgMaestra as IdMaestra, 'Traslado' as Tipo, D.Tras_Impuesto as Impuesto, D.Tras_TasaoCuota as Tasa, D.Tras_Base as Base, D.Tras_Importe as Importe from {enc} C inner join {det} D on D.NUM_DOC = C.NUM_DOC where C.NUM_DOC > 0 and isnull(D.Tras_Importe,0) <> 0" &
                        $" union all select C.IdgMaestra, 'Retencion', D.Ret_Impuesto, D.Ret_TasaoCuota, D.Ret_Base, D.Ret_Importe from {enc} C inner join {det} D on D.NUM_DOC = C.NUM_DOC where C.NUM_DOC > 0 and isnull(D.Ret_Importe,0) <> 0"
            Else
                ' The gTraslados/gRetenciones source has no base, and retentions carry no rate, so
                ' Base and Tasa are null there.
                taxes = $"select IdComprobante as IdMaestra, 'Traslado' as Tipo, impuesto as Impuesto, tasa as Tasa, null as Base, importe as Importe from {Tabla("gTraslados")} where NUM_DOC > 0" &
                        $" union all select IdComprobante, 'Retencion', impuesto, null, null, importe from {Tabla("gRetenciones")} where NUM_DOC > 0"
            End If
            Dim sql As New StringBuilder
            ' Summed mode groups by origin, kind, tax and rate. Comprobantes counts each record
            ' once per group.
            If Sumar Then
                sql.AppendLine("select M.Origen, I.Tipo, I.Impuesto, I.Tasa, count(distinct M.NUM_DOC) as Comprobantes, sum(I.Base) as Base, sum(I.Importe) as Importe,")
                sql.AppendLine("       sum(dbo.FN_GETVALUECONVERTED(M.Origen, M.TipoComprobante, M.Moneda, M.TipoCambio, I.Importe)) as ImportePesos")
                ' With invoices, the converted subtotal and total are summed in the same groups as
                ' the taxes.
                If ConFacturas Then sql.AppendLine("     , sum(dbo.FN_GETVALUECONVERTED(M.Origen, M.TipoComprobante, M.Moneda, M.TipoCambio, M.Subtotal)) as SubtotalPesos, sum(dbo.FN_GETVALUECONVERTED(M.Origen, M.TipoComprobante, M.Moneda, M.TipoCambio, M.Total)) as TotalPesos")
            Else
                sql.AppendLine(If(ConFacturas, "select M.NUM_DOC, M.Origen, M.TipoComprobante, M.UUID, M.Serie, M.Folio, M.FechaFacturacion, M.RFCEmisor, M.RazonSocialEmisor, M.RFCReceptor, M.RazonSocialReceptor, M.Moneda, M.TipoCambio, M.Subtotal, M.Total,",
                                                "select M.NUM_DOC, M.Origen, M.UUID, M.Serie, M.Folio,"))
                sql.AppendLine("       I.Tipo, I.Impuesto, I.Tasa, I.Base, I.Importe, dbo.FN_GETVALUECONVERTED(M.Origen, M.TipoComprobante, M.Moneda, M.TipoCambio, I.Importe) as ImportePesos")
            End If
            ' With invoices the join is left outer, so records without any tax still appear with
            ' null tax columns. Otherwise only taxed records are returned.
            sql.AppendLine($"from {HeaderTable()} M {If(ConFacturas, "left outer", "inner")} join ({taxes}) I on I.IdMaestra = M.NUM_DOC")
            sql.AppendLine($"where {where}")
            sql.AppendLine(If(Sumar, "group by M.Origen, I.Tipo, I.Impuesto, I.Tasa order by M.Origen, I.Tipo, I.Impuesto", "order by M.NUM_DOC, I.Tipo, I.Impuesto"))
            Return ExecuteDatatable(sql.ToString(), names.ToArray(), values.ToArray())
        End Function

        ''' <summary>
        ''' The eight public variants below cover every combination of the three flags. Names with
        ''' 3_3 read concept lines, names with Facturas add the invoice columns and keep untaxed
        ''' records, and names with Sum group the result.
        ''' </summary>
        Public Function GetImpuestosbyMesAño(Mes As String, Anio As Integer, Origen As String) As DataTable
            Return Impuestos(Mes, Anio, Origen, False, False, False)
        End Function

        Public Function GetImpuestosbyMesAño3_3(Mes As String, Anio As Integer, Origen As String) As DataTable
            Return Impuestos(Mes, Anio, Origen, True, False, False)
        End Function

        Public Function GetFacturasAndImpuestosbyMesAño(Mes As String, Anio As Integer, Origen As String) As DataTable
            Return Impuestos(Mes, Anio, Origen, False, True, False)
        End Function

        Public Function GetFacturasAndImpuestosbyMesAño3_3(Mes As String, Anio As Integer, Origen As String) As DataTable
            Return Impuestos(Mes, Anio, Origen, True, True, False)
        End Function

        Public Function GetImpuestosbyMesAñoSum(Mes As String, Anio As Integer, Origen As String) As DataTable
            Return Impuestos(Mes, Anio, Origen, False, False, True)
        End Function

        Public Function GetImpuestosbyMesAñoSum3_3(Mes As String, Anio As Integer, Origen As String) As DataTable
            Return Impuestos(Mes, Anio, Origen, True, False, True)
        End Function

        Public Function GetFacturasAndImpuestosbyMesAñoSum(Mes As String, Anio As Integer, Origen As String) As DataTable
            Return Impuestos(Mes, Anio, Origen, False, True, True)
        End Function

        Public Function GetFacturasAndImpuestosbyMesAñoSum3_3(Mes As String, Anio As Integer, Origen As String) As DataTable
            Return Impuestos(Mes, Anio, Origen, True, True, True)
        End Function

        Private Shared Function Run(Connection As SqlClient.SqlConnection, Sql As String, names As List(Of String), values As List(Of Object)) As DataTable
            ' The connection is opened when needed and never closed here, so a # table created on
            ' it survives for the next call.
            If Connection.State <> ConnectionState.Open Then Connection.Open()
            Using cmd As New SqlClient.SqlCommand(Sql, Connection)
                ' A timeout of 0 lets the command run without a time limit.
                cmd.CommandTimeout = 0
                ' A null names list adds no parameters. Otherwise values must have at least as
                ' many items, and a null value is sent as DBNull.
                For i = 0 To If(names, New List(Of String)).Count - 1
                    cmd.Parameters.AddWithValue(names(i), If(values(i), DBNull.Value))
                Next
                Dim t As New DataTable
                Using da As New SqlClient.SqlDataAdapter(cmd)
                    da.Fill(t)
                End Using
                Return t
            End Using
        End Function

        ''' <summary>
        ''' Leaves in #MAESTRA, on Connection (opened here when closed; the table lives while the
        ''' connection does), the month's records of the origins, the cancelled ones when
        ''' IncludeCancelled, with their amounts in pesos and signed (TotalCalculado, SubtotalCalculado,
        ''' IvaCalculado). True when there are records.
        ''' </summary>
        Public Function GetDTbyMesAñoCalculado(Mes As String, Anio As Integer, IncludeCancelled As Boolean, Origen As String, FieldName As CLS_gMaestraInfo.FieldNames, ByRef Connection As SqlClient.SqlConnection) As Boolean
            Dim m = Map(FieldName)
            Dim names As New List(Of String), values As New List(Of Object)
            Dim where = FiltroMes(m, Mes, Anio, Origen, names, values)
            ' This removes the cancelled test by matching the exact text FiltroMes builds. Any
            ' change to that text must be mirrored here.
            If IncludeCancelled Then where = where.Replace($"isnull(M.{Col(m, "Cancelado")},0) = 0 and ", "")
            Dim calc = Function(c As String) $"dbo.FN_GETVALUECONVERTED(M.{Col(m, "Origen")}, M.{Col(m, "TipoComprobante")}, M.{Col(m, "Moneda")}, M.{Col(m, "TipoDeCambio")}, M.{Col(m, c)})"
            ' Any earlier #MAESTRA on the connection is dropped first, so repeated calls rebuild
            ' it. SELECT INTO returns no rows, so the count is the result set Fill receives.
            Dim sql = $"if object_id('tempdb..#MAESTRA') is not null drop table #MAESTRA; " &
                      $"select M.NUM_DOC, M.{Col(m, "uuid")} as UUID, M.{Col(m, "Origen")} as Origen, M.{Col(m, "TipoComprobante")} as TipoComprobante, M.{Col(m, "Serie")} as Serie, M.{Col(m, "Folio")} as Folio, " &
                      $"M.{Col(m, "RFCEmisor")} as RFCEmisor, M.{Col(m, "RazonSocialEmisor")} as RazonSocialEmisor, M.{Col(m, "RFCReceptor")} as RFCReceptor, M.{Col(m, "RazonSocialReceptor")} as RazonSocialReceptor, " &
                      $"M.{Col(m, "FechaFacturacion")} as FechaFacturacion, M.{Col(m, "Moneda")} as Moneda, M.{Col(m, "TipoDeCambio")} as TipoCambio, isnull(M.{Col(m, "Cancelado")},0) as Cancelado, " &
                      $"M.{Col(m, "Subtotal")} as Subtotal, M.{Col(m, "Iva")} as Iva, M.{Col(m, "Total")} as Total, {calc("Subtotal")} as SubtotalCalculado, {calc("Iva")} as IvaCalculado, {calc("Total")} as TotalCalculado " &
                      $"into #MAESTRA from {HeaderTable()} M where {where}; select count(*) from #MAESTRA"
            Dim t = Run(Connection, sql, names, values)
            ' True only when the count is above zero. #MAESTRA is still created when it is empty.
            Return t.Rows.Count > 0 AndAlso CInt(t.Rows(0)(0)) > 0
        End Function

        ' The credit notes (egreso) relating any UUID of the set (a subquery of UUIDs) with their amounts in pesos.
        Private Function NotasCredito(Anio As Integer, Mes As Integer, UUIDs As String, FM As CLS_gMaestraInfo.FieldNames, FC As CLS_gComprobanteInfo.FieldNames) As String
            Dim m = Map(FM)
            ' The note's own year and month are filtered, not those of the record it relates to.
            ' Egreso is recognised by a first letter E in either case.
            Return $"select N.NUM_DOC, N.{Col(m, "uuid")} as UUID, N.{Col(m, "Serie")} as Serie, N.{Col(m, "Folio")} as Folio, N.{Col(m, "FechaFacturacion")} as FechaFacturacion, N.{Col(m, "Origen")} as Origen, " &
                   $"C.{F(FC, "CfdiRelacionadoUUID")} as UUIDRelacionado, C.{F(FC, "CfdiRelacionadoTipoRelacion")} as TipoRelacion, N.{Col(m, "Subtotal")} as Subtotal, N.{Col(m, "Iva")} as Iva, N.{Col(m, "Total")} as Total, " &
                   $"dbo.FN_GETVALUECONVERTED(N.{Col(m, "Origen")}, N.{Col(m, "TipoComprobante")}, N.{Col(m, "Moneda")}, N.{Col(m, "TipoDeCambio")}, N.{Col(m, "Total")}) as TotalCalculado " &
                   $"from {HeaderTable()} N inner join {Tabla("gComprobanteENC")} C on C.{F(FC, "IdgMaestra")} = N.NUM_DOC and C.NUM_DOC > 0 " &
                   $"where N.NUM_DOC > 0 and isnull(N.{Col(m, "Cancelado")},0) = 0 and upper(left(N.{Col(m, "TipoComprobante")},1)) = 'E' " &
                   $"and N.{Col(m, "Año")} = @Anio and dbo.FN_GETMONTH_NUMNAME(N.{Col(m, "Mes")}) = dbo.FN_GETMONTH_NUMNAME(@Mes) " &
                   $"and C.{F(FC, "CfdiRelacionadoUUID")} in ({UUIDs}) order by N.NUM_DOC"
        End Function

        ''' <summary>The month's credit notes relating any of UUIDs, a list like 'A','B'.</summary>
        Public Function GetNCDtByUUIDs(Anio As Integer, Mes As Integer, UUIDs As String, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As DataTable
            Dim list As New List(Of String)
            ' Quoted items are taken first, with doubled quotes undone. For example, 'A','B''C'
            ' gives A and B'C.
            For Each x As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(If(UUIDs, ""), "'((?:[^']|'')*)'")
                list.Add(x.Groups(1).Value.Replace("''", "'"))
            Next
            ' Without quotes, the text is split on commas and blank entries are dropped, so "A, B"
            ' gives A and B.
            If list.Count = 0 Then list.AddRange(If(UUIDs, "").Split(","c).Select(Function(u) u.Trim()).Where(Function(u) u <> ""))
            Dim ps = list.Select(Function(u, i) $"@U{i}").ToList()
            ' An empty list becomes IN (null). The SQL stays valid and matches no note.
            If ps.Count = 0 Then ps.Add("null")
            Dim names As New List(Of String) From {"@Anio", "@Mes"}
            ' The month is sent as text, the form the WHERE clause passes to
            ' dbo.FN_GETMONTH_NUMNAME.
            Dim values As New List(Of Object) From {Anio, Mes.ToString()}
            names.AddRange(list.Select(Function(u, i) $"@U{i}")) : values.AddRange(list)
            Return ExecuteDatatable(NotasCredito(Anio, Mes, String.Join(",", ps), FieldsMaestra, FieldsComprobante), names.ToArray(), values.ToArray())
        End Function

        ''' <summary>The month's credit notes relating any UUID of the table TableName (a column UUID), read on Connection (where a # table lives).</summary>
        Public Function GetNCDtByUUIDs2(Anio As Integer, Mes As Integer, TableName As String, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, ByRef Connection As SqlClient.SqlConnection) As DataTable
            ' TableName goes into the SQL as written and must have a UUID column. A # table is
            ' visible only on the connection that made it, which is why the query runs on
            ' Connection.
            Return Run(Connection, NotasCredito(Anio, Mes, $"select UUID from {TableName}", FieldsMaestra, FieldsComprobante), New List(Of String) From {"@Anio", "@Mes"}, New List(Of Object) From {Anio, Mes.ToString()})
        End Function

        ''' <summary>The month's credit notes relating the records GetDTbyMesAñoCalculado left in #MAESTRA on Connection.</summary>
        Public Function GetNCDtByUUIDsCalculado(Anio As Integer, Mes As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, ByRef Connection As SqlClient.SqlConnection) As DataTable
            Return GetNCDtByUUIDs2(Anio, Mes, "#MAESTRA", FieldsMaestra, FieldsComprobante, Connection)
        End Function

        ''' <summary>The totals of #MAESTRA (see GetDTbyMesAñoCalculado) by origin and kind of CFDI.</summary>
        Public Function GetDtTotalesCalculado(ByRef Connection As SqlClient.SqlConnection) As DataTable
            ' Cancelados counts rows whose mark isn't 0. They appear only when
            ' GetDTbyMesAñoCalculado ran with IncludeCancelled. The amounts are the converted,
            ' signed columns.
            Return Run(Connection, "select Origen, TipoComprobante, count(*) as Comprobantes, sum(case when Cancelado = 0 then 0 else 1 end) as Cancelados, " &
                                   "sum(SubtotalCalculado) as Subtotal, sum(IvaCalculado) as Iva, sum(TotalCalculado) as Total from #MAESTRA group by Origen, TipoComprobante order by Origen, TipoComprobante", Nothing, Nothing)
        End Function

        ''' <summary>The record of UUID in the satellite's book (gBookName, or gMaestra/gMaestraSAT by Satellite when empty).</summary>
        Public Function GetEntityObjectsByUUID(Satellite As Integer, gBookName As String, UUID As String, FieldName As CLS_gMaestraInfo.FieldNames) As CLS_gMaestraInfo
            Dim m = Map(FieldName)
            ' A named book takes precedence over the Satellite choice.
            Dim t = If(String.IsNullOrEmpty(gBookName), MaestraTabla(Satellite), Tabla(gBookName))
            Dim dt = ExecuteDatatable($"select * from {t} where NUM_DOC > 0 and {Col(m, "uuid")} = @UUID", {"@UUID"}, {If(UUID, "")})
            ' The first matching row is mapped. No row gives Nothing.
            Return If(dt.Rows.Count > 0, Fill(dt.Rows(0), m), Nothing)
        End Function

        ''' <summary>Marks the record cancelled (with its cancellation date and acknowledgement) in the book its FieldNames name the columns of.</summary>
        Public Function CancelOnSatellite(MaestraInfo As CLS_gMaestraInfo, FieldName As CLS_gMaestraInfo.FieldNames) As Boolean
            Dim m = Map(FieldName)
            ' A cancellation date left at Date.MinValue is replaced by the current time.
            ' FechaCambioEstatus always takes the current time.
            Dim fecha = If(MaestraInfo.FechaCancelacion = Date.MinValue, Date.Now, MaestraInfo.FechaCancelacion)
            ' The update runs on this instance's own header table. It returns True when at least
            ' one live row with that UUID changed. A null acknowledgement is stored as NULL.
            Return ExecuteNonQuery($"update {HeaderTable()} set {Col(m, "Cancelado")} = 1, {Col(m, "FechaCancelacion")} = @Fecha, {Col(m, "FechaCambioEstatus")} = @Cambio, {Col(m, "AcuseCancelado")} = @Acuse where NUM_DOC > 0 and {Col(m, "uuid")} = @UUID",
                                   {"@Fecha", "@Cambio", "@Acuse", "@UUID"}, {fecha, Date.Now, If(CObj(MaestraInfo.AcuseCancelado), DBNull.Value), If(MaestraInfo.uuid, "")}) > 0
        End Function
#End Region

#Region "Indices"
        Private Function Indice(Nombre As String, Columnas() As String) As String
            Dim t = HeaderTable()
            ' The index name joins the table name and Nombre, so rerunning finds it in sysindexes
            ' and skips creating it. The column names are fixed, not taken from a FieldNames
            ' mapping.
            Return $"if not exists (select name from sysindexes where name = 'idx_{t}_{Nombre}') create index [idx_{t}_{Nombre}] on [dbo].[{t}] ({String.Join(", ", Columnas.Select(Function(c) $"[{c}]"))})"
        End Function

        ''' <summary>The index the yearly summary reads by: year, origin, month and cancelled mark.</summary>
        Public Function BuildQueryResumenAnualIndex() As String
            Return Indice("ResumenAnual", {"Anio", "Origen", "Mes", "Cancelado"})
        End Function

        Public Function CreateResumenAnualIndex() As Boolean
            ' The result of ExecuteNonQuery isn't inspected, so True comes back whenever the call
            ' returns. The other two Create methods work the same way.
            ExecuteNonQuery(BuildQueryResumenAnualIndex(), Nothing, Nothing)
            Return True
        End Function

        ''' <summary>The index the import's existing-UUID lookups read by.</summary>
        Public Function BuildQueryComprobantesImportadosIndex() As String
            Return Indice("ComprobantesImportados", {"UUID", "Origen"})
        End Function

        Public Function CreateComprobantesImportadosIndex() As Boolean
            ExecuteNonQuery(BuildQueryComprobantesImportadosIndex(), Nothing, Nothing)
            Return True
        End Function

        ''' <summary>The index the payment reports read by: kind of CFDI, year and month.</summary>
        Public Function BuildQueryComprobantesConPagoIndex() As String
            Return Indice("ComprobantesConPago", {"TipoComprobante", "Anio", "Mes"})
        End Function

        Public Function CreateComprobantesConPagoIndex() As Boolean
            ExecuteNonQuery(BuildQueryComprobantesConPagoIndex(), Nothing, Nothing)
            Return True
        End Function
#End Region
    End Class
End Namespace
