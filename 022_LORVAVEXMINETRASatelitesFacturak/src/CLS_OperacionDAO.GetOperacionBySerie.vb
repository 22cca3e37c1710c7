' Loads one operation's header row from a per-book table and turns it into a new CLS_OperacionInfo
' with its tax-document type and line items attached. CLS_MAESTRA first maps the series' BookId to
' a header table name. That table is then queried by document number, and the first matching row
' is copied field by field, with defaults or skipped assignments where a column holds DBNull. Two
' further lookups follow on the same connection string: CLS_TipoComprobanteBAL resolves the
' document type, and GetOperacionDetail loads the items. When no row matches, the function returns
' Nothing.
Imports System.Data.OleDb
Imports LORVAVEX.MINETRA.Drivers.Procnasa
Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region " OBTIENE LA OPERACION "
    ''' <summary>
    ''' Only OperacionInfo.Id is read from the second argument, and the result is always a freshly
    ''' built object or Nothing. SerieInfo supplies BookId for the table lookup, Serie for
    ''' FolioSerie, and OperationType for the document type.
    ''' </summary>
    Public Function GetOperacion(SerieInfo As CLS_SerieInfo, _
                               OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Try
            Dim _operacionInfo As CLS_OperacionInfo = Nothing
            ' The master object is used only to turn SerieInfo.BookId into the header table name.
            ' Its connection string has to be set from this DAO before GetHeaderTableName is
            ' called.
            Dim objMaestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            objMaestra.ConnectionString = Me.ConnectionString()
            Dim strDbName As String
            strDbName = objMaestra.GetHeaderTableName(SerieInfo.BookId)
            Dim strSQL As String
            ' The num_doc>0 condition means an Id of zero or below never matches a row. For
            ' example, Id = 0 produces an empty table and the function returns Nothing. Every
            ' column read below without a Columns.Contains check must exist in the resolved table;
            ' otherwise DataRow indexing throws ArgumentException and the whole load fails.
            strSQL = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", strDbName, OperacionInfo.Id)
            Dim dtOpeacion As DataTable
            ' The query runs through the inherited ExecuteDatatable with no parameters or extra
            ' options. All of its text, including the Id, is built by String.Format above.
            dtOpeacion = Me.ExecuteDatatable(strSQL, Nothing, Nothing)
            ' A Nothing table and an empty table both fall through to Return with _operacionInfo
            ' still Nothing, so callers must check for Nothing.
            If Not dtOpeacion Is Nothing Then
                If dtOpeacion.Rows.Count > 0 Then
                    Dim dr As DataRow
                    ' Only the first row is used. If more than one row shared the same num_doc,
                    ' the rest would be ignored.
                    dr = dtOpeacion.Rows(0)
                    _operacionInfo = New CLS_OperacionInfo
                    _operacionInfo.Id = dr("num_doc")
                    _operacionInfo.FechaFactura = dr("fha_alta")
                    _operacionInfo.FormaPago = IIf(Not IsDBNull(dr("FormaDePago").ToString), dr("FormaDePago").ToString, ".")
                    _operacionInfo.CondicionesPago = IIf(Not IsDBNull(dr("CondicionesPago").ToString), dr("CondicionesPago").ToString, ".")
                    _operacionInfo.MotivoDescuento = IIf(Not IsDBNull(dr("MotivoDescuento").ToString), dr("MotivoDescuento").ToString, ".")
                    _operacionInfo.MetodoPago = IIf(Not IsDBNull(dr("MetodoDePago").ToString), dr("MetodoDePago").ToString, ".")
                    _operacionInfo.NumeroOrden = IIf(Not IsDBNull(dr("NoDeOrden").ToString), dr("NoDeOrden").ToString, "0")

                    ' DBNull.ToString returns an empty string, so a null Moneda becomes "" rather
                    ' than throwing. The same holds for every other ToString.Trim read in this
                    ' method.
                    _operacionInfo.Moneda = dr("Moneda").ToString.Trim
                    ' IIf evaluates both branches before choosing, so dr("Paridad") is always
                    ' read. A null Paridad yields 0.0, and the Object result is converted when
                    ' assigned to the property.
                    _operacionInfo.Paridad = IIf(Not IsDBNull(dr("Paridad")), dr("Paridad"), 0.0)

                    ' A null issuing-address column becomes a single space " ", not an empty
                    ' string. Code that tests these fields for emptiness will therefore see a
                    ' space.
                    _operacionInfo.ExpedidoEn.Nombre = IIf(Not IsDBNull((dr("ExpedidoEn"))), dr("ExpedidoEn").ToString, " ")
                    _operacionInfo.ExpedidoEn.Calle = IIf(Not IsDBNull((dr("ExpCalle"))), dr("ExpCalle").ToString, " ")
                    _operacionInfo.ExpedidoEn.NoExterior = IIf(Not IsDBNull((dr("ExpNoExterior"))), dr("ExpNoExterior").ToString, " ")
                    _operacionInfo.ExpedidoEn.NoInterior = IIf(Not IsDBNull((dr("ExpNoInterior"))), dr("ExpNoInterior").ToString, " ")
                    _operacionInfo.ExpedidoEn.Referencia = IIf(Not IsDBNull((dr("ExpReferencia"))), dr("ExpReferencia").ToString, " ")
                    _operacionInfo.ExpedidoEn.Colonia = IIf(Not IsDBNull((dr("ExpColonia"))), dr("ExpColonia").ToString, " ")
                    _operacionInfo.ExpedidoEn.Localidad = IIf(Not IsDBNull((dr("ExpLocalidad"))), dr("ExpLocalidad").ToString, " ")
                    _operacionInfo.ExpedidoEn.Municipio = IIf(Not IsDBNull((dr("ExpMunicipio"))), dr("ExpMunicipio").ToString, " ")
                    _operacionInfo.ExpedidoEn.Estado = IIf(Not IsDBNull((dr("ExpEstado"))), dr("ExpEstado").ToString, " ")
                    _operacionInfo.ExpedidoEn.Pais = IIf(Not IsDBNull((dr("ExpPais"))), dr("ExpPais").ToString, " ")
                    _operacionInfo.ExpedidoEn.CodigoPostal = IIf(Not IsDBNull((dr("ExpCodigoPostal"))), dr("ExpCodigoPostal").ToString, " ")
                    _operacionInfo.ExpedidoEn.LugarExpedicion = IIf(Not IsDBNull((dr("ExpLugarExpedicion"))), dr("ExpLugarExpedicion").ToString, " ")

                    ' ClaveCliente is trimmed and has no explicit null branch, so a null key
                    ' becomes "".
                    _operacionInfo.Receptor.ClaveCliente = dr("ClaveCliente").ToString.Trim
                    _operacionInfo.Receptor.Rfc = IIf(Not IsDBNull((dr("RFC"))), dr("RFC").ToString, " ")
                    _operacionInfo.Receptor.NombreComercial = IIf(Not IsDBNull((dr("NombreComercial"))), dr("NombreComercial").ToString, " ")
                    _operacionInfo.Receptor.RazonSocial = IIf(Not IsDBNull((dr("RazonSocial"))), dr("RazonSocial").ToString, " ")
                    '::: Domicilio Fiscal del Cliente
                    _operacionInfo.Receptor.DomicilioFical.Calle = IIf(Not IsDBNull((dr("Calle"))), dr("Calle").ToString, " ")
                    _operacionInfo.Receptor.DomicilioFical.noExterior = IIf(Not IsDBNull((dr("noExterior"))), dr("noExterior").ToString, " ")
                    _operacionInfo.Receptor.DomicilioFical.noInterior = IIf(Not IsDBNull((dr("noInterior"))), dr("noInterior").ToString, " ")
                    _operacionInfo.Receptor.DomicilioFical.Referencia = IIf(Not IsDBNull((dr("Referencia"))), dr("Referencia").ToString, " ")
                    _operacionInfo.Receptor.DomicilioFical.Colonia = IIf(Not IsDBNull((dr("Colonia"))), dr("Colonia").ToString, " ")
                    _operacionInfo.Receptor.DomicilioFical.Localidad = IIf(Not IsDBNull((dr("Localidad"))), dr("Localidad").ToString, " ")
                    _operacionInfo.Receptor.DomicilioFical.Municipio = IIf(Not IsDBNull((dr("Municipio"))), dr("Municipio").ToString, " ")
                    _operacionInfo.Receptor.DomicilioFical.Estado = IIf(Not IsDBNull((dr("Estado"))), dr("Estado").ToString, " ")
                    _operacionInfo.Receptor.DomicilioFical.Pais = IIf(Not IsDBNull((dr("Pais"))), dr("Pais").ToString, " ")
                    _operacionInfo.Receptor.DomicilioFical.CodigoPostal = IIf(Not IsDBNull((dr("CodigoPostal"))), dr("CodigoPostal").ToString, " ")
                    ' Unlike the address fields, a null Email defaults to an empty string, not a
                    ' space.
                    _operacionInfo.Receptor.Email = IIf(Not IsDBNull((dr("Email"))), dr("Email").ToString, "")

                    ' Each monetary total and rate defaults to 0.0 when its column is null. A null
                    ' TotalAPagar, for instance, loads as TotalImporte = 0.
                    _operacionInfo.Subtotal = IIf(Not IsDBNull(dr("TOT_importe")), dr("TOT_importe"), 0.0)
                    _operacionInfo.DescuentoImporte = IIf(Not IsDBNull(dr("Descuento")), dr("Descuento"), 0.0)
                    _operacionInfo.TasaIva = IIf(Not IsDBNull(dr("numIVA")), dr("numIVA"), 0.0)
                    _operacionInfo.TotalIva = IIf(Not IsDBNull(dr("IvaCalculado")), dr("IvaCalculado"), 0.0)
                    _operacionInfo.TotalImporte = IIf(Not IsDBNull(dr("TotalAPagar")), dr("TotalAPagar"), 0.0)
                    _operacionInfo.IsrRetenido = IIf(Not IsDBNull(dr("RetencionISR")), dr("RetencionISR"), 0.0)
                    _operacionInfo.IvaRetenido = IIf(Not IsDBNull(dr("RetencionIVA")), dr("RetencionIVA"), 0.0)

                    ' From here on, many fields are assigned only when the column is non-null.
                    ' Otherwise they keep whatever value the new CLS_OperacionInfo started with,
                    ' rather than getting an explicit default.
                    If Not IsDBNull(dr("ISHPorciento")) Then _operacionInfo.ISHPorciento = dr("ISHPorciento")
                    If Not IsDBNull(dr("ISHImporte")) Then _operacionInfo.ISHImporte = dr("ISHImporte")

                    If Not IsDBNull(dr("ImpLocRetenidoDesc")) Then _operacionInfo.ImpLocRetenidoDescripcion = dr("ImpLocRetenidoDesc")
                    If Not IsDBNull(dr("ImpLocRetenidoTasa")) Then _operacionInfo.ImpLocRetenidoTasa = dr("ImpLocRetenidoTasa")
                    If Not IsDBNull(dr("ImpLocRetenidoImporte")) Then _operacionInfo.ImpLocRetenidoImporte = dr("ImpLocRetenidoImporte")
                    If Not IsDBNull(dr("ImpLocTrasladoDesc")) Then _operacionInfo.ImpLocTrasladoDescripcion = dr("ImpLocTrasladoDesc")
                    If Not IsDBNull(dr("ImpLocTrasladoTasa")) Then _operacionInfo.ImpLocTrasladoTasa = dr("ImpLocTrasladoTasa")
                    If Not IsDBNull(dr("ImpLocTrasladoImporte")) Then _operacionInfo.ImpLocTrasladoImporte = dr("ImpLocTrasladoImporte")

                    ' A null IsGenerated is treated as not generated.
                    _operacionInfo.IsGenerated = IIf(Not IsDBNull(dr("IsGenerated")), dr("IsGenerated"), False)

                    _operacionInfo.NumeroControl = IIf(Not IsDBNull((dr("NoControl"))), dr("NoControl").ToString, " ")
                    _operacionInfo.NumCtaPago = dr("NumCtaPago").ToString.Trim
                    _operacionInfo.FolioFiscalOriginal = dr("FolioFiscalOrig").ToString.Trim
                    _operacionInfo.SerieFolioFiscalOriginal = dr("SerieFolioFiscalOrig").ToString.Trim
                    ' The original-folio date and amount are left untouched when null, while the
                    ' related text fields above become "" through ToString.
                    If Not IsDBNull(dr("FechaFolioFiscalOrig")) Then _operacionInfo.FechaFolioFiscalOriginal = dr("FechaFolioFiscalOrig")
                    If Not IsDBNull(dr("MontoFolioFiscalOrig")) Then _operacionInfo.MontoFolioFiscalOriginal = dr("MontoFolioFiscalOrig")
                    ' The series letter is taken from the SerieInfo passed in, not from the row,
                    ' so the caller's series determines FolioSerie.
                    _operacionInfo.FolioSerie = SerieInfo.Serie
                    _operacionInfo.FolioNumber = dr("FolioNumber").ToString.Trim
                    ' A folio number that is null, empty or only spaces is stored as "0". For
                    ' example, "   " trims to "" and becomes "0".
                    If String.IsNullOrEmpty(_operacionInfo.FolioNumber) Then
                        _operacionInfo.FolioNumber = "0"
                    End If
                    _operacionInfo.BookId = SerieInfo.BookId
                    ' BookName stores the resolved header table name, not a display name.
                    _operacionInfo.BookName = strDbName
                    '-- Asignamos el Tipo de Comprobante
                    Dim objTipoCFDI As New CLS_TipoComprobanteBAL
                    objTipoCFDI.ConnectionString = Me.ConnectionString
                    ' The document type depends only on SerieInfo.OperationType, not on any column
                    ' in the row. This costs one extra lookup per loaded operation.
                    _operacionInfo.TipoComprobante = objTipoCFDI.GetTipoComprobante(SerieInfo.OperationType)

                    ' Campos extras configurables de la TC-1000
                    If Not IsDBNull(dr("Departamento")) Then _operacionInfo.Departamento = dr("Departamento")
                    If Not IsDBNull(dr("CveCtaContable")) Then _operacionInfo.CveCtaContable = dr("CveCtaContable")
                    If Not IsDBNull(dr("Observaciones")) Then _operacionInfo.Observaciones1 = dr("Observaciones")
                    If Not IsDBNull(dr("Observaciones2")) Then _operacionInfo.Observaciones2 = dr("Observaciones2")
                    If Not IsDBNull(dr("Observaciones3")) Then _operacionInfo.Observaciones3 = dr("Observaciones3")
                    If Not IsDBNull(dr("Observaciones4")) Then _operacionInfo.Observaciones4 = dr("Observaciones4")
                    If Not IsDBNull(dr("Observaciones5")) Then _operacionInfo.Observaciones5 = dr("Observaciones5")
                    If Not IsDBNull(dr("Observaciones6")) Then _operacionInfo.Observaciones6 = dr("Observaciones6")
                    If Not IsDBNull(dr("Observaciones7")) Then _operacionInfo.Observaciones7 = dr("Observaciones7")
                    If Not IsDBNull(dr("Observaciones8")) Then _operacionInfo.Observaciones8 = dr("Observaciones8")
                    If Not IsDBNull(dr("Observaciones9")) Then _operacionInfo.Observaciones9 = dr("Observaciones9")
                    If Not IsDBNull(dr("Observaciones10")) Then _operacionInfo.Observaciones10 = dr("Observaciones10")
                    If Not IsDBNull(dr("ExtraNumerico1")) Then _operacionInfo.ExtraNumerico1 = dr("ExtraNumerico1")
                    If Not IsDBNull(dr("ExtraNumerico2")) Then _operacionInfo.ExtraNumerico2 = dr("ExtraNumerico2")
                    If Not IsDBNull(dr("ExtraNumerico3")) Then _operacionInfo.ExtraNumerico3 = dr("ExtraNumerico3")
                    If Not IsDBNull(dr("ExtraNumerico4")) Then _operacionInfo.ExtraNumerico4 = dr("ExtraNumerico4")
                    If Not IsDBNull(dr("ExtraNumerico5")) Then _operacionInfo.ExtraNumerico5 = dr("ExtraNumerico5")
                    If Not IsDBNull(dr("ExtraNumerico6")) Then _operacionInfo.ExtraNumerico6 = dr("ExtraNumerico6")
                    If Not IsDBNull(dr("ExtraNumerico7")) Then _operacionInfo.ExtraNumerico7 = dr("ExtraNumerico7")
                    If Not IsDBNull(dr("ExtraNumerico8")) Then _operacionInfo.ExtraNumerico8 = dr("ExtraNumerico8")
                    If Not IsDBNull(dr("ExtraNumerico9")) Then _operacionInfo.ExtraNumerico9 = dr("ExtraNumerico9")
                    If Not IsDBNull(dr("ExtraNumerico10")) Then _operacionInfo.ExtraNumerico10 = dr("ExtraNumerico10")

                    '::: Complemento Origen/Sustitucion
                    If Not IsDBNull(dr("TipoRelacionCFDIRelacionado")) Then _operacionInfo.TipoRelacionCFDIRelacionado = dr("TipoRelacionCFDIRelacionado")
                    If Not IsDBNull(dr("UUIDCFDIRelacionado")) Then _operacionInfo.UUIDCFDIRelacionado = dr("UUIDCFDIRelacionado")

                    If Not IsDBNull(dr("ResidenciaFiscal")) Then _operacionInfo.ResidenciaFiscal = dr("ResidenciaFiscal")
                    If Not IsDBNull(dr("NumRegIdTrib")) Then _operacionInfo.NumRegIdTrib = dr("NumRegIdTrib")

                    If Not IsDBNull(dr("UsoCFDI")) Then _operacionInfo.UsoCFDI = dr("UsoCFDI")

                    ' Folio Fiscal
                    _operacionInfo.UUID = dr("UUID").ToString.Trim

                    ' Actualizamos los datos de la Póliza de Ingresos
                    _operacionInfo.cxcFolioPoliza = dr("cxcFolioPoliza").ToString.Trim

                    ' Póliza del Pago
                    _operacionInfo.CveCtaContablePago = dr("CveCtaContablePago").ToString.Trim

                    ' Propina
                    If Not IsDBNull(dr("Propina")) Then _operacionInfo.Propina = dr("Propina")

                    ' Gran Total
                    If dtOpeacion.Columns.Contains("GranTotal") Then
                        ' GranTotal is read only when the table has that column, so header tables
                        ' without it still load. GranTotal then keeps its initial value.
                        If Not IsDBNull(dr("GranTotal")) Then _operacionInfo.GranTotal = dr("GranTotal")
                    End If

                    '::: Actualizando el Entregar A:
                    If Not IsDBNull(dr("EntregarAClave")) Then _operacionInfo.EntregarA.ClaveCliente = (dr("EntregarAClave"))
                    If Not IsDBNull(dr("EntregarANombre")) Then _operacionInfo.EntregarA.NombreComercial = (dr("EntregarANombre"))
                    If Not IsDBNull(dr("EntregarARazonSocial")) Then _operacionInfo.EntregarA.RazonSocial = (dr("EntregarARazonSocial"))

                    ' Only the colonia and estado parts of the delivery address are loaded; its
                    ' other address fields are not set here.
                    If Not IsDBNull(dr("EntregarAColonia")) Then _operacionInfo.EntregarA.DomicilioFical.Colonia = (dr("EntregarAColonia"))
                    If Not IsDBNull(dr("EntregarAEstado")) Then _operacionInfo.EntregarA.DomicilioFical.Estado = (dr("EntregarAEstado"))

                    If Not IsDBNull(dr("NoRemision")) Then _operacionInfo.NumeroRemision = (dr("NoRemision"))

                    If Not IsDBNull(dr("Observaciones11")) Then _operacionInfo.Observaciones11 = dr("Observaciones11")
                    If Not IsDBNull(dr("Observaciones12")) Then _operacionInfo.Observaciones12 = dr("Observaciones12")
                    If Not IsDBNull(dr("Observaciones13")) Then _operacionInfo.Observaciones13 = dr("Observaciones13")
                    If Not IsDBNull(dr("Observaciones14")) Then _operacionInfo.Observaciones14 = dr("Observaciones14")
                    If Not IsDBNull(dr("Observaciones15")) Then _operacionInfo.Observaciones15 = dr("Observaciones15")

                    ' Identifica si se abrira en modo Cancelar, para poder llenar el motivo de la cancelación y la fecha
                    If Not IsDBNull(dr("IsCancelled")) Then
                        ' The flag is True only when the stored value equals 1. Any other number,
                        ' such as 0 or 2, gives False. The comparison on an Object value relies on
                        ' late binding.
                        _operacionInfo.IsCancelled = If(dr("IsCancelled") = 1, True, False)
                    End If

                    _operacionInfo.cxcFolioPoliza = dr("cxcFolioPoliza").ToString.Trim
                    ' The cancellation voucher folio is trimmed, and a null value becomes "", the
                    ' same as the income voucher folio.
                    _operacionInfo.cxcFolioPolizaCanc = dr("cxcFolioPolizaCanc").ToString.Trim

                    ' Si se Generó Nota de Anticipo
                    If Not IsDBNull(dr("GenNotaAnticipo")) Then
                        ' GenNotaAnticipo follows the same rule: 1 gives True, and any other
                        ' non-null value gives False.
                        _operacionInfo.GenNotaAnticipo = If(dr("GenNotaAnticipo") = 1, True, False)
                    End If
                    ' Estado Pagado (1-Pagada | 0-No pagada)
                    If Not IsDBNull(dr("EstadoPagado")) Then
                        ' EstadoPagado is copied as stored, with no mapping to a Boolean, so the
                        ' property receives the raw column value.
                        _operacionInfo.EstadoPagado = dr("EstadoPagado")
                    End If
                    '::: Clave del Cliente
                    If Not IsDBNull(dr("IDCliente")) Then
                        _operacionInfo.IDCliente = dr("IDCliente")
                    End If

                    If Not IsDBNull(dr("ImpSanAmbientalPorciento")) Then _operacionInfo.ImpSanAmbientalPorciento = dr("ImpSanAmbientalPorciento")
                    If Not IsDBNull(dr("ImpSanAmbientalImporte")) Then _operacionInfo.ImpSanAmbientalImporte = dr("ImpSanAmbientalImporte")

                    ' Impuestos Locales
                    If Not IsDBNull(dr("ImpuestosLocales")) Then
                        _operacionInfo.ImpuestosLocales = dr("ImpuestosLocales")
                    End If

                    ' Fecha de Timbrado
                    If Not IsDBNull(dr("FechaTimbrado")) Then
                        _operacionInfo.FechaTimbrado = dr("FechaTimbrado")
                    End If

                    ' --<<<DATOS EXTRAS PARA EL CFDI>>>--
                    ' Nombre del Vendedor
                    If dr.Table.Columns.Contains("quienvende") Then
                        ' quienvende, IDFacturaFija and IsDraft are each guarded by a
                        ' column-existence check, like GranTotal. dr.Table is the same table that
                        ' was queried above.
                        If Not IsDBNull(dr("quienvende")) Then
                            _operacionInfo.quienvende = dr("quienvende")
                        End If
                    End If

                    ' ID de Factura Fija
                    If dr.Table.Columns.Contains("IDFacturaFija") Then
                        If Not IsDBNull(dr("IDFacturaFija")) Then
                            ' CInt rounds fractional values to the nearest even integer, so 2.5
                            ' becomes 2 and 3.5 becomes 4. A value outside the Integer range
                            ' throws.
                            _operacionInfo.IDFacturaFija = CInt(dr("IDFacturaFija"))
                        End If
                    End If

                    ' Documento en Borrador
                    If dr.Table.Columns.Contains("IsDraft") Then
                        If Not IsDBNull(dr("IsDraft")) Then
                            ' A draft is recognised only by the value 1. A null or missing IsDraft
                            ' column leaves IsDraft at its initial value.
                            _operacionInfo.IsDraft = If(dr("IsDraft") = 1, True, False)
                        End If
                    End If

                    ' Complementos de Exportación
                    If Not IsDBNull(dr("ExportacionSAT")) Then _operacionInfo.ExportacionSAT = dr("ExportacionSAT")

                    ' Complemento Global
                    If Not IsDBNull(dr("PeriodicidadSAT")) Then _operacionInfo.PeriodicidadSAT = dr("PeriodicidadSAT")
                    ' The global-complement period fields are set only when present, independently
                    ' of one another, so a row may carry PeriodicidadSAT without Anio or MesesSAT.
                    If Not IsDBNull(dr("Anio")) Then _operacionInfo.Anio = dr("Anio")
                    If Not IsDBNull(dr("MesesSAT")) Then _operacionInfo.MesesSAT = dr("MesesSAT")

                    '::: Complemento Facturacion a Terceros
                    If Not IsDBNull(dr("FacAtrAdquirente")) Then _operacionInfo.FacAtrAdquirente = dr("FacAtrAdquirente")

                    '::: Obtenemos los Items de la Operación
                    _operacionInfo.Detalle = Me.GetOperacionDetail(SerieInfo, _operacionInfo)
                End If
            End If
            ' Line items are attached only when a header row was found, through GetOperacionDetail
            ' using the populated object. The returned object therefore already includes its
            ' detail.
            Return _operacionInfo
        Catch ex As Exception
            ' Any failure from the query, a missing column, a conversion or the nested lookups is
            ' rethrown to the caller. Because it uses Throw ex, the reported stack trace starts at
            ' this line.
            Throw ex
        End Try
    End Function
#End Region

End Class
