' Writes an existing Operacion record back to storage through the single overridable Update method
' of CLS_OperacionDAO. The method flattens OperacionInfo into a list of CLS_FieldValues
' column/value pairs for the header, reading through the nested ExpedidoEn, Receptor,
' Receptor.DomicilioFical and EntregarA objects. It then builds a separate pair list for every
' entry in OperacionInfo.Detalle. Both collections go in one call to Functions.UpdateinBook,
' together with SerieInfo.BookId, OperacionInfo.Id and the class's ConnectionString. The method
' turns that call's count into either the record Id or 0, and nothing is written before that call.
Imports System.Data.OleDb
Imports System.Security
Imports System.Runtime.InteropServices
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Partial Public Class CLS_OperacionDAO
	Inherits CLS_BaseDataObject

	''' <summary>
	''' Returns OperacionInfo.Id when UpdateinBook reports a count above zero and 0 otherwise, so
	''' callers test the result against 0 rather than catching a status. SerieInfo contributes only
	''' its BookId, and every other value comes from OperacionInfo. The With blocks dereference
	''' ExpedidoEn, Receptor, Receptor.DomicilioFical, EntregarA and Detalle without checks. Each of
	''' them must therefore be non-Nothing, or a NullReferenceException is raised before anything is
	''' written. Being Overridable, a derived DAO can replace the whole mapping.
	''' </summary>
	Public Overridable Function Update(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer

		' Actualiza 
		' Los valores
		Dim fieldValuesList As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
		' Holds one inner list per detail line, in the order OperacionInfo.Detalle enumerates
		' them. With no detail lines it is passed to UpdateinBook empty rather than as Nothing.
		Dim detailValuesList As New List(Of List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues))
		' Declared once but replaced with a fresh list at the top of each loop pass, so each entry
		' in detailValuesList is a distinct object.
		Dim detailValues As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

		' Each pair names a destination column as a string, followed by the property that feeds
		' it. The column name often differs from the property name, so renaming a property does
		' not change the column, and the reverse also holds.
		With OperacionInfo
			' The ExpedidoEn address is flattened into Exp-prefixed columns, while the Receptor
			' address below uses the unprefixed names Calle, NoExterior and so on, so the two sets
			' must not be swapped.
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpedidoEn", .ExpedidoEn.Nombre))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpCalle", .ExpedidoEn.Calle))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpNoExterior", .ExpedidoEn.NoExterior))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpNoInterior", .ExpedidoEn.NoInterior))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpReferencia", .ExpedidoEn.Referencia))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpColonia", .ExpedidoEn.Colonia))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpLocalidad", .ExpedidoEn.Localidad))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpMunicipio", .ExpedidoEn.Municipio))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpEstado", .ExpedidoEn.Estado))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpPais", .ExpedidoEn.Pais))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpCodigoPostal", .ExpedidoEn.CodigoPostal))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpLugarExpedicion", .ExpedidoEn.LugarExpedicion))
			' Receptor supplies both its own fields and, through DomicilioFical, the address
			' columns. ClaveCliente and RegimenFiscalReceptor from the same object are added
			' further down, not in this block.
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RFC", .Receptor.Rfc))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreComercial", .Receptor.NombreComercial))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RazonSocial", .Receptor.RazonSocial))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Calle", .Receptor.DomicilioFical.Calle))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoExterior", .Receptor.DomicilioFical.noExterior))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoInterior", .Receptor.DomicilioFical.noInterior))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Referencia", .Receptor.DomicilioFical.Referencia))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Colonia", .Receptor.DomicilioFical.Colonia))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Localidad", .Receptor.DomicilioFical.Localidad))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Municipio", .Receptor.DomicilioFical.Municipio))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Estado", .Receptor.DomicilioFical.Estado))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Pais", .Receptor.DomicilioFical.Pais))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CodigoPostal", .Receptor.DomicilioFical.CodigoPostal))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Email", .Receptor.Email))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CondicionesPago", .CondicionesPago))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MetododePago", .MetodoPago))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FormadePago", .FormaPago))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Moneda", .Moneda))
			' Values tagged ModEnums.FieldType.Number are passed as the raw property values. In
			' the header, only TasaIva and GenNotaAnticipo are converted here before being added.
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Paridad", .Paridad, ModEnums.FieldType.Number))
			' For a Double or Decimal TasaIva, Convert.ToInt32 rounds rather than truncates, and
			' halves go to the even neighbour. For example, 16.4 becomes 16, 15.5 becomes 16 and
			' 16.5 also becomes 16, so numIVA cannot hold a fractional rate.
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("numIVA", Convert.ToInt32(.TasaIva), ModEnums.FieldType.Number))
			' Several columns take differently named properties: NodeOrden gets NumeroOrden,
			' NoControl gets NumeroControl and NoRemision gets NumeroRemision.
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NodeOrden", .NumeroOrden))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoControl", .NumeroControl))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoRemision", .NumeroRemision))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MotivoDescuento", .MotivoDescuento))
			' deDescuento receives the percentage and Descuento the amount. Both are sent as
			' given, with no check here that one matches the other against Subtotal.
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("deDescuento", .DescuentoPorciento, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descuento", .DescuentoImporte, ModEnums.FieldType.Number))
			' Totals are copied, not recomputed: TOT_Importe takes Subtotal, TotalaPagar takes
			' TotalImporte and IVACalculado takes TotalIva. OperacionInfo must therefore already
			' hold consistent figures.
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TOT_Importe", .Subtotal, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalaPagar", .TotalImporte, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IVACalculado", .TotalIva, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones", .Observaciones1))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones2", .Observaciones2))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones3", .Observaciones3))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones4", .Observaciones4))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones5", .Observaciones5))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones6", .Observaciones6))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones7", .Observaciones7))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones8", .Observaciones8))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones9", .Observaciones9))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones10", .Observaciones10))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico1", .ExtraNumerico1, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico2", .ExtraNumerico2, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico3", .ExtraNumerico3, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico4", .ExtraNumerico4, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico5", .ExtraNumerico5, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico6", .ExtraNumerico6, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico7", .ExtraNumerico7, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico8", .ExtraNumerico8, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico9", .ExtraNumerico9, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico10", .ExtraNumerico10, ModEnums.FieldType.Number))
			' Gravable0/10/15 and Iva10/15 copy the per-rate breakdown from the
			' TotalGravado0/10/15 and TotalIva10/15 properties exactly as they are held on
			' OperacionInfo.
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Gravable0", .TotalGravado0, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Gravable10", .TotalGravado10, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Gravable15", .TotalGravado15, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Iva10", .TotalIva10, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Iva15", .TotalIva15, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetencionISR", .IsrRetenido, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetencionIVA", .IvaRetenido, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ISHPorciento", .ISHPorciento, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ISHImporte", .ISHImporte, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpLocRetenidoDesc", .ImpLocRetenidoDescripcion))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpLocRetenidoTasa", .ImpLocRetenidoTasa, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpLocRetenidoImporte", .ImpLocRetenidoImporte, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpLocTrasladoDesc", .ImpLocTrasladoDescripcion))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpLocTrasladoTasa", .ImpLocTrasladoTasa, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpLocTrasladoImporte", .ImpLocTrasladoImporte, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveCliente", .Receptor.ClaveCliente))
			' Only four EntregarA values are added: NombreComercial, RazonSocial, and the Colonia
			' and Estado of its DomicilioFical. Its other address parts are not sent by this
			' method.
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarANombre", .EntregarA.NombreComercial))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarARazonSocial", .EntregarA.RazonSocial))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarAColonia", .EntregarA.DomicilioFical.Colonia))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarAEstado", .EntregarA.DomicilioFical.Estado))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumCtaPago", .NumCtaPago))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioFiscalOrig", .FolioFiscalOriginal))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SerieFolioFiscalOrig", .SerieFolioFiscalOriginal))
			' A Date left at its default holds 1/1/0001, which fails this test, so an unset
			' FechaFolioFiscalOriginal is left out of the list instead of being sent. The literal
			' #1/1/1950# is read as month/day/year regardless of culture. MontoFolioFiscalOrig,
			' just after, is added unconditionally.
			If .FechaFolioFiscalOriginal > #1/1/1950# Then
				fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaFolioFiscalOrig", .FechaFolioFiscalOriginal, ModEnums.FieldType.DateTime))
			End If
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MontoFolioFiscalOrig", .MontoFolioFiscalOriginal, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("UUIDCFDIRelacionado", .UUIDCFDIRelacionado))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoRelacionCFDIRelacionado", .TipoRelacionCFDIRelacionado))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("UsoCFDI", .UsoCFDI))
			' VB string inequality treats Nothing as equal to an empty string, so this skips
			' FolioNumber both when it is blank and when it is Nothing. The same holds for
			' FolioSerie, PDFFile, Pago and CveCtaContable below, whose columns are then absent
			' from the list rather than sent empty.
			If .FolioNumber <> "" Then
				fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioNumber", .FolioNumber))
			End If
			If .FolioSerie <> "" Then
				fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioSerie", .FolioSerie))
			End If
			' Uses the same 1950 cutoff as FechaFolioFiscalOrig. An InvoiceDate of 1/1/0001 is
			' left out of the list, while 1/2/1950 or any later date is sent as
			' FieldType.DateTime.
			If .InvoiceDate > #1/1/1950# Then
				fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("InvoiceDate", .InvoiceDate, ModEnums.FieldType.DateTime))
			End If
			If .PDFFile <> "" Then
				fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PDFFile", .PDFFile))
			End If
			If .Pago <> "" Then
				fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Pago", .Pago))
			End If
			' Unlike the nearby conditional text columns, Departamento is always added, even when
			' it is empty or Nothing.
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Departamento", .Departamento))
			If .CveCtaContable <> "" Then
				fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CveCtaContable", .CveCtaContable))
			End If
			' UUID and both cxcFolioPoliza columns are added unconditionally, so whatever
			' OperacionInfo holds, including an empty value, is handed to UpdateinBook.
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("UUID", .UUID))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("cxcFolioPoliza", .cxcFolioPoliza))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("cxcFolioPolizaCanc", .cxcFolioPolizaCanc))
			' CveCtaContablePago is the one header column given FieldType.Text explicitly. The
			' other text columns use the two-argument constructor.
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CveCtaContablePago", .CveCtaContablePago, ModEnums.FieldType.Text))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones11", .Observaciones11))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones12", .Observaciones12))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones13", .Observaciones13))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones14", .Observaciones14))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones15", .Observaciones15))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones16", .Observaciones16))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones17", .Observaciones17))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones18", .Observaciones18))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones19", .Observaciones19))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones20", .Observaciones20))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones21", .Observaciones21))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones22", .Observaciones22))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones23", .Observaciones23))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones24", .Observaciones24))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones25", .Observaciones25))
			' IIf maps the Boolean to 1 for True and 0 for False, and the result is tagged as a
			' Number. IIf returns Object and evaluates both branches, which has no side effect
			' here because both are constants.
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("GenNotaAnticipo", IIf(.GenNotaAnticipo = True, 1, 0), ModEnums.FieldType.Number))
			' EstadoPagado, IDCliente and the two ImpSanAmbiental values are passed straight
			' through as numbers with no conversion.
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstadoPagado", .EstadoPagado, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IDCliente", .IDCliente, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpSanAmbientalPorciento", .ImpSanAmbientalPorciento, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpSanAmbientalImporte", .ImpSanAmbientalImporte, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpuestosLocales", .ImpuestosLocales))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("quienvende", .quienvende))
			' Temporal beta
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IDFacturaFija", .IDFacturaFija, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PeriodicidadSAT", .PeriodicidadSAT))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MesesSAT", .MesesSAT))
			' AnioSAT is fed from the Anio property. It is the only column tagged as a number
			' among PeriodicidadSAT, MesesSAT and AnioSAT, and the first two go with the
			' two-argument constructor.
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("AnioSAT", .Anio, ModEnums.FieldType.Number))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FacAtrAdquirente", .FacAtrAdquirente))
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExportacionSAT", .ExportacionSAT))
			' RegimenFiscalReceptor is read from Receptor again, so this final header pair also
			' requires Receptor to be set.
			fieldValuesList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RegimenFiscalReceptor", .Receptor.RegimenFiscalReceptor))
		End With
		' Each detail line becomes its own list, appended in enumeration order. An empty Detalle
		' produces no rows for UpdateinBook.
		For Each detalleX As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
			'detalle

			With detalleX
				' A new list on each pass is required. Adding the same instance every time would
				' leave every entry in detailValuesList pointing at the last line's values.
				detailValues = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
				' ClaveProducto is fed from Identificacion and is the only detail column tagged
				' FieldType.Text explicitly. Codigo, on the next line, is a separate column.
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveProducto", .Identificacion, ModEnums.FieldType.Text))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Codigo", .Codigo))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Cantidad", .Cantidad, ModEnums.FieldType.Number))
				' Medida is written as the constant "Pieza" for every line, whatever the detail
				' carries. ClaveUnidad, further down, is the per-line value.
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Medida", "Pieza"))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValorUnitario", .ValorUnitario, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Importe", .Importe, ModEnums.FieldType.Number))
				' IvaPorciento is written twice, to IVA here and to IvaPorcientoDET below, so both
				' columns always hold the same rate for a line. For example, a line at 16 sends 16
				' to each.
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IVA", .IvaPorciento, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET", .Observaciones))
				' ExcluirDelCFD and ExcluirDeImpresion are stored as 1 or 0 through IIf, the same
				' way GenNotaAnticipo is handled in the header.
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExcluirDelCFD", IIf(.ExcluirDelCFD = True, 1, 0), ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExcluirDeImpresion", IIf(.ExcluirDeImpresion = True, 1, 0), ModEnums.FieldType.Number))
				' IEPS, IVA, retained IVA, retained ISR and retained IEPS each contribute an
				' amount column and a percentage column with a DET suffix. These values are copied
				' as they are, so the line's amounts must already be computed before Update is
				' called.
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsImporteDET", .IepsImporte, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsPorcentajeDET", .IepsPorcentaje, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IvaPorcientoDET", .IvaPorciento, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IvaImporteDET", .IvaImporte, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IVARetImporteDET", .IVARetImporte, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IVARetPorcentajeDET", .IVARetPorcentaje, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsrRetImporteDET", .ISRRetImporte, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsrRetPorcentajeDET", .ISRRetPorcentaje, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsRetImporteDET", .IepsRetImporte, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsRetPorcentajeDET", .IepsRetPorcentaje, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveProdServ", .ClaveProdServ))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveUnidad", .ClaveUnidad))
				' DescuentoDET carries the line's DescuentoImporte. The header Descuento column is
				' filled separately from OperacionInfo.DescuentoImporte, with no check here that
				' the lines add up to it.
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DescuentoDET", .DescuentoImporte, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET2", .Observaciones2))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET3", .Observaciones3))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET4", .Observaciones4))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET5", .Observaciones5))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET6", .Observaciones6))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET7", .Observaciones7))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET8", .Observaciones8))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET9", .Observaciones9))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET10", .Observaciones10))
				' The ten detail extras map one-to-one to ExtraNumericoDET1 through
				' ExtraNumericoDET10. The DET suffix keeps them apart from the header's
				' ExtraNumerico columns.
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET1", .ExtraNumerico1, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET2", .ExtraNumerico2, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET3", .ExtraNumerico3, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET4", .ExtraNumerico4, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET5", .ExtraNumerico5, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET6", .ExtraNumerico6, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET7", .ExtraNumerico7, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET8", .ExtraNumerico8, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET9", .ExtraNumerico9, ModEnums.FieldType.Number))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET10", .ExtraNumerico10, ModEnums.FieldType.Number))
				' TipoIVATrasladado and TipoIEPSTrasladado are sent without a FieldType, like the
				' other text-like detail columns.
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoIVATrasladado", .TipoIVATrasladado))
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoIEPSTrasladado", .TipoIEPSTrasladado))
				'Temporal beta
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DescripcionLarga", .DescripcionLarga))
				'/Temporal beta
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("GeneraISH", .GeneraISH, ModEnums.FieldType.Number))
				' ObjetoImpuesto is fed from the ObjetoImp property. GeneraISH, just above, is
				' passed as a Number without the IIf conversion used for the other flag columns.
				detailValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObjetoImpuesto", .ObjetoImp))
			End With
			' The row is appended only after all of its pairs are added, so each inner list is
			' complete when UpdateinBook receives it.
			detailValuesList.Add(detailValues)
		Next
		' Only a count above zero counts as success. With an Id of 42, a result of 1 returns 42,
		' while a result of 0 or below returns 0. IIf yields an Object that is converted to
		' Integer on return, and any exception from UpdateinBook is not caught here.
		Return IIf(LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(SerieInfo.BookId, fieldValuesList, detailValuesList, OperacionInfo.Id, ConnectionString) > 0, OperacionInfo.Id, 0)

	End Function
End Class
