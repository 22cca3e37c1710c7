' Writes an edited invoice operation back to its book. Update copies the header values of
' OperacionInfo into a list of named CLS_FieldValues, then builds one such list for each line in
' OperacionInfo.Detalle. It passes both, with the operation's BookId, Id and ConnectionString, to
' UpdateinBook. Some header entries are added only when they hold a real value, so empty or
' default data never reaches those columns. The method returns the operation's Id when at least
' one row was affected and 0 otherwise, and any exception propagates to the caller.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region "Methods"

    ''' <summary>
    ''' Returns OperacionInfo.Id when UpdateinBook reports more than zero affected rows, else 0.
    ''' OperacionInfo, its Detalle collection and its nested Receptor, Receptor.DomicilioFical,
    ''' ExpedidoEn and EntregarA objects must all be non-Nothing, because each is dereferenced
    ''' unconditionally below.
    ''' </summary>
    Public Overridable Function Update(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            Dim _RowsAffected As Integer
            Dim _BookName As String
            Dim _BookId As Integer

            _BookName = String.Format("{0}{1}", m_BookNamePrefix, OperacionInfo.TipoComprobante.TipoCfd.ToString)

            _BookName = String.Format("{0}{1}{2}", _BookName, OperacionInfo.FechaFactura.ToString("yy"), OperacionInfo.FechaFactura.ToString("MM"))

            ' The target book comes from the BookId already stored on the operation, and that
            ' value is what UpdateinBook receives.
            _BookId = OperacionInfo.BookId

            ' Header entries pair a column name string with a source value. Numeric and date
            ' columns carry an explicit FieldType, and the rest use the two-argument constructor.
            ' The string, not the property name, is the column key (for example NumeroOrden goes
            ' to "NodeOrden" and Subtotal to "TOT_Importe"), so renaming a string retargets the
            ' value.
            Dim _FieldValues As New List(Of CLS_FieldValues)

            ' Inside this With block, members written as ".X" and as "OperacionInfo.X" refer to
            ' the same object, and the code below mixes both forms.
            With OperacionInfo

                ' The issuing location's Nombre goes to "ExpedidoEn". Its address parts follow
                ' later under the "Exp" prefix.
                _FieldValues.Add(New CLS_FieldValues("ExpedidoEn", .ExpedidoEn.Nombre))
                ' Customer identity and fiscal address come from Receptor and
                ' Receptor.DomicilioFical. The latter property is spelled as in the code.
                _FieldValues.Add(New CLS_FieldValues("RFC", .Receptor.Rfc))
                _FieldValues.Add(New CLS_FieldValues("NombreComercial", .Receptor.NombreComercial))
                _FieldValues.Add(New CLS_FieldValues("RazonSocial", .Receptor.RazonSocial))
                _FieldValues.Add(New CLS_FieldValues("Calle", .Receptor.DomicilioFical.Calle))
                _FieldValues.Add(New CLS_FieldValues("NoExterior", .Receptor.DomicilioFical.noExterior))
                _FieldValues.Add(New CLS_FieldValues("NoInterior", .Receptor.DomicilioFical.noInterior))
                _FieldValues.Add(New CLS_FieldValues("Referencia", .Receptor.DomicilioFical.Referencia))
                _FieldValues.Add(New CLS_FieldValues("Colonia", .Receptor.DomicilioFical.Colonia))
                _FieldValues.Add(New CLS_FieldValues("Localidad", .Receptor.DomicilioFical.Localidad))
                _FieldValues.Add(New CLS_FieldValues("Municipio", .Receptor.DomicilioFical.Municipio))
                _FieldValues.Add(New CLS_FieldValues("Estado", .Receptor.DomicilioFical.Estado))
                _FieldValues.Add(New CLS_FieldValues("Pais", .Receptor.DomicilioFical.Pais))
                _FieldValues.Add(New CLS_FieldValues("CodigoPostal", .Receptor.DomicilioFical.CodigoPostal))
                _FieldValues.Add(New CLS_FieldValues("Email", .Receptor.Email))
                ' Payment terms, method, form, currency and exchange rate. Only Paridad is tagged
                ' numeric here.
                _FieldValues.Add(New CLS_FieldValues("CondicionesPago", .CondicionesPago))
                _FieldValues.Add(New CLS_FieldValues("MetododePago", .MetodoPago))
                _FieldValues.Add(New CLS_FieldValues("FormadePago", .FormaPago))
                _FieldValues.Add(New CLS_FieldValues("Moneda", .Moneda))
                _FieldValues.Add(New CLS_FieldValues("Paridad", .Paridad, FieldType.Numeric))
                ' Convert.ToInt32 rounds TasaIva to the nearest integer, with ties going to the
                ' even neighbour. For example, 15.5 gives 16, 16.5 also gives 16, and 16.4 gives
                ' 16. A value outside the Int32 range throws OverflowException.
                _FieldValues.Add(New CLS_FieldValues("numIVA", Convert.ToInt32(.TasaIva), FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("NodeOrden", .NumeroOrden))
                ' NumeroControl is trimmed before the emptiness test, so it must not be Nothing. A
                ' value such as "   " trims to "" and produces no NoControl entry, while " A1 " is
                ' sent as "A1".
                If Not String.IsNullOrEmpty(.NumeroControl.Trim) Then _FieldValues.Add(New CLS_FieldValues("NoControl", .NumeroControl.Trim))
                _FieldValues.Add(New CLS_FieldValues("NoRemision", .NumeroRemision))
                _FieldValues.Add(New CLS_FieldValues("MotivoDescuento", .MotivoDescuento))
                ' The header discount percentage and amount go to "deDescuento" and "Descuento".
                ' The per-line discount is written separately in the detail loop.
                _FieldValues.Add(New CLS_FieldValues("deDescuento", .DescuentoPorciento, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("Descuento", .DescuentoImporte, FieldType.Numeric))
                ' Subtotal, total to pay and computed IVA are sent as given. No totals are
                ' recalculated here, so the caller must supply values that already agree with the
                ' lines.
                _FieldValues.Add(New CLS_FieldValues("TOT_Importe", .Subtotal, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("TotalaPagar", .TotalImporte, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("IVACalculado", .TotalIva, FieldType.Numeric))
                ' The ExpedidoEn address fields map one-to-one onto columns prefixed with "Exp".
                _FieldValues.Add(New CLS_FieldValues("ExpCalle", .ExpedidoEn.Calle))
                _FieldValues.Add(New CLS_FieldValues("ExpNoExterior", .ExpedidoEn.NoExterior))
                _FieldValues.Add(New CLS_FieldValues("ExpNoInterior", .ExpedidoEn.NoInterior))
                _FieldValues.Add(New CLS_FieldValues("ExpReferencia", .ExpedidoEn.Referencia))
                _FieldValues.Add(New CLS_FieldValues("ExpColonia", .ExpedidoEn.Colonia))
                _FieldValues.Add(New CLS_FieldValues("ExpLocalidad", .ExpedidoEn.Localidad))
                _FieldValues.Add(New CLS_FieldValues("ExpMunicipio", .ExpedidoEn.Municipio))
                _FieldValues.Add(New CLS_FieldValues("ExpEstado", .ExpedidoEn.Estado))
                _FieldValues.Add(New CLS_FieldValues("ExpPais", .ExpedidoEn.Pais))
                _FieldValues.Add(New CLS_FieldValues("ExpCodigoPostal", .ExpedidoEn.CodigoPostal))
                _FieldValues.Add(New CLS_FieldValues("ExpLugarExpedicion", .ExpedidoEn.LugarExpedicion))

                ' Observaciones1 is stored under the unnumbered column "Observaciones", while 2 to
                ' 10 keep their number in the column name.
                _FieldValues.Add(New CLS_FieldValues("Observaciones", .Observaciones1))
                _FieldValues.Add(New CLS_FieldValues("Observaciones2", .Observaciones2))
                _FieldValues.Add(New CLS_FieldValues("Observaciones3", .Observaciones3))
                _FieldValues.Add(New CLS_FieldValues("Observaciones4", .Observaciones4))
                _FieldValues.Add(New CLS_FieldValues("Observaciones5", .Observaciones5))
                _FieldValues.Add(New CLS_FieldValues("Observaciones6", .Observaciones6))
                _FieldValues.Add(New CLS_FieldValues("Observaciones7", .Observaciones7))
                _FieldValues.Add(New CLS_FieldValues("Observaciones8", .Observaciones8))
                _FieldValues.Add(New CLS_FieldValues("Observaciones9", .Observaciones9))
                _FieldValues.Add(New CLS_FieldValues("Observaciones10", .Observaciones10))
                ' The ten free numeric header slots are all tagged numeric and are written even
                ' when zero.
                _FieldValues.Add(New CLS_FieldValues("ExtraNumerico1", .ExtraNumerico1, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("ExtraNumerico2", .ExtraNumerico2, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("ExtraNumerico3", .ExtraNumerico3, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("ExtraNumerico4", .ExtraNumerico4, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("ExtraNumerico5", .ExtraNumerico5, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("ExtraNumerico6", .ExtraNumerico6, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("ExtraNumerico7", .ExtraNumerico7, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("ExtraNumerico8", .ExtraNumerico8, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("ExtraNumerico9", .ExtraNumerico9, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("ExtraNumerico10", .ExtraNumerico10, FieldType.Numeric))
                ' Taxable bases and IVA amounts are split by rate columns 0, 10 and 15, followed
                ' by withheld ISR and IVA.
                _FieldValues.Add(New CLS_FieldValues("Gravable0", .TotalGravado0, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("Gravable10", .TotalGravado10, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("Gravable15", .TotalGravado15, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("Iva10", .TotalIva10, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("Iva15", .TotalIva15, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("RetencionISR", .IsrRetenido, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("RetencionIVA", .IvaRetenido, FieldType.Numeric))

                ' Lodging tax and local withheld and transferred taxes are stored as description,
                ' rate and amount triples. Descriptions are text, and rates and amounts are
                ' numeric.
                _FieldValues.Add(New CLS_FieldValues("ISHPorciento", .ISHPorciento, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("ISHImporte", .ISHImporte, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("ImpLocRetenidoDesc", .ImpLocRetenidoDescripcion))
                _FieldValues.Add(New CLS_FieldValues("ImpLocRetenidoTasa", .ImpLocRetenidoTasa, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("ImpLocRetenidoImporte", .ImpLocRetenidoImporte, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("ImpLocTrasladoDesc", .ImpLocTrasladoDescripcion))
                _FieldValues.Add(New CLS_FieldValues("ImpLocTrasladoTasa", .ImpLocTrasladoTasa, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("ImpLocTrasladoImporte", .ImpLocTrasladoImporte, FieldType.Numeric))

                ' The delivery recipient contributes only its names, Colonia and Estado, and the
                ' client key comes from Receptor.
                _FieldValues.Add(New CLS_FieldValues("ClaveCliente", .Receptor.ClaveCliente))
                _FieldValues.Add(New CLS_FieldValues("EntregarANombre", .EntregarA.NombreComercial))
                _FieldValues.Add(New CLS_FieldValues("EntregarARazonSocial", .EntregarA.RazonSocial))
                _FieldValues.Add(New CLS_FieldValues("EntregarAColonia", .EntregarA.DomicilioFical.Colonia))
                _FieldValues.Add(New CLS_FieldValues("EntregarAEstado", .EntregarA.DomicilioFical.Estado))
                _FieldValues.Add(New CLS_FieldValues("NumCtaPago", .NumCtaPago))
                _FieldValues.Add(New CLS_FieldValues("FolioFiscalOrig", .FolioFiscalOriginal))
                _FieldValues.Add(New CLS_FieldValues("SerieFolioFiscalOrig", .SerieFolioFiscalOriginal))
                ' The original folio date is sent only when it is strictly after 1950-01-01. An
                ' unset Date (0001-01-01) is therefore skipped, and so is 1950-01-01 itself,
                ' because the comparison is strict.
                If .FechaFolioFiscalOriginal > New Date(1950, 1, 1) Then _FieldValues.Add(New CLS_FieldValues("FechaFolioFiscalOrig", .FechaFolioFiscalOriginal, FieldType.DateTime))
                _FieldValues.Add(New CLS_FieldValues("MontoFolioFiscalOrig", .MontoFolioFiscalOriginal, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib))
                _FieldValues.Add(New CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal))
                _FieldValues.Add(New CLS_FieldValues("UUIDCFDIRelacionado", .UUIDCFDIRelacionado))
                _FieldValues.Add(New CLS_FieldValues("TipoRelacionCFDIRelacionado", .TipoRelacionCFDIRelacionado))
                _FieldValues.Add(New CLS_FieldValues("UsoCFDI", .UsoCFDI))
                ' FolioNumber, FolioSerie, PDFFile, Pago and CveCtaContable are skipped only when
                ' Nothing or "". They are not trimmed, so a single space is still sent.
                If Not String.IsNullOrEmpty(.FolioNumber) Then _FieldValues.Add(New CLS_FieldValues("FolioNumber", .FolioNumber))
                If Not String.IsNullOrEmpty(.FolioSerie) Then _FieldValues.Add(New CLS_FieldValues("FolioSerie", .FolioSerie))
                ' InvoiceDate uses the same strictly-after-1950 rule as the original folio date.
                If .InvoiceDate > New Date(1950, 1, 1) Then _FieldValues.Add(New CLS_FieldValues("InvoiceDate", .InvoiceDate, FieldType.DateTime))
                If Not String.IsNullOrEmpty(.PDFFile) Then _FieldValues.Add(New CLS_FieldValues("PDFFile", .PDFFile))
                If Not String.IsNullOrEmpty(.Pago) Then _FieldValues.Add(New CLS_FieldValues("Pago", .Pago))
                _FieldValues.Add(New CLS_FieldValues("Departamento", .Departamento))
                If Not String.IsNullOrEmpty(.CveCtaContable) Then _FieldValues.Add(New CLS_FieldValues("CveCtaContable", .CveCtaContable))
                _FieldValues.Add(New CLS_FieldValues("Propina", .Propina, FieldType.Numeric))
                ' GranTotal is included only when positive. Zero or a negative value produces no
                ' entry at all rather than a zero.
                If OperacionInfo.GranTotal > 0 Then _FieldValues.Add(New CLS_FieldValues("GranTotal", .GranTotal, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("UUID", .UUID))
                _FieldValues.Add(New CLS_FieldValues("cxcFolioPoliza", .cxcFolioPoliza))
                _FieldValues.Add(New CLS_FieldValues("cxcFolioPolizaCanc", .cxcFolioPolizaCanc))
                ' CveCtaContablePago is explicitly tagged as Char, unlike the other text fields
                ' around it.
                _FieldValues.Add(New CLS_FieldValues("CveCtaContablePago", .CveCtaContablePago, FieldType.Char))

                ' Observaciones11 through Observaciones25 continue the numbered series, each
                ' written under its own numbered column.
                _FieldValues.Add(New CLS_FieldValues("Observaciones11", .Observaciones11))
                _FieldValues.Add(New CLS_FieldValues("Observaciones12", .Observaciones12))
                _FieldValues.Add(New CLS_FieldValues("Observaciones13", .Observaciones13))
                _FieldValues.Add(New CLS_FieldValues("Observaciones14", .Observaciones14))
                _FieldValues.Add(New CLS_FieldValues("Observaciones15", .Observaciones15))
                _FieldValues.Add(New CLS_FieldValues("Observaciones16", .Observaciones16))
                _FieldValues.Add(New CLS_FieldValues("Observaciones17", .Observaciones17))
                _FieldValues.Add(New CLS_FieldValues("Observaciones18", .Observaciones18))
                _FieldValues.Add(New CLS_FieldValues("Observaciones19", .Observaciones19))
                _FieldValues.Add(New CLS_FieldValues("Observaciones20", .Observaciones20))
                _FieldValues.Add(New CLS_FieldValues("Observaciones21", .Observaciones21))
                _FieldValues.Add(New CLS_FieldValues("Observaciones22", .Observaciones22))
                _FieldValues.Add(New CLS_FieldValues("Observaciones23", .Observaciones23))
                _FieldValues.Add(New CLS_FieldValues("Observaciones24", .Observaciones24))
                _FieldValues.Add(New CLS_FieldValues("Observaciones25", .Observaciones25))

                ' The Boolean is stored as 1 or 0. IIf returns Object, while the If operator used
                ' for IsDraft returns a typed value, but both send 1 for True and 0 for False.
                _FieldValues.Add(New CLS_FieldValues("GenNotaAnticipo", IIf(.GenNotaAnticipo, 1, 0), FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("EstadoPagado", OperacionInfo.EstadoPagado, FieldType.Numeric))

                ' Client id, environmental tax rate and amount, and the fixed-invoice id are
                ' numeric. ImpuestosLocales and quienvende go through the two-argument
                ' constructor.
                _FieldValues.Add(New CLS_FieldValues("IDCliente", OperacionInfo.IDCliente, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("ImpSanAmbientalPorciento", OperacionInfo.ImpSanAmbientalPorciento, FieldType.Numeric))
                _FieldValues.Add(New CLS_FieldValues("ImpSanAmbientalImporte", OperacionInfo.ImpSanAmbientalImporte, FieldType.Numeric))

                _FieldValues.Add(New CLS_FieldValues("ImpuestosLocales", OperacionInfo.ImpuestosLocales))

                _FieldValues.Add(New CLS_FieldValues("quienvende", OperacionInfo.quienvende))

                _FieldValues.Add(New CLS_FieldValues("IDFacturaFija", OperacionInfo.IDFacturaFija, FieldType.Numeric))

                _FieldValues.Add(New CLS_FieldValues("IsDraft", If(OperacionInfo.IsDraft, 1, 0), FieldType.Numeric))

                ' PeriodicidadSAT and MesesSAT are text, while Anio is numeric.
                _FieldValues.Add(New CLS_FieldValues("PeriodicidadSAT", OperacionInfo.PeriodicidadSAT))
                _FieldValues.Add(New CLS_FieldValues("MesesSAT", OperacionInfo.MesesSAT))
                _FieldValues.Add(New CLS_FieldValues("Anio", OperacionInfo.Anio, FieldType.Numeric))

                _FieldValues.Add(New CLS_FieldValues("FacAtrAdquirente", OperacionInfo.FacAtrAdquirente))

                ' ExportacionSAT is the last header entry. New header columns can be appended
                ' after it in the same way.
                _FieldValues.Add(New CLS_FieldValues("ExportacionSAT", .ExportacionSAT))


            End With

            ' Holds one field list per detail line, in the order Detalle enumerates them. An empty
            ' Detalle yields an empty collection, which is still passed to UpdateinBook.
            Dim _FieldValuesCollection As New List(Of List(Of CLS_FieldValues))
            For Each _OperacionDetalle As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                ' A fresh list for each line keeps entries of different lines from mixing.
                Dim _FieldValuesDet As New List(Of CLS_FieldValues)

                With _OperacionDetalle

                    ' The line's Identificacion, not its Codigo, is stored as "ClaveProducto" with
                    ' type Char. Codigo goes separately to "Codigo".
                    _FieldValuesDet.Add(New CLS_FieldValues("ClaveProducto", .Identificacion, FieldType.Char))
                    _FieldValuesDet.Add(New CLS_FieldValues("Codigo", .Codigo))
                    _FieldValuesDet.Add(New CLS_FieldValues("Cantidad", .Cantidad, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("Medida", .Unidades))
                    _FieldValuesDet.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                    _FieldValuesDet.Add(New CLS_FieldValues("ValorUnitario", .ValorUnitario, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("Importe", .Importe, FieldType.Numeric))
                    ' "IVA" and "IvaPorcientoDET" both receive IvaPorciento, and "CantIVADet" and
                    ' "IvaImporteDET" both receive IvaImporte. Each pair is written from one
                    ' source, so the two columns stay equal.
                    _FieldValuesDet.Add(New CLS_FieldValues("IVA", .IvaPorciento, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("ObservacionesDET", .Observaciones))
                    ' Both exclusion flags are converted to 1 or 0 with IIf.
                    _FieldValuesDet.Add(New CLS_FieldValues("ExcluirDelCFD", IIf(.ExcluirDelCFD, 1, 0), FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("ExcluirDeImpresion", IIf(.ExcluirDeImpresion, 1, 0), FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("Pedimento", .Pedimento))
                    ' FhaPedimento is added through the two-argument constructor with no
                    ' FieldType, unlike the header dates, which are tagged FieldType.DateTime.
                    _FieldValuesDet.Add(New CLS_FieldValues("FhaPedimento", .FhaPedimento))
                    _FieldValuesDet.Add(New CLS_FieldValues("Aduana", .AduanaPedimento))
                    _FieldValuesDet.Add(New CLS_FieldValues("CuentaPredial", .CuentaPredial))

                    ' DescuentoImporte feeds both "CantDstoDet" here and "DescuentoDET" further
                    ' down, so the two discount columns always carry the same amount.
                    _FieldValuesDet.Add(New CLS_FieldValues("PorcDstoDet", .DescuentoPorciento, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("CantDstoDet", .DescuentoImporte, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("CantIVADet", .IvaImporte, FieldType.Numeric))
                    ' Each of the IEPS, IVA, withheld IVA, withheld ISR and withheld IEPS taxes is
                    ' sent as an amount and percentage pair, all numeric.
                    _FieldValuesDet.Add(New CLS_FieldValues("IepsImporteDET", .IepsImporte, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("IepsPorcentajeDET", .IepsPorcentaje, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("IvaPorcientoDET", .IvaPorciento, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("IvaImporteDET", .IvaImporte, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("IVARetImporteDET", .IVARetImporte, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("IVARetPorcentajeDET", .IVARetPorcentaje, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("IsrRetImporteDET", .ISRRetImporte, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("IsrRetPorcentajeDET", .ISRRetPorcentaje, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("IepsRetImporteDET", .IepsRetImporte, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("IepsRetPorcentajeDET", .IepsRetPorcentaje, FieldType.Numeric))

                    ' Catalogue product and unit keys are plain text.
                    _FieldValuesDet.Add(New CLS_FieldValues("ClaveProdServ", .ClaveProdServ))
                    _FieldValuesDet.Add(New CLS_FieldValues("ClaveUnidad", .ClaveUnidad))
                    _FieldValuesDet.Add(New CLS_FieldValues("DescuentoDET", .DescuentoImporte, FieldType.Numeric))
                    ' ObservacionesDET2 to ObservacionesDET10 continue the line notes, whose first
                    ' slot was written as "ObservacionesDET".
                    _FieldValuesDet.Add(New CLS_FieldValues("ObservacionesDET2", .Observaciones2))
                    _FieldValuesDet.Add(New CLS_FieldValues("ObservacionesDET3", .Observaciones3))
                    _FieldValuesDet.Add(New CLS_FieldValues("ObservacionesDET4", .Observaciones4))
                    _FieldValuesDet.Add(New CLS_FieldValues("ObservacionesDET5", .Observaciones5))
                    _FieldValuesDet.Add(New CLS_FieldValues("ObservacionesDET6", .Observaciones6))
                    _FieldValuesDet.Add(New CLS_FieldValues("ObservacionesDET7", .Observaciones7))
                    _FieldValuesDet.Add(New CLS_FieldValues("ObservacionesDET8", .Observaciones8))
                    _FieldValuesDet.Add(New CLS_FieldValues("ObservacionesDET9", .Observaciones9))
                    _FieldValuesDet.Add(New CLS_FieldValues("ObservacionesDET10", .Observaciones10))
                    _FieldValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET1", .ExtraNumerico1, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET2", .ExtraNumerico2, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET3", .ExtraNumerico3, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET4", .ExtraNumerico4, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET5", .ExtraNumerico5, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET6", .ExtraNumerico6, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET7", .ExtraNumerico7, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET8", .ExtraNumerico8, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET9", .ExtraNumerico9, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET10", .ExtraNumerico10, FieldType.Numeric))

                    ' The trasladado type fields for IVA and IEPS are text, and the taxable base
                    ' is numeric.
                    _FieldValuesDet.Add(New CLS_FieldValues("TipoIVATrasladado", .TipoIVATrasladado))
                    _FieldValuesDet.Add(New CLS_FieldValues("TipoIEPSTrasladado", .TipoIEPSTrasladado))
                    _FieldValuesDet.Add(New CLS_FieldValues("BaseGravada", .BaseGravada, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("DescripcionLarga", .DescripcionLarga))

                    ' GeneraISH is tagged numeric. ObjetoImp is stored under the column name
                    ' "ObjetoImpuesto".
                    _FieldValuesDet.Add(New CLS_FieldValues("GeneraISH", .GeneraISH, FieldType.Numeric))
                    _FieldValuesDet.Add(New CLS_FieldValues("ObjetoImpuesto", .ObjetoImp))

                End With

                ' The line list is added only after all its entries, so each inner list is
                ' complete when it joins the collection.
                _FieldValuesCollection.Add(_FieldValuesDet)
            Next

            ' UpdateinBook receives the book id, the header list, the per-line lists and the
            ' operation Id used to locate the record, and returns the number of affected rows.
            _RowsAffected = UpdateinBook(_BookId, _FieldValues, _FieldValuesCollection, OperacionInfo.Id, ConnectionString)

            ' For example, if 3 rows are affected and Id is 1024, the method returns 1024. If 0
            ' rows are affected, it returns 0. The Object from IIf is converted to Integer on
            ' return.
            Return IIf(_RowsAffected > 0, OperacionInfo.Id, 0)
        Catch ex As Exception
            ' Any failure, such as a Nothing nested object, an overflowing TasaIva or an error
            ' inside UpdateinBook, reaches the caller as the same exception object. No partial
            ' result is returned.
            Throw ex
        End Try
    End Function


#End Region

End Class
