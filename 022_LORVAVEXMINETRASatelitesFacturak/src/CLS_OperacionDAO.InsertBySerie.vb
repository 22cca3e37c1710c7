' Flattens one operation, meaning a header plus its detail lines, into named field/value lists and
' stores it in the book that belongs to a series. Insert maps the header properties of
' OperacionInfo into a single list of CLS_FieldValues. These cover the receptor, the place of
' issue, delivery, taxes, credit-note data and linking data, and numeric and date columns are
' tagged with ModEnums.FieldType. Each entry of OperacionInfo.Detalle becomes its own field list,
' and these lists are kept in input order as a list of rows. Both structures go to
' Functions.InsertinBook in a single call, together with the series' BookId and ConnectionString,
' and the Integer it returns is passed back unchanged. A few header columns are sent only when
' their value is present, so the set of header columns can differ from one call to the next.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' SerieInfo is read only for its BookId, so no other series property affects the insert.
    ''' OperacionInfo and its nested Receptor, Receptor.DomicilioFical, ExpedidoEn, EntregarA and
    ''' EntregarA.DomicilioFical objects must all be non-Nothing, because their members are read
    ''' without checks. A missing one raises an exception before InsertinBook is reached, so nothing
    ''' is inserted.
    ''' </summary>
    Public Overridable Function Insert(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            ' NdeCampos holds the header columns and NdeRegistros holds one column list per detail
            ' line. Both are filled completely before the single insert call at the end.
            Dim NdeCampos As New List(Of CLS_FieldValues), NdeRegistros As New List(Of List(Of CLS_FieldValues))
            With OperacionInfo
                ' The place of issue contributes only its Nombre here. Its address parts are
                ' written further down in the Exp-prefixed columns.
                NdeCampos.Add(New CLS_FieldValues("ExpedidoEn", .ExpedidoEn.Nombre))
                ' The receptor's Id goes to IdEmpresa, while the IDCliente column further down is
                ' read from the operation itself, so this method does not keep the two in step.
                NdeCampos.Add(New CLS_FieldValues("IdEmpresa", .Receptor.Id))
                NdeCampos.Add(New CLS_FieldValues("RFC", .Receptor.Rfc))
                NdeCampos.Add(New CLS_FieldValues("NombreComercial", .Receptor.NombreComercial))
                NdeCampos.Add(New CLS_FieldValues("RazonSocial", .Receptor.RazonSocial))
                ' The receptor's fiscal address is split into one column per part, from street
                ' through postal code, all read from Receptor.DomicilioFical.
                NdeCampos.Add(New CLS_FieldValues("Calle", .Receptor.DomicilioFical.Calle))
                NdeCampos.Add(New CLS_FieldValues("NoExterior", .Receptor.DomicilioFical.noExterior))
                NdeCampos.Add(New CLS_FieldValues("NoInterior", .Receptor.DomicilioFical.noInterior))
                NdeCampos.Add(New CLS_FieldValues("Referencia", .Receptor.DomicilioFical.Referencia))
                NdeCampos.Add(New CLS_FieldValues("Colonia", .Receptor.DomicilioFical.Colonia))
                NdeCampos.Add(New CLS_FieldValues("Localidad", .Receptor.DomicilioFical.Localidad))
                NdeCampos.Add(New CLS_FieldValues("Municipio", .Receptor.DomicilioFical.Municipio))
                NdeCampos.Add(New CLS_FieldValues("Estado", .Receptor.DomicilioFical.Estado))
                NdeCampos.Add(New CLS_FieldValues("Pais", .Receptor.DomicilioFical.Pais))
                NdeCampos.Add(New CLS_FieldValues("CodigoPostal", .Receptor.DomicilioFical.CodigoPostal))
                NdeCampos.Add(New CLS_FieldValues("Email", .Receptor.Email))
                ' Text values use the two-argument constructor, which leaves the field type to
                ' CLS_FieldValues. Amounts, rates and flags pass ModEnums.FieldType.ftNumber
                ' explicitly.
                NdeCampos.Add(New CLS_FieldValues("CondicionesPago", .CondicionesPago))
                NdeCampos.Add(New CLS_FieldValues("MetododePago", .MetodoPago))
                NdeCampos.Add(New CLS_FieldValues("FormadePago", .FormaPago))
                NdeCampos.Add(New CLS_FieldValues("Moneda", .Moneda))
                NdeCampos.Add(New CLS_FieldValues("Paridad", .Paridad, ModEnums.FieldType.ftNumber))
                ' The VAT rate is stored as a whole number. CInt rounds to the nearest integer and
                ' sends exact halves to the even neighbour, so 16 stays 16, 15.5 becomes 16 and
                ' 16.5 also becomes 16.
                NdeCampos.Add(New CLS_FieldValues("numIVA", CInt(.TasaIva), ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("NodeOrden", .NumeroOrden))
                ' NumeroControl must not be Nothing, because Trim runs before the emptiness test.
                ' A value of only spaces counts as empty, and in that case the NoControl column is
                ' left out of the list instead of being sent blank.
                If Not String.IsNullOrEmpty(.NumeroControl.Trim) Then NdeCampos.Add(New CLS_FieldValues("NoControl", .NumeroControl.Trim))
                NdeCampos.Add(New CLS_FieldValues("NoRemision", .NumeroRemision))
                NdeCampos.Add(New CLS_FieldValues("MotivoDescuento", .MotivoDescuento))
                ' The header discount is sent both as a percentage and as an amount, each taken as
                ' given. Nothing here checks that one matches the other.
                NdeCampos.Add(New CLS_FieldValues("deDescuento", .DescuentoPorciento, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("Descuento", .DescuentoImporte, ModEnums.FieldType.ftNumber))
                ' Subtotal, total to pay and calculated VAT are copied from the operation. No
                ' totals are recomputed from the detail lines in this method.
                NdeCampos.Add(New CLS_FieldValues("TOT_Importe", .Subtotal, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("TotalaPagar", .TotalImporte, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("IVACalculado", .TotalIva, ModEnums.FieldType.ftNumber))
                'New
                NdeCampos.Add(New CLS_FieldValues("ExpCalle", .ExpedidoEn.Calle))
                NdeCampos.Add(New CLS_FieldValues("ExpNoExterior", .ExpedidoEn.NoExterior))
                NdeCampos.Add(New CLS_FieldValues("ExpNoInterior", .ExpedidoEn.NoInterior))
                NdeCampos.Add(New CLS_FieldValues("ExpReferencia", .ExpedidoEn.Referencia))
                NdeCampos.Add(New CLS_FieldValues("ExpColonia", .ExpedidoEn.Colonia))
                NdeCampos.Add(New CLS_FieldValues("ExpLocalidad", .ExpedidoEn.Localidad))
                NdeCampos.Add(New CLS_FieldValues("ExpMunicipio", .ExpedidoEn.Municipio))
                NdeCampos.Add(New CLS_FieldValues("ExpEstado", .ExpedidoEn.Estado))
                NdeCampos.Add(New CLS_FieldValues("ExpPais", .ExpedidoEn.Pais))
                NdeCampos.Add(New CLS_FieldValues("ExpCodigoPostal", .ExpedidoEn.CodigoPostal))
                NdeCampos.Add(New CLS_FieldValues("ExpLugarExpedicion", .ExpedidoEn.LugarExpedicion))
                ' The free-text Observaciones1 to Observaciones10 and numeric ExtraNumerico1 to
                ' ExtraNumerico10 map one to one onto columns with the same numbers.
                NdeCampos.Add(New CLS_FieldValues("Observaciones", .Observaciones1))
                NdeCampos.Add(New CLS_FieldValues("Observaciones2", .Observaciones2))
                NdeCampos.Add(New CLS_FieldValues("Observaciones3", .Observaciones3))
                NdeCampos.Add(New CLS_FieldValues("Observaciones4", .Observaciones4))
                NdeCampos.Add(New CLS_FieldValues("Observaciones5", .Observaciones5))
                NdeCampos.Add(New CLS_FieldValues("Observaciones6", .Observaciones6))
                NdeCampos.Add(New CLS_FieldValues("Observaciones7", .Observaciones7))
                NdeCampos.Add(New CLS_FieldValues("Observaciones8", .Observaciones8))
                NdeCampos.Add(New CLS_FieldValues("Observaciones9", .Observaciones9))
                NdeCampos.Add(New CLS_FieldValues("Observaciones10", .Observaciones10))
                NdeCampos.Add(New CLS_FieldValues("ExtraNumerico1", .ExtraNumerico1, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("ExtraNumerico2", .ExtraNumerico2, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("ExtraNumerico3", .ExtraNumerico3, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("ExtraNumerico4", .ExtraNumerico4, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("ExtraNumerico5", .ExtraNumerico5, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("ExtraNumerico6", .ExtraNumerico6, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("ExtraNumerico7", .ExtraNumerico7, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("ExtraNumerico8", .ExtraNumerico8, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("ExtraNumerico9", .ExtraNumerico9, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("ExtraNumerico10", .ExtraNumerico10, ModEnums.FieldType.ftNumber))
                ' Taxable bases and VAT are split by rate. Gravable0, Gravable10 and Gravable15
                ' hold the bases, and Iva10 and Iva15 hold the VAT for the two non-zero rates.
                NdeCampos.Add(New CLS_FieldValues("Gravable0", .TotalGravado0, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("Gravable10", .TotalGravado10, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("Gravable15", .TotalGravado15, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("Iva10", .TotalIva10, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("Iva15", .TotalIva15, ModEnums.FieldType.ftNumber))
                ' IEPS is sent as both amount and percentage, followed by the ISR and VAT
                ' withholdings and the ISH percentage and amount, all as numbers.
                NdeCampos.Add(New CLS_FieldValues("IepsImporte", .IepsImporte, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("IepsPorcentaje", .IepsPorciento, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("RetencionISR", .IsrRetenido, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("RetencionIVA", .IvaRetenido, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("ISHPorciento", .ISHPorciento, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("ISHImporte", .ISHImporte, ModEnums.FieldType.ftNumber))
                'Impuestos Locales
                NdeCampos.Add(New CLS_FieldValues("ImpLocRetenidoDesc", .ImpLocRetenidoDescripcion))
                ' Local taxes are represented as one withheld and one transferred tax, each
                ' described by text, rate and amount.
                NdeCampos.Add(New CLS_FieldValues("ImpLocRetenidoTasa", .ImpLocRetenidoTasa, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("ImpLocRetenidoImporte", .ImpLocRetenidoImporte, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("ImpLocTrasladoDesc", .ImpLocTrasladoDescripcion))
                NdeCampos.Add(New CLS_FieldValues("ImpLocTrasladoTasa", .ImpLocTrasladoTasa, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("ImpLocTrasladoImporte", .ImpLocTrasladoImporte, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("ClaveCliente", .Receptor.ClaveCliente))
                ' Only four delivery fields are stored, so the rest of the EntregarA address is
                ' not persisted by this method.
                NdeCampos.Add(New CLS_FieldValues("EntregarANombre", .EntregarA.NombreComercial))
                NdeCampos.Add(New CLS_FieldValues("EntregarARazonSocial", .EntregarA.RazonSocial))
                NdeCampos.Add(New CLS_FieldValues("EntregarAColonia", .EntregarA.DomicilioFical.Colonia))
                NdeCampos.Add(New CLS_FieldValues("EntregarAEstado", .EntregarA.DomicilioFical.Estado))
                NdeCampos.Add(New CLS_FieldValues("NumCtaPago", .NumCtaPago))
                'campos para nota de credito
                NdeCampos.Add(New CLS_FieldValues("FolioFiscalOrig", .FolioFiscalOriginal))
                ' The credit-note fields identify the original fiscal document by folio, series,
                ' date and amount.
                NdeCampos.Add(New CLS_FieldValues("SerieFolioFiscalOrig", .SerieFolioFiscalOriginal))
                ' CDate converts the value before the comparison, so a value that cannot be
                ' converted throws. The date column is added only for dates after 1 January 1950;
                ' for example, an unset DateTime (year 1) fails the test and FechaFolioFiscalOrig
                ' is left out.
                If CDate(.FechaFolioFiscalOriginal) > New DateTime(1950, 1, 1) Then NdeCampos.Add(New CLS_FieldValues("FechaFolioFiscalOrig", .FechaFolioFiscalOriginal, ModEnums.FieldType.ftDate))
                NdeCampos.Add(New CLS_FieldValues("MontoFolioFiscalOrig", .MontoFolioFiscalOriginal, ModEnums.FieldType.ftNumber))
                'Para complemento 3.3
                NdeCampos.Add(New CLS_FieldValues("Version", .Version))
                NdeCampos.Add(New CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib))
                NdeCampos.Add(New CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal))
                NdeCampos.Add(New CLS_FieldValues("UUIDCFDIRelacionado", .UUIDCFDIRelacionado))
                NdeCampos.Add(New CLS_FieldValues("TipoRelacionCFDIRelacionado", .TipoRelacionCFDIRelacionado))
                NdeCampos.Add(New CLS_FieldValues("UsoCFDI", .UsoCFDI))
                ' FechaTimbrado is compared without CDate, so it must already be a value that
                ' compares with DateTime. The same 1950 cut-off leaves unset stamp dates out.
                If .FechaTimbrado > New DateTime(1950, 1, 1) Then NdeCampos.Add(New CLS_FieldValues("FechaTimbrado", .FechaTimbrado, ModEnums.FieldType.ftDate))
                'Para enlazar registro de Facturak y comprobante de facturación
                NdeCampos.Add(New CLS_FieldValues("ComprobanteBookId", .CfdBookId, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("ComprobanteId", .CfdId, ModEnums.FieldType.ftNumber))
                ' Booleans are stored as numeric flags, True as 1 and False as 0. The other
                ' boolean columns below follow the same pattern.
                NdeCampos.Add(New CLS_FieldValues("IsGenerated", IIf(.IsGenerated, 1, 0), ModEnums.FieldType.ftNumber))
                ' FolioNumber and FolioSerie are tested without Trim, so a value of only spaces is
                ' still sent, while Nothing or an empty string leaves the column out.
                If Not String.IsNullOrEmpty(.FolioNumber) Then NdeCampos.Add(New CLS_FieldValues("FolioNumber", .FolioNumber))
                If Not String.IsNullOrEmpty(.FolioSerie) Then NdeCampos.Add(New CLS_FieldValues("FolioSerie", .FolioSerie))
                ' InvoiceDate uses the same CDate conversion and 1950 cut-off as the original
                ' folio date above.
                If CDate(.InvoiceDate) > New DateTime(1950, 1, 1) Then NdeCampos.Add(New CLS_FieldValues("InvoiceDate", .InvoiceDate, ModEnums.FieldType.ftDate))
                ' PDFFile, Pago and CveCtaContable are added only when non-empty, whereas
                ' Departamento and UUID are always added.
                If Not String.IsNullOrEmpty(.PDFFile) Then NdeCampos.Add(New CLS_FieldValues("PDFFile", .PDFFile))
                If Not String.IsNullOrEmpty(.Pago) Then NdeCampos.Add(New CLS_FieldValues("Pago", .Pago))
                NdeCampos.Add(New CLS_FieldValues("Departamento", .Departamento))
                If Not String.IsNullOrEmpty(.CveCtaContable) Then NdeCampos.Add(New CLS_FieldValues("CveCtaContable", .CveCtaContable))
                NdeCampos.Add(New CLS_FieldValues("UUID", .UUID))
                NdeCampos.Add(New CLS_FieldValues("cxcFolioPoliza", .cxcFolioPoliza))
                ' This is one of the few columns that passes ftString explicitly instead of
                ' relying on the two-argument constructor.
                NdeCampos.Add(New CLS_FieldValues("CveCtaContablePago", .CveCtaContablePago, ModEnums.FieldType.ftString))
                NdeCampos.Add(New CLS_FieldValues("cxcFolioPolizaCanc", .cxcFolioPolizaCanc))
                'Observaciones encabezado
                NdeCampos.Add(New CLS_FieldValues("Observaciones11", .Observaciones11))
                NdeCampos.Add(New CLS_FieldValues("Observaciones12", .Observaciones12))
                NdeCampos.Add(New CLS_FieldValues("Observaciones13", .Observaciones13))
                NdeCampos.Add(New CLS_FieldValues("Observaciones14", .Observaciones14))
                NdeCampos.Add(New CLS_FieldValues("Observaciones15", .Observaciones15))
                NdeCampos.Add(New CLS_FieldValues("Observaciones16", .Observaciones16))
                NdeCampos.Add(New CLS_FieldValues("Observaciones17", .Observaciones17))
                NdeCampos.Add(New CLS_FieldValues("Observaciones18", .Observaciones18))
                NdeCampos.Add(New CLS_FieldValues("Observaciones19", .Observaciones19))
                NdeCampos.Add(New CLS_FieldValues("Observaciones20", .Observaciones20))
                NdeCampos.Add(New CLS_FieldValues("Observaciones21", .Observaciones21))
                NdeCampos.Add(New CLS_FieldValues("Observaciones22", .Observaciones22))
                NdeCampos.Add(New CLS_FieldValues("Observaciones23", .Observaciones23))
                NdeCampos.Add(New CLS_FieldValues("Observaciones24", .Observaciones24))
                NdeCampos.Add(New CLS_FieldValues("Observaciones25", .Observaciones25))
                NdeCampos.Add(New CLS_FieldValues("GenNotaAnticipo", IIf(.GenNotaAnticipo, 1, 0), ModEnums.FieldType.ftNumber))
                ' EstadoPagado, IDCliente, IDFacturaFija and Anio are sent as numbers, while the
                ' SAT periodicity, months and export fields are sent as text.
                NdeCampos.Add(New CLS_FieldValues("EstadoPagado", .EstadoPagado, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("IDCliente", .IDCliente, ModEnums.FieldType.ftNumber))
                'Impuestos Ambientales
                NdeCampos.Add(New CLS_FieldValues("ImpSanAmbientalPorciento", .ImpSanAmbientalPorciento, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("ImpSanAmbientalImporte", .ImpSanAmbientalImporte, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("ImpuestosLocales", .ImpuestosLocales))
                NdeCampos.Add(New CLS_FieldValues("quienvende", .quienvende))
                NdeCampos.Add(New CLS_FieldValues("IDFacturaFija", .IDFacturaFija, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("PeriodicidadSAT", .PeriodicidadSAT))
                NdeCampos.Add(New CLS_FieldValues("MesesSAT", .MesesSAT))
                NdeCampos.Add(New CLS_FieldValues("Anio", .Anio, ModEnums.FieldType.ftNumber))
                NdeCampos.Add(New CLS_FieldValues("FacAtrAdquirente", .FacAtrAdquirente))
                NdeCampos.Add(New CLS_FieldValues("ExportacionSAT", .ExportacionSAT))
            End With
            ' Each detail line becomes one row, in the order Detalle yields them. An empty Detalle
            ' produces an empty row list, and a Detalle of Nothing throws before the insert.
            For Each eD As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                ' A fresh list is created for every line, so no two rows share a field list.
                Dim ODCampos As New List(Of CLS_FieldValues)
                With eD
                    ' Identificacion is stored under ClaveProducto with an explicit string type,
                    ' and Unidades is stored under Medida.
                    ODCampos.Add(New CLS_FieldValues("ClaveProducto", .Identificacion, ModEnums.FieldType.ftString))
                    ODCampos.Add(New CLS_FieldValues("Codigo", .Codigo))
                    ODCampos.Add(New CLS_FieldValues("Cantidad", .Cantidad, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("Medida", .Unidades))

                    ODCampos.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                    ODCampos.Add(New CLS_FieldValues("ValorUnitario", .ValorUnitario, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("Importe", .Importe, ModEnums.FieldType.ftNumber))
                    ' IvaPorciento is written here and again to IvaPorcientoDET further down, so
                    ' both columns always carry the same value.
                    ODCampos.Add(New CLS_FieldValues("IVA", .IvaPorciento, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("ObservacionesDET", .Observaciones))
                    ' The two exclusion flags are converted from booleans to 1 or 0, like the
                    ' header flags.
                    ODCampos.Add(New CLS_FieldValues("ExcluirDelCFD", IIf(.ExcluirDelCFD, 1, 0), ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("ExcluirDeImpresion", IIf(.ExcluirDeImpresion, 1, 0), ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("Pedimento", .Pedimento))
                    ODCampos.Add(New CLS_FieldValues("FhaPedimento", .FhaPedimento))
                    ODCampos.Add(New CLS_FieldValues("Aduana", .AduanaPedimento))
                    ODCampos.Add(New CLS_FieldValues("CuentaPredial", .CuentaPredial))
                    'Campos nuevos para la tabla detalle
                    ODCampos.Add(New CLS_FieldValues("PorcDstoDet", .DescuentoPorciento, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("CantDstoDet", .DescuentoImporte, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("CantIVADet", .IvaImporte, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("IepsImporteDET", .IepsImporte, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("IepsPorcentajeDET", .IepsPorcentaje, ModEnums.FieldType.ftNumber))
                    'Impuestos trasladados (IVA)
                    ODCampos.Add(New CLS_FieldValues("IvaPorcientoDET", .IvaPorciento, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("IvaImporteDET", .IvaImporte, ModEnums.FieldType.ftNumber))
                    'Impuestos retenidos (IVA, ISR, IEPS)
                    ODCampos.Add(New CLS_FieldValues("IVARetImporteDET", .IVARetImporte, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("IVARetPorcentajeDET", .IVARetPorcentaje, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("IsrRetImporteDET", .ISRRetImporte, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("IsrRetPorcentajeDET", .ISRRetPorcentaje, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("IepsRetImporteDET", .IepsRetImporte, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("IepsRetPorcentajeDET", .IepsRetPorcentaje, ModEnums.FieldType.ftNumber))
                    ' ClaveProdServ and ClaveUnidad are sent as given, with no empty check, just
                    ' like the other detail text fields.
                    ODCampos.Add(New CLS_FieldValues("ClaveProdServ", .ClaveProdServ))
                    ODCampos.Add(New CLS_FieldValues("ClaveUnidad", .ClaveUnidad))
                    ODCampos.Add(New CLS_FieldValues("DescuentoDET", .DescuentoImporte, ModEnums.FieldType.ftNumber))
                    ' The detail observations start at ObservacionesDET2, because the first one
                    ' was already written to ObservacionesDET.
                    ODCampos.Add(New CLS_FieldValues("ObservacionesDET2", .Observaciones2))
                    ODCampos.Add(New CLS_FieldValues("ObservacionesDET3", .Observaciones3))
                    ODCampos.Add(New CLS_FieldValues("ObservacionesDET4", .Observaciones4))
                    ODCampos.Add(New CLS_FieldValues("ObservacionesDET5", .Observaciones5))
                    ODCampos.Add(New CLS_FieldValues("ObservacionesDET6", .Observaciones6))
                    ODCampos.Add(New CLS_FieldValues("ObservacionesDET7", .Observaciones7))
                    ODCampos.Add(New CLS_FieldValues("ObservacionesDET8", .Observaciones8))
                    ODCampos.Add(New CLS_FieldValues("ObservacionesDET9", .Observaciones9))
                    ODCampos.Add(New CLS_FieldValues("ObservacionesDET10", .Observaciones10))
                    ODCampos.Add(New CLS_FieldValues("ExtraNumericoDET1", .ExtraNumerico1, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("ExtraNumericoDET2", .ExtraNumerico2, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("ExtraNumericoDET3", .ExtraNumerico3, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("ExtraNumericoDET4", .ExtraNumerico4, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("ExtraNumericoDET5", .ExtraNumerico5, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("ExtraNumericoDET6", .ExtraNumerico6, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("ExtraNumericoDET7", .ExtraNumerico7, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("ExtraNumericoDET8", .ExtraNumerico8, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("ExtraNumericoDET9", .ExtraNumerico9, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("ExtraNumericoDET10", .ExtraNumerico10, ModEnums.FieldType.ftNumber))
                    'Extras ver 4.0
                    ODCampos.Add(New CLS_FieldValues("TipoIVATrasladado", .TipoIVATrasladado))
                    ODCampos.Add(New CLS_FieldValues("TipoIEPSTrasladado", .TipoIEPSTrasladado))
                    ODCampos.Add(New CLS_FieldValues("BaseGravada", .BaseGravada, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("DescripcionLarga", .DescripcionLarga))
                    ' GeneraISH is passed through as a number without the IIf conversion used for
                    ' the exclusion flags.
                    ODCampos.Add(New CLS_FieldValues("GeneraISH", .GeneraISH, ModEnums.FieldType.ftNumber))
                    ODCampos.Add(New CLS_FieldValues("ObjetoImpuesto", .ObjetoImp))
                End With
                ' The row is appended only after all of its fields are added, so each row holds
                ' the same set of columns in the same order.
                NdeRegistros.Add(ODCampos)
            Next
            ' The header list, the rows, the series' BookId and ConnectionString are handed over
            ' in one call, and its Integer result is returned unchanged.
            Return Functions.InsertinBook(SerieInfo.BookId, NdeCampos, NdeRegistros, ConnectionString)
        Catch ex As Exception
            ' Any exception raised while building the lists or during the insert reaches the
            ' caller, and no value is returned in that case.
            Throw ex
        End Try
    End Function

End Class
