' Turns one invoice operation and its detail lines into the name/value lists a book insert
' expects, then stores them with a single call. The header goes into one flat list of
' CLS_FieldValues, and each detail line becomes its own list inside a list of rows. Numbers,
' booleans and dates are turned into strings and tagged Numeric or DateTime, while text is passed
' as it is. Some optional values are left out of the header when empty or out of range. Both
' lists, the series' BookId and the inherited ConnectionString then go to InsertinBook, and its
' integer result is returned.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Builds the whole field set in memory before writing anything, so a missing nested object
    ''' fails before the insert call is reached. The column names passed here often differ from the
    ''' property names (Subtotal goes to TOT_Importe, MetodoPago to MetododePago), so a rename on
    ''' either side must keep these string keys matching the book's columns.
    ''' </summary>
    Public Overridable Function Insert(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            Dim year As String = OperacionInfo.FechaFactura.Year.ToString
            Dim month As String = OperacionInfo.FechaFactura.Month.ToString.PadLeft(2, "0"c)

            Dim BookName As String = String.Format("{0}{1}{2}{3}", New String() {Me.m_BookNamePrefix, OperacionInfo.TipoComprobante.TipoCfd, year, month})
            ' Header columns in the order they are added; the detail rows are kept apart in
            ' FilasDET.
            Dim Fields As New List(Of CLS_FieldValues)

            ' Receptor, its DomicilioFical, ExpedidoEn and EntregarA are read with no Nothing
            ' checks, so the caller must fill them in; a Nothing reference raises an exception
            ' that goes to the Catch below.
            With OperacionInfo
                ' Only the branch name is stored here; the rest of ExpedidoEn's address goes to
                ' the Exp-prefixed columns further down.
                Fields.Add(New CLS_FieldValues("ExpedidoEn", .ExpedidoEn.Nombre))
                Fields.Add(New CLS_FieldValues("RFC", .Receptor.Rfc))
                Fields.Add(New CLS_FieldValues("NombreComercial", .Receptor.NombreComercial))
                Fields.Add(New CLS_FieldValues("RazonSocial", .Receptor.RazonSocial))
                ' The receptor's fiscal address is split into one column per part, all taken from
                ' DomicilioFical.
                Fields.Add(New CLS_FieldValues("Calle", .Receptor.DomicilioFical.Calle))
                Fields.Add(New CLS_FieldValues("NoExterior", .Receptor.DomicilioFical.noExterior))
                Fields.Add(New CLS_FieldValues("NoInterior", .Receptor.DomicilioFical.noInterior))
                Fields.Add(New CLS_FieldValues("Referencia", .Receptor.DomicilioFical.Referencia))
                Fields.Add(New CLS_FieldValues("Colonia", .Receptor.DomicilioFical.Colonia))
                Fields.Add(New CLS_FieldValues("Localidad", .Receptor.DomicilioFical.Localidad))
                Fields.Add(New CLS_FieldValues("Municipio", .Receptor.DomicilioFical.Municipio))
                Fields.Add(New CLS_FieldValues("Estado", .Receptor.DomicilioFical.Estado))
                Fields.Add(New CLS_FieldValues("Pais", .Receptor.DomicilioFical.Pais))
                Fields.Add(New CLS_FieldValues("CodigoPostal", .Receptor.DomicilioFical.CodigoPostal))
                Fields.Add(New CLS_FieldValues("Email", .Receptor.Email))

                Fields.Add(New CLS_FieldValues("CondicionesPago", .CondicionesPago))
                Fields.Add(New CLS_FieldValues("MetododePago", .MetodoPago))
                Fields.Add(New CLS_FieldValues("FormadePago", .FormaPago))
                Fields.Add(New CLS_FieldValues("Moneda", .Moneda))
                ' CStr formats numbers with the current culture, so in a culture that uses a comma
                ' as decimal separator 1234.5 becomes "1234,5"; every Numeric field in this method
                ' is built this way.
                Fields.Add(New CLS_FieldValues("Paridad", CStr(.Paridad), ModEnums.FieldType.Numeric))
                ' CInt rounds to the nearest whole number, with halves going to the even
                ' neighbour, before CStr: 16 stays "16", 10.6 becomes "11" and 16.5 becomes "16".
                Fields.Add(New CLS_FieldValues("numIVA", CStr(CInt(.TasaIva)), ModEnums.FieldType.Numeric)) 'Inicialmente solo Iva
                Fields.Add(New CLS_FieldValues("NodeOrden", .NumeroOrden))
                Fields.Add(New CLS_FieldValues("NoControl", .NumeroControl))
                Fields.Add(New CLS_FieldValues("NoRemision", .NumeroControl))

                ' The discount reason, percentage and amount are copied as given; nothing here
                ' checks that the percentage matches the amount.
                Fields.Add(New CLS_FieldValues("MotivoDescuento", .MotivoDescuento))
                Fields.Add(New CLS_FieldValues("deDescuento", CStr(.DescuentoPorciento), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("Descuento", CStr(.DescuentoImporte), ModEnums.FieldType.Numeric))
                'Importes
                Fields.Add(New CLS_FieldValues("TOT_Importe", CStr(.Subtotal), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("TotalaPagar", CStr(.TotalImporte), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("IVACalculado", CStr(.TotalIva), ModEnums.FieldType.Numeric))

                'Lugar de expedicion
                Fields.Add(New CLS_FieldValues("ExpCalle", .ExpedidoEn.Calle))
                Fields.Add(New CLS_FieldValues("ExpNoExterior", .ExpedidoEn.NoExterior))
                Fields.Add(New CLS_FieldValues("ExpNoInterior", .ExpedidoEn.NoInterior))
                Fields.Add(New CLS_FieldValues("ExpReferencia", .ExpedidoEn.Referencia))
                Fields.Add(New CLS_FieldValues("ExpColonia", .ExpedidoEn.Colonia))
                Fields.Add(New CLS_FieldValues("ExpLocalidad", .ExpedidoEn.Localidad))
                Fields.Add(New CLS_FieldValues("ExpMunicipio", .ExpedidoEn.Municipio))
                Fields.Add(New CLS_FieldValues("ExpEstado", .ExpedidoEn.Estado))
                Fields.Add(New CLS_FieldValues("ExpPais", .ExpedidoEn.Pais))
                Fields.Add(New CLS_FieldValues("ExpCodigoPostal", .ExpedidoEn.CodigoPostal))
                Fields.Add(New CLS_FieldValues("ExpLugarExpedicion", .ExpedidoEn.LugarExpedicion))

                ' Fifteen free-text header observation columns exist, filled here and again, for
                ' 11 to 15, further down.
                Fields.Add(New CLS_FieldValues("Observaciones", .Observaciones1))
                Fields.Add(New CLS_FieldValues("Observaciones2", .Observaciones2))
                Fields.Add(New CLS_FieldValues("Observaciones3", .Observaciones3))
                Fields.Add(New CLS_FieldValues("Observaciones4", .Observaciones4))
                Fields.Add(New CLS_FieldValues("Observaciones5", .Observaciones5))

                Fields.Add(New CLS_FieldValues("Observaciones6", .Observaciones6))
                Fields.Add(New CLS_FieldValues("Observaciones7", .Observaciones7))
                Fields.Add(New CLS_FieldValues("Observaciones8", .Observaciones8))
                Fields.Add(New CLS_FieldValues("Observaciones9", .Observaciones9))
                Fields.Add(New CLS_FieldValues("Observaciones10", .Observaciones10))

                ' Ten general-purpose numeric header columns, each turned into a string with the
                ' current culture.
                Fields.Add(New CLS_FieldValues("ExtraNumerico1", CStr(.ExtraNumerico1), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("ExtraNumerico2", CStr(.ExtraNumerico2), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("ExtraNumerico3", CStr(.ExtraNumerico3), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("ExtraNumerico4", CStr(.ExtraNumerico4), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("ExtraNumerico5", CStr(.ExtraNumerico5), ModEnums.FieldType.Numeric))

                Fields.Add(New CLS_FieldValues("ExtraNumerico6", CStr(.ExtraNumerico6), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("ExtraNumerico7", CStr(.ExtraNumerico7), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("ExtraNumerico8", CStr(.ExtraNumerico8), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("ExtraNumerico9", CStr(.ExtraNumerico9), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("ExtraNumerico10", CStr(.ExtraNumerico10), ModEnums.FieldType.Numeric))


                ' Taxable bases and VAT amounts are split by rate into fixed 0, 10 and 15 columns;
                ' a value at another rate has no column of its own here.
                Fields.Add(New CLS_FieldValues("Gravable0", CStr(.TotalGravado0), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("Gravable10", CStr(.TotalGravado10), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("Gravable15", CStr(.TotalGravado15), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("Iva10", CStr(.TotalIva10), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("Iva15", CStr(.TotalIva15), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("RetencionISR", CStr(.IsrRetenido), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("RetencionIVA", CStr(.IvaRetenido), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("ISHPorciento", CStr(.ISHPorciento), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("ISHImporte", CStr(.ISHImporte), ModEnums.FieldType.Numeric))
                ' Local taxes are stored once as withheld and once as transferred, each as a
                ' description, a rate and an amount.
                Fields.Add(New CLS_FieldValues("ImpLocRetenidoDesc", .ImpLocRetenidoDescripcion))
                Fields.Add(New CLS_FieldValues("ImpLocRetenidoTasa", CStr(.ImpLocRetenidoTasa), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("ImpLocRetenidoImporte", CStr(.ImpLocRetenidoImporte), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("ImpLocTrasladoDesc", .ImpLocTrasladoDescripcion))
                Fields.Add(New CLS_FieldValues("ImpLocTrasladoTasa", CStr(.ImpLocTrasladoTasa), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("ImpLocTrasladoImporte", CStr(.ImpLocTrasladoImporte), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("ClaveCliente", .Receptor.ClaveCliente))
                ' Only the name, business name, neighbourhood and state of EntregarA are stored,
                ' not its full address.
                Fields.Add(New CLS_FieldValues("EntregarANombre", .EntregarA.NombreComercial))
                Fields.Add(New CLS_FieldValues("EntregarARazonSocial", .EntregarA.RazonSocial))
                Fields.Add(New CLS_FieldValues("EntregarAColonia", .EntregarA.DomicilioFical.Colonia))
                Fields.Add(New CLS_FieldValues("EntregarAEstado", .EntregarA.DomicilioFical.Estado))
                Fields.Add(New CLS_FieldValues("NumCtaPago", .NumCtaPago))

                ' Data of the original fiscal folio; only its date is conditional, and the amount
                ' is always written, even as zero.
                Fields.Add(New CLS_FieldValues("FolioFiscalOrig", .FolioFiscalOriginal))
                Fields.Add(New CLS_FieldValues("SerieFolioFiscalOrig", .SerieFolioFiscalOriginal))
                ' Dates not later than the start of 1950 count as unset, so Date's default value
                ' leaves this column out of the insert instead of writing a year-one date. CStr
                ' formats the date with the current culture.
                If .FechaFolioFiscalOriginal > New Date(1950, 1, 1) Then Fields.Add(New CLS_FieldValues("FechaFolioFiscalOrig", CStr(.FechaFolioFiscalOriginal), ModEnums.FieldType.DateTime))
                Fields.Add(New CLS_FieldValues("MontoFolioFiscalOrig", CStr(.MontoFolioFiscalOriginal), ModEnums.FieldType.Numeric))


                Fields.Add(New CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib))
                Fields.Add(New CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal))

                Fields.Add(New CLS_FieldValues("UUIDCFDIRelacionado", .UUIDCFDIRelacionado))
                Fields.Add(New CLS_FieldValues("TipoRelacionCFDIRelacionado", .TipoRelacionCFDIRelacionado))

                Fields.Add(New CLS_FieldValues("UsoCFDI", .UsoCFDI))

                ' IIf gives back an Object holding 1 or 0, so True is stored as 1 and False as 0.
                Fields.Add(New CLS_FieldValues("IsGenerated", IIf(.IsGenerated, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))

                ' FolioNumber, FolioSerie, PDFFile, Pago and CveCtaContable are added only when
                ' they hold text; when Nothing or empty, the column is left out of the field list
                ' instead of being sent as an empty string.
                If Not String.IsNullOrEmpty(.FolioNumber) Then
                    Fields.Add(New CLS_FieldValues("FolioNumber", .FolioNumber))
                End If

                If Not String.IsNullOrEmpty(.FolioSerie) Then
                    Fields.Add(New CLS_FieldValues("FolioSerie", .FolioSerie))
                End If

                ' Same 1950 cutoff as the original folio date: an InvoiceDate that was never set
                ' leaves the column out.
                If .InvoiceDate > New Date(1950, 1, 1) Then
                    Fields.Add(New CLS_FieldValues("InvoiceDate", CStr(.InvoiceDate), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                End If

                If Not String.IsNullOrEmpty(.PDFFile) Then
                    Fields.Add(New CLS_FieldValues("PDFFile", .PDFFile))
                End If

                If Not String.IsNullOrEmpty(.Pago) Then
                    Fields.Add(New CLS_FieldValues("Pago", .Pago))
                End If

                ' Departamento, UUID and the accounting policy folios are always added, even when
                ' empty.
                Fields.Add(New CLS_FieldValues("Departamento", .Departamento))

                If Not String.IsNullOrEmpty(.CveCtaContable) Then
                    Fields.Add(New CLS_FieldValues("CveCtaContable", .CveCtaContable))
                End If
                Fields.Add(New CLS_FieldValues("UUID", .UUID))

                Fields.Add(New CLS_FieldValues("cxcFolioPoliza", .cxcFolioPoliza))
                Fields.Add(New CLS_FieldValues("cxcFolioPolizaCanc", .cxcFolioPolizaCanc))

                ' Given the Text type outright, so the account key goes in as text even if it is
                ' made only of digits.
                Fields.Add(New CLS_FieldValues("CveCtaContablePago", .CveCtaContablePago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))

                Fields.Add(New CLS_FieldValues("Propina", CStr(.Propina), ModEnums.FieldType.Numeric))

                ' GranTotal is sent only when it is positive; zero or a negative value leaves the
                ' column out.
                If OperacionInfo.GranTotal > 0 Then
                    Fields.Add(New CLS_FieldValues("GranTotal", CStr(.GranTotal), ModEnums.FieldType.Numeric))
                End If

                ' Observations 11 to 15 are added here, after the other header fields.
                Fields.Add(New CLS_FieldValues("Observaciones11", .Observaciones11))
                Fields.Add(New CLS_FieldValues("Observaciones12", .Observaciones12))
                Fields.Add(New CLS_FieldValues("Observaciones13", .Observaciones13))
                Fields.Add(New CLS_FieldValues("Observaciones14", .Observaciones14))
                Fields.Add(New CLS_FieldValues("Observaciones15", .Observaciones15))
                ' Both booleans are stored as 1 or 0, GenNotaAnticipo through IIf and IsDraft
                ' through If and CStr.
                Fields.Add(New CLS_FieldValues("GenNotaAnticipo", IIf(.GenNotaAnticipo, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("EstadoPagado", CStr(.EstadoPagado), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("IDCliente", CStr(.IDCliente), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("ImpSanAmbientalPorciento", CStr(.ImpSanAmbientalPorciento), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("ImpSanAmbientalImporte", CStr(.ImpSanAmbientalImporte), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("ImpuestosLocales", .ImpuestosLocales))
                Fields.Add(New CLS_FieldValues("IsDraft", CStr(If(.IsDraft, 1, 0)), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("quienvende", .quienvende))
                ' IDFacturaFija and Anio are stored as numbers, while PeriodicidadSAT and MesesSAT
                ' are stored as text as given.
                Fields.Add(New CLS_FieldValues("IDFacturaFija", CStr(.IDFacturaFija), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("PeriodicidadSAT", .PeriodicidadSAT))
                Fields.Add(New CLS_FieldValues("MesesSAT", .MesesSAT))
                Fields.Add(New CLS_FieldValues("Anio", CStr(.Anio), ModEnums.FieldType.Numeric))
                Fields.Add(New CLS_FieldValues("FacAtrAdquirente", .FacAtrAdquirente))
                Fields.Add(New CLS_FieldValues("ExportacionSAT", .ExportacionSAT))
            End With

            '-- Arma matriz de Detalle
            Dim FilasDET As New List(Of List(Of CLS_FieldValues))
            ' One inner list is built per detail line, in the order of OperacionInfo.Detalle. An
            ' empty Detalle yields no rows, yet the header is still inserted. A Detalle of Nothing
            ' makes For Each throw.
            For Each DETinfo As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                ' Each row gets a new list with the same column names in the same order, so every
                ' detail row has the same shape.
                Dim ColumnasDET As New List(Of CLS_FieldValues)
                With DETinfo
                    ' Identificacion goes to the ClaveProducto column as text, so a key made of
                    ' digits keeps any leading zeros.
                    ColumnasDET.Add(New CLS_FieldValues("ClaveProducto", .Identificacion, ModEnums.FieldType.Text))
                    ColumnasDET.Add(New CLS_FieldValues("Codigo", .Codigo))
                    ColumnasDET.Add(New CLS_FieldValues("Cantidad", CStr(.Cantidad), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("Medida", .Unidades))
                    ColumnasDET.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                    ColumnasDET.Add(New CLS_FieldValues("ValorUnitario", CStr(.ValorUnitario), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("Importe", CStr(.Importe), ModEnums.FieldType.Numeric))
                    ' The line's VAT percentage is written twice, to IVA and to IvaPorcientoDET
                    ' (below), so both columns always hold the same value.
                    ColumnasDET.Add(New CLS_FieldValues("IVA", CStr(.IvaPorciento), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("ObservacionesDET", .Observaciones))
                    ' IIf returns 1 or 0 as an Object, and CStr makes it "1" or "0"; True in
                    ' either exclusion flag is stored as 1.
                    ColumnasDET.Add(New CLS_FieldValues("ExcluirDelCFD", CStr(IIf(.ExcluirDelCFD, 1, 0)), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("ExcluirDeImpresion", CStr(IIf(.ExcluirDeImpresion, 1, 0)), ModEnums.FieldType.Numeric))
                    ' Each tax is stored per line as an amount and a percentage, taken as the
                    ' caller computed them.
                    ColumnasDET.Add(New CLS_FieldValues("IepsImporteDET", CStr(.IepsImporte), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("IepsPorcentajeDET", CStr(.IepsPorcentaje), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("IvaPorcientoDET", CStr(.IvaPorciento), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("IvaImporteDET", CStr(.IvaImporte), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("IVARetImporteDET", CStr(.IVARetImporte), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("IVARetPorcentajeDET", CStr(.IVARetPorcentaje), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("IsrRetImporteDET", CStr(.ISRRetImporte), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("IsrRetPorcentajeDET", CStr(.ISRRetPorcentaje), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("IepsRetImporteDET", CStr(.IepsRetImporte), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("IepsRetPorcentajeDET", CStr(.IepsRetPorcentaje), ModEnums.FieldType.Numeric))
                    ' SAT product and unit codes are copied as text, beside the line's own Codigo
                    ' and Medida.
                    ColumnasDET.Add(New CLS_FieldValues("ClaveProdServ", .ClaveProdServ))
                    ColumnasDET.Add(New CLS_FieldValues("ClaveUnidad", .ClaveUnidad))
                    ColumnasDET.Add(New CLS_FieldValues("DescuentoDET", CStr(.DescuentoImporte), ModEnums.FieldType.Numeric))

                    ' The detail observation columns start at 2, because the first is written as
                    ' ObservacionesDET above.
                    ColumnasDET.Add(New CLS_FieldValues("ObservacionesDET2", .Observaciones2))
                    ColumnasDET.Add(New CLS_FieldValues("ObservacionesDET3", .Observaciones3))
                    ColumnasDET.Add(New CLS_FieldValues("ObservacionesDET4", .Observaciones4))
                    ColumnasDET.Add(New CLS_FieldValues("ObservacionesDET5", .Observaciones5))
                    ColumnasDET.Add(New CLS_FieldValues("ObservacionesDET6", .Observaciones6))

                    ColumnasDET.Add(New CLS_FieldValues("ObservacionesDET7", .Observaciones7))
                    ColumnasDET.Add(New CLS_FieldValues("ObservacionesDET8", .Observaciones8))
                    ColumnasDET.Add(New CLS_FieldValues("ObservacionesDET9", .Observaciones9))
                    ColumnasDET.Add(New CLS_FieldValues("ObservacionesDET10", .Observaciones10))
                    ColumnasDET.Add(New CLS_FieldValues("ExtraNumericoDET1", CStr(.ExtraNumerico1), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("ExtraNumericoDET2", CStr(.ExtraNumerico2), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("ExtraNumericoDET3", CStr(.ExtraNumerico3), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("ExtraNumericoDET4", CStr(.ExtraNumerico4), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("ExtraNumericoDET5", CStr(.ExtraNumerico5), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("ExtraNumericoDET6", CStr(.ExtraNumerico6), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("ExtraNumericoDET7", CStr(.ExtraNumerico7), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("ExtraNumericoDET8", CStr(.ExtraNumerico8), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("ExtraNumericoDET9", CStr(.ExtraNumerico9), ModEnums.FieldType.Numeric))
                    ColumnasDET.Add(New CLS_FieldValues("ExtraNumericoDET10", CStr(.ExtraNumerico10), ModEnums.FieldType.Numeric))
                    ' DescripcionLarga is kept apart from Descripcion, and ObjetoImp is stored
                    ' under the column name ObjetoImpuesto.
                    ColumnasDET.Add(New CLS_FieldValues("DescripcionLarga", .DescripcionLarga))
                    ColumnasDET.Add(New CLS_FieldValues("ObjetoImpuesto", .ObjetoImp))
                End With
                ' The row is added only after all its columns are set.
                FilasDET.Add(ColumnasDET)
            Next

            ' The target book comes from the series' BookId, not from any name built in this
            ' method. Header fields, detail rows and the inherited connection string are passed
            ' together, and whatever integer InsertinBook returns is handed back to the caller as
            ' is.
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(OperacionInfo.Serie.BookId, Fields, FilasDET, Me.ConnectionString)
        Catch exError As Exception
            ' Any exception from building the lists or from the insert goes on to the caller; this
            ' method does no cleanup of its own.
            Throw exError
        End Try
    End Function

End Class
