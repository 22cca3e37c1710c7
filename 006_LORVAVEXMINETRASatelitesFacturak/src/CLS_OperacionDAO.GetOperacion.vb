' Loads one invoice operation as a CLS_OperacionInfo. It finds the header table for the series'
' book through CLS_MAESTRA and queries it by document number. It then copies the first matching
' row's columns into the info object and its nested ExpedidoEn, Receptor and EntregarA parts. The
' comprobante type comes from CLS_TipoComprobanteBAL. The header must be fully built before
' GetOperacionDetail runs last, because that call receives the populated object. When no row
' matches, the result is Nothing rather than an empty object.
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Security
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DataLayer
Imports Oracle.ManagedDataAccess.Client
Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region " 'GET' METHODS "

#Region " 'GetOperacion' Methods "

    ''' <summary>
    ''' Needs SerieInfo.BookId to find the table and OperacionInfo.Id as the document number.
    ''' OperacionInfo is used only for its Id. The returned object is new; the passed-in one is not
    ''' modified. SerieInfo also supplies Serie, BookId and OperationType, which are copied into the
    ''' result.
    ''' </summary>
    Public Function GetOperacion(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Try
            Dim _OperacionInfo As CLS_OperacionInfo = Nothing

            ' Each book keeps its headers in its own table, so the name is resolved per call using
            ' this object's connection string. The same name is later stored on the result as
            ' BookName.
            Dim sBookName As String = New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(SerieInfo.BookId)
            ' Both values are placed into the SQL text by String.Format, so BookId's table name
            ' and the Id must already be valid for this statement. The num_doc>0 condition means
            ' an Id of 0 or a negative Id never matches. For example, Id = 0 gives "num_doc>0 and
            ' num_doc=0", which returns no rows, so the method returns Nothing.
            Dim sSQL As String = _
            String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", sBookName, OperacionInfo.Id)

            ' ExecuteDatatable comes from CLS_BaseDataObject. No parameters or extra options are
            ' passed because the query text is already complete.
            Dim _DataTable As DataTable = Me.ExecuteDatatable(sSQL, Nothing, Nothing)

            ' A null table and an empty table are both treated as "not found". In either case
            ' _OperacionInfo stays Nothing.
            If _DataTable IsNot Nothing Then

                If _DataTable.Rows.Count > 0 Then

                    ' Only the first row is read. If the table held more than one row with this
                    ' num_doc, the others would be ignored.
                    With _DataTable.Rows(0)

                        ' The object is created only after a row is known to exist. This is what
                        ' lets callers test the result for Nothing.
                        _OperacionInfo = New CLS_OperacionInfo

                        ' Id and FechaFactura are assigned without a NULL check, so these two
                        ' columns are expected to always hold values for a stored document.
                        _OperacionInfo.Id = .Item("num_doc")
                        _OperacionInfo.FechaFactura = .Item("fha_alta")

                        'assign fecha timbrado
                        If (Not String.IsNullOrWhiteSpace(.Item("FechaTimbrado").ToString)) Then

                            ' The stamp date prefers FechaTimbrado and falls back to InvoiceDate.
                            ' The test is on the column text, so NULL and blank both count as
                            ' missing. If both are missing, the property keeps whatever default
                            ' the class gives it.
                            _OperacionInfo.FechaTimbrado = .Item("FechaTimbrado")

                        ElseIf (Not String.IsNullOrWhiteSpace(.Item("InvoiceDate").ToString)) Then

                            _OperacionInfo.FechaTimbrado = .Item("InvoiceDate") 'Fecha de timbre fiscal

                        End If

                        _OperacionInfo.FormaPago = IIf(Not IsDBNull(.Item("FormaDePago").ToString()), .Item("FormaDePago").ToString(), ".")
                        _OperacionInfo.CondicionesPago = IIf(Not IsDBNull(.Item("CondicionesPago").ToString()), .Item("CondicionesPago").ToString(), ".")
                        _OperacionInfo.MotivoDescuento = IIf(Not IsDBNull(.Item("MotivoDescuento").ToString()), .Item("MotivoDescuento").ToString(), ".")
                        _OperacionInfo.MetodoPago = IIf(Not IsDBNull(.Item("MetodoDePago").ToString()), .Item("MetodoDePago").ToString(), ".")
                        _OperacionInfo.NumeroOrden = IIf(Not IsDBNull(.Item("NoDeOrden").ToString()), .Item("NoDeOrden").ToString(), "0")

                        ' Moneda is taken as trimmed text. A NULL column becomes an empty string
                        ' through ToString rather than a placeholder.
                        _OperacionInfo.Moneda = .Item("Moneda").ToString.Trim
                        ' IIf returns Object, so the chosen value is converted when assigned. A
                        ' NULL exchange rate becomes 0.
                        _OperacionInfo.Paridad = IIf(Not IsDBNull(.Item("Paridad")), .Item("Paridad"), 0)

                        ' Each issuing-place field falls back to a single space when NULL, not an
                        ' empty string. ExpedidoEn must already be non-null on a freshly created
                        ' CLS_OperacionInfo, since it is dereferenced here.
                        _OperacionInfo.ExpedidoEn.Nombre = IIf(Not IsDBNull(.Item("ExpedidoEn")), .Item("ExpedidoEn").ToString(), " ")
                        _OperacionInfo.ExpedidoEn.Calle = IIf(Not IsDBNull(.Item("ExpCalle")), .Item("ExpCalle").ToString(), " ")
                        _OperacionInfo.ExpedidoEn.NoExterior = IIf(Not IsDBNull(.Item("ExpNoExterior")), .Item("ExpNoExterior").ToString(), " ")
                        _OperacionInfo.ExpedidoEn.NoInterior = IIf(Not IsDBNull(.Item("ExpNoInterior")), .Item("ExpNoInterior").ToString(), " ")

                        _OperacionInfo.ExpedidoEn.Referencia = IIf(Not IsDBNull(.Item("ExpReferencia")), .Item("ExpReferencia").ToString(), " ")
                        _OperacionInfo.ExpedidoEn.Colonia = IIf(Not IsDBNull(.Item("ExpColonia")), .Item("ExpColonia").ToString(), " ")
                        _OperacionInfo.ExpedidoEn.Localidad = IIf(Not IsDBNull(.Item("ExpLocalidad")), .Item("ExpLocalidad").ToString(), " ")
                        _OperacionInfo.ExpedidoEn.Municipio = IIf(Not IsDBNull(.Item("ExpMunicipio")), .Item("ExpMunicipio").ToString(), " ")
                        _OperacionInfo.ExpedidoEn.Estado = IIf(Not IsDBNull(.Item("ExpEstado")), .Item("ExpEstado").ToString(), " ")
                        _OperacionInfo.ExpedidoEn.Pais = IIf(Not IsDBNull(.Item("ExpPais")), .Item("ExpPais").ToString(), " ")
                        _OperacionInfo.ExpedidoEn.CodigoPostal = IIf(Not IsDBNull(.Item("ExpCodigoPostal")), .Item("ExpCodigoPostal").ToString(), " ")

                        _OperacionInfo.ExpedidoEn.LugarExpedicion = IIf(Not IsDBNull(.Item("ExpLugarExpedicion")), .Item("ExpLugarExpedicion").ToString(), " ")

                        ' The client key is trimmed text, so NULL yields an empty string. The RFC
                        ' and names below use the single-space fallback instead.
                        _OperacionInfo.Receptor.ClaveCliente = .Item("ClaveCliente").ToString.Trim
                        _OperacionInfo.Receptor.Rfc = IIf(Not IsDBNull(.Item("RFC")), .Item("RFC").ToString(), " ")
                        _OperacionInfo.Receptor.NombreComercial = IIf(Not IsDBNull(.Item("NombreComercial")), .Item("NombreComercial").ToString(), " ")
                        _OperacionInfo.Receptor.RazonSocial = IIf(Not IsDBNull(.Item("RazonSocial")), .Item("RazonSocial").ToString(), " ")

                        ' The receiver's fiscal address follows the same pattern as ExpedidoEn.
                        ' NULL columns become a single space, and Receptor.DomicilioFical must
                        ' already exist.
                        _OperacionInfo.Receptor.DomicilioFical.Calle = IIf(Not IsDBNull(.Item("Calle")), .Item("Calle").ToString(), " ")
                        _OperacionInfo.Receptor.DomicilioFical.noExterior = IIf(Not IsDBNull(.Item("noExterior")), .Item("noExterior").ToString(), " ")
                        _OperacionInfo.Receptor.DomicilioFical.noInterior = IIf(Not IsDBNull(.Item("noInterior")), .Item("noInterior").ToString(), " ")
                        _OperacionInfo.Receptor.DomicilioFical.Referencia = IIf(Not IsDBNull(.Item("Referencia")), .Item("Referencia").ToString(), " ")
                        _OperacionInfo.Receptor.DomicilioFical.Colonia = IIf(Not IsDBNull(.Item("Colonia")), .Item("Colonia").ToString(), " ")
                        _OperacionInfo.Receptor.DomicilioFical.Localidad = IIf(Not IsDBNull(.Item("Localidad")), .Item("Localidad").ToString(), " ")
                        _OperacionInfo.Receptor.DomicilioFical.Municipio = IIf(Not IsDBNull(.Item("Municipio")), .Item("Municipio").ToString(), " ")
                        _OperacionInfo.Receptor.DomicilioFical.Estado = IIf(Not IsDBNull(.Item("Estado")), .Item("Estado").ToString(), " ")
                        _OperacionInfo.Receptor.DomicilioFical.Pais = IIf(Not IsDBNull(.Item("Pais")), .Item("Pais").ToString(), " ")
                        _OperacionInfo.Receptor.DomicilioFical.CodigoPostal = IIf(Not IsDBNull(.Item("CodigoPostal")), .Item("CodigoPostal").ToString(), " ")
                        ' Email is the one receiver field whose NULL fallback is an empty string
                        ' rather than a space.
                        _OperacionInfo.Receptor.Email = IIf(Not IsDBNull(.Item("Email")), .Item("Email").ToString(), "")
                        ' RegimenFiscalReceptor is the only receiver column checked with
                        ' Columns.Contains. Reading a column that is not in the table makes
                        ' DataRow.Item throw, so this guard lets books whose table lacks it still
                        ' load.
                        If _DataTable.Columns.Contains("RegimenFiscalReceptor") AndAlso Not IsDBNull(.Item("RegimenFiscalReceptor")) Then
                            _OperacionInfo.Receptor.RegimenFiscalReceptor = .Item("RegimenFiscalReceptor")
                        End If
                        If _DataTable.Columns.Contains("RegimenFiscalReceptor") Then _OperacionInfo.Receptor.RegimenFiscalReceptor = IIf(Not IsDBNull(.Item("RegimenFiscalReceptor")), .Item("RegimenFiscalReceptor").ToString(), "")

                        ' Money totals and rates fall back to 0 when NULL, so callers always see a
                        ' number for subtotal, discount, VAT rate and amount, total, and withheld
                        ' ISR and VAT.
                        _OperacionInfo.Subtotal = IIf(Not IsDBNull(.Item("TOT_importe")), .Item("TOT_importe"), 0)
                        _OperacionInfo.DescuentoImporte = IIf(Not IsDBNull(.Item("Descuento")), .Item("Descuento"), 0)
                        _OperacionInfo.TasaIva = IIf(Not IsDBNull(.Item("numIVA")), .Item("numIVA"), 0)
                        _OperacionInfo.TotalIva = IIf(Not IsDBNull(.Item("IvaCalculado")), .Item("IvaCalculado"), 0)
                        _OperacionInfo.TotalImporte = IIf(Not IsDBNull(.Item("TotalAPagar")), .Item("TotalAPagar"), 0)
                        _OperacionInfo.IsrRetenido = IIf(Not IsDBNull(.Item("RetencionISR")), .Item("RetencionISR"), 0)
                        _OperacionInfo.IvaRetenido = IIf(Not IsDBNull(.Item("RetencionIVA")), .Item("RetencionIVA"), 0)

                        ' Unlike the totals above, the ISH and local-tax fields are left untouched
                        ' when NULL, so they keep the class defaults instead of being set to 0.
                        If Not IsDBNull(.Item("ISHPorciento")) Then _OperacionInfo.ISHPorciento = .Item("ISHPorciento")
                        If Not IsDBNull(.Item("ISHImporte")) Then _OperacionInfo.ISHImporte = .Item("ISHImporte")

                        If Not IsDBNull(.Item("ImpLocRetenidoDesc")) Then _OperacionInfo.ImpLocRetenidoDescripcion = .Item("ImpLocRetenidoDesc")
                        If Not IsDBNull(.Item("ImpLocRetenidoTasa")) Then _OperacionInfo.ImpLocRetenidoTasa = .Item("ImpLocRetenidoTasa")
                        If Not IsDBNull(.Item("ImpLocRetenidoImporte")) Then _OperacionInfo.ImpLocRetenidoImporte = .Item("ImpLocRetenidoImporte")

                        If Not IsDBNull(.Item("ImpLocTrasladoDesc")) Then _OperacionInfo.ImpLocTrasladoDescripcion = .Item("ImpLocTrasladoDesc")
                        If Not IsDBNull(.Item("ImpLocTrasladoTasa")) Then _OperacionInfo.ImpLocTrasladoTasa = .Item("ImpLocTrasladoTasa")
                        If Not IsDBNull(.Item("ImpLocTrasladoImporte")) Then _OperacionInfo.ImpLocTrasladoImporte = .Item("ImpLocTrasladoImporte")

                        ' IsGenerated becomes False when NULL. Otherwise the stored value is
                        ' converted to Boolean on assignment.
                        _OperacionInfo.IsGenerated = IIf(Not IsDBNull(.Item("IsGenerated")), .Item("IsGenerated"), False)
                        _OperacionInfo.NumeroControl = IIf(Not IsDBNull(.Item("NoControl")), .Item("NoControl").ToString(), " ")

                        ' These original-folio reference fields are read as trimmed text. A NULL
                        ' value becomes an empty string, and no DBNull check is needed.
                        _OperacionInfo.NumCtaPago = .Item("NumCtaPago").ToString.Trim
                        _OperacionInfo.FolioFiscalOriginal = .Item("FolioFiscalOrig").ToString.Trim
                        _OperacionInfo.SerieFolioFiscalOriginal = .Item("SerieFolioFiscalOrig").ToString.Trim

                        If Not IsDBNull(.Item("FechaFolioFiscalOrig")) Then _OperacionInfo.FechaFolioFiscalOriginal = .Item("FechaFolioFiscalOrig")
                        If Not IsDBNull(.Item("MontoFolioFiscalOrig")) Then _OperacionInfo.MontoFolioFiscalOriginal = .Item("MontoFolioFiscalOrig")

                        ' The folio series comes from SerieInfo, not from the row, so it always
                        ' matches the series the caller asked about.
                        _OperacionInfo.FolioSerie = SerieInfo.Serie

                        ' The folio number is kept as text. When the column is NULL or empty,
                        ' ToString gives "" and the next step replaces it with "0". For example,
                        ' NULL gives "" and then "0", while " 15 " gives "15".
                        _OperacionInfo.FolioNumber = .Item("FolioNumber").ToString.Trim

                        If String.IsNullOrEmpty(_OperacionInfo.FolioNumber) Then
                            _OperacionInfo.FolioNumber = "0"
                        End If

                        ' BookId and BookName travel with the result so that later steps,
                        ' including GetOperacionDetail, can reach the same book table.
                        _OperacionInfo.BookId = SerieInfo.BookId
                        _OperacionInfo.BookName = sBookName
                        'assign tipo de comprbante
                        Dim oBAL As New CLS_TipoComprobanteBAL With {.ConnectionString = Me.ConnectionString}
                        ' The comprobante type is looked up from the series' operation type, not
                        ' from the row. Each call therefore makes one extra lookup through
                        ' CLS_TipoComprobanteBAL.
                        _OperacionInfo.TipoComprobante = oBAL.GetTipoComprobante(SerieInfo.OperationType)

                        ' From here on, optional fields are copied only when non-NULL, so a NULL
                        ' leaves the class default in place. Every column read without a
                        ' Columns.Contains guard must exist in the book's table, or the read
                        ' throws.
                        If Not IsDBNull(.Item("Departamento")) Then _OperacionInfo.Departamento = .Item("Departamento")
                        If Not IsDBNull(.Item("CveCtaContable")) Then _OperacionInfo.CveCtaContable = .Item("CveCtaContable")

                        If Not IsDBNull(.Item("Observaciones")) Then _OperacionInfo.Observaciones1 = .Item("Observaciones")
                        If Not IsDBNull(.Item("Observaciones2")) Then _OperacionInfo.Observaciones2 = .Item("Observaciones2")
                        If Not IsDBNull(.Item("Observaciones3")) Then _OperacionInfo.Observaciones3 = .Item("Observaciones3")
                        If Not IsDBNull(.Item("Observaciones4")) Then _OperacionInfo.Observaciones4 = .Item("Observaciones4")
                        If Not IsDBNull(.Item("Observaciones5")) Then _OperacionInfo.Observaciones5 = .Item("Observaciones5")
                        If Not IsDBNull(.Item("Observaciones6")) Then _OperacionInfo.Observaciones6 = .Item("Observaciones6")
                        If Not IsDBNull(.Item("Observaciones7")) Then _OperacionInfo.Observaciones7 = .Item("Observaciones7")
                        If Not IsDBNull(.Item("Observaciones8")) Then _OperacionInfo.Observaciones8 = .Item("Observaciones8")
                        If Not IsDBNull(.Item("Observaciones9")) Then _OperacionInfo.Observaciones9 = .Item("Observaciones9")
                        If Not IsDBNull(.Item("Observaciones10")) Then _OperacionInfo.Observaciones10 = .Item("Observaciones10")

                        ' The ten extra numeric slots are copied as stored, with no 0 substitution
                        ' for NULL.
                        If Not IsDBNull(.Item("ExtraNumerico1")) Then _OperacionInfo.ExtraNumerico1 = .Item("ExtraNumerico1")
                        If Not IsDBNull(.Item("ExtraNumerico2")) Then _OperacionInfo.ExtraNumerico2 = .Item("ExtraNumerico2")
                        If Not IsDBNull(.Item("ExtraNumerico3")) Then _OperacionInfo.ExtraNumerico3 = .Item("ExtraNumerico3")
                        If Not IsDBNull(.Item("ExtraNumerico4")) Then _OperacionInfo.ExtraNumerico4 = .Item("ExtraNumerico4")
                        If Not IsDBNull(.Item("ExtraNumerico5")) Then _OperacionInfo.ExtraNumerico5 = .Item("ExtraNumerico5")
                        If Not IsDBNull(.Item("ExtraNumerico6")) Then _OperacionInfo.ExtraNumerico6 = .Item("ExtraNumerico6")
                        If Not IsDBNull(.Item("ExtraNumerico7")) Then _OperacionInfo.ExtraNumerico7 = .Item("ExtraNumerico7")
                        If Not IsDBNull(.Item("ExtraNumerico8")) Then _OperacionInfo.ExtraNumerico8 = .Item("ExtraNumerico8")
                        If Not IsDBNull(.Item("ExtraNumerico9")) Then _OperacionInfo.ExtraNumerico9 = .Item("ExtraNumerico9")
                        If Not IsDBNull(.Item("ExtraNumerico10")) Then _OperacionInfo.ExtraNumerico10 = .Item("ExtraNumerico10")

                        ' CFDI relation, fiscal residence, tax id and CFDI use are optional, and
                        ' each is copied only when present.
                        If Not IsDBNull(.Item("TipoRelacionCFDIRelacionado")) Then _OperacionInfo.TipoRelacionCFDIRelacionado = .Item("TipoRelacionCFDIRelacionado")
                        If Not IsDBNull(.Item("UUIDCFDIRelacionado")) Then _OperacionInfo.UUIDCFDIRelacionado = .Item("UUIDCFDIRelacionado")
                        If Not IsDBNull(.Item("ResidenciaFiscal")) Then _OperacionInfo.ResidenciaFiscal = .Item("ResidenciaFiscal")
                        If Not IsDBNull(.Item("NumRegIdTrib")) Then _OperacionInfo.NumRegIdTrib = .Item("NumRegIdTrib")
                        If Not IsDBNull(.Item("UsoCFDI")) Then _OperacionInfo.UsoCFDI = .Item("UsoCFDI")

                        ' UUID and the accounting fields are trimmed text. A NULL value becomes an
                        ' empty string.
                        _OperacionInfo.UUID = .Item("UUID").ToString.Trim
                        _OperacionInfo.cxcFolioPoliza = .Item("cxcFolioPoliza").ToString.Trim
                        _OperacionInfo.CveCtaContablePago = .Item("CveCtaContablePago").ToString.Trim

                        If Not IsDBNull(.Item("Propina")) Then _OperacionInfo.Propina = .Item("Propina")
                        ' GranTotal is guarded with Columns.Contains because some book tables do
                        ' not have it. Propina, just above, is read unguarded.
                        If _DataTable.Columns.Contains("GranTotal") AndAlso Not IsDBNull(.Item("GranTotal")) Then
                            _OperacionInfo.GranTotal = .Item("GranTotal")
                        End If

                        ' Only the key, names, colonia and estado of the delivery party are
                        ' filled. Other EntregarA address fields are not set here.
                        If Not IsDBNull(.Item("EntregarAClave")) Then _OperacionInfo.EntregarA.ClaveCliente = .Item("EntregarAClave")
                        If Not IsDBNull(.Item("EntregarANombre")) Then _OperacionInfo.EntregarA.NombreComercial = .Item("EntregarANombre")
                        If Not IsDBNull(.Item("EntregarARazonSocial")) Then _OperacionInfo.EntregarA.RazonSocial = .Item("EntregarARazonSocial")
                        If Not IsDBNull(.Item("EntregarAColonia")) Then _OperacionInfo.EntregarA.DomicilioFical.Colonia = .Item("EntregarAColonia")
                        If Not IsDBNull(.Item("EntregarAEstado")) Then _OperacionInfo.EntregarA.DomicilioFical.Estado = .Item("EntregarAEstado")

                        If Not IsDBNull(.Item("NoRemision")) Then _OperacionInfo.NumeroRemision = .Item("NoRemision")

                        If Not IsDBNull(.Item("Observaciones11")) Then _OperacionInfo.Observaciones11 = .Item("Observaciones11")
                        If Not IsDBNull(.Item("Observaciones12")) Then _OperacionInfo.Observaciones12 = .Item("Observaciones12")
                        If Not IsDBNull(.Item("Observaciones13")) Then _OperacionInfo.Observaciones13 = .Item("Observaciones13")
                        If Not IsDBNull(.Item("Observaciones14")) Then _OperacionInfo.Observaciones14 = .Item("Observaciones14")
                        If Not IsDBNull(.Item("Observaciones15")) Then _OperacionInfo.Observaciones15 = .Item("Observaciones15")

                        ' IsCancelled is stored as a number, and only the value 1 maps to True.
                        ' For example, 1 gives True, while 0 or 2 gives False. NULL leaves the
                        ' default.
                        If Not IsDBNull(.Item("IsCancelled")) Then _OperacionInfo.IsCancelled = (.Item("IsCancelled") = 1)

                        '#Issue_828---------------------------------------------------------------------
                        _OperacionInfo.cxcFolioPoliza = .Item("cxcFolioPoliza").ToString.Trim
                        ' The cancellation policy folio is read like cxcFolioPoliza. It is
                        ' trimmed, and NULL becomes an empty string.
                        _OperacionInfo.cxcFolioPolizaCanc = .Item("cxcFolioPolizaCanc").ToString.Trim
                        '#EndIssue_828------------------------------------------------------------------

                        If Not IsDBNull(.Item("GenNotaAnticipo")) Then _OperacionInfo.GenNotaAnticipo = (.Item("GenNotaAnticipo") = 1)

                        ' Payment state and client id are copied as stored when present. No
                        ' conversion is applied here.
                        If Not IsDBNull(.Item("EstadoPagado")) Then _OperacionInfo.EstadoPagado = .Item("EstadoPagado")

                        If Not IsDBNull(.Item("IDCliente")) Then _OperacionInfo.IDCliente = .Item("IDCliente")

                        ' The environmental-tax rate and amount and the local-tax total are
                        ' optional, and each is copied only when non-NULL.
                        If Not IsDBNull(.Item("ImpSanAmbientalPorciento")) Then _OperacionInfo.ImpSanAmbientalPorciento = .Item("ImpSanAmbientalPorciento")
                        If Not IsDBNull(.Item("ImpSanAmbientalImporte")) Then _OperacionInfo.ImpSanAmbientalImporte = .Item("ImpSanAmbientalImporte")

                        If Not IsDBNull(.Item("ImpuestosLocales")) Then _OperacionInfo.ImpuestosLocales = .Item("ImpuestosLocales")

                        ' A non-NULL FechaTimbrado is assigned again here. Whenever that column
                        ' holds a value, it wins over InvoiceDate.
                        If Not IsDBNull(.Item("FechaTimbrado")) Then _OperacionInfo.FechaTimbrado = .Item("FechaTimbrado")
                        ' These three columns may be absent from a book's table, so each is read
                        ' only after checking the row's table schema. IsDraft uses the same rule
                        ' as IsCancelled, where only 1 means True.
                        If .Table.Columns.Contains("quienvende") AndAlso Not IsDBNull(.Item("quienvende")) Then _OperacionInfo.quienvende = .Item("quienvende")
                        If .Table.Columns.Contains("IDFacturaFija") AndAlso Not IsDBNull(.Item("IDFacturaFija")) Then _OperacionInfo.IDFacturaFija = .Item("IDFacturaFija")
                        If .Table.Columns.Contains("IsDraft") AndAlso Not IsDBNull(.Item("IsDraft")) Then _OperacionInfo.IsDraft = (.Item("IsDraft") = 1)


                        ' SAT export and periodicity data are copied when present. AnioSAT is
                        ' stored under the property Anio, not under a matching name.
                        If Not IsDBNull(.Item("ExportacionSAT")) Then _OperacionInfo.ExportacionSAT = .Item("ExportacionSAT")
                        If Not IsDBNull(.Item("PeriodicidadSAT")) Then _OperacionInfo.PeriodicidadSAT = .Item("PeriodicidadSAT")
                        If Not IsDBNull(.Item("AnioSAT")) Then _OperacionInfo.Anio = .Item("AnioSAT")
                        If Not IsDBNull(.Item("MesesSAT")) Then _OperacionInfo.MesesSAT = .Item("MesesSAT")
                        If Not IsDBNull(.Item("FacAtrAdquirente")) Then _OperacionInfo.FacAtrAdquirente = .Item("FacAtrAdquirente")

                        ' The detail lines are loaded last, because GetOperacionDetail receives
                        ' this header with BookId, BookName and FolioSerie already set.
                        _OperacionInfo.Detalle = GetOperacionDetail(SerieInfo, _OperacionInfo)

                    End With

                End If

            End If

            ' The result is Nothing when no header row was found, and a fully populated object
            ' otherwise.
            Return _OperacionInfo

        Catch ex As Exception

            ' Any failure reaches the caller as an exception and no partial object is returned.
            ' Causes include a missing column, a failed type conversion, or a database error.
            Throw ex

        End Try
    End Function

#End Region

#End Region
End Class
