' Writes an edited invoice operation back to its book storage in a single call to
' Functions.UpdateinBook. Update turns the header of a CLS_OperacionInfo into a list of column
' name and value pairs, and turns each detail line into its own list. It then passes the header
' list, the detail lists, the book id, the record id and the inherited ConnectionString to
' UpdateinBook. Numbers, flags and dates are turned into strings with CStr first, and several
' optional fields are left out of the header when they are empty or unset. The caller gets the
' operation's Id back when UpdateinBook returns a value above zero, and 0 otherwise.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer


Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region "Comandos CRUD"



    ''' <summary>
    ''' All column lists are built in memory before storage is touched. If reading OperacionInfo
    ''' fails, for example because a sub-object is Nothing, the method throws before UpdateinBook
    ''' runs and nothing is written. The method only reads OperacionInfo's properties and assigns
    ''' nothing to them.
    ''' </summary>
    Public Overridable Function Update(ByVal OperacionInfo As CLS_OperacionInfo) As Integer

        ' The Catch only rethrows, so every exception reaches the caller. This covers failures
        ' while building the lists and failures inside UpdateinBook. On error there is no partial
        ' result and no 0 return.
        Try
            ' Holds one inner list per detail line, in the same order as OperacionInfo.Detalle.
            ' Each inner list carries that line's column values.
            Dim KeysDet As List(Of List(Of CLS_FieldValues))
            Dim ColumnValues As List(Of CLS_FieldValues)

            Dim NewBookName As String = String.Format("{0}{1}", Me.m_BookNamePrefix, OperacionInfo.TipoComprobante.TipoCfd.ToString)
            NewBookName = String.Format("{0}{1}{2}", NewBookName, OperacionInfo.FechaFactura.ToString("yy"), OperacionInfo.FechaFactura.ToString("MM"))
            ' The target book comes from the operation itself and is passed unchanged to
            ' UpdateinBook, together with OperacionInfo.Id as the record to update.
            Dim BookId As Integer = OperacionInfo.BookId

            ColumnValues = New List(Of CLS_FieldValues)
            ' Every nested object read below must be non-Nothing: Receptor,
            ' Receptor.DomicilioFical, ExpedidoEn and EntregarA. Otherwise a
            ' NullReferenceException stops the method before anything is written. Plain string
            ' properties use the two-argument constructor. Values converted with CStr carry a
            ' third argument, which is 3 for numbers and flags and 1 for dates.
            With OperacionInfo

                ColumnValues.Add(New CLS_FieldValues("ExpedidoEn", .ExpedidoEn.Nombre))
                ColumnValues.Add(New CLS_FieldValues("RFC", .Receptor.Rfc))
                ColumnValues.Add(New CLS_FieldValues("NombreComercial", .Receptor.NombreComercial))
                ColumnValues.Add(New CLS_FieldValues("RazonSocial", .Receptor.RazonSocial))
                ColumnValues.Add(New CLS_FieldValues("Calle", .Receptor.DomicilioFical.Calle))
                ColumnValues.Add(New CLS_FieldValues("NoExterior", .Receptor.DomicilioFical.noExterior))
                ColumnValues.Add(New CLS_FieldValues("NoInterior", .Receptor.DomicilioFical.noInterior))
                ColumnValues.Add(New CLS_FieldValues("Referencia", .Receptor.DomicilioFical.Referencia))
                ColumnValues.Add(New CLS_FieldValues("Colonia", .Receptor.DomicilioFical.Colonia))
                ColumnValues.Add(New CLS_FieldValues("Localidad", .Receptor.DomicilioFical.Localidad))
                ColumnValues.Add(New CLS_FieldValues("Municipio", .Receptor.DomicilioFical.Municipio))
                ColumnValues.Add(New CLS_FieldValues("Estado", .Receptor.DomicilioFical.Estado))
                ColumnValues.Add(New CLS_FieldValues("Pais", .Receptor.DomicilioFical.Pais))
                ColumnValues.Add(New CLS_FieldValues("CodigoPostal", .Receptor.DomicilioFical.CodigoPostal))
                ColumnValues.Add(New CLS_FieldValues("Email", .Receptor.Email))
                ColumnValues.Add(New CLS_FieldValues("CondicionesPago", .CondicionesPago))
                ColumnValues.Add(New CLS_FieldValues("MetododePago", .MetodoPago))
                ColumnValues.Add(New CLS_FieldValues("FormadePago", .FormaPago))
                ColumnValues.Add(New CLS_FieldValues("Moneda", .Moneda))
                ' CStr formats numbers with the current culture, so the decimal separator in these
                ' strings follows the thread's culture. For example, 17.25 becomes "17,25" under a
                ' culture that uses a comma.
                ColumnValues.Add(New CLS_FieldValues("Paridad", CStr(.Paridad), 3))
                ' For a Double or Decimal TasaIva, Convert.ToInt32 rounds to the nearest whole
                ' number, and halves go to the even neighbour: 15.6 gives 16, 15.5 gives 16 and
                ' 16.5 also gives 16. Any fractional part of the rate is therefore lost in numIVA.
                ColumnValues.Add(New CLS_FieldValues("numIVA", CStr(Convert.ToInt32(.TasaIva)), 3))
                ColumnValues.Add(New CLS_FieldValues("NodeOrden", .NumeroOrden))
                ' Trim runs before the emptiness test, so NumeroControl must not be Nothing. A
                ' value made only of spaces counts as empty, and no NoControl column is sent. A
                ' real value is stored without its surrounding spaces, so "  A12 " becomes "A12".
                If (Not String.IsNullOrEmpty(.NumeroControl.Trim)) Then
                    ColumnValues.Add(New CLS_FieldValues("NoControl", .NumeroControl.Trim))
                End If
                ColumnValues.Add(New CLS_FieldValues("NoRemision", .NumeroRemision))
                ColumnValues.Add(New CLS_FieldValues("MotivoDescuento", .MotivoDescuento))
                ColumnValues.Add(New CLS_FieldValues("deDescuento", CStr(.DescuentoPorciento), 3))
                ColumnValues.Add(New CLS_FieldValues("Descuento", CStr(.DescuentoImporte), 3))
                ColumnValues.Add(New CLS_FieldValues("TOT_Importe", CStr(.Subtotal), 3))
                ColumnValues.Add(New CLS_FieldValues("TotalaPagar", CStr(.TotalImporte), 3))
                ColumnValues.Add(New CLS_FieldValues("IVACalculado", CStr(.TotalIva), 3))


                ColumnValues.Add(New CLS_FieldValues("ExpCalle", .ExpedidoEn.Calle))
                ColumnValues.Add(New CLS_FieldValues("ExpNoExterior", .ExpedidoEn.NoExterior))
                ColumnValues.Add(New CLS_FieldValues("ExpNoInterior", .ExpedidoEn.NoInterior))
                ColumnValues.Add(New CLS_FieldValues("ExpReferencia", .ExpedidoEn.Referencia))
                ColumnValues.Add(New CLS_FieldValues("ExpColonia", .ExpedidoEn.Colonia))
                ColumnValues.Add(New CLS_FieldValues("ExpLocalidad", .ExpedidoEn.Localidad))
                ColumnValues.Add(New CLS_FieldValues("ExpMunicipio", .ExpedidoEn.Municipio))
                ColumnValues.Add(New CLS_FieldValues("ExpEstado", .ExpedidoEn.Estado))
                ColumnValues.Add(New CLS_FieldValues("ExpPais", .ExpedidoEn.Pais))
                ColumnValues.Add(New CLS_FieldValues("ExpCodigoPostal", .ExpedidoEn.CodigoPostal))
                ColumnValues.Add(New CLS_FieldValues("ExpLugarExpedicion", .ExpedidoEn.LugarExpedicion))
                ColumnValues.Add(New CLS_FieldValues("Observaciones", .Observaciones1))
                ColumnValues.Add(New CLS_FieldValues("Observaciones2", .Observaciones2))
                ColumnValues.Add(New CLS_FieldValues("Observaciones3", .Observaciones3))
                ColumnValues.Add(New CLS_FieldValues("Observaciones4", .Observaciones4))
                ColumnValues.Add(New CLS_FieldValues("Observaciones5", .Observaciones5))
                ColumnValues.Add(New CLS_FieldValues("Observaciones6", .Observaciones6))
                ColumnValues.Add(New CLS_FieldValues("Observaciones7", .Observaciones7))
                ColumnValues.Add(New CLS_FieldValues("Observaciones8", .Observaciones8))
                ColumnValues.Add(New CLS_FieldValues("Observaciones9", .Observaciones9))
                ColumnValues.Add(New CLS_FieldValues("Observaciones10", .Observaciones10))

                ColumnValues.Add(New CLS_FieldValues("ExtraNumerico1", CStr(.ExtraNumerico1), 3))
                ColumnValues.Add(New CLS_FieldValues("ExtraNumerico2", CStr(.ExtraNumerico2), 3))
                ColumnValues.Add(New CLS_FieldValues("ExtraNumerico3", CStr(.ExtraNumerico3), 3))
                ColumnValues.Add(New CLS_FieldValues("ExtraNumerico4", CStr(.ExtraNumerico4), 3))
                ColumnValues.Add(New CLS_FieldValues("ExtraNumerico5", CStr(.ExtraNumerico5), 3))
                ColumnValues.Add(New CLS_FieldValues("ExtraNumerico6", CStr(.ExtraNumerico6), 3))
                ColumnValues.Add(New CLS_FieldValues("ExtraNumerico7", CStr(.ExtraNumerico7), 3))
                ColumnValues.Add(New CLS_FieldValues("ExtraNumerico8", CStr(.ExtraNumerico8), 3))
                ColumnValues.Add(New CLS_FieldValues("ExtraNumerico9", CStr(.ExtraNumerico9), 3))
                ColumnValues.Add(New CLS_FieldValues("ExtraNumerico10", CStr(.ExtraNumerico10), 3))


                ColumnValues.Add(New CLS_FieldValues("Gravable0", CStr(.TotalGravado0), 3))
                ColumnValues.Add(New CLS_FieldValues("Gravable10", CStr(.TotalGravado10), 3))
                ColumnValues.Add(New CLS_FieldValues("Gravable15", CStr(.TotalGravado15), 3))
                ColumnValues.Add(New CLS_FieldValues("Iva10", CStr(.TotalIva10), 3))
                ColumnValues.Add(New CLS_FieldValues("Iva15", CStr(.TotalIva15), 3))


                ColumnValues.Add(New CLS_FieldValues("RetencionISR", CStr(.IsrRetenido), 3))
                ColumnValues.Add(New CLS_FieldValues("RetencionIVA", CStr(.IvaRetenido), 3))
                ColumnValues.Add(New CLS_FieldValues("ISHPorciento", CStr(.ISHPorciento), 3))
                ColumnValues.Add(New CLS_FieldValues("ISHImporte", CStr(.ISHImporte), 3))

                ColumnValues.Add(New CLS_FieldValues("ImpLocRetenidoDesc", .ImpLocRetenidoDescripcion))
                ColumnValues.Add(New CLS_FieldValues("ImpLocRetenidoTasa", CStr(.ImpLocRetenidoTasa), 3))
                ColumnValues.Add(New CLS_FieldValues("ImpLocRetenidoImporte", CStr(.ImpLocRetenidoImporte), 3))
                ColumnValues.Add(New CLS_FieldValues("ImpLocTrasladoDesc", .ImpLocTrasladoDescripcion))
                ColumnValues.Add(New CLS_FieldValues("ImpLocTrasladoTasa", CStr(.ImpLocTrasladoTasa), 3))
                ColumnValues.Add(New CLS_FieldValues("ImpLocTrasladoImporte", CStr(.ImpLocTrasladoImporte), 3))


                ColumnValues.Add(New CLS_FieldValues("ClaveCliente", .Receptor.ClaveCliente))
                ColumnValues.Add(New CLS_FieldValues("EntregarANombre", .EntregarA.NombreComercial))
                ColumnValues.Add(New CLS_FieldValues("EntregarARazonSocial", .EntregarA.RazonSocial))
                ColumnValues.Add(New CLS_FieldValues("EntregarAColonia", .EntregarA.DomicilioFical.Colonia))
                ColumnValues.Add(New CLS_FieldValues("EntregarAEstado", .EntregarA.DomicilioFical.Estado))
                ColumnValues.Add(New CLS_FieldValues("NumCtaPago", .NumCtaPago))
                ColumnValues.Add(New CLS_FieldValues("FolioFiscalOrig", .FolioFiscalOriginal))
                ColumnValues.Add(New CLS_FieldValues("SerieFolioFiscalOrig", .SerieFolioFiscalOriginal))

                ' Midnight on 1 January 1950 is the cut-off for an unset date. A date at or before
                ' it, including the default Date value, leaves FechaFolioFiscalOrig out of the
                ' list entirely instead of sending an empty date. InvoiceDate and FechaTimbrado
                ' below use the same cut-off.
                If (.FechaFolioFiscalOriginal > New Date(1950, 1, 1)) Then
                    ColumnValues.Add(New CLS_FieldValues("FechaFolioFiscalOrig", CStr(.FechaFolioFiscalOriginal), 1))
                End If

                ColumnValues.Add(New CLS_FieldValues("MontoFolioFiscalOrig", CStr(.MontoFolioFiscalOriginal), 3))
                ColumnValues.Add(New CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib))
                ColumnValues.Add(New CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal))
                ColumnValues.Add(New CLS_FieldValues("UUIDCFDIRelacionado", .UUIDCFDIRelacionado))
                ColumnValues.Add(New CLS_FieldValues("TipoRelacionCFDIRelacionado", .TipoRelacionCFDIRelacionado))
                ColumnValues.Add(New CLS_FieldValues("UsoCFDI", .UsoCFDI))

                ' Unlike the NoControl check, this check does not trim. A FolioNumber made of
                ' spaces is still sent, and only Nothing or "" leaves the column out. FolioSerie
                ' is handled the same way.
                If (Not String.IsNullOrEmpty(.FolioNumber)) Then
                    ColumnValues.Add(New CLS_FieldValues("FolioNumber", .FolioNumber))
                End If
                If (Not String.IsNullOrEmpty(.FolioSerie)) Then
                    ColumnValues.Add(New CLS_FieldValues("FolioSerie", .FolioSerie))
                End If
                If (.InvoiceDate > New Date(1950, 1, 1)) Then
                    ColumnValues.Add(New CLS_FieldValues("InvoiceDate", CStr(.InvoiceDate), 1))
                End If

                If (.FechaTimbrado > New Date(1950, 1, 1)) Then
                    ColumnValues.Add(New CLS_FieldValues("FechaTimbrado", CStr(.FechaTimbrado), 1))
                End If
                ' The related comprobante's book id and record id are stored as numeric columns
                ' next to the operation's own data.
                ColumnValues.Add(New CLS_FieldValues("ComprobanteBookId", CStr(.CfdBookId), 3))
                ColumnValues.Add(New CLS_FieldValues("ComprobanteId", CStr(.CfdId), 3))

                ColumnValues.Add(New CLS_FieldValues("Version", .Version))
                ' PDFFile and Pago are optional. Nothing or "" sends no column for them, while any
                ' other value, even whitespace, is sent as it is.
                If (Not String.IsNullOrEmpty(.PDFFile)) Then
                    ColumnValues.Add(New CLS_FieldValues("PDFFile", .PDFFile))
                End If
                If (Not String.IsNullOrEmpty(.Pago)) Then
                    ColumnValues.Add(New CLS_FieldValues("Pago", .Pago))
                End If

                ColumnValues.Add(New CLS_FieldValues("Departamento", .Departamento))
                ' CveCtaContable is sent only when it is not Nothing or "". CveCtaContablePago
                ' further down is always sent.
                If (Not String.IsNullOrEmpty(.CveCtaContable)) Then
                    ColumnValues.Add(New CLS_FieldValues("CveCtaContable", .CveCtaContable))
                End If
                ColumnValues.Add(New CLS_FieldValues("Propina", CStr(.Propina), 3))


                ' Only a positive GranTotal is sent. Zero or a negative amount leaves the
                ' GranTotal column out of the update, while Propina above is always sent, even
                ' when zero.
                If (OperacionInfo.GranTotal > 0) Then
                    ColumnValues.Add(New CLS_FieldValues("GranTotal", CStr(.GranTotal), 3))
                End If

                ColumnValues.Add(New CLS_FieldValues("UUID", .UUID))
                ColumnValues.Add(New CLS_FieldValues("cxcFolioPoliza", .cxcFolioPoliza))
                ColumnValues.Add(New CLS_FieldValues("cxcFolioPolizaCanc", .cxcFolioPolizaCanc))


                ' CveCtaContablePago is the only header value passed with 2 as its third argument.
                ' The similar CveCtaContable above uses the two-argument form.
                ColumnValues.Add(New CLS_FieldValues("CveCtaContablePago", .CveCtaContablePago, 2))
                ColumnValues.Add(New CLS_FieldValues("Observaciones11", .Observaciones11))
                ColumnValues.Add(New CLS_FieldValues("Observaciones12", .Observaciones12))
                ColumnValues.Add(New CLS_FieldValues("Observaciones13", .Observaciones13))
                ColumnValues.Add(New CLS_FieldValues("Observaciones14", .Observaciones14))
                ColumnValues.Add(New CLS_FieldValues("Observaciones15", .Observaciones15))
                ColumnValues.Add(New CLS_FieldValues("Observaciones16", .Observaciones16))
                ColumnValues.Add(New CLS_FieldValues("Observaciones17", .Observaciones17))
                ColumnValues.Add(New CLS_FieldValues("Observaciones18", .Observaciones18))
                ColumnValues.Add(New CLS_FieldValues("Observaciones19", .Observaciones19))
                ColumnValues.Add(New CLS_FieldValues("Observaciones20", .Observaciones20))
                ColumnValues.Add(New CLS_FieldValues("Observaciones21", .Observaciones21))
                ColumnValues.Add(New CLS_FieldValues("Observaciones22", .Observaciones22))
                ColumnValues.Add(New CLS_FieldValues("Observaciones23", .Observaciones23))
                ColumnValues.Add(New CLS_FieldValues("Observaciones24", .Observaciones24))
                ColumnValues.Add(New CLS_FieldValues("Observaciones25", .Observaciones25))

                ' Booleans are stored as the strings "1" or "0", so True gives "1". IIf returns
                ' Object, so CStr receives a boxed Integer. The If operator used for IsDraft below
                ' gives the same strings.
                ColumnValues.Add(New CLS_FieldValues("GenNotaAnticipo", CStr(IIf(.GenNotaAnticipo, 1, 0)), 3))
                ColumnValues.Add(New CLS_FieldValues("EstadoPagado", CStr(.EstadoPagado), 3))
                ColumnValues.Add(New CLS_FieldValues("IDCliente", CStr(.IDCliente), 3))

                ColumnValues.Add(New CLS_FieldValues("ImpSanAmbientalPorciento", CStr(.ImpSanAmbientalPorciento), 3))
                ColumnValues.Add(New CLS_FieldValues("ImpSanAmbientalImporte", CStr(.ImpSanAmbientalImporte), 3))

                ColumnValues.Add(New CLS_FieldValues("ImpuestosLocales", .ImpuestosLocales))

                ColumnValues.Add(New CLS_FieldValues("quienvende", .quienvende))

                ColumnValues.Add(New CLS_FieldValues("IDFacturaFija", CStr(.IDFacturaFija), 3))

                ColumnValues.Add(New CLS_FieldValues("IsDraft", CStr(If(.IsDraft, 1, 0)), 3))


                ColumnValues.Add(New CLS_FieldValues("PeriodicidadSAT", .PeriodicidadSAT))
                ColumnValues.Add(New CLS_FieldValues("MesesSAT", .MesesSAT))
                ' The year goes to the AnioSAT column from the Anio property. PeriodicidadSAT and
                ' MesesSAT are sent as they are, with no empty check.
                ColumnValues.Add(New CLS_FieldValues("AnioSAT", CStr(.Anio), 3))

                ColumnValues.Add(New CLS_FieldValues("FacAtrAdquirente", .FacAtrAdquirente))
                ColumnValues.Add(New CLS_FieldValues("ExportacionSAT", .ExportacionSAT))
                ' RegimenFiscalReceptor is read from Receptor rather than from the operation.
                ' FacAtrAdquirente and ExportacionSAT just above are sent without any empty check.
                ColumnValues.Add(New CLS_FieldValues("RegimenFiscalReceptor", .Receptor.RegimenFiscalReceptor))


                ' IsGenerated follows the same True to "1", False to "0" conversion as the other
                ' header flags.
                ColumnValues.Add(New CLS_FieldValues("IsGenerated", CStr( IIf( .IsGenerated, 1, 0 )), 3))

            End With

            ' An empty Detalle leaves KeysDet as an empty list, and that empty list is still
            ' passed to UpdateinBook. A Detalle that is Nothing makes the For Each throw a
            ' NullReferenceException.
            KeysDet = New List(Of List(Of CLS_FieldValues))
            For Each DetalleInfo As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                Dim ColumnValuesDet As List(Of CLS_FieldValues)

                ' A fresh list is created for each line so that each detail's values stay
                ' separate. Reusing one list would make every entry of KeysDet refer to the same
                ' set of columns.
                ColumnValuesDet = New List(Of CLS_FieldValues)
                With DetalleInfo
                    ' ClaveProducto is filled from the Identificacion property with 2 as the third
                    ' argument. Codigo is a separate column taken from the same line.
                    ColumnValuesDet.Add(New CLS_FieldValues("ClaveProducto", .Identificacion, 2))
                    ColumnValuesDet.Add(New CLS_FieldValues("Codigo", .Codigo))
                    ColumnValuesDet.Add(New CLS_FieldValues("Cantidad", CStr(.Cantidad), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("Medida", .Unidades))
                    ColumnValuesDet.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                    ColumnValuesDet.Add(New CLS_FieldValues("ValorUnitario", CStr(.ValorUnitario), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("Importe", CStr(.Importe), 3))

                    ' The IVA column and IvaPorcientoDET below both receive IvaPorciento.
                    ' Likewise, CantIVADet and IvaImporteDET both receive IvaImporte. A change to
                    ' either source must keep both columns of each pair in mind.
                    ColumnValuesDet.Add(New CLS_FieldValues("IVA", CStr(.IvaPorciento), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("ObservacionesDET", .Observaciones))
                    ColumnValuesDet.Add(New CLS_FieldValues("ExcluirDelCFD", CStr(IIf(.ExcluirDelCFD, 1, 0)), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("ExcluirDeImpresion", CStr(IIf(.ExcluirDeImpresion, 1, 0)), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("Pedimento", .Pedimento))
                    ' FhaPedimento is passed without CStr and without a third argument. It gets no
                    ' date cut-off check like the header dates.
                    ColumnValuesDet.Add(New CLS_FieldValues("FhaPedimento", .FhaPedimento))
                    ColumnValuesDet.Add(New CLS_FieldValues("Aduana", .AduanaPedimento))
                    ColumnValuesDet.Add(New CLS_FieldValues("CuentaPredial", .CuentaPredial))
                    ColumnValuesDet.Add(New CLS_FieldValues("PorcDstoDet", CStr(.DescuentoPorciento), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("CantDstoDet", CStr(.DescuentoImporte), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("CantIVADet", CStr(.IvaImporte), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("IepsImporteDET", CStr(.IepsImporte), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("IepsPorcentajeDET", CStr(.IepsPorcentaje), 3))

                    ColumnValuesDet.Add(New CLS_FieldValues("IvaPorcientoDET", CStr(.IvaPorciento), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("IvaImporteDET", CStr(.IvaImporte), 3))

                    ColumnValuesDet.Add(New CLS_FieldValues("IVARetImporteDET", CStr(.IVARetImporte), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("IVARetPorcentajeDET", CStr(.IVARetPorcentaje), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("IsrRetImporteDET", CStr(.ISRRetImporte), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("IsrRetPorcentajeDET", CStr(.ISRRetPorcentaje), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("IepsRetImporteDET", CStr(.IepsRetImporte), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("IepsRetPorcentajeDET", CStr(.IepsRetPorcentaje), 3))

                    ColumnValuesDet.Add(New CLS_FieldValues("ClaveProdServ", .ClaveProdServ))
                    ColumnValuesDet.Add(New CLS_FieldValues("ClaveUnidad", .ClaveUnidad))
                    ' DescuentoDET receives DescuentoImporte, which is already sent as
                    ' CantDstoDet. A change to the line discount affects both columns.
                    ColumnValuesDet.Add(New CLS_FieldValues("DescuentoDET", CStr(.DescuentoImporte), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("ObservacionesDET2", .Observaciones2))

                    ColumnValuesDet.Add(New CLS_FieldValues("ObservacionesDET3", .Observaciones3))
                    ColumnValuesDet.Add(New CLS_FieldValues("ObservacionesDET4", .Observaciones4))
                    ColumnValuesDet.Add(New CLS_FieldValues("ObservacionesDET5", .Observaciones5))
                    ColumnValuesDet.Add(New CLS_FieldValues("ObservacionesDET6", .Observaciones6))
                    ColumnValuesDet.Add(New CLS_FieldValues("ObservacionesDET7", .Observaciones7))
                    ColumnValuesDet.Add(New CLS_FieldValues("ObservacionesDET8", .Observaciones8))
                    ColumnValuesDet.Add(New CLS_FieldValues("ObservacionesDET9", .Observaciones9))
                    ColumnValuesDet.Add(New CLS_FieldValues("ObservacionesDET10", .Observaciones10))


                    ColumnValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET1", CStr(.ExtraNumerico1), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET2", CStr(.ExtraNumerico2), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET3", CStr(.ExtraNumerico3), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET4", CStr(.ExtraNumerico4), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET5", CStr(.ExtraNumerico5), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET6", CStr(.ExtraNumerico6), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET7",  CStr(.ExtraNumerico7), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET8",  CStr(.ExtraNumerico8), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET9",  CStr(.ExtraNumerico9), 3))
                    ColumnValuesDet.Add(New CLS_FieldValues("ExtraNumericoDET10",  CStr(.ExtraNumerico10), 3))

                    ColumnValuesDet.Add(New CLS_FieldValues("TipoIVATrasladado", .TipoIVATrasladado))
                    ColumnValuesDet.Add(New CLS_FieldValues("TipoIEPSTrasladado", .TipoIEPSTrasladado))

                    ColumnValuesDet.Add(New CLS_FieldValues("BaseGravada", CStr(.BaseGravada), 3))

                    ColumnValuesDet.Add(New CLS_FieldValues("DescripcionLarga", .DescripcionLarga))
                    ' GeneraISH goes through CStr with 3 like the numeric columns. It is not
                    ' mapped through IIf the way ExcluirDelCFD and ExcluirDeImpresion are, so its
                    ' own CStr text is what gets sent.
                    ColumnValuesDet.Add(New CLS_FieldValues("GeneraISH", CStr(.GeneraISH), 3))

                    ColumnValuesDet.Add(New CLS_FieldValues("ObjetoImpuesto", .ObjetoImp))
                End With

                ' The finished line list is appended in loop order, so the nth inner list matches
                ' the nth element of Detalle.
                KeysDet.Add(ColumnValuesDet)
            Next

            ' IIf evaluates both branches and returns Object, which is converted back to Integer
            ' on return. For example, if UpdateinBook returns 1 for an operation with Id 42, the
            ' result is 42. If it returns 0 or a negative number, the result is 0. An operation
            ' whose Id is 0 returns 0 either way.
            Return IIf(Functions.UpdateinBook(BookId, ColumnValues, KeysDet, OperacionInfo.Id, ConnectionString) > 0, OperacionInfo.Id, 0)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
