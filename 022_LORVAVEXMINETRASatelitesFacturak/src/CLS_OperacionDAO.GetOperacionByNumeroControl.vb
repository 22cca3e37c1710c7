' Loads one invoice operation from the header table for a series' book, fills a CLS_OperacionInfo
' from that row, and attaches its detail lines. GetOperacionByNumeroControl resolves the header
' table through CLS_MAESTRA, selects by control number or by Id, and calls GetOperacionDetail.
' That method resolves the detail table the same way and hands the rows to the GetOperacionDetails
' overload that takes a DataTable. The other GetOperacionDetails overload resolves the detail
' table from dbMAESTRA using the caller's transaction object. GetOperacionDetailPago reads
' PagoDetalle rows for a header id and fills only each line's Id.
Imports CORE = LORVAVEX.MINETRA.CoreFoundation
Imports eBOOK = LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports SDB = LORVAVEX.MINETRA.Data
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.Data.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL.STRUCT

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region "Property"

    ''' <summary>
    ''' Shared and read-only, so it belongs to the class and not to any operation; it is separate
    ''' from the per-operation BookName, which the select method fills with the header table name.
    ''' </summary>
    Public Shared ReadOnly Property BookName As String

#End Region

#Region "Method Select"

    ''' <summary>
    ''' Returns Nothing when no active row matches, or when the TMP check below discards the result.
    ''' It throws when the series' book has no header table. NumeroControl must not be Nothing,
    ''' since it is trimmed before any check.
    ''' </summary>
    Public Function GetOperacionByNumeroControl(SerieInfo As CLS_SerieInfo, OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Dim oOperacionInfo As CLS_OperacionInfo = Nothing
        Try
            ' Table names are not fixed: each book id maps to its own header and detail tables, so
            ' they are resolved through CLS_MAESTRA using this object's connection string.
            Dim MaestraDAO As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
            ' A null or empty name means the book is not configured and leads to the exception in
            ' the Else branch.
            Dim Header_TableName As String = MaestraDAO.GetHeaderTableName(SerieInfo.BookId)
            If (Not String.IsNullOrEmpty(Header_TableName)) Then
                Dim dtOperacion As DataTable = Nothing
                Dim drOperacion As DataRow
                Dim sqlSelect As String
                ' A control number of only spaces trims to empty, so the lookup falls back to the
                ' numeric Id. For example, NumeroControl "   " with Id 15 gives num_doc=15.
                If (String.IsNullOrEmpty(OperacionInfo.NumeroControl.Trim)) Then
                    ' num_doc>0 skips zero or negative document numbers, and
                    ' isnull(iscancelled,0)=0 treats a null cancel flag as not cancelled, so only
                    ' active operations are found.
                    sqlSelect = String.Format("select * from {0} where (num_doc>0)and(num_doc={1} and isnull(iscancelled,0) = 0)", Header_TableName, OperacionInfo.Id)
                Else
                    ' Single quotes are doubled for the SQL literal. For example, A'1 becomes
                    ' NoControl='A''1'.
                    sqlSelect = String.Format("select * from {0} where (num_doc>0)and(NoControl='{1}' and isnull(iscancelled,0) = 0)", Header_TableName, OperacionInfo.NumeroControl.Replace("'", "''"))
                End If
                dtOperacion = SqlHelper.ExecuteDatatable(sqlSelect, ConnectionString)
                ' Applies only when the configured license serial equals this exact literal. For a
                ' folio series containing TMP, a True result from ValidarUUIDEnTMP for the
                ' operation's UUID and book drops the table, so the method returns Nothing.
                If (LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-XXXX") Then
                    If OperacionInfo.FolioSerie.Contains("TMP") Then
                        If ValidarUUIDEnTMP(OperacionInfo.UUID, OperacionInfo.BookId) Then
                            dtOperacion = Nothing
                        End If
                    End If
                End If
                ' Only the first row is used. With no ORDER BY, if several active rows share a
                ' control number, the database's row order decides which one is returned.
                If (Not dtOperacion Is Nothing) Then
                    If (dtOperacion.Rows.Count > 0) Then
                        drOperacion = dtOperacion.Rows(0)
                        oOperacionInfo = New CLS_OperacionInfo

                        ' num_doc and fha_alta are converted with no null check, so a null in
                        ' either column makes CInt or CDate throw, and the exception reaches the
                        ' caller.
                        oOperacionInfo.Id = CInt(drOperacion.Item("num_doc"))
                        oOperacionInfo.FechaFactura = CDate(drOperacion.Item("fha_alta"))
                        oOperacionInfo.FormaPago = IIf(Not IsDBNull(drOperacion.Item("FormaDePago").ToString), drOperacion.Item("FormaDePago").ToString, ".")
                        oOperacionInfo.CondicionesPago = IIf(Not IsDBNull(drOperacion.Item("CondicionesPago").ToString), drOperacion.Item("CondicionesPago").ToString, ".")
                        oOperacionInfo.MotivoDescuento = IIf(Not IsDBNull(drOperacion.Item("MotivoDescuento").ToString), drOperacion.Item("MotivoDescuento").ToString, ".")
                        oOperacionInfo.MetodoPago = IIf(Not IsDBNull(drOperacion.Item("MetodoDePago").ToString), drOperacion.Item("MetodoDePago").ToString, ".")
                        oOperacionInfo.NumeroOrden = IIf(Not IsDBNull(drOperacion.Item("NoDeOrden").ToString), drOperacion.Item("NoDeOrden").ToString, "0")
                        ' Calling ToString on a DBNull gives an empty string, so a null Moneda
                        ' becomes "" after Trim.
                        oOperacionInfo.Moneda = drOperacion.Item("Moneda").ToString.Trim
                        ' A null Paridad becomes 0. IIf returns Object, and the value is converted
                        ' to the property's type on assignment.
                        oOperacionInfo.Paridad = IIf(Not IsDBNull(drOperacion.Item("Paridad")), drOperacion.Item("Paridad"), 0)

                        ' Datos de la Expedicion del CFDi
                        oOperacionInfo.ExpedidoEn.Nombre = IIf(Not IsDBNull(drOperacion.Item("ExpedidoEn")), drOperacion.Item("ExpedidoEn").ToString(), " ")
                        ' Every null expedition address field is stored as a single space and not
                        ' left empty.
                        oOperacionInfo.ExpedidoEn.Calle = IIf(Not IsDBNull(drOperacion.Item("ExpCalle")), drOperacion.Item("ExpCalle").ToString(), " ")
                        oOperacionInfo.ExpedidoEn.NoExterior = IIf(Not IsDBNull(drOperacion.Item("ExpNoExterior")), drOperacion.Item("ExpNoExterior").ToString(), " ")
                        oOperacionInfo.ExpedidoEn.NoInterior = IIf(Not IsDBNull(drOperacion.Item("ExpNoInterior")), drOperacion.Item("ExpNoInterior").ToString(), " ")
                        oOperacionInfo.ExpedidoEn.Referencia = IIf(Not IsDBNull(drOperacion.Item("ExpReferencia")), drOperacion.Item("ExpReferencia").ToString(), " ")
                        oOperacionInfo.ExpedidoEn.Colonia = IIf(Not IsDBNull(drOperacion.Item("ExpColonia")), drOperacion.Item("ExpColonia").ToString(), " ")
                        oOperacionInfo.ExpedidoEn.Localidad = IIf(Not IsDBNull(drOperacion.Item("ExpLocalidad")), drOperacion.Item("ExpLocalidad").ToString(), " ")
                        oOperacionInfo.ExpedidoEn.Municipio = IIf(Not IsDBNull(drOperacion.Item("ExpMunicipio")), drOperacion.Item("ExpMunicipio").ToString(), " ")
                        oOperacionInfo.ExpedidoEn.Estado = IIf(Not IsDBNull(drOperacion.Item("ExpEstado")), drOperacion.Item("ExpEstado").ToString(), " ")
                        oOperacionInfo.ExpedidoEn.Pais = IIf(Not IsDBNull(drOperacion.Item("ExpPais")), drOperacion.Item("ExpPais").ToString(), " ")
                        oOperacionInfo.ExpedidoEn.CodigoPostal = IIf(Not IsDBNull(drOperacion.Item("ExpCodigoPostal")), drOperacion.Item("ExpCodigoPostal").ToString(), " ")
                        oOperacionInfo.ExpedidoEn.LugarExpedicion = IIf(Not IsDBNull(drOperacion.Item("ExpLugarExpedicion")), drOperacion.Item("ExpLugarExpedicion").ToString(), " ")
                        ' A null ClaveCliente becomes "", because ToString on DBNull is empty.
                        oOperacionInfo.Receptor.ClaveCliente = drOperacion.Item("ClaveCliente").ToString.Trim
                        oOperacionInfo.Receptor.Rfc = IIf(Not IsDBNull(drOperacion.Item("RFC")), drOperacion.Item("RFC").ToString, " ")
                        oOperacionInfo.Receptor.NombreComercial = IIf(Not IsDBNull(drOperacion.Item("NombreComercial")), drOperacion.Item("NombreComercial").ToString, " ")
                        oOperacionInfo.Receptor.RazonSocial = IIf(Not IsDBNull(drOperacion.Item("RazonSocial")), drOperacion.Item("RazonSocial").ToString, " ")
                        oOperacionInfo.Receptor.DomicilioFical.Calle = IIf(Not IsDBNull(drOperacion.Item("Calle")), drOperacion.Item("Calle").ToString, " ")
                        oOperacionInfo.Receptor.DomicilioFical.noExterior = IIf(Not IsDBNull(drOperacion.Item("noExterior")), drOperacion.Item("noExterior").ToString, " ")
                        oOperacionInfo.Receptor.DomicilioFical.noInterior = IIf(Not IsDBNull(drOperacion.Item("noInterior")), drOperacion.Item("noInterior").ToString, " ")
                        oOperacionInfo.Receptor.DomicilioFical.Referencia = IIf(Not IsDBNull(drOperacion.Item("Referencia")), drOperacion.Item("Referencia").ToString, " ")
                        oOperacionInfo.Receptor.DomicilioFical.Colonia = IIf(Not IsDBNull(drOperacion.Item("Colonia")), drOperacion.Item("Colonia").ToString, " ")
                        oOperacionInfo.Receptor.DomicilioFical.Localidad = IIf(Not IsDBNull(drOperacion.Item("Localidad")), drOperacion.Item("Localidad").ToString, " ")
                        oOperacionInfo.Receptor.DomicilioFical.Municipio = IIf(Not IsDBNull(drOperacion.Item("Municipio")), drOperacion.Item("Municipio").ToString, " ")
                        oOperacionInfo.Receptor.DomicilioFical.Estado = IIf(Not IsDBNull(drOperacion.Item("Estado")), drOperacion.Item("Estado").ToString, " ")
                        oOperacionInfo.Receptor.DomicilioFical.Pais = IIf(Not IsDBNull(drOperacion.Item("Pais")), drOperacion.Item("Pais").ToString, " ")
                        oOperacionInfo.Receptor.DomicilioFical.CodigoPostal = IIf(Not IsDBNull(drOperacion.Item("CodigoPostal")), drOperacion.Item("CodigoPostal").ToString, " ")
                        ' Email defaults to an empty string, while the other receptor fields above
                        ' default to a single space.
                        oOperacionInfo.Receptor.Email = IIf(Not IsDBNull(drOperacion.Item("Email")), drOperacion.Item("Email").ToString, "")
                        ' Each null amount from here to the retentions defaults to 0, so totals
                        ' are always numeric after loading.
                        oOperacionInfo.Subtotal = IIf(Not IsDBNull(drOperacion.Item("TOT_importe")), drOperacion.Item("TOT_importe"), 0) ' Importe neto
                        oOperacionInfo.DescuentoImporte = IIf(Not IsDBNull(drOperacion.Item("Descuento")), drOperacion.Item("Descuento"), 0) ' Importe descuento
                        oOperacionInfo.TasaIva = IIf(Not IsDBNull(drOperacion.Item("numIVA")), drOperacion.Item("numIVA"), 0)
                        oOperacionInfo.TotalIva = IIf(Not IsDBNull(drOperacion.Item("IvaCalculado")), drOperacion.Item("IvaCalculado"), 0)
                        oOperacionInfo.TotalImporte = IIf(Not IsDBNull(drOperacion.Item("TotalAPagar")), drOperacion.Item("TotalAPagar"), 0)
                        oOperacionInfo.IsrRetenido = IIf(Not IsDBNull(drOperacion.Item("RetencionISR")), drOperacion.Item("RetencionISR"), 0)
                        oOperacionInfo.IvaRetenido = IIf(Not IsDBNull(drOperacion.Item("RetencionIVA")), drOperacion.Item("RetencionIVA"), 0)
                        ' Unlike the amounts above, these optional tax fields are assigned only
                        ' when present. A null keeps whatever default the property already has
                        ' instead of forcing 0.
                        If (Not IsDBNull(drOperacion.Item("ISHPorciento"))) Then
                            oOperacionInfo.ISHPorciento = CType(drOperacion.Item("ISHPorciento"), Decimal)
                        End If
                        If (Not IsDBNull(drOperacion.Item("ISHImporte"))) Then
                            oOperacionInfo.ISHImporte = CType(drOperacion.Item("ISHImporte"), Decimal)
                        End If
                        If (Not IsDBNull(drOperacion.Item("ImpLocRetenidoDesc"))) Then
                            oOperacionInfo.ImpLocRetenidoDescripcion = drOperacion.Item("ImpLocRetenidoDesc")
                        End If
                        If (Not IsDBNull(drOperacion.Item("ImpLocRetenidoTasa"))) Then
                            oOperacionInfo.ImpLocRetenidoTasa = CType(drOperacion.Item("ImpLocRetenidoTasa"), Decimal)
                        End If
                        If (Not IsDBNull(drOperacion.Item("ImpLocRetenidoImporte"))) Then
                            oOperacionInfo.ImpLocRetenidoImporte = CType(drOperacion.Item("ImpLocRetenidoImporte"), Decimal)
                        End If
                        If (Not IsDBNull(drOperacion.Item("ImpLocTrasladoDesc"))) Then
                            oOperacionInfo.ImpLocTrasladoDescripcion = drOperacion.Item("ImpLocTrasladoDesc")
                        End If
                        If (Not IsDBNull(drOperacion.Item("ImpLocTrasladoTasa"))) Then
                            oOperacionInfo.ImpLocTrasladoTasa = CType(drOperacion.Item("ImpLocTrasladoTasa"), Decimal)
                        End If
                        If (Not IsDBNull(drOperacion.Item("ImpLocTrasladoImporte"))) Then
                            oOperacionInfo.ImpLocTrasladoImporte = CType(drOperacion.Item("ImpLocTrasladoImporte"), Decimal)
                        End If


                        ' The control number is replaced by the stored value, so a lookup by Id
                        ' still returns the row's NoControl, or "" if it is null.
                        oOperacionInfo.NumeroControl = IIf(Not IsDBNull(drOperacion.Item("NoControl")), drOperacion.Item("NoControl"), "")
                        oOperacionInfo.NumCtaPago = drOperacion.Item("NumCtaPago").ToString.Trim
                        oOperacionInfo.FolioFiscalOriginal = drOperacion.Item("FolioFiscalOrig").ToString.Trim
                        oOperacionInfo.SerieFolioFiscalOriginal = drOperacion.Item("SerieFolioFiscalOrig").ToString.Trim
                        If (Not IsDBNull(drOperacion.Item("FechaFolioFiscalOrig"))) Then
                            oOperacionInfo.FechaFolioFiscalOriginal = CDate(drOperacion.Item("FechaFolioFiscalOrig"))
                        End If
                        If (Not IsDBNull(drOperacion.Item("MontoFolioFiscalOrig"))) Then
                            oOperacionInfo.MontoFolioFiscalOriginal = CDec(drOperacion.Item("MontoFolioFiscalOrig"))
                        End If

                        ' A null flag means False. Because the query only returns rows with
                        ' iscancelled 0 or null, IsCancelled comes out False here.
                        oOperacionInfo.IsGenerated = IIf(Not IsDBNull(drOperacion.Item("IsGenerated")), drOperacion.Item("IsGenerated"), False)
                        oOperacionInfo.IsCancelled = IIf(Not IsDBNull(drOperacion.Item("IsCancelled")), drOperacion.Item("IsCancelled"), False)

                        ' Only generated operations carry their own folio. Otherwise the folio
                        ' series comes from the series and FolioNumber keeps its default.
                        If (oOperacionInfo.IsGenerated) Then
                            ' A generated row with a null FolioSerie falls back to the series'
                            ' Serie, and a null FolioNumber becomes 0.
                            oOperacionInfo.FolioSerie = IIf(Not IsDBNull(drOperacion.Item("FolioSerie")), drOperacion.Item("FolioSerie"), SerieInfo.Serie)
                            oOperacionInfo.FolioNumber = IIf(Not IsDBNull(drOperacion.Item("FolioNumber")), drOperacion.Item("FolioNumber"), 0)
                        Else
                            oOperacionInfo.FolioSerie = SerieInfo.Serie
                        End If

                        ' BookId comes from the series argument, not from the row, and BookName
                        ' holds the resolved header table name.
                        oOperacionInfo.BookId = SerieInfo.BookId
                        oOperacionInfo.BookName = Header_TableName
                        If (Not IsDBNull(drOperacion.Item("Departamento"))) Then
                            oOperacionInfo.Departamento = drOperacion.Item("Departamento")
                        End If
                        If (Not IsDBNull(drOperacion.Item("CveCtaContable"))) Then
                            oOperacionInfo.CveCtaContable = drOperacion.Item("CveCtaContable")
                        End If
                        ' Los id de los comprobantes se trasladan al header de la Operación
                        If (Not IsDBNull(drOperacion.Item("ComprobanteBookId"))) Then oOperacionInfo.CfdBookId = CInt(drOperacion.Item("ComprobanteBookId"))
                        ' The comprobante id, like the book id above it, is copied only when
                        ' present, so a row without a linked comprobante leaves CfdBookId and
                        ' CfdId unchanged.
                        If (Not IsDBNull(drOperacion.Item("ComprobanteId"))) Then oOperacionInfo.CfdId = CInt(drOperacion.Item("ComprobanteId"))
                        If (Not IsDBNull(drOperacion.Item("UUID"))) Then oOperacionInfo.UUID = drOperacion.Item("UUID")
                        ' These two columns are read without a null check. ToString turns a null
                        ' into "", but a header table without either column makes Item throw.
                        oOperacionInfo.cxcFolioPoliza = drOperacion.Item("cxcFolioPoliza").ToString.Trim
                        oOperacionInfo.CveCtaContablePago = drOperacion.Item("CveCtaContablePago").ToString.Trim
                        ' IDCliente, the environmental tax fields and ImpuestosLocales are
                        ' optional values; a null leaves each property at its default.
                        If (Not IsDBNull(drOperacion.Item("IDCliente"))) Then
                            oOperacionInfo.IDCliente = CType(drOperacion.Item("IDCliente"), Integer)
                        End If
                        If (Not IsDBNull(drOperacion.Item("ImpSanAmbientalPorciento"))) Then
                            oOperacionInfo.ImpSanAmbientalPorciento = CType(drOperacion.Item("ImpSanAmbientalPorciento"), Decimal)
                        End If
                        If (Not IsDBNull(drOperacion.Item("ImpSanAmbientalImporte"))) Then
                            oOperacionInfo.ImpSanAmbientalImporte = CType(drOperacion.Item("ImpSanAmbientalImporte"), Decimal)
                        End If
                        If (Not IsDBNull(drOperacion.Item("ImpuestosLocales"))) Then
                            oOperacionInfo.ImpuestosLocales = drOperacion.Item("ImpuestosLocales")
                        End If
                        ' These two columns are checked for existence first, because they may be
                        ' absent from some header tables. Every other column above must exist, or
                        ' Item throws.
                        If drOperacion.Table.Columns.Contains("quienvende") AndAlso Not IsDBNull(drOperacion.Item("quienvende")) Then
                            oOperacionInfo.quienvende = drOperacion.Item("quienvende")
                        End If
                        If drOperacion.Table.Columns.Contains("IDFacturaFija") AndAlso Not IsDBNull(drOperacion.Item("IDFacturaFija")) Then
                            oOperacionInfo.IDFacturaFija = CType(drOperacion.Item("IDFacturaFija"), Integer)
                        End If
                        ' Details are loaded with the Id read from the row, so a lookup by control
                        ' number still fetches the lines for the resolved num_doc.
                        oOperacionInfo.Detalle = GetOperacionDetail(SerieInfo, oOperacionInfo)
                    End If
                End If
                ' Reached both when a row was mapped and when nothing matched, so callers must
                ' handle a Nothing result.
                Return oOperacionInfo
            Else
                Throw New Exception($"No fue posible encontrar el book de encabezado de la serie {SerieInfo.BookId}")
            End If
        Catch ex As Exception
            ' Every failure, including the missing-header exception, goes to the caller. Nothing
            ' is returned on error.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads PagoDetalle rows whose IDEncabezado equals Num_Doc and builds one detail per row with
    ''' only Id set. The query runs on ConnString, which defaults to an empty string when omitted,
    ''' not on this object's ConnectionString.
    ''' </summary>
    Private Function GetOperacionDetailPago(Num_Doc As String, Optional ConnString As String = "") As List(Of CLS_OperacionDetalleInfo)
        Try
            Dim tableName = "PagoDetalle"
            ' Num_Doc is inserted into the SQL text as is, so it must be a numeric string for the
            ' comparison to parse.
            Dim sqlSelect = String.Format("select * from {0} where (num_doc>0)and(IDEncabezado={1})", tableName, Num_Doc)
            Dim dtoperacionDetalle As DataTable = SqlHelper.ExecuteDatatable(sqlSelect, ConnString)
            Dim res As New List(Of CLS_OperacionDetalleInfo)
            Dim drOperacionDetalle As DataRow
            Dim oOperacionDetalleInfo As CLS_OperacionDetalleInfo

            If (Not dtoperacionDetalle Is Nothing) Then
                If (dtoperacionDetalle.Rows.Count > 0) Then
                    For Each drOperacionDetalle In dtoperacionDetalle.Rows
                        oOperacionDetalleInfo = New CLS_OperacionDetalleInfo
                        ' Each detail's Id is the payment row's own Num_Doc. No other field is
                        ' copied.
                        oOperacionDetalleInfo.Id = CInt(drOperacionDetalle("Num_Doc"))
                        res.Add(oOperacionDetalleInfo)
                    Next
                End If
            End If
            ' An empty list, not Nothing, is returned when the query yields no rows or no table.
            Return res
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' The lookup uses only OperacionInfo.Id and the series' BookId, so Id must already hold the
    ''' header's num_doc.
    ''' </summary>
    Public Function GetOperacionDetail(SerieInfo As CLS_SerieInfo, OperacionInfo As CLS_OperacionInfo) As List(Of CLS_OperacionDetalleInfo)
        Try
            Dim MaestraDAO As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
            Dim Detail_TableName As String = MaestraDAO.GetDetailTableName(SerieInfo.BookId)
            ' Detail rows share the header's num_doc, and num_doc>0 mirrors the header query's
            ' filter.
            Dim sqlSelect = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", Detail_TableName, OperacionInfo.Id)
            ' This runs through the ExecuteDatatable overload called with two Nothing arguments,
            ' not through SqlHelper with ConnectionString as in the header query.
            Dim dtoperacionDetalle As DataTable = ExecuteDatatable(sqlSelect, Nothing, Nothing)
            Return GetOperacionDetails(dtoperacionDetalle)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Works without a CLS_SerieInfo: the detail table is found from the book id, and both queries
    ''' run on the caller's transac object, so it can be used while a transaction is open.
    ''' </summary>
    Public Function GetOperacionDetails(OperacionBookId As Integer, OperacionId As Integer, transac As CLS_SqlCommandWithTransaction) As List(Of CLS_OperacionDetalleInfo)
        Try
            ' TAB_DET in dbMAESTRA holds the detail table name for the book whose CVE_BLOQ equals
            ' OperacionBookId.
            Dim query = String.Format("select TAB_DET from dbMAESTRA where CVE_BLOQ = {0}", OperacionBookId)
            Dim tableName = transac.ExecuteScalar(query)
            ' A missing row or a blank name stops here with a message naming the book id, before
            ' any detail query is built.
            If (tableName Is Nothing) OrElse String.IsNullOrWhiteSpace(tableName.ToString) Then
                Throw New Exception($"No se encontró la tabla de detalles del book con el Id: {OperacionBookId}")
            End If
            query = $"select * from {tableName.ToString} where NUM_DOC>0 and NUM_DOC = {OperacionId}"
            ' The rows go to the same DataTable overload used by GetOperacionDetail, so both paths
            ' map detail rows the same way.
            Dim table As DataTable = transac.ExecuteDatable(query)
            Return GetOperacionDetails(table)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
