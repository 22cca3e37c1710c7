' Copies one operation and its detail lines into field/value lists and stores them through the
' shared book routine. The header list pairs each column name with the value text and a FieldType.
' Each entry in OperacionInfo.Detalle becomes its own row list, and those rows are kept in the
' same order as the collection. Both lists go to Functions.InsertinBook together with the series'
' BookId and the inherited ConnectionString, and that call's Integer result is what Insert
' returns. Any exception, whether raised while the lists are built or inside InsertinBook, goes
' back to the caller.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports FieldType = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType

Partial Public Class CLS_OperacionDAO
	Inherits CLS_BaseDataObject

#Region "Methods"

#Region "Insert Methods"

	''' <summary>
	''' Inserta los datos de la Operación.
	''' </summary>
	''' <param name="OperacionInfo">Estructura con los datos de la Operación.</param>
	''' <returns>El identificador de la Operación.</returns>
	Public Overridable Function Insert(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer
		' Holds the Integer that InsertinBook returns. It stays at its default of 0 until that
		' call completes, and it is only returned after a successful call, because the Catch block
		' rethrows.
		Dim l_FolioComprobanteBookId As Integer

		' Nothing is sent anywhere until both lists are fully built. A failure while reading
		' OperacionInfo therefore stops the method before InsertinBook is reached.
		Try
			' Header columns, in the order they are added. The column name strings here must match
			' the book's field names exactly, and they often differ from the property names, such
			' as TOT_Importe for Subtotal.
			Dim l_FieldsValues As New List(Of CLS_FieldValues)
			' Declared once but given a new instance for every detail line inside the loop below.
			Dim l_DetRowValues As List(Of CLS_FieldValues)

			' Configura los Campos y valores a insertar
			With OperacionInfo
				' ExpedidoEn, Receptor, Receptor.DomicilioFical, EntregarA and
				' EntregarA.DomicilioFical are dereferenced with no check. Each of them must be
				' set, or a NullReferenceException is raised and rethrown.
				l_FieldsValues.Add(New CLS_FieldValues("ExpedidoEn", .ExpedidoEn.Nombre, FieldType.Text))
				' The receptor Id is converted with CStr but tagged as Text, so it is handed over
				' as a string value.
				l_FieldsValues.Add(New CLS_FieldValues("IdEmpresa", CStr(.Receptor.Id), FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("RFC", .Receptor.Rfc, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("NombreComercial", .Receptor.NombreComercial, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("RazonSocial", .Receptor.RazonSocial, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Calle", .Receptor.DomicilioFical.Calle, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("NoExterior", .Receptor.DomicilioFical.noExterior, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("NoInterior", .Receptor.DomicilioFical.noInterior, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Referencia", .Receptor.DomicilioFical.Referencia, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Colonia", .Receptor.DomicilioFical.Colonia, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Localidad", .Receptor.DomicilioFical.Localidad, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Municipio", .Receptor.DomicilioFical.Municipio, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Estado", .Receptor.DomicilioFical.Estado, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Pais", .Receptor.DomicilioFical.Pais, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("CodigoPostal", .Receptor.DomicilioFical.CodigoPostal, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Email", .Receptor.Email, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("CondicionesPago", .CondicionesPago, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("MetododePago", .MetodoPago, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("FormadePago", .FormaPago, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Moneda", .Moneda, FieldType.Text))
				' Numeric values are turned into strings with CStr, which formats using the
				' current culture. The FieldType tag is what marks the value as numeric for
				' InsertinBook.
				l_FieldsValues.Add(New CLS_FieldValues("Paridad", CStr(.Paridad), FieldType.Numeric))
				' If TasaIva holds a fractional number, Convert.ToInt32 rounds it to the nearest
				' integer and sends ties to the even value. For example, 15.5 gives "16" and 16.5
				' also gives "16".
				l_FieldsValues.Add(New CLS_FieldValues("numIVA", CStr(Convert.ToInt32(.TasaIva)), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("NodeOrden", .NumeroOrden, FieldType.Text))
				' Trim runs before the empty test, so a value of only spaces is treated as empty
				' and the NoControl column is left out. NumeroControl itself must not be Nothing,
				' because Trim is called on it directly.
				If Not String.IsNullOrEmpty(.NumeroControl.Trim) Then
					l_FieldsValues.Add(New CLS_FieldValues("NoControl", .NumeroControl.Trim, FieldType.Text))
				End If
				' NumeroRemision goes through CStr but is sent as Text, not Numeric.
				l_FieldsValues.Add(New CLS_FieldValues("NoRemision", CStr(.NumeroRemision), FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("MotivoDescuento", .MotivoDescuento, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("deDescuento", CStr(.DescuentoPorciento), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("Descuento", CStr(.DescuentoImporte), FieldType.Numeric))
				' The three total columns are named differently from their sources. Subtotal feeds
				' TOT_Importe, TotalImporte feeds TotalaPagar, and TotalIva feeds IVACalculado.
				l_FieldsValues.Add(New CLS_FieldValues("TOT_Importe", CStr(.Subtotal), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("TotalaPagar", CStr(.TotalImporte), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("IVACalculado", CStr(.TotalIva), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("ExpCalle", .ExpedidoEn.Calle, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("ExpNoExterior", .ExpedidoEn.NoExterior, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("ExpNoInterior", .ExpedidoEn.NoInterior, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("ExpReferencia", .ExpedidoEn.Referencia, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("ExpColonia", .ExpedidoEn.Colonia, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("ExpLocalidad", .ExpedidoEn.Localidad, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("ExpMunicipio", .ExpedidoEn.Municipio, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("ExpEstado", .ExpedidoEn.Estado, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("ExpPais", .ExpedidoEn.Pais, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("ExpCodigoPostal", .ExpedidoEn.CodigoPostal, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("ExpLugarExpedicion", .ExpedidoEn.LugarExpedicion, FieldType.Text))
				' Observaciones1 is written to the column named Observaciones with no suffix.
				' Observaciones2 through Observaciones10 keep their numbers.
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones", .Observaciones1, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones2", .Observaciones2, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones3", .Observaciones3, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones4", .Observaciones4, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones5", .Observaciones5, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones6", .Observaciones6, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones7", .Observaciones7, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones8", .Observaciones8, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones9", .Observaciones9, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones10", .Observaciones10, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("ExtraNumerico1", CStr(.ExtraNumerico1), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("ExtraNumerico2", CStr(.ExtraNumerico2), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("ExtraNumerico3", CStr(.ExtraNumerico3), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("ExtraNumerico4", CStr(.ExtraNumerico4), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("ExtraNumerico5", CStr(.ExtraNumerico5), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("ExtraNumerico6", CStr(.ExtraNumerico6), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("ExtraNumerico7", CStr(.ExtraNumerico7), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("ExtraNumerico8", CStr(.ExtraNumerico8), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("ExtraNumerico9", CStr(.ExtraNumerico9), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("ExtraNumerico10", CStr(.ExtraNumerico10), FieldType.Numeric))
				' The taxable bases at rates 0, 10 and 15 and the VAT amounts at 10 and 15 are
				' copied as given. No total is recalculated or cross-checked here.
				l_FieldsValues.Add(New CLS_FieldValues("Gravable0", CStr(.TotalGravado0), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("Gravable10", CStr(.TotalGravado10), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("Gravable15", CStr(.TotalGravado15), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("Iva10", CStr(.TotalIva10), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("Iva15", CStr(.TotalIva15), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("IepsImporte", CStr(.IepsImporte), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("IepsPorcentaje", CStr(.IepsPorciento), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("RetencionISR", CStr(.IsrRetenido), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("RetencionIVA", CStr(.IvaRetenido), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("ISHPorciento", CStr(.ISHPorciento), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("ISHImporte", CStr(.ISHImporte), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("ImpLocRetenidoDesc", .ImpLocRetenidoDescripcion, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("ImpLocRetenidoTasa", CStr(.ImpLocRetenidoTasa), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("ImpLocRetenidoImporte", CStr(.ImpLocRetenidoImporte), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("ImpLocTrasladoDesc", .ImpLocTrasladoDescripcion, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("ImpLocTrasladoTasa", CStr(.ImpLocTrasladoTasa), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("ImpLocTrasladoImporte", CStr(.ImpLocTrasladoImporte), FieldType.Numeric))
				' Only four EntregarA values are sent: trade name, legal name, Colonia and Estado.
				' The rest of that address is not part of the header.
				l_FieldsValues.Add(New CLS_FieldValues("ClaveCliente", .Receptor.ClaveCliente, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("EntregarANombre", .EntregarA.NombreComercial, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("EntregarARazonSocial", .EntregarA.RazonSocial, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("EntregarAColonia", .EntregarA.DomicilioFical.Colonia, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("EntregarAEstado", .EntregarA.DomicilioFical.Estado, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("NumCtaPago", .NumCtaPago, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("FolioFiscalOrig", .FolioFiscalOriginal, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("SerieFolioFiscalOrig", .SerieFolioFiscalOriginal, FieldType.Text))
				' A date is added only when it is later than 1 January 1950. A DateTime left at
				' its default of 1/1/0001 fails the test, so the column is omitted instead of
				' receiving that value. The same rule applies to FechaTimbrado and InvoiceDate.
				If .FechaFolioFiscalOriginal > #1/1/1950# Then l_FieldsValues.Add(New CLS_FieldValues("FechaFolioFiscalOrig", CStr(.FechaFolioFiscalOriginal), FieldType.DateTime))
				l_FieldsValues.Add(New CLS_FieldValues("MontoFolioFiscalOrig", CStr(.MontoFolioFiscalOriginal), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("Version", .Version, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("UUIDCFDIRelacionado", .UUIDCFDIRelacionado, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("TipoRelacionCFDIRelacionado", .TipoRelacionCFDIRelacionado, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("UsoCFDI", .UsoCFDI, FieldType.Text))

				' Same cutoff as FechaFolioFiscalOrig. For example, a FechaTimbrado of 31/12/1949
				' is also dropped from the list.
				If .FechaTimbrado > #1/1/1950# Then l_FieldsValues.Add(New CLS_FieldValues("FechaTimbrado", CStr(.FechaTimbrado), FieldType.DateTime))
				l_FieldsValues.Add(New CLS_FieldValues("ComprobanteBookId", CStr(.CfdBookId), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("ComprobanteId", CStr(.CfdId), FieldType.Numeric))
				' IIf returns an Object holding 1 or 0, so CStr gives "1" or "0". A True
				' IsGenerated is therefore stored as "1". GenNotaAnticipo and the two detail
				' exclusion flags follow the same pattern.
				l_FieldsValues.Add(New CLS_FieldValues("IsGenerated", CStr(IIf(.IsGenerated, 1, 0)), FieldType.Numeric))
				' Unlike most text fields, which are added even when empty, FolioNumber,
				' FolioSerie, PDFFile, Pago and CveCtaContable are left out when Nothing or "".
				' For those five, an empty value means "no column", not "blank column".
				If Not String.IsNullOrEmpty(.FolioNumber) Then l_FieldsValues.Add(New CLS_FieldValues("FolioNumber", .FolioNumber, FieldType.Text))
				If Not String.IsNullOrEmpty(.FolioSerie) Then l_FieldsValues.Add(New CLS_FieldValues("FolioSerie", .FolioSerie, FieldType.Text))
				If .InvoiceDate > #1/1/1950# Then l_FieldsValues.Add(New CLS_FieldValues("InvoiceDate", CStr(.InvoiceDate), FieldType.DateTime))
				If Not String.IsNullOrEmpty(.PDFFile) Then l_FieldsValues.Add(New CLS_FieldValues("PDFFile", .PDFFile, FieldType.Text))
				If Not String.IsNullOrEmpty(.Pago) Then l_FieldsValues.Add(New CLS_FieldValues("Pago", .Pago, FieldType.Text))
				' Departamento is always added, even when it is empty or Nothing.
				l_FieldsValues.Add(New CLS_FieldValues("Departamento", .Departamento, FieldType.Text))
				If Not String.IsNullOrEmpty(.CveCtaContable) Then l_FieldsValues.Add(New CLS_FieldValues("CveCtaContable", .CveCtaContable, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("UUID", .UUID, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("cxcFolioPoliza", .cxcFolioPoliza, FieldType.Text))
				' CveCtaContablePago is the only header value passed without CStr, and the only
				' one tagged FieldType.Int32.
				l_FieldsValues.Add(New CLS_FieldValues("CveCtaContablePago", .CveCtaContablePago, FieldType.Int32))
				l_FieldsValues.Add(New CLS_FieldValues("cxcFolioPolizaCanc", .cxcFolioPolizaCanc, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones11", .Observaciones11, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones12", .Observaciones12, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones13", .Observaciones13, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones14", .Observaciones14, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones15", .Observaciones15, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones16", .Observaciones16, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones17", .Observaciones17, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones18", .Observaciones18, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones19", .Observaciones19, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones20", .Observaciones20, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones21", .Observaciones21, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones22", .Observaciones22, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones23", .Observaciones23, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones24", .Observaciones24, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("Observaciones25", .Observaciones25, FieldType.Text))
				' GenNotaAnticipo is stored as "1" or "0" through the same IIf and CStr step as
				' IsGenerated.
				l_FieldsValues.Add(New CLS_FieldValues("GenNotaAnticipo", CStr(IIf(.GenNotaAnticipo, 1, 0)), FieldType.Numeric))
				' EstadoPagado and IDCliente are copied through CStr with no mapping applied here.
				l_FieldsValues.Add(New CLS_FieldValues("EstadoPagado", CStr(.EstadoPagado), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("IDCliente", CStr(.IDCliente), FieldType.Numeric))

				' The environmental-tax percent and amount go out as numbers. ImpuestosLocales, by
				' contrast, is passed as text exactly as it stands.
				l_FieldsValues.Add(New CLS_FieldValues("ImpSanAmbientalPorciento", CStr(.ImpSanAmbientalPorciento), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("ImpSanAmbientalImporte", CStr(.ImpSanAmbientalImporte), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("ImpuestosLocales", .ImpuestosLocales, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("quienvende", .quienvende, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("IDFacturaFija", CStr(.IDFacturaFija), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("PeriodicidadSAT", .PeriodicidadSAT, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("MesesSAT", .MesesSAT, FieldType.Text))
				' The Anio property feeds the column named AnioSAT.
				l_FieldsValues.Add(New CLS_FieldValues("AnioSAT", CStr(.Anio), FieldType.Numeric))
				l_FieldsValues.Add(New CLS_FieldValues("FacAtrAdquirente", .FacAtrAdquirente, FieldType.Text))
				l_FieldsValues.Add(New CLS_FieldValues("ExportacionSAT", .ExportacionSAT, FieldType.Text))
				' The regime comes from Receptor, not from OperacionInfo itself. It is the last
				' header field added before the detail rows are built.
				l_FieldsValues.Add(New CLS_FieldValues("RegimenFiscalReceptor", .Receptor.RegimenFiscalReceptor, FieldType.Text))
			End With

			' One inner list per detail line. If Detalle is empty, this outer list stays empty and
			' is still passed to InsertinBook. Detalle itself must not be Nothing, since For Each
			' reads it directly.
			Dim l_DetValues As New List(Of List(Of CLS_FieldValues))

			' Rows are appended in the order Detalle enumerates them. Each row depends only on its
			' own detail object.
			For Each l_OpeDetallInfo As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
				' A new list is needed for each row because l_DetValues stores a reference to it.
				' If one list were reused and cleared, every stored row would end up showing the
				' last line's values.
				l_DetRowValues = New List(Of CLS_FieldValues)
				With l_OpeDetallInfo
					' Identificacion is passed without CStr and tagged Int32, which is the same
					' handling CveCtaContablePago gets in the header.
					l_DetRowValues.Add(New CLS_FieldValues("ClaveProducto", .Identificacion, FieldType.Int32))
					l_DetRowValues.Add(New CLS_FieldValues("Codigo", .Codigo, FieldType.Text))
					' Cantidad, ValorUnitario and Importe are taken as given. The Importe is not
					' recalculated from quantity times unit value here.
					l_DetRowValues.Add(New CLS_FieldValues("Cantidad", CStr(.Cantidad), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("Medida", .Unidades, FieldType.Text))
					l_DetRowValues.Add(New CLS_FieldValues("Descripcion", .Descripcion, FieldType.Text))
					l_DetRowValues.Add(New CLS_FieldValues("ValorUnitario", CStr(.ValorUnitario), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("Importe", CStr(.Importe), FieldType.Numeric))
					' IvaPorciento is written twice, to IVA here and to IvaPorcientoDET further
					' down. If the source changes, both entries need updating.
					l_DetRowValues.Add(New CLS_FieldValues("IVA", CStr(.IvaPorciento), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("ObservacionesDET", .Observaciones, FieldType.Text))
					' Both exclusion flags become "1" for True and "0" for False.
					l_DetRowValues.Add(New CLS_FieldValues("ExcluirDelCFD", CStr(IIf(.ExcluirDelCFD, 1, 0)), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("ExcluirDeImpresion", CStr(IIf(.ExcluirDeImpresion, 1, 0)), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("Pedimento", .Pedimento, FieldType.Text))
					' The pedimento date is sent as Text, not DateTime, so the 1950 cutoff used
					' for header dates does not apply to it.
					l_DetRowValues.Add(New CLS_FieldValues("FhaPedimento", .FhaPedimento, FieldType.Text))
					l_DetRowValues.Add(New CLS_FieldValues("Aduana", .AduanaPedimento, FieldType.Text))

					l_DetRowValues.Add(New CLS_FieldValues("CuentaPredial", .CuentaPredial, FieldType.Text))
					' DescuentoImporte feeds two columns, CantDstoDet here and DescuentoDET below.
					' In the same way, IvaImporte feeds both CantIVADet and IvaImporteDET.
					l_DetRowValues.Add(New CLS_FieldValues("PorcDstoDet", CStr(.DescuentoPorciento), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("CantDstoDet", CStr(.DescuentoImporte), FieldType.Numeric))

					l_DetRowValues.Add(New CLS_FieldValues("CantIVADet", CStr(.IvaImporte), FieldType.Numeric))

					' The IEPS amount and rate are carried per line, separately from the header's
					' IepsImporte and IepsPorciento.
					l_DetRowValues.Add(New CLS_FieldValues("IepsImporteDET", CStr(.IepsImporte), FieldType.Numeric))          'Se agrega el ieps por renglon de detalle
					l_DetRowValues.Add(New CLS_FieldValues("IepsPorcentajeDET", CStr(.IepsPorcentaje), FieldType.Numeric))

					l_DetRowValues.Add(New CLS_FieldValues("IvaPorcientoDET", CStr(.IvaPorciento), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("IvaImporteDET", CStr(.IvaImporte), FieldType.Numeric))
					' The withheld VAT, ISR and IEPS amounts and rates are copied straight from
					' the detail object, with no reconciliation against the header's RetencionISR
					' and RetencionIVA.
					l_DetRowValues.Add(New CLS_FieldValues("IVARetImporteDET", CStr(.IVARetImporte), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("IVARetPorcentajeDET", CStr(.IVARetPorcentaje), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("IsrRetImporteDET", CStr(.ISRRetImporte), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("IsrRetPorcentajeDET", CStr(.ISRRetPorcentaje), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("IepsRetImporteDET", CStr(.IepsRetImporte), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("IepsRetPorcentajeDET", CStr(.IepsRetPorcentaje), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("ClaveProdServ", .ClaveProdServ, FieldType.Text))
					l_DetRowValues.Add(New CLS_FieldValues("ClaveUnidad", .ClaveUnidad, FieldType.Text))
					l_DetRowValues.Add(New CLS_FieldValues("DescuentoDET", CStr(.DescuentoImporte), FieldType.Numeric))
					' The detail's Observaciones maps to ObservacionesDET, and Observaciones2
					' through Observaciones10 map to the numbered DET columns.
					l_DetRowValues.Add(New CLS_FieldValues("ObservacionesDET2", .Observaciones2, FieldType.Text))
					l_DetRowValues.Add(New CLS_FieldValues("ObservacionesDET3", .Observaciones3, FieldType.Text))
					l_DetRowValues.Add(New CLS_FieldValues("ObservacionesDET4", .Observaciones4, FieldType.Text))
					l_DetRowValues.Add(New CLS_FieldValues("ObservacionesDET5", .Observaciones5, FieldType.Text))
					l_DetRowValues.Add(New CLS_FieldValues("ObservacionesDET6", .Observaciones6, FieldType.Text))
					l_DetRowValues.Add(New CLS_FieldValues("ObservacionesDET7", .Observaciones7, FieldType.Text))
					l_DetRowValues.Add(New CLS_FieldValues("ObservacionesDET8", .Observaciones8, FieldType.Text))
					l_DetRowValues.Add(New CLS_FieldValues("ObservacionesDET9", .Observaciones9, FieldType.Text))
					l_DetRowValues.Add(New CLS_FieldValues("ObservacionesDET10", .Observaciones10, FieldType.Text))
					' The ten extra numeric detail fields keep their numbers, with DET inserted
					' before the digit.
					l_DetRowValues.Add(New CLS_FieldValues("ExtraNumericoDET1", CStr(.ExtraNumerico1), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("ExtraNumericoDET2", CStr(.ExtraNumerico2), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("ExtraNumericoDET3", CStr(.ExtraNumerico3), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("ExtraNumericoDET4", CStr(.ExtraNumerico4), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("ExtraNumericoDET5", CStr(.ExtraNumerico5), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("ExtraNumericoDET6", CStr(.ExtraNumerico6), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("ExtraNumericoDET7", CStr(.ExtraNumerico7), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("ExtraNumericoDET8", CStr(.ExtraNumerico8), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("ExtraNumericoDET9", CStr(.ExtraNumerico9), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("ExtraNumericoDET10", CStr(.ExtraNumerico10), FieldType.Numeric))
					' The transferred VAT and IEPS type codes are passed as text, exactly as they
					' are held.
					l_DetRowValues.Add(New CLS_FieldValues("TipoIVATrasladado", .TipoIVATrasladado, FieldType.Text))
					l_DetRowValues.Add(New CLS_FieldValues("TipoIEPSTrasladado", .TipoIEPSTrasladado, FieldType.Text))

					' BaseGravada is stored as given, not derived from Importe or the discount
					' here.
					l_DetRowValues.Add(New CLS_FieldValues("BaseGravada", CStr(.BaseGravada), FieldType.Numeric))

					l_DetRowValues.Add(New CLS_FieldValues("DescripcionLarga", .DescripcionLarga, FieldType.Text))          'Se agrega Descripcion Larga.

					' GeneraISH goes through CStr and is tagged Numeric. ObjetoImp then feeds the
					' column named ObjetoImpuesto.
					l_DetRowValues.Add(New CLS_FieldValues("GeneraISH", CStr(.GeneraISH), FieldType.Numeric))
					l_DetRowValues.Add(New CLS_FieldValues("ObjetoImpuesto", .ObjetoImp, FieldType.Text))

				End With

				' The row is added only after all of its fields are present. The next line's row
				' then gets a fresh list.
				l_DetValues.Add(l_DetRowValues)
			Next

			' Inserta los datos de la Operación.
			l_FolioComprobanteBookId = Functions.InsertinBook(SerieInfo.BookId, l_FieldsValues, l_DetValues, ConnectionString)
		Catch exc As Exception
			' The exception is rethrown with its original type. Callers see the failure from
			' building the lists or from InsertinBook, and they get no partial identifier.
			Throw exc
		End Try

		' The value returned is whatever InsertinBook produced for this book, field list and row
		' list.
		Return l_FolioComprobanteBookId
	End Function

#End Region


#End Region
End Class
