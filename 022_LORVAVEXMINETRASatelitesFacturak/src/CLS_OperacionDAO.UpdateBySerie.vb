' Collects the header fields of one invoice operation and the fields of each of its detail lines
' as name/value pairs, then sends them in a single call to the book update routine. The header
' pairs go into one flat list. Each detail line gets its own list, and those lists are gathered in
' order into a list of lists. The book is chosen by the series' BookId and the row by the
' operation's Id. A field's type is given only when it is numeric, a date or a string to be
' encrypted; every other field uses the constructor overload without a type.
#Region "Imports"

Imports System.Xml.Serialization
Imports LORVAVEX.CFDLib
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.XMLLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BaseModules
Imports LORVAVEX.DB

#End Region

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region "Metodos Generador"

    ''' <summary>
    ''' Updates an existing operation and its detail lines in the book of the given series. Returns
    ''' the operation's Id when the update reports at least one affected row, and 0 otherwise.
    ''' Nothing is validated before the call. The nested objects ExpedidoEn, Receptor,
    ''' Receptor.DomicilioFical, EntregarA and Detalle are dereferenced directly, so each must be
    ''' set on OperacionInfo.
    ''' </summary>
    Public Overridable Function Update(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer

        ' Receives the count returned by UpdateinBook. It is only compared against zero to pick
        ' the return value.
        Dim Result As Integer

        'FacturasLibro TABLA NORMAL

        Dim lstCampos As New List(Of CLS_FieldValues)
        ' Holds the field list of the detail line being built. It is reassigned to a new list on
        ' each pass of the detail loop.
        Dim lstItems As List(Of CLS_FieldValues)
        ' One inner list per detail line, in the same order as OperacionInfo.Detalle. This is
        ' passed to UpdateinBook as the detail set.
        Dim lstDETCampos As List(Of List(Of CLS_FieldValues))

        ' Header block. Most string and numeric fields are added unconditionally, so a blank or
        ' zero on OperacionInfo is sent as a blank or zero value. The conditional adds further
        ' down are the exceptions.
        With OperacionInfo


            ' Issuing-location address. These columns carry an "Exp" prefix, which keeps them
            ' apart from the receiver's address columns added below under unprefixed names such as
            ' Calle and Colonia.
            lstCampos.Add(New CLS_FieldValues("ExpedidoEn", .ExpedidoEn.Nombre))
            lstCampos.Add(New CLS_FieldValues("ExpCalle", .ExpedidoEn.Calle))
            lstCampos.Add(New CLS_FieldValues("ExpNoExterior", .ExpedidoEn.NoExterior))
            lstCampos.Add(New CLS_FieldValues("ExpNoInterior", .ExpedidoEn.NoInterior))
            lstCampos.Add(New CLS_FieldValues("ExpReferencia", .ExpedidoEn.Referencia))
            lstCampos.Add(New CLS_FieldValues("ExpColonia", .ExpedidoEn.Colonia))
            lstCampos.Add(New CLS_FieldValues("ExpLocalidad", .ExpedidoEn.Localidad))
            lstCampos.Add(New CLS_FieldValues("ExpMunicipio", .ExpedidoEn.Municipio))
            lstCampos.Add(New CLS_FieldValues("ExpEstado", .ExpedidoEn.Estado))
            lstCampos.Add(New CLS_FieldValues("ExpPais", .ExpedidoEn.Pais))
            lstCampos.Add(New CLS_FieldValues("ExpCodigoPostal", .ExpedidoEn.CodigoPostal))
            lstCampos.Add(New CLS_FieldValues("ExpLugarExpedicion", .ExpedidoEn.LugarExpedicion))
            ' Receiver identity and fiscal address. The column names here have no prefix, so
            ' Calle, NoExterior and the others refer to the receiver and not to the issuing
            ' location.
            lstCampos.Add(New CLS_FieldValues("RFC", .Receptor.Rfc))
            lstCampos.Add(New CLS_FieldValues("NombreComercial", .Receptor.NombreComercial))
            lstCampos.Add(New CLS_FieldValues("RazonSocial", .Receptor.RazonSocial))
            lstCampos.Add(New CLS_FieldValues("Calle", .Receptor.DomicilioFical.Calle))
            lstCampos.Add(New CLS_FieldValues("NoExterior", .Receptor.DomicilioFical.noExterior))
            lstCampos.Add(New CLS_FieldValues("NoInterior", .Receptor.DomicilioFical.noInterior))
            lstCampos.Add(New CLS_FieldValues("Referencia", .Receptor.DomicilioFical.Referencia))
            lstCampos.Add(New CLS_FieldValues("Colonia", .Receptor.DomicilioFical.Colonia))
            lstCampos.Add(New CLS_FieldValues("Localidad", .Receptor.DomicilioFical.Localidad))
            lstCampos.Add(New CLS_FieldValues("Municipio", .Receptor.DomicilioFical.Municipio))
            lstCampos.Add(New CLS_FieldValues("Estado", .Receptor.DomicilioFical.Estado))
            lstCampos.Add(New CLS_FieldValues("Pais", .Receptor.DomicilioFical.Pais))
            lstCampos.Add(New CLS_FieldValues("CodigoPostal", .Receptor.DomicilioFical.CodigoPostal))
            lstCampos.Add(New CLS_FieldValues("Email", .Receptor.Email))
            lstCampos.Add(New CLS_FieldValues("CondicionesPago", .CondicionesPago))
            lstCampos.Add(New CLS_FieldValues("MetododePago", .MetodoPago))
            lstCampos.Add(New CLS_FieldValues("FormadePago", .FormaPago))
            lstCampos.Add(New CLS_FieldValues("Moneda", .Moneda))
            ' Tagged Numeric, like the other amount and rate fields, so it goes through the
            ' numeric field type rather than the string default.
            lstCampos.Add(New CLS_FieldValues("Paridad", .Paridad, FieldType.Numeric))
            ' The IVA rate is truncated to a whole number before storage. If TasaIva is a Decimal
            ' or Double, Convert.ToInt32 rounds half to even: 16.4 gives 16, 15.5 gives 16 and
            ' 16.5 also gives 16. A fractional rate therefore cannot round-trip through numIVA.
            lstCampos.Add(New CLS_FieldValues("numIVA", Convert.ToInt32(.TasaIva), FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("NodeOrden", .NumeroOrden))
            lstCampos.Add(New CLS_FieldValues("NoControl", .NumeroControl))
            lstCampos.Add(New CLS_FieldValues("NoRemision", .NumeroRemision))

            ' Discount reason, discount percentage, discount amount and the document totals.
            ' Subtotal maps to TOT_Importe, TotalImporte to TotalaPagar and TotalIva to
            ' IVACalculado.
            lstCampos.Add(New CLS_FieldValues("MotivoDescuento", .MotivoDescuento))
            lstCampos.Add(New CLS_FieldValues("deDescuento", .DescuentoPorciento, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("Descuento", .DescuentoImporte, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("TOT_Importe", .Subtotal, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("TotalaPagar", .TotalImporte, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("IVACalculado", .TotalIva, FieldType.Numeric))

            ' Observaciones1 is stored under the column name without a number ("Observaciones"),
            ' while Observaciones2 through Observaciones10 keep their number.
            lstCampos.Add(New CLS_FieldValues("Observaciones", .Observaciones1))
            lstCampos.Add(New CLS_FieldValues("Observaciones2", .Observaciones2))
            lstCampos.Add(New CLS_FieldValues("Observaciones3", .Observaciones3))
            lstCampos.Add(New CLS_FieldValues("Observaciones4", .Observaciones4))
            lstCampos.Add(New CLS_FieldValues("Observaciones5", .Observaciones5))
            lstCampos.Add(New CLS_FieldValues("Observaciones6", .Observaciones6))
            lstCampos.Add(New CLS_FieldValues("Observaciones7", .Observaciones7))
            lstCampos.Add(New CLS_FieldValues("Observaciones8", .Observaciones8))
            lstCampos.Add(New CLS_FieldValues("Observaciones9", .Observaciones9))
            lstCampos.Add(New CLS_FieldValues("Observaciones10", .Observaciones10))

            ' Ten free numeric header fields, mapped one to one onto ExtraNumerico1 through
            ' ExtraNumerico10.
            lstCampos.Add(New CLS_FieldValues("ExtraNumerico1", .ExtraNumerico1, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("ExtraNumerico2", .ExtraNumerico2, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("ExtraNumerico3", .ExtraNumerico3, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("ExtraNumerico4", .ExtraNumerico4, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("ExtraNumerico5", .ExtraNumerico5, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("ExtraNumerico6", .ExtraNumerico6, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("ExtraNumerico7", .ExtraNumerico7, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("ExtraNumerico8", .ExtraNumerico8, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("ExtraNumerico9", .ExtraNumerico9, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("ExtraNumerico10", .ExtraNumerico10, FieldType.Numeric))

            ' Taxable bases at 0, 10 and 15 percent, followed by the IVA amounts at 10 and 15
            ' percent. There is no Iva0 column.
            lstCampos.Add(New CLS_FieldValues("Gravable0", .TotalGravado0, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("Gravable10", .TotalGravado10, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("Gravable15", .TotalGravado15, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("Iva10", .TotalIva10, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("Iva15", .TotalIva15, FieldType.Numeric))


            ' Withheld ISR and IVA, the ISH rate and amount, and the description, rate and amount
            ' of one local withheld tax and one local transferred tax.
            lstCampos.Add(New CLS_FieldValues("RetencionISR", .IsrRetenido, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("RetencionIVA", .IvaRetenido, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("ISHPorciento", .ISHPorciento, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("ISHImporte", .ISHImporte, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("ImpLocRetenidoDesc", .ImpLocRetenidoDescripcion))
            lstCampos.Add(New CLS_FieldValues("ImpLocRetenidoTasa", .ImpLocRetenidoTasa, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("ImpLocRetenidoImporte", .ImpLocRetenidoImporte, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("ImpLocTrasladoDesc", .ImpLocTrasladoDescripcion))
            lstCampos.Add(New CLS_FieldValues("ImpLocTrasladoTasa", .ImpLocTrasladoTasa, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("ImpLocTrasladoImporte", .ImpLocTrasladoImporte, FieldType.Numeric))

            ' Of the delivery party, only the trade name, legal name, colonia and state are
            ' stored. Its other address parts are not sent.
            lstCampos.Add(New CLS_FieldValues("ClaveCliente", .Receptor.ClaveCliente))
            lstCampos.Add(New CLS_FieldValues("EntregarANombre", .EntregarA.NombreComercial))
            lstCampos.Add(New CLS_FieldValues("EntregarARazonSocial", .EntregarA.RazonSocial))
            lstCampos.Add(New CLS_FieldValues("EntregarAColonia", .EntregarA.DomicilioFical.Colonia))
            lstCampos.Add(New CLS_FieldValues("EntregarAEstado", .EntregarA.DomicilioFical.Estado))

            ' Account number and data of the original fiscal folio, followed by foreign tax ID,
            ' fiscal residence and related CFDI fields.
            lstCampos.Add(New CLS_FieldValues("NumCtaPago", .NumCtaPago))
            lstCampos.Add(New CLS_FieldValues("FolioFiscalOrig", .FolioFiscalOriginal))
            lstCampos.Add(New CLS_FieldValues("SerieFolioFiscalOrig", .SerieFolioFiscalOriginal))
            ' The date is added only when it falls after 1 January 1950. An unset Date
            ' (Date.MinValue, 1 January 0001) fails this test, so FechaFolioFiscalOrig is left out
            ' of the field list instead of being sent as year 1.
            If .FechaFolioFiscalOriginal > New Date(1950, 1, 1) Then lstCampos.Add(New CLS_FieldValues("FechaFolioFiscalOrig", .FechaFolioFiscalOriginal, FieldType.DateTime))
            lstCampos.Add(New CLS_FieldValues("MontoFolioFiscalOrig", .MontoFolioFiscalOriginal, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib))
            lstCampos.Add(New CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal))
            lstCampos.Add(New CLS_FieldValues("UUIDCFDIRelacionado", .UUIDCFDIRelacionado))
            lstCampos.Add(New CLS_FieldValues("TipoRelacionCFDIRelacionado", .TipoRelacionCFDIRelacionado))
            lstCampos.Add(New CLS_FieldValues("UsoCFDI", .UsoCFDI))

            ' FolioNumber and FolioSerie are added only when non-empty. A Nothing or "" value
            ' leaves the column out of the list rather than sending a blank.
            If Not String.IsNullOrEmpty(.FolioNumber) Then lstCampos.Add(New CLS_FieldValues("FolioNumber", .FolioNumber))
            If Not String.IsNullOrEmpty(.FolioSerie) Then lstCampos.Add(New CLS_FieldValues("FolioSerie", .FolioSerie))
            ' Same 1950 cutoff as FechaFolioFiscalOrig. A default InvoiceDate is omitted from the
            ' list.
            If .InvoiceDate > New Date(1950, 1, 1) Then lstCampos.Add(New CLS_FieldValues("InvoiceDate", .InvoiceDate, FieldType.DateTime))

            ' PDFFile and Pago are skipped when Nothing or "". Departamento on the next line, by
            ' contrast, is always sent, even when blank.
            If Not String.IsNullOrEmpty(.PDFFile) Then lstCampos.Add(New CLS_FieldValues("PDFFile", .PDFFile))
            If Not String.IsNullOrEmpty(.Pago) Then lstCampos.Add(New CLS_FieldValues("Pago", .Pago))
            lstCampos.Add(New CLS_FieldValues("Departamento", .Departamento))

            ' CveCtaContable is sent only when non-empty. UUID and the two cxc folio fields that
            ' follow are always sent.
            If Not String.IsNullOrEmpty(.CveCtaContable) Then lstCampos.Add(New CLS_FieldValues("CveCtaContable", .CveCtaContable))
            lstCampos.Add(New CLS_FieldValues("UUID", .UUID))
            lstCampos.Add(New CLS_FieldValues("cxcFolioPoliza", .cxcFolioPoliza))
            lstCampos.Add(New CLS_FieldValues("cxcFolioPolizaCanc", .cxcFolioPolizaCanc))

            ' The payment account key uses FieldType.StringEncrypt. It is the only header field
            ' carrying that type.
            lstCampos.Add(New CLS_FieldValues("CveCtaContablePago", .CveCtaContablePago, FieldType.StringEncrypt))


            ' Observaciones11 through Observaciones25 keep their number in the column name, unlike
            ' Observaciones1.
            lstCampos.Add(New CLS_FieldValues("Observaciones11", .Observaciones11))
            lstCampos.Add(New CLS_FieldValues("Observaciones12", .Observaciones12))
            lstCampos.Add(New CLS_FieldValues("Observaciones13", .Observaciones13))
            lstCampos.Add(New CLS_FieldValues("Observaciones14", .Observaciones14))
            lstCampos.Add(New CLS_FieldValues("Observaciones15", .Observaciones15))
            lstCampos.Add(New CLS_FieldValues("Observaciones16", .Observaciones16))
            lstCampos.Add(New CLS_FieldValues("Observaciones17", .Observaciones17))
            lstCampos.Add(New CLS_FieldValues("Observaciones18", .Observaciones18))
            lstCampos.Add(New CLS_FieldValues("Observaciones19", .Observaciones19))
            lstCampos.Add(New CLS_FieldValues("Observaciones20", .Observaciones20))
            lstCampos.Add(New CLS_FieldValues("Observaciones21", .Observaciones21))
            lstCampos.Add(New CLS_FieldValues("Observaciones22", .Observaciones22))
            lstCampos.Add(New CLS_FieldValues("Observaciones23", .Observaciones23))
            lstCampos.Add(New CLS_FieldValues("Observaciones24", .Observaciones24))
            lstCampos.Add(New CLS_FieldValues("Observaciones25", .Observaciones25))
            ' The Boolean is stored as 1 or 0 under a Numeric type. IIf returns Object, and both
            ' branches are plain constants here.
            lstCampos.Add(New CLS_FieldValues("GenNotaAnticipo", IIf(.GenNotaAnticipo, 1, 0), FieldType.Numeric))

            ' Paid status, client ID and the environmental tax rate and amount are sent as
            ' numbers. ImpuestosLocales is sent as a string.
            lstCampos.Add(New CLS_FieldValues("EstadoPagado", .EstadoPagado, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("IDCliente", .IDCliente, FieldType.Numeric))

            lstCampos.Add(New CLS_FieldValues("ImpSanAmbientalPorciento", .ImpSanAmbientalPorciento, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("ImpSanAmbientalImporte", .ImpSanAmbientalImporte, FieldType.Numeric))
            lstCampos.Add(New CLS_FieldValues("ImpuestosLocales", .ImpuestosLocales))

            ' Seller, fixed-invoice ID and the SAT periodicity, months and year follow. Only
            ' IDFacturaFija and Anio are typed Numeric.
            lstCampos.Add(New CLS_FieldValues("quienvende", .quienvende))

            lstCampos.Add(New CLS_FieldValues("IDFacturaFija", .IDFacturaFija, FieldType.Numeric))

            lstCampos.Add(New CLS_FieldValues("PeriodicidadSAT", .PeriodicidadSAT))
            lstCampos.Add(New CLS_FieldValues("MesesSAT", .MesesSAT))
            lstCampos.Add(New CLS_FieldValues("Anio", .Anio, FieldType.Numeric))

            ' Last two header fields, both sent with the default string type.
            lstCampos.Add(New CLS_FieldValues("FacAtrAdquirente", .FacAtrAdquirente))
            lstCampos.Add(New CLS_FieldValues("ExportacionSAT", .ExportacionSAT))

        End With

        'FACTURAS DETALLE
        lstDETCampos = New List(Of List(Of CLS_FieldValues))
        ' Builds one field list per detail line in collection order. An empty Detalle leaves
        ' lstDETCampos empty, and UpdateinBook is still called with the header fields.
        For Each OperacionDetalleInfo As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
            ' A new list is required on each pass. lstDETCampos stores references to these lists,
            ' so reusing one list would make every entry point to the fields of the last line.
            lstItems = New List(Of CLS_FieldValues)
            With OperacionDetalleInfo

                ' The line's Identificacion is stored encrypted under the column name
                ' ClaveProducto. Codigo, on the next line, is stored as a plain string.
                lstItems.Add(New CLS_FieldValues("ClaveProducto", .Identificacion, FieldType.StringEncrypt))
                lstItems.Add(New CLS_FieldValues("Codigo", .Codigo))
                lstItems.Add(New CLS_FieldValues("Cantidad", .Cantidad, FieldType.Numeric))
                ' The unit is always the literal "Pieza", whatever the detail line holds. The SAT
                ' unit key goes separately into ClaveUnidad below.
                lstItems.Add(New CLS_FieldValues("Medida", "Pieza"))
                lstItems.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                lstItems.Add(New CLS_FieldValues("ValorUnitario", .ValorUnitario, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("Importe", .Importe, FieldType.Numeric))
                ' IvaPorciento is written here as IVA and again further down as IvaPorcientoDET,
                ' so both columns always receive the same value.
                lstItems.Add(New CLS_FieldValues("IVA", .IvaPorciento, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("ObservacionesDET", .Observaciones))
                ' The two exclusion flags are turned from Boolean into 1 or 0, the same way as
                ' GenNotaAnticipo in the header.
                lstItems.Add(New CLS_FieldValues("ExcluirDelCFD", IIf(.ExcluirDelCFD, 1, 0), FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("ExcluirDeImpresion", IIf(.ExcluirDeImpresion, 1, 0), FieldType.Numeric))
                ' Per-line IEPS, IVA, withheld IVA, withheld ISR and withheld IEPS, each given as
                ' an amount followed by its percentage.
                lstItems.Add(New CLS_FieldValues("IepsImporteDET", .IepsImporte, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("IepsPorcentajeDET", .IepsPorcentaje, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("IvaPorcientoDET", .IvaPorciento, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("IvaImporteDET", .IvaImporte, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("IVARetImporteDET", .IVARetImporte, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("IVARetPorcentajeDET", .IVARetPorcentaje, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("IsrRetImporteDET", .ISRRetImporte, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("IsrRetPorcentajeDET", .ISRRetPorcentaje, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("IepsRetImporteDET", .IepsRetImporte, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("IepsRetPorcentajeDET", .IepsRetPorcentaje, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("ClaveProdServ", .ClaveProdServ))
                lstItems.Add(New CLS_FieldValues("ClaveUnidad", .ClaveUnidad))
                ' The line's discount amount is stored as DescuentoDET, separate from the header
                ' Descuento.
                lstItems.Add(New CLS_FieldValues("DescuentoDET", .DescuentoImporte, FieldType.Numeric))
                ' ObservacionesDET2 through ObservacionesDET10 follow. The line's first
                ' observation was already stored as ObservacionesDET.
                lstItems.Add(New CLS_FieldValues("ObservacionesDET2", .Observaciones2))
                lstItems.Add(New CLS_FieldValues("ObservacionesDET3", .Observaciones3))
                lstItems.Add(New CLS_FieldValues("ObservacionesDET4", .Observaciones4))
                lstItems.Add(New CLS_FieldValues("ObservacionesDET5", .Observaciones5))
                lstItems.Add(New CLS_FieldValues("ObservacionesDET6", .Observaciones6))
                lstItems.Add(New CLS_FieldValues("ObservacionesDET7", .Observaciones7))
                lstItems.Add(New CLS_FieldValues("ObservacionesDET8", .Observaciones8))
                lstItems.Add(New CLS_FieldValues("ObservacionesDET9", .Observaciones9))
                lstItems.Add(New CLS_FieldValues("ObservacionesDET10", .Observaciones10))
                ' Ten free numeric line fields, mapped one to one onto ExtraNumericoDET1 through
                ' ExtraNumericoDET10.
                lstItems.Add(New CLS_FieldValues("ExtraNumericoDET1", .ExtraNumerico1, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("ExtraNumericoDET2", .ExtraNumerico2, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("ExtraNumericoDET3", .ExtraNumerico3, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("ExtraNumericoDET4", .ExtraNumerico4, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("ExtraNumericoDET5", .ExtraNumerico5, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("ExtraNumericoDET6", .ExtraNumerico6, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("ExtraNumericoDET7", .ExtraNumerico7, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("ExtraNumericoDET8", .ExtraNumerico8, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("ExtraNumericoDET9", .ExtraNumerico9, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("ExtraNumericoDET10", .ExtraNumerico10, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("TipoIVATrasladado", .TipoIVATrasladado))
                lstItems.Add(New CLS_FieldValues("TipoIEPSTrasladado", .TipoIEPSTrasladado))
                lstItems.Add(New CLS_FieldValues("DescripcionLarga", .DescripcionLarga))
                ' GeneraISH is sent typed Numeric. ObjetoImp is stored under the column name
                ' ObjetoImpuesto.
                lstItems.Add(New CLS_FieldValues("GeneraISH", .GeneraISH, FieldType.Numeric))
                lstItems.Add(New CLS_FieldValues("ObjetoImpuesto", .ObjetoImp))

            End With

            ' Appends the finished line, which keeps each detail's position the same as in
            ' OperacionInfo.Detalle.
            lstDETCampos.Add(lstItems)

        Next

        ' A single call writes the header fields and all detail lists to the book of the series,
        ' targeting the row by OperacionInfo.Id on the object's ConnectionString. The affected
        ' count it returns decides the result.
        Result = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(SerieInfo.BookId, lstCampos, lstDETCampos, OperacionInfo.Id, ConnectionString)

        ' Maps the count to an Id. For example, with Result 1 and Id 42 the method returns 42, and
        ' with Result 0 it returns 0. The Object from IIf is converted back to Integer on return.
        ' An operation whose Id is 0 gives the same value on success as on failure.
        Return IIf(Result > 0, OperacionInfo.Id, 0)
    End Function

#End Region


End Class
