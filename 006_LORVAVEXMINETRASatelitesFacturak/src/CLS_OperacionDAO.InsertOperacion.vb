' Turns one operation object into the flat, typed field lists that the book storage layer takes,
' and hands them to Functions.InsertinBook in a single call. InsertOperacion first builds a header
' list from the operation's own properties and from its ExpedidoEn, Receptor and EntregarA
' sub-objects. It then builds one separate list for each entry of OperacionInfo.Detalle and
' collects them, in order, into a list of lists. Every entry pairs a literal field name with a
' value and a FieldType tag of cmpChar, cmpDble or cmpInt. All state is local to the call: only
' the series' BookId is used, and the method returns whatever integer InsertinBook returns.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer


Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Reads OperacionInfo and SerieInfo but assigns nothing to them. Nothing is sent to the book
    ''' until both lists are complete, so an exception while reading any property, such as a
    ''' sub-object that is Nothing, stops the call before InsertinBook runs. SerieInfo is first
    ''' dereferenced on the return line, so a Nothing series fails only after all the mapping work
    ''' is done.
    ''' </summary>
    Public Function InsertOperacion(SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer

        ' Header list. Each CLS_FieldValues is built from a name string, the source value and a
        ' FieldType, and entries are appended in the order written below, which is the order
        ' InsertinBook receives them in.
        Dim Encabezado As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
        With OperacionInfo
            ' The Exp-prefixed fields copy the issuing place's name and address from ExpedidoEn.
            ' If ExpedidoEn is Nothing, this first line throws a NullReferenceException.
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpedidoEn", .ExpedidoEn.Nombre, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpCalle", .ExpedidoEn.Calle, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpNoExterior", .ExpedidoEn.NoExterior, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpNoInterior", .ExpedidoEn.NoInterior, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpReferencia", .ExpedidoEn.Referencia, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpColonia", .ExpedidoEn.Colonia, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpLocalidad", .ExpedidoEn.Localidad, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpMunicipio", .ExpedidoEn.Municipio, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpEstado", .ExpedidoEn.Estado, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpPais", .ExpedidoEn.Pais, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpCodigoPostal", .ExpedidoEn.CodigoPostal, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            ' Customer identity comes from Receptor, while the customer address is read one level
            ' deeper, from Receptor.DomicilioFical, so both objects must be set for the header to
            ' build.
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveCliente", .Receptor.ClaveCliente, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RFC", .Receptor.Rfc, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreComercial", .Receptor.NombreComercial, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RazonSocial", .Receptor.RazonSocial, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            ' The customer address fields carry no prefix. The issuing-place fields above use the
            ' same words (Calle, Colonia, Estado and so on) behind the Exp prefix, so dropping
            ' that prefix would give two entries with the same name.
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Calle", .Receptor.DomicilioFical.Calle, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoExterior", .Receptor.DomicilioFical.noExterior, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoInterior", .Receptor.DomicilioFical.noInterior, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Referencia", .Receptor.DomicilioFical.Referencia, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Colonia", .Receptor.DomicilioFical.Colonia, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Localidad", .Receptor.DomicilioFical.Localidad, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Municipio", .Receptor.DomicilioFical.Municipio, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Estado", .Receptor.DomicilioFical.Estado, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Pais", .Receptor.DomicilioFical.Pais, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CodigoPostal", .Receptor.DomicilioFical.CodigoPostal, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Email", .Receptor.Email, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            ' Payment terms are passed as text. Source property and field name differ here:
            ' MetodoPago goes to MetododePago and FormaPago to FormadePago, so renaming a property
            ' does not change the stored field name, and the string must be edited separately.
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CondicionesPago", .CondicionesPago, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MetododePago", .MetodoPago, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumCtaPago", .NumCtaPago, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FormadePago", .FormaPago, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Moneda", .Moneda, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            ' NumeroControl, NumeroOrden and NumeroRemision are tagged cmpChar, so they are sent
            ' as text under NoControl, NodeOrden and NoRemision.
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoControl", .NumeroControl, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NodeOrden", .NumeroOrden, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoRemision", .NumeroRemision, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MotivoDescuento", .MotivoDescuento, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            ' From here on, amounts are tagged cmpDble. The general discount is sent as two
            ' fields: its percentage under deDescuento and its amount under Descuento.
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("deDescuento", .DescuentoPorciento, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descuento", .DescuentoImporte, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("numIVA", .TasaIva, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            ' Subtotal is stored under TOT_Importe, TotalImporte under TotalaPagar and TotalIva
            ' under IVACalculado, so in these totals the field names do not follow the property
            ' names.
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TOT_Importe", .Subtotal, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalaPagar", .TotalImporte, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IVACalculado", .TotalIva, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            ' Observaciones1 maps to the unnumbered Observaciones field, while 2 through 10 keep
            ' their number in both the property and the field name.
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones", .Observaciones1, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones2", .Observaciones2, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones3", .Observaciones3, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones4", .Observaciones4, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones5", .Observaciones5, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones6", .Observaciones6, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones7", .Observaciones7, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones8", .Observaciones8, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones9", .Observaciones9, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones10", .Observaciones10, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            ' Ten generic numeric slots, copied one-to-one by number and all tagged cmpDble.
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico1", .ExtraNumerico1, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico2", .ExtraNumerico2, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico3", .ExtraNumerico3, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico4", .ExtraNumerico4, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico5", .ExtraNumerico5, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico6", .ExtraNumerico6, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico7", .ExtraNumerico7, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico8", .ExtraNumerico8, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico9", .ExtraNumerico9, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico10", .ExtraNumerico10, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SumaOfertas", .SumaOfertas, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SumaHoja", .SumaHoja, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            ' AgenteClave is the only header value tagged cmpInt. The agent's name on the next
            ' line goes as text.
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveAgente", .AgenteClave, eBOOK.DataLayer.ModEnums.FieldType.cmpInt))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreAgente", .AgenteNombre, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Ruta", .Ruta, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            ' Taxable bases and VAT are split by rate bucket. Gravable0, Gravable10 and Gravable15
            ' take TotalGravado0, 10 and 15, and Iva10 and Iva15 take the matching TotalIva
            ' amounts. There is no Iva0 field.
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Gravable0", .TotalGravado0, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Gravable10", .TotalGravado10, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Gravable15", .TotalGravado15, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Iva10", .TotalIva10, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Iva15", .TotalIva15, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            ' The special discount, Castigo and FManejo each send an amount field followed by a
            ' percentage field, the percentage name ending in Porc.
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DescEspecial", .DescuentoEspecialImporte, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DescEspPorc", .DescuentoEspecialPorciento, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Castigo", .CastigoImporte, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CastigoPorc", .CastigoPorciento, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FManejo", .FalsoManejoImporte, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FManejoPorc", .FalsoManejoPorciento, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            ' Only four values of EntregarA are copied: its two names, plus the colonia and estado
            ' of its DomicilioFical. Both EntregarA and its DomicilioFical must be set, or these
            ' lines throw.
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarANombre", .EntregarA.NombreComercial, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarARazonSocial", .EntregarA.RazonSocial, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarAColonia", .EntregarA.DomicilioFical.Colonia, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarAEstado", .EntregarA.DomicilioFical.Estado, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
            ' Header IEPS percentage and amount. Detail lines send their own IEPS values under
            ' DET-suffixed names further down.
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsPorcentaje", .IepsPorciento, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            Encabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsImporte", .IepsImporte, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
        End With
        ' Holds one inner list per detail line, in the order in which OperacionInfo.Detalle is
        ' enumerated.
        Dim Detalle As New List(Of List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues))
        ' Declared once outside the loop but assigned a fresh list at the start of each pass.
        ' Reusing one list instance instead would make every entry of Detalle point at the same
        ' record, leaving only the last line's values and a growing pile of duplicate names.
        Dim Registro As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

        ' If Detalle has no items, the loop does nothing and InsertinBook receives the header plus
        ' an empty detail list. If Detalle is Nothing, For Each throws before any insert.
        For Each oDetalle As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
            Registro = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
            With oDetalle
                ' The product key is taken from Identificacion and sent as cmpInt, the only
                ' integer-tagged field in a detail record.
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveProducto", .Identificacion, eBOOK.DataLayer.ModEnums.FieldType.cmpInt))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Cantidad", .Cantidad, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                ' Medida is always the literal "Pieza"; no unit of measure is read from the detail
                ' object.
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Medida", "Pieza", eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValorUnitario", .ValorUnitario, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Importe", .Importe, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Grupo", .ClaveGrupo, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Laboratorio", .Laboratorio, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DescripcionLarga", .DescripcionLarga, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
                ' The per-line discount, VAT percentage and VAT amount use their own names
                ' (PorcDstoDet, CantDstoDet, IVA, CantIVADet), distinct from the header's discount
                ' and VAT fields.
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PorcDstoDet", .DescuentoPorciento, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantDstoDet", .DescuentoImporte, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IVA", .IvaPorciento, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantIVADet", .IvaImporte, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                ' Obsequio is passed through as text as it stands, unlike the two exclusion flags
                ' below, which are converted to numbers first.
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Obsequio", .Obsequio, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Ubicacion", .Ubicacion, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MargenFarmacia", .MargenFarmacia, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Codigo", .Codigo, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PrecioPublico", .PrecioPublico, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                ' IIf evaluates both branches and returns Object, so the Boolean flag becomes a
                ' boxed Integer 1 or 0 that is then tagged cmpDble. For example, ExcluirDelCFD =
                ' True gives 1 and False gives 0.
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExcluirDelCFD", IIf(.ExcluirDelCFD = True, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                ' Same 1 or 0 conversion, applied to the print exclusion flag.
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExcluirDeImpresion", IIf(.ExcluirDeImpresion = True, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PrecioOferta", .PrecioOferta, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PrecioDescuento", .PrecioDescuento, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                ' The DET suffix keeps these names apart from the header's IepsPorcentaje and
                ' IepsImporte, which use the same wording.
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsPorcentajeDET", .IepsPorcentaje, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsImporteDET", .IepsImporte, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))


                ' The detail Observaciones maps to ObservacionesDET without a number, and 2
                ' through 10 append their number after DET, mirroring the header scheme.
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET", .Observaciones, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET2", .Observaciones2, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET3", .Observaciones3, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET4", .Observaciones4, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET5", .Observaciones5, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET6", .Observaciones6, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET7", .Observaciones7, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET8", .Observaciones8, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET9", .Observaciones9, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET10", .Observaciones10, eBOOK.DataLayer.ModEnums.FieldType.cmpChar))

                ' Ten numeric slots per line, copied by number as cmpDble under DET-suffixed names
                ' that match the header's ExtraNumerico fields apart from that suffix.
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET1", .ExtraNumerico1, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET2", .ExtraNumerico2, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET3", .ExtraNumerico3, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET4", .ExtraNumerico4, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET5", .ExtraNumerico5, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET6", .ExtraNumerico6, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET7", .ExtraNumerico7, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET8", .ExtraNumerico8, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET9", .ExtraNumerico9, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
                Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET10", .ExtraNumerico10, eBOOK.DataLayer.ModEnums.FieldType.cmpDble))
            End With
            ' The finished record is appended only after all its fields are added, so Detalle ends
            ' with exactly one list per detail item, and each list holds the same sequence of
            ' names.
            Detalle.Add(Registro)

        Next

        ' Only SerieInfo.BookId is taken from the series. The header and detail lists are passed
        ' exactly as built, and the integer that InsertinBook returns is returned unchanged to the
        ' caller.
        Return Functions.InsertinBook(SerieInfo.BookId, Encabezado, Detalle)


    End Function

End Class
