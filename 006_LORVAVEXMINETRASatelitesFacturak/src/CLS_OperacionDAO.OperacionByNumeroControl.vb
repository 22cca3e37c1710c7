' Loads an invoice-style operation from its header table and its lines from the matching detail
' table, both chosen per book through the master catalog. GetOperacionByNumeroControl resolves the
' header table from SerieInfo.BookId and reads the first non-cancelled row, by control number or
' by Id. It maps that row's columns onto a new CLS_OperacionInfo, then calls GetOperacionDetail
' with the same SerieInfo to fill the lines. A second GetOperacionDetails overload does the same
' detail lookup inside a caller's transaction. GetOperacionDetailPago reads payment-detail rows
' keyed by header id.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.PROCNASA.CFDI.Complementos
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.Utility
Imports System.Data.SqlClient

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject


#Region "Metodos Read"

    ''' <summary>
    ''' Returns Nothing when no row matches or when the license/TMP check discards the result. It
    ''' throws when the book has no header table. SerieInfo supplies both the book and the default
    ''' serie; OperacionInfo supplies only the search keys.
    ''' </summary>
    Public Function GetOperacionByNumeroControl(SerieInfo As CLS_SerieInfo, OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Dim Operacion As CLS_OperacionInfo = Nothing
        Try
            ' The master catalog DAO shares this object's connection string, so the table-name
            ' lookup hits the same database as the queries below.
            Dim MaestraDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            Dim HeaderTableName As String = MaestraDAO.GetHeaderTableName(SerieInfo.BookId)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim SQL As String = ""
                ' A blank control number switches the search to the numeric Id. Whitespace-only
                ' counts as blank because of Trim. Both branches skip rows with num_doc <= 0 and
                ' rows whose iscancelled is 1; a null iscancelled counts as not cancelled.
                If String.IsNullOrEmpty(OperacionInfo.NumeroControl.Trim) Then
                    SQL = String.Format("select * from {0} where (num_doc>0)and(num_doc={1} and isnull(iscancelled,0) = 0)", HeaderTableName, OperacionInfo.Id)
                Else
                    ' Single quotes are doubled so a control number such as A'1 becomes the SQL
                    ' literal 'A''1'. The table name and the Id in the other branch are inserted
                    ' unescaped.
                    SQL = String.Format("select * from {0} where (num_doc>0)and(NoControl='{1}' and isnull(iscancelled,0) = 0)", HeaderTableName, OperacionInfo.NumeroControl.Replace("'", "''"))
                End If
                Dim DT As DataTable = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
                ' When the configured license serial equals this exact value, the requested folio
                ' serie contains TMP and ValidarUUIDEnTMP accepts the UUID and book, the fetched
                ' rows are dropped. The method then returns Nothing as if nothing matched. AndAlso
                ' keeps ValidarUUIDEnTMP from running unless the first two tests pass.
                If CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-0000" AndAlso OperacionInfo.FolioSerie.Contains("TMP") AndAlso ValidarUUIDEnTMP(OperacionInfo.UUID, OperacionInfo.BookId) Then
                    DT = Nothing
                End If
                ' Only the first returned row is mapped. If several non-cancelled rows share a
                ' control number, the rest are ignored.
                If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                    Dim DR As DataRow = DT.Rows(0)
                    Operacion = New CLS_OperacionInfo
                    ' num_doc and fha_alta are converted directly, so a null in either raises a
                    ' cast error that propagates to the caller.
                    Operacion.Id = CInt(DR("num_doc"))
                    Operacion.FechaFactura = CDate(DR("fha_alta"))
                    Operacion.FormaPago = IIf(Not IsDBNull(DR("FormaDePago").ToString), DR("FormaDePago").ToString, ".")
                    Operacion.CondicionesPago = IIf(Not IsDBNull(DR("CondicionesPago").ToString), DR("CondicionesPago").ToString, ".")
                    Operacion.MotivoDescuento = IIf(Not IsDBNull(DR("MotivoDescuento").ToString), DR("MotivoDescuento").ToString, ".")
                    Operacion.MetodoPago = IIf(Not IsDBNull(DR("MetodoDePago").ToString), DR("MetodoDePago").ToString, ".")
                    Operacion.NumeroOrden = IIf(Not IsDBNull(DR("NoDeOrden").ToString), DR("NoDeOrden").ToString, "0")
                    Operacion.Moneda = DR("Moneda").ToString.Trim
                    'Datos de Expedicion
                    Operacion.Paridad = IIf(Not IsDBNull(DR("Paridad")), DR("Paridad"), 0)
                    ' Missing shipping-address parts default to a single space rather than an
                    ' empty string. Email below defaults to empty.
                    Operacion.ExpedidoEn.Nombre = IIf(Not IsDBNull(DR("ExpedidoEn")), DR("ExpedidoEn").ToString, " ")
                    Operacion.ExpedidoEn.Calle = IIf(Not IsDBNull(DR("ExpCalle")), DR("ExpCalle").ToString, " ")
                    Operacion.ExpedidoEn.NoExterior = IIf(Not IsDBNull(DR("ExpNoExterior")), DR("ExpNoExterior").ToString, " ")
                    Operacion.ExpedidoEn.NoInterior = IIf(Not IsDBNull(DR("ExpNoInterior")), DR("ExpNoInterior").ToString, " ")
                    Operacion.ExpedidoEn.Referencia = IIf(Not IsDBNull(DR("ExpReferencia")), DR("ExpReferencia").ToString, " ")
                    Operacion.ExpedidoEn.Colonia = IIf(Not IsDBNull(DR("ExpColonia")), DR("ExpColonia").ToString, " ")
                    Operacion.ExpedidoEn.Localidad = IIf(Not IsDBNull(DR("ExpLocalidad")), DR("ExpLocalidad").ToString, " ")
                    Operacion.ExpedidoEn.Municipio = IIf(Not IsDBNull(DR("ExpMunicipio")), DR("ExpMunicipio").ToString, " ")
                    Operacion.ExpedidoEn.Estado = IIf(Not IsDBNull(DR("ExpEstado")), DR("ExpEstado").ToString, " ")
                    Operacion.ExpedidoEn.Pais = IIf(Not IsDBNull(DR("ExpPais")), DR("ExpPais").ToString, " ")
                    Operacion.ExpedidoEn.CodigoPostal = IIf(Not IsDBNull(DR("ExpCodigoPostal")), DR("ExpCodigoPostal").ToString, " ")
                    Operacion.ExpedidoEn.LugarExpedicion = IIf(Not IsDBNull(DR("ExpLugarExpedicion")), DR("ExpLugarExpedicion").ToString, " ")
                    ' Columns read with a bare ToString, like ClaveCliente, give an empty string
                    ' for null. This is because DBNull converts to empty text.
                    Operacion.Receptor.ClaveCliente = DR("ClaveCliente").ToString.Trim
                    Operacion.Receptor.Rfc = IIf(Not IsDBNull(DR("RFC")), DR("RFC").ToString, " ")
                    Operacion.Receptor.NombreComercial = IIf(Not IsDBNull(DR("NombreComercial")), DR("NombreComercial").ToString, " ")
                    Operacion.Receptor.RazonSocial = IIf(Not IsDBNull(DR("RazonSocial")), DR("RazonSocial").ToString, " ")
                    Operacion.Receptor.DomicilioFical.Calle = IIf(Not IsDBNull(DR("Calle")), DR("Calle").ToString, " ")
                    Operacion.Receptor.DomicilioFical.noExterior = IIf(Not IsDBNull(DR("noExterior")), DR("noExterior").ToString, " ")
                    Operacion.Receptor.DomicilioFical.noInterior = IIf(Not IsDBNull(DR("noInterior")), DR("noInterior").ToString, " ")
                    Operacion.Receptor.DomicilioFical.Referencia = IIf(Not IsDBNull(DR("Referencia")), DR("Referencia").ToString, " ")
                    Operacion.Receptor.DomicilioFical.Colonia = IIf(Not IsDBNull(DR("Colonia")), DR("Colonia").ToString, " ")
                    Operacion.Receptor.DomicilioFical.Localidad = IIf(Not IsDBNull(DR("Localidad")), DR("Localidad").ToString, " ")
                    Operacion.Receptor.DomicilioFical.Municipio = IIf(Not IsDBNull(DR("Municipio")), DR("Municipio").ToString, " ")
                    Operacion.Receptor.DomicilioFical.Estado = IIf(Not IsDBNull(DR("Estado")), DR("Estado").ToString, " ")
                    Operacion.Receptor.DomicilioFical.Pais = IIf(Not IsDBNull(DR("Pais")), DR("Pais").ToString, " ")
                    Operacion.Receptor.DomicilioFical.CodigoPostal = IIf(Not IsDBNull(DR("CodigoPostal")), DR("CodigoPostal").ToString, " ")
                    Operacion.Receptor.Email = IIf(Not IsDBNull(DR("Email")), DR("Email").ToString, "")

                    ' Each amount falls back to 0 when null. The subtotal, discount, VAT rate and
                    ' amount, total and both withholdings are copied as stored, with no
                    ' recalculation here.
                    Operacion.Subtotal = IIf(Not IsDBNull(DR("TOT_importe")), DR("TOT_importe"), 0)
                    Operacion.DescuentoImporte = IIf(Not IsDBNull(DR("Descuento")), DR("Descuento"), 0)
                    Operacion.TasaIva = IIf(Not IsDBNull(DR("numIVA")), DR("numIVA"), 0)
                    Operacion.TotalIva = IIf(Not IsDBNull(DR("IvaCalculado")), DR("IvaCalculado"), 0)
                    Operacion.TotalImporte = IIf(Not IsDBNull(DR("TotalAPagar")), DR("TotalAPagar"), 0)
                    Operacion.IsrRetenido = IIf(Not IsDBNull(DR("RetencionISR")), DR("RetencionISR"), 0)
                    Operacion.IvaRetenido = IIf(Not IsDBNull(DR("RetencionIVA")), DR("RetencionIVA"), 0)
                    'Impuesto sobre hospedaje
                    If Not IsDBNull(DR("ISHPorciento")) Then
                        Operacion.ISHPorciento = CDec(DR("ISHPorciento"))
                    End If
                    If Not IsDBNull(DR("ISHImporte")) Then
                        Operacion.ISHImporte = CDec(DR("ISHImporte"))
                    End If
                    'Impuestos Locales
                    If Not IsDBNull(DR("ImpLocRetenidoDesc")) Then
                        Operacion.ImpLocRetenidoDescripcion = CStr(DR("ImpLocRetenidoDesc"))
                    End If
                    If Not IsDBNull(DR("ImpLocRetenidoTasa")) Then
                        Operacion.ImpLocRetenidoTasa = CDec(DR("ImpLocRetenidoTasa"))
                    End If
                    If Not IsDBNull(DR("ImpLocRetenidoImporte")) Then
                        Operacion.ImpLocRetenidoImporte = CDec(DR("ImpLocRetenidoImporte"))
                    End If
                    If Not IsDBNull(DR("ImpLocTrasladoDesc")) Then
                        Operacion.ImpLocTrasladoDescripcion = CStr(DR("ImpLocTrasladoDesc"))
                    End If
                    If Not IsDBNull(DR("ImpLocTrasladoTasa")) Then
                        Operacion.ImpLocTrasladoTasa = CDec(DR("ImpLocTrasladoTasa"))
                    End If
                    If Not IsDBNull(DR("ImpLocTrasladoImporte")) Then
                        Operacion.ImpLocTrasladoImporte = CDec(DR("ImpLocTrasladoImporte"))
                    End If
                    Operacion.NumeroControl = IIf(Not IsDBNull(DR("NoControl")), DR("NoControl"), "")
                    Operacion.NumCtaPago = DR("NumCtaPago").ToString.Trim
                    Operacion.FolioFiscalOriginal = DR("FolioFiscalOrig").ToString.Trim
                    Operacion.SerieFolioFiscalOriginal = DR("SerieFolioFiscalOrig").ToString.Trim
                    ' The original fiscal folio's date and amount are optional. When null, the
                    ' properties keep their defaults instead of receiving a substituted value.
                    If Not IsDBNull(DR("FechaFolioFiscalOrig")) Then
                        Operacion.FechaFolioFiscalOriginal = CDate(DR("FechaFolioFiscalOrig"))
                    End If
                    If Not IsDBNull(DR("MontoFolioFiscalOrig")) Then
                        Operacion.MontoFolioFiscalOriginal = CDec(DR("MontoFolioFiscalOrig"))
                    End If

                    Operacion.IsGenerated = IIf(Not IsDBNull(DR("IsGenerated")), DR("IsGenerated"), False)
                    Operacion.IsCancelled = IIf(Not IsDBNull(DR("IsCancelled")), DR("IsCancelled"), False)
                    ' Folio serie and number come from the row only for generated operations. A
                    ' generated row with a null FolioSerie falls back to the series' own serie.
                    ' Non-generated operations always take SerieInfo.Serie and leave FolioNumber
                    ' at its default.
                    If Operacion.IsGenerated Then
                        Operacion.FolioSerie = IIf(Not IsDBNull(DR("FolioSerie")), DR("FolioSerie"), SerieInfo.Serie)
                        Operacion.FolioNumber = IIf(Not IsDBNull(DR("FolioNumber")), DR("FolioNumber"), 0)
                    Else
                        Operacion.FolioSerie = SerieInfo.Serie
                    End If
                    ' BookId and BookName record where the header was found, so later code can
                    ' tell which table the operation came from.
                    Operacion.BookId = SerieInfo.BookId
                    Operacion.BookName = HeaderTableName

                    If Not IsDBNull(DR("Departamento")) Then Operacion.Departamento = CStr(DR("Departamento"))
                    If Not IsDBNull(DR("CveCtaContable")) Then Operacion.CveCtaContable = CStr(DR("CveCtaContable"))
                    If Not IsDBNull(DR("ComprobanteBookId")) Then Operacion.CfdBookId = CInt(DR("ComprobanteBookId"))
                    If Not IsDBNull(DR("ComprobanteId")) Then Operacion.CfdId = CInt(DR("ComprobanteId"))
                    If Not IsDBNull(DR("UUID")) Then Operacion.UUID = CStr(DR("UUID"))
                    Operacion.cxcFolioPoliza = DR("cxcFolioPoliza").ToString.Trim
                    Operacion.CveCtaContablePago = DR("CveCtaContablePago").ToString.Trim
                    If Not IsDBNull(DR("IDCliente")) Then Operacion.IDCliente = CInt(DR("IDCliente"))
                    'Impuesto sobre saneamiento ambiental
                    If Not IsDBNull(DR("ImpSanAmbientalPorciento")) Then
                        Operacion.ImpSanAmbientalPorciento = CDec(DR("ImpSanAmbientalPorciento"))
                    End If
                    If Not IsDBNull(DR("ImpSanAmbientalImporte")) Then
                        Operacion.ImpSanAmbientalImporte = CDec(DR("ImpSanAmbientalImporte"))
                    End If
                    If Not IsDBNull(DR("ImpuestosLocales")) Then
                        Operacion.ImpuestosLocales = CStr(DR("ImpuestosLocales"))
                    End If
                    ' quienvende and IDFacturaFija are probed with Columns.Contains first, so
                    ' header tables lacking them still load. The other columns are read
                    ' unconditionally, and a missing one makes the DataRow indexer throw.
                    If DR.Table.Columns.Contains("quienvende") Then
                        If Not IsDBNull(DR("quienvende")) Then
                            Operacion.quienvende = CStr(DR("quienvende"))
                        End If
                    End If
                    If DR.Table.Columns.Contains("IDFacturaFija") Then

                        If Not IsDBNull(DR("IDFacturaFija")) Then
                            Operacion.IDFacturaFija = CInt(DR("IDFacturaFija"))
                        End If

                    End If

                    ' Lines are loaded only after Operacion.Id is set, because GetOperacionDetail
                    ' filters the detail table by that Id and by SerieInfo.BookId.
                    Operacion.Detalle = GetOperacionDetail(SerieInfo, Operacion)

                End If
            Else
                ' An empty header table name means the book is not registered in the catalog. This
                ' is reported as an error rather than as a not-found Nothing.
                Throw New Exception(String.Format("No fue posible encontrar el book de encabezado de la serie {0}", SerieInfo.BookId))
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return Operacion


    End Function

    ''' <summary>
    ''' Builds one CLS_OperacionDetalleInfo per PagoDetalle row whose IDEncabezado equals Num_Doc,
    ''' filling only Id. Returns an empty list when nothing matches.
    ''' </summary>
    Private Function GetOperacionDetailPago(Num_Doc As String, Optional ConnString As String = "") As List(Of CLS_OperacionDetalleInfo)
        Try
            Dim TableName As String = "PagoDetalle"
            Dim IdEncabezado As Decimal
            ' Parsing uses NumberStyles.Number with the invariant culture. Inputs like "1,234"
            ' (thousands separator) or " 42 " are accepted, giving 1234 and 42, while "12a" throws
            ' ArgumentException. Formatting the parsed value back with the invariant culture keeps
            ' a period as the decimal point in the SQL text whatever the thread culture is.
            If Not Decimal.TryParse(Num_Doc, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, IdEncabezado) Then
                Throw New ArgumentException("El número de documento no es válido", NameOf(Num_Doc))
            End If
            Dim SQL As String = String.Format("select * from {0} where (num_doc>0)and(IDEncabezado={1})", TableName, IdEncabezado.ToString(System.Globalization.CultureInfo.InvariantCulture))
            ' The optional ConnString is passed through as given; this path does not use the
            ' object's ConnectionString.
            Dim DT As DataTable = SqlHelper.ExecuteDatatable(SQL, ConnString)
            Dim Detail As New List(Of CLS_OperacionDetalleInfo)
            If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                For Each Dr As DataRow In DT.Rows
                    Dim it As New CLS_OperacionDetalleInfo
                    it.Id = CInt(Dr("Num_Doc"))

                    Detail.Add(it)
                Next
            End If
            Return Detail
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Resolves the book's detail table through the master catalog and returns the rows for
    ''' OperacionInfo.Id. Conversion into line objects is delegated to the GetOperacionDetails
    ''' overload that takes a DataTable.
    ''' </summary>
    Public Function GetOperacionDetail(SerieInfo As CLS_SerieInfo, OperacionInfo As CLS_OperacionInfo) As List(Of CLS_OperacionDetalleInfo)
        Try

            Dim MaestraDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            Dim DetailTableName As String = MaestraDAO.GetDetailTableName(SerieInfo.BookId)
            Dim SQL As String = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", DetailTableName, OperacionInfo.Id)
            ' This uses this class's own ExecuteDatatable with no parameters or transaction,
            ' unlike the header read, which calls SqlHelper with the connection string.
            Dim DT As DataTable = ExecuteDatatable(SQL, Nothing, Nothing)
            Return GetOperacionDetails(DT)
        Catch ex As Exception
            Throw ex
        End Try


    End Function

    ''' <summary>
    ''' Transactional counterpart of GetOperacionDetail. Both the table-name lookup and the row
    ''' query run through transac, so they share that transaction's connection and see its pending
    ''' changes. The book is given as an Id instead of a CLS_SerieInfo.
    ''' </summary>
    Public Function GetOperacionDetails(OperacionBookId As Integer, OperacionId As Integer, transac As CLS_SqlCommandWithTransaction) As List(Of CLS_OperacionDetalleInfo)
        Try

            ' The detail table name is read straight from dbMAESTRA.TAB_DET for the book's
            ' CVE_BLOQ. This replaces going through CLS_MAESTRA, which opens its own connection.
            Dim Sql As String = String.Format("select TAB_DET from dbMAESTRA where CVE_BLOQ = {0}", OperacionBookId)
            Dim DetailName As Object = transac.ExecuteScalar(Sql)
            ' A missing catalog row (Nothing), a null TAB_DET (which ToString turns into empty
            ' text) and a blank name all end here. The exception names the book id.
            If DetailName Is Nothing OrElse String.IsNullOrWhiteSpace(DetailName.ToString) Then
                Throw New Exception(String.Format("No se encontró la tabla de detalles del book con el Id: {0}", OperacionBookId))
            End If

            ' As in the other readers, rows with NUM_DOC <= 0 are excluded even though the
            ' equality test would already pin a single document number.
            Sql = String.Format("select * from {0} where NUM_DOC>0 and NUM_DOC = {1}", DetailName.ToString, OperacionId)
            Dim DT As DataTable = transac.ExecuteDatable(Sql)
            Return GetOperacionDetails(DT)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

End Class
