' Saves one invoice operation as a header record plus detail rows through the storage layer's
' InsertinBook helper. Insert copies each property of the operation object into a list of
' column-name/value pairs. Text values use the constructor's default field type, while numeric and
' date values get an explicit FieldType. It builds a separate list of pairs for each detail line,
' then hands the header list and the list of detail lists to InsertinBook, together with the book
' id of the operation's Serie and the inherited connection string. Whatever Integer that call
' returns becomes the method's result.
Imports LORVAVEX.MINETRA.Common
Imports LORVAVEX.MINETRA.Common.CLS_BaseDataObject.TagsHintXml
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.Common.CLS_OperacionInfo
Imports LORVAVEX.MINETRA.Satelites.Procnasa

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject


    ''' <summary>
    ''' Copies every persisted property of OperacionInfo into field/value pairs and inserts them in
    ''' a single InsertinBook call. OperacionInfo, its Receptor, Receptor.DomicilioFical,
    ''' ExpedidoEn, EntregarA, EntregarA.DomicilioFical, TipoComprobante, Serie and Detalle must all
    ''' be non-Nothing, because each is dereferenced without a check. A Nothing in any of them
    ''' raises NullReferenceException inside the Try, and that exception reaches the caller. Being
    ''' Overridable, a derived DAO can replace the whole mapping.
    ''' </summary>
    Public Overridable Function Insert(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        ' The whole mapping and the insert share this Try. A failure while reading a property,
        ' building a field or inserting all end in the same rethrow at the bottom. Nothing here
        ' cleans up a partial result.
        Try
            Dim sYear As String = OperacionInfo.FechaFactura.Year.ToString
            Dim sMonth As String = OperacionInfo.FechaFactura.Month.ToString.PadLeft(2, "0"c)
            Call String.Format("{0}{1}{2}{3}", New String() {m_BookNamePrefix, CStr(CType(OperacionInfo.TipoComprobante.TipoCfd, Integer)), sYear, sMonth})
            ' Holds the header (master) record's fields. Each entry pairs a column name with a
            ' value, plus an optional FieldType. Entries built without a type use the
            ' constructor's default, and the text-valued properties rely on that. Numeric and date
            ' columns always pass NUMBER or DATE explicitly.
            Dim oCampos As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

            ' Column names here do not always match property names, so check the literal, not the
            ' property, when tracing a column. For example, MetodoPago goes to MetododePago,
            ' NumeroOrden to NodeOrden, DescuentoPorciento to deDescuento, Subtotal to TOT_Importe
            ' and TotalImporte to TotalaPagar.
            With OperacionInfo
                ' The ExpedidoEn column receives only the issuing location's Nombre. Its address
                ' parts are written separately to the Exp-prefixed columns further down.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpedidoEn", .ExpedidoEn.Nombre))
                ' Receptor fields are read straight off the customer object. A Nothing Receptor or
                ' DomicilioFical fails here, before any data is sent.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RFC", .Receptor.Rfc))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreComercial", .Receptor.NombreComercial))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RazonSocial", .Receptor.RazonSocial))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Calle", .Receptor.DomicilioFical.Calle))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoExterior", .Receptor.DomicilioFical.noExterior))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoInterior", .Receptor.DomicilioFical.noInterior))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Referencia", .Receptor.DomicilioFical.Referencia))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Colonia", .Receptor.DomicilioFical.Colonia))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Localidad", .Receptor.DomicilioFical.Localidad))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Municipio", .Receptor.DomicilioFical.Municipio))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Estado", .Receptor.DomicilioFical.Estado))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Pais", .Receptor.DomicilioFical.Pais))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CodigoPostal", .Receptor.DomicilioFical.CodigoPostal))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Email", .Receptor.Email))
                ' These payment and currency values are sent as text with the default field type.
                ' Only Paridad, on the following lines, is forced to NUMBER.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CondicionesPago", .CondicionesPago))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MetododePago", .MetodoPago))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FormadePago", .FormaPago))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Moneda", .Moneda))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Paridad", .Paridad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                ' TasaIva is converted to a whole Int32 before storage. If it holds a fractional
                ' number, Convert.ToInt32 rounds to the nearest integer and sends halves to the
                ' even neighbor. For example, 16.4 becomes 16, 16.5 becomes 16 and 17.5 becomes
                ' 18. A value outside the Int32 range raises OverflowException, which is caught
                ' and rethrown below.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("numIVA", Convert.ToInt32(.TasaIva), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NodeOrden", .NumeroOrden))
                ' NumeroControl is stored twice: in NoControl here and in NoRemision on the next
                ' line. Both columns get the same value on every insert, so a change to one
                ' mapping should consider the other.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoControl", .NumeroControl)) '<--#Syn20181004
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoRemision", .NumeroControl)) '<--dep
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MotivoDescuento", .MotivoDescuento))
                ' The discount is stored both as a percentage (deDescuento) and as an amount
                ' (Descuento). Each value is copied as given; nothing here derives one from the
                ' other or checks that they agree.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("deDescuento", .DescuentoPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descuento", .DescuentoImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                ' Header totals come straight from the operation object's already computed
                ' properties. TOT_Importe takes Subtotal, TotalaPagar takes TotalImporte and
                ' IVACalculado takes TotalIva. No totals are computed from Detalle in this method.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TOT_Importe", .Subtotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalaPagar", .TotalImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IVACalculado", .TotalIva, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                ' The issuing location's address goes into the Exp-prefixed columns, parallel to
                ' the receiver's address columns above. It ends with LugarExpedicion.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpCalle", .ExpedidoEn.Calle))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpNoExterior", .ExpedidoEn.NoExterior))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpNoInterior", .ExpedidoEn.NoInterior))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpReferencia", .ExpedidoEn.Referencia))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpColonia", .ExpedidoEn.Colonia))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpLocalidad", .ExpedidoEn.Localidad))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpMunicipio", .ExpedidoEn.Municipio))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpEstado", .ExpedidoEn.Estado))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpPais", .ExpedidoEn.Pais))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpCodigoPostal", .ExpedidoEn.CodigoPostal))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpLugarExpedicion", .ExpedidoEn.LugarExpedicion))

                ' The first free-text column is named plain Observaciones and takes
                ' Observaciones1. Observaciones2 through 10 keep their numbers, and 11 through 15
                ' are added further down.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones", .Observaciones1))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones2", .Observaciones2))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones3", .Observaciones3))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones4", .Observaciones4))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones5", .Observaciones5))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones6", .Observaciones6))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones7", .Observaciones7))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones8", .Observaciones8))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones9", .Observaciones9))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones10", .Observaciones10))

                ' The ten generic numeric slots map one to one to ExtraNumerico1..10 as NUMBER.
                ' The detail rows have their own matching ExtraNumericoDET set.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico1", .ExtraNumerico1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico2", .ExtraNumerico2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico3", .ExtraNumerico3, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico4", .ExtraNumerico4, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico5", .ExtraNumerico5, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico6", .ExtraNumerico6, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico7", .ExtraNumerico7, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico8", .ExtraNumerico8, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico9", .ExtraNumerico9, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico10", .ExtraNumerico10, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))

                ' Taxable bases per rate bucket (0, 10, 15) go to the Gravable columns and take
                ' the TotalGravado values. The tax amounts for the 10 and 15 buckets follow in
                ' Iva10 and Iva15.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Gravable0", .TotalGravado0, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Gravable10", .TotalGravado10, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Gravable15", .TotalGravado15, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))

                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Iva10", .TotalIva10, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Iva15", .TotalIva15, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                ' The withheld ISR and withheld IVA totals go to RetencionISR and RetencionIVA.
                ' Next come the ISH rate and amount, all as NUMBER.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetencionISR", .IsrRetenido, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetencionIVA", .IvaRetenido, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ISHPorciento", .ISHPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ISHImporte", .ISHImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))

                ' Local taxes are stored as a withheld triple and a transferred triple, each with
                ' a description, a rate and an amount. The descriptions are text; the rates and
                ' amounts are NUMBER.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpLocRetenidoDesc", .ImpLocRetenidoDescripcion))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpLocRetenidoTasa", .ImpLocRetenidoTasa, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpLocRetenidoImporte", .ImpLocRetenidoImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpLocTrasladoDesc", .ImpLocTrasladoDescripcion))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpLocTrasladoTasa", .ImpLocTrasladoTasa, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpLocTrasladoImporte", .ImpLocTrasladoImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                ' ClaveCliente is taken from Receptor, not from the operation itself.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveCliente", .Receptor.ClaveCliente))

                ' Only four EntregarA values are persisted: the commercial name, the legal name,
                ' the colonia and the state. The rest of the delivery address is not written by
                ' this method.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarANombre", .EntregarA.NombreComercial))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarARazonSocial", .EntregarA.RazonSocial))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarAColonia", .EntregarA.DomicilioFical.Colonia))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarAEstado", .EntregarA.DomicilioFical.Estado))

                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumCtaPago", .NumCtaPago))
                ' The original fiscal folio, its series and its amount are always written. Its
                ' date on the next line is conditional.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioFiscalOrig", .FolioFiscalOriginal))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SerieFolioFiscalOrig", .SerieFolioFiscalOriginal))
                ' The original folio date is added only when it is later than 1950-01-01. An unset
                ' Date (0001-01-01) fails that test, so the column is left out of the insert
                ' instead of receiving a placeholder date.
                If .FechaFolioFiscalOriginal > CDate("1950-01-01") Then oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaFolioFiscalOrig", .FechaFolioFiscalOriginal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATE))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MontoFolioFiscalOrig", .MontoFolioFiscalOriginal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))

                'CFDI 33
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib))
                ' These values are copied as text with no validation or catalogue lookup in this
                ' method.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("UUIDCFDIRelacionado", .UUIDCFDIRelacionado))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoRelacionCFDIRelacionado", .TipoRelacionCFDIRelacionado))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("UsoCFDI", .UsoCFDI))

                ' The Boolean is stored as the number 1 or 0. IIf returns Object, so the boxed
                ' Integer is what reaches the constructor. True gives 1 and False gives 0.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsGenerated", IIf(.IsGenerated, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                ' FolioNumber and FolioSerie are included only when they hold at least one
                ' character. Both Nothing and "" leave the column out of the insert rather than
                ' writing an empty value.
                If Not String.IsNullOrEmpty(.FolioNumber) Then oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioNumber", .FolioNumber))
                If Not String.IsNullOrEmpty(.FolioSerie) Then oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioSerie", .FolioSerie))
                ' InvoiceDate and FechaTimbrado follow the same 1950-01-01 rule as the original
                ' folio date. An unset date is omitted, so a record that has not been stamped
                ' carries no FechaTimbrado.
                If .InvoiceDate > CDate("1950-01-01") Then oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("InvoiceDate", .InvoiceDate, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATE))
                If .FechaTimbrado > CDate("1950-01-01") Then oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaTimbrado", .FechaTimbrado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATE))

                ' The header stores the related document's book id and record id (CfdBookId and
                ' CfdId) as numbers, next to the Version text.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ComprobanteBookId", .CfdBookId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ComprobanteId", .CfdId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Version", .Version))

                ' PDFFile and Pago are optional in the same way as the folio fields. They are sent
                ' only when non-empty.
                If Not String.IsNullOrEmpty(.PDFFile) Then oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PDFFile", .PDFFile))
                If Not String.IsNullOrEmpty(.Pago) Then oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Pago", .Pago))

                ' Departamento is always sent, even when empty. CveCtaContable on the next line is
                ' sent only when non-empty.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Departamento", .Departamento))
                If Not String.IsNullOrEmpty(.CveCtaContable) Then oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CveCtaContable", .CveCtaContable))

                ' UUID and the two cxc folio values are always written as text, whether or not
                ' they are empty.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("UUID", .UUID))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("cxcFolioPoliza", .cxcFolioPoliza))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("cxcFolioPolizaCanc", .cxcFolioPolizaCanc))
                ' This is one of the few text columns that names FieldType.TEXT explicitly instead
                ' of relying on the constructor default.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CveCtaContablePago", .CveCtaContablePago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))

                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Propina", .Propina, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                ' GranTotal is added only when it is strictly positive. A zero or negative value
                ' omits the column from the insert. For example, 0 is not sent, while 1250.50 is
                ' sent as NUMBER.
                If (OperacionInfo.GranTotal > 0) Then oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("GranTotal", .GranTotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))

                ' The last five free-text columns, Observaciones11 through 15, map one to one with
                ' no conditions.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones11", .Observaciones11))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones12", .Observaciones12))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones13", .Observaciones13))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones14", .Observaciones14))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones15", .Observaciones15))

                ' GenNotaAnticipo uses the same IIf 1/0 encoding as IsGenerated. EstadoPagado and
                ' IDCliente are passed through as NUMBER unchanged.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("GenNotaAnticipo", IIf(.GenNotaAnticipo, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstadoPagado", .EstadoPagado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IDCliente", .IDCliente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))

                ' The environmental sanitation tax rate and amount are stored as a NUMBER pair,
                ' like the ISH pair above.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpSanAmbientalPorciento", .ImpSanAmbientalPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpSanAmbientalImporte", .ImpSanAmbientalImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))

                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpuestosLocales", .ImpuestosLocales))
                ' IsDraft is also stored as 1/0. Here the typed If operator is used, so an Integer
                ' rather than an Object is passed.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsDraft", If(.IsDraft, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("quienvende", .quienvende))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IDFacturaFija", .IDFacturaFija, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                ' PeriodicidadSAT and MesesSAT are stored as text. The year column AnioSAT, on the
                ' line after, is filled from the Anio property as NUMBER.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PeriodicidadSAT", .PeriodicidadSAT))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MesesSAT", .MesesSAT))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("AnioSAT", .Anio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FacAtrAdquirente", .FacAtrAdquirente))
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExportacionSAT", .ExportacionSAT))

                ' The receiver's tax regime is the last header field. Like the other Receptor
                ' values, it requires Receptor to be non-Nothing.
                oCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RegimenFiscalReceptor", .Receptor.RegimenFiscalReceptor))
            End With

            ' One field list per detail line, kept in the order Detalle enumerates its items. An
            ' empty Detalle produces an empty outer list, and the header is still inserted. A
            ' Nothing Detalle makes the loop throw.
            Dim oDetCampos As New List(Of List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues))
            For Each Item As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                ' A fresh list is created for every item, so detail rows never share or carry over
                ' fields from the previous line.
                Dim oCamposDet As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With Item
                    ' The product key column takes Identificacion and is forced to TEXT, so a
                    ' numeric-looking key is still passed as text.
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveProducto", .Identificacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Codigo", .Codigo))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Cantidad", .Cantidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                    ' The unit-of-measure text goes into Medida from the Unidades property.
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Medida", .Unidades))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValorUnitario", .ValorUnitario, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Importe", .Importe, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                    ' IvaPorciento is written twice per line: here to IVA and again below to
                    ' IvaPorcientoDET. Both columns always carry the same rate.
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IVA", .IvaPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET", .Observaciones))
                    ' Both exclusion flags use the IIf 1/0 encoding. True gives 1 and False gives
                    ' 0.
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExcluirDelCFD", IIf(.ExcluirDelCFD, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExcluirDeImpresion", IIf(.ExcluirDeImpresion, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER)) '20333
                    ' Each detail line carries its own tax breakdown as NUMBER pairs of amount and
                    ' percentage. The pairs cover IEPS, IVA, withheld IVA, withheld ISR and
                    ' withheld IEPS. None of these are summed into the header totals here.
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsImporteDET", .IepsImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER)) '20363

                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsPorcentajeDET", .IepsPorcentaje, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER)) '20373
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IvaPorcientoDET", .IvaPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER)) '20432
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IvaImporteDET", .IvaImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER)) '20432
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IVARetImporteDET", .IVARetImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER)) '20433
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IVARetPorcentajeDET", .IVARetPorcentaje, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER)) '20436
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsrRetImporteDET", .ISRRetImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER)) '20438
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsrRetPorcentajeDET", .ISRRetPorcentaje, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER)) '20439
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsRetImporteDET", .IepsRetImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsRetPorcentajeDET", .IepsRetPorcentaje, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))

                    ' ClaveProdServ and ClaveUnidad are copied as text with no check in this
                    ' method.
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveProdServ", .ClaveProdServ))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveUnidad", .ClaveUnidad))
                    ' The line discount amount goes into DescuentoDET.
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DescuentoDET", .DescuentoImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER)) '20469
                    ' The detail free-text columns keep the DET suffix. ObservacionesDET2..10 map
                    ' from Observaciones2..10, and the first one was mapped to ObservacionesDET
                    ' earlier.
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET2", .Observaciones2))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET3", .Observaciones3))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET4", .Observaciones4))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET5", .Observaciones5))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET6", .Observaciones6))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET7", .Observaciones7))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET8", .Observaciones8))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET9", .Observaciones9))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET10", .Observaciones10))
                    ' The detail numeric slots mirror the header's ten ExtraNumerico values, with
                    ' DET in the column name.
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET1", .ExtraNumerico1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET2", .ExtraNumerico2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET3", .ExtraNumerico3, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET4", .ExtraNumerico4, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET5", .ExtraNumerico5, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET6", .ExtraNumerico6, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET7", .ExtraNumerico7, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET8", .ExtraNumerico8, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET9", .ExtraNumerico9, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET10", .ExtraNumerico10, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                    ' DescripcionLarga is sent in addition to the short Descripcion above. The
                    ' tax-object value ObjetoImp goes to ObjetoImpuesto.
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DescripcionLarga", .DescripcionLarga))
                    oCamposDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObjetoImpuesto", .ObjetoImp))
                End With
                ' The finished item list is appended only after all of its fields are added. Each
                ' inner list therefore describes exactly one complete detail row.
                oDetCampos.Add(oCamposDet)
            Next

            ' The book id comes from OperacionInfo.Serie, so the operation's series decides the
            ' destination book. The header fields, the per-line field lists and the inherited
            ' ConnectionString are passed in one call, and its Integer result is returned
            ' unchanged.
            Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(OperacionInfo.Serie.BookId, oCampos, oDetCampos, ConnectionString)
        Catch ex As Exception
            ' The caught exception is thrown again, so every failure reaches the caller and
            ' nothing is handled here.
            Throw ex
        End Try
    End Function


End Class
