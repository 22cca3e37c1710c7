' Gathers one operation's header values and its detail lines into lists of named field values, and
' hands them to Functions.UpdateinBook for the book that the series points to. Header values come
' from OperacionInfo and its ExpedidoEn, Receptor and EntregarA sub-objects. Each item of
' OperacionInfo.Detalle becomes its own list inside ListDetail, in the order the collection
' enumerates. SerieInfo only supplies BookId. The operation's Id goes in as the key and comes back
' as the result only when UpdateinBook returns a count above zero.
Imports System.String
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.Satelites.Procnasa
Imports System.Data.OleDb

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject


#Region " Update "

    ''' <summary>
    ''' Builds the full header and detail field lists, then makes a single UpdateinBook call and
    ''' returns either OperacionInfo.Id or 0. OperacionInfo, its ExpedidoEn, Receptor,
    ''' Receptor.DomicilioFical, EntregarA, EntregarA.DomicilioFical and Detalle are all
    ''' dereferenced without checks, so a Nothing in any of them throws NullReferenceException
    ''' before anything is written.
    ''' </summary>
    Public Function UpdateOperacion(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Int32
        ' Each CLS_FieldValues pairs a field name string with a value, optionally tagged with a
        ' FieldType. The names here, not the property names, are what UpdateinBook receives.
        Dim ValuesHeader As New List(Of CLS_FieldValues)
        ' A fresh list is assigned for every detail line. Reusing a single instance would leave
        ' every entry of ListDetail pointing at the same list, holding only the last line's
        ' values.
        Dim ValuesDetail As List(Of CLS_FieldValues)
        ' Holds one field list per detail line. If Detalle is empty, this stays empty and
        ' UpdateinBook gets only header values.
        Dim ListDetail As New List(Of List(Of CLS_FieldValues))

        With OperacionInfo
            ' The ExpedidoEn address goes to fields prefixed Exp, except its Nombre, which goes to
            ' the field named ExpedidoEn itself.
            ValuesHeader.Add(New CLS_FieldValues("ExpedidoEn", .ExpedidoEn.Nombre))
            ValuesHeader.Add(New CLS_FieldValues("ExpCalle", .ExpedidoEn.Calle))
            ValuesHeader.Add(New CLS_FieldValues("ExpNoExterior", .ExpedidoEn.NoExterior))
            ValuesHeader.Add(New CLS_FieldValues("ExpNoInterior", .ExpedidoEn.NoInterior))
            ValuesHeader.Add(New CLS_FieldValues("ExpReferencia", .ExpedidoEn.Referencia))
            ValuesHeader.Add(New CLS_FieldValues("ExpColonia", .ExpedidoEn.Colonia))
            ValuesHeader.Add(New CLS_FieldValues("ExpLocalidad", .ExpedidoEn.Localidad))
            ValuesHeader.Add(New CLS_FieldValues("ExpMunicipio", .ExpedidoEn.Municipio))
            ValuesHeader.Add(New CLS_FieldValues("ExpEstado", .ExpedidoEn.Estado))
            ValuesHeader.Add(New CLS_FieldValues("ExpPais", .ExpedidoEn.Pais))
            ValuesHeader.Add(New CLS_FieldValues("ExpCodigoPostal", .ExpedidoEn.CodigoPostal))


            ' The unprefixed address fields Calle through CodigoPostal come from
            ' Receptor.DomicilioFical. They are separate from the Exp-prefixed fields above, so
            ' the two addresses never overwrite each other.
            ValuesHeader.Add(New CLS_FieldValues("ClaveCliente", .Receptor.ClaveCliente))
            ValuesHeader.Add(New CLS_FieldValues("RFC", .Receptor.Rfc))
            ValuesHeader.Add(New CLS_FieldValues("NombreComercial", .Receptor.NombreComercial))
            ValuesHeader.Add(New CLS_FieldValues("RazonSocial", .Receptor.RazonSocial))
            ValuesHeader.Add(New CLS_FieldValues("Calle", .Receptor.DomicilioFical.Calle))
            ValuesHeader.Add(New CLS_FieldValues("NoExterior", .Receptor.DomicilioFical.noExterior))
            ValuesHeader.Add(New CLS_FieldValues("NoInterior", .Receptor.DomicilioFical.noInterior))
            ValuesHeader.Add(New CLS_FieldValues("Referencia", .Receptor.DomicilioFical.Referencia))
            ValuesHeader.Add(New CLS_FieldValues("Colonia", .Receptor.DomicilioFical.Colonia))
            ValuesHeader.Add(New CLS_FieldValues("Localidad", .Receptor.DomicilioFical.Localidad))
            ValuesHeader.Add(New CLS_FieldValues("Municipio", .Receptor.DomicilioFical.Municipio))
            ValuesHeader.Add(New CLS_FieldValues("Estado", .Receptor.DomicilioFical.Estado))
            ValuesHeader.Add(New CLS_FieldValues("Pais", .Receptor.DomicilioFical.Pais))
            ValuesHeader.Add(New CLS_FieldValues("CodigoPostal", .Receptor.DomicilioFical.CodigoPostal))
            ValuesHeader.Add(New CLS_FieldValues("Email", .Receptor.Email))
            ' Field names and property names differ here (MetododePago from MetodoPago,
            ' FormadePago from FormaPago), so renaming either side means updating this mapping by
            ' hand.
            ValuesHeader.Add(New CLS_FieldValues("CondicionesPago", .CondicionesPago))
            ValuesHeader.Add(New CLS_FieldValues("MetododePago", .MetodoPago))
            ValuesHeader.Add(New CLS_FieldValues("NumCtaPago", .NumCtaPago))
            ValuesHeader.Add(New CLS_FieldValues("FormadePago", .FormaPago))
            ValuesHeader.Add(New CLS_FieldValues("Moneda", .Moneda))
            ' The CurrencyType tag is used for rates as well as amounts: TasaIva and the
            ' percentage fields below carry it just like the money totals.
            ValuesHeader.Add(New CLS_FieldValues("numIVA", .TasaIva, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("NoControl", .NumeroControl))
            ValuesHeader.Add(New CLS_FieldValues("NodeOrden", .NumeroOrden))
            ValuesHeader.Add(New CLS_FieldValues("NoRemision", .NumeroRemision))
            ValuesHeader.Add(New CLS_FieldValues("MotivoDescuento", .MotivoDescuento))
            ' The discount is sent as a pair, percentage in deDescuento and amount in Descuento.
            ' Both are copied as given, with no check that one matches the other.
            ValuesHeader.Add(New CLS_FieldValues("deDescuento", .DescuentoPorciento, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("Descuento", .DescuentoImporte, FieldType.CurrencyType))
            ' Totals are stored exactly as the caller computed them: Subtotal to TOT_Importe,
            ' TotalImporte to TotalaPagar, TotalIva to IVACalculado. Nothing is recalculated here,
            ' so the caller must keep them consistent with the detail lines.
            ValuesHeader.Add(New CLS_FieldValues("TOT_Importe", .Subtotal, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("TotalaPagar", .TotalImporte, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("IVACalculado", .TotalIva, FieldType.CurrencyType))
            ' The ten observation slots and, below, the ten extra numeric slots map one to one by
            ' index, e.g. Observaciones3 to the Observaciones3 field.
            ValuesHeader.Add(New CLS_FieldValues("Observaciones", .Observaciones1))
            ValuesHeader.Add(New CLS_FieldValues("Observaciones2", .Observaciones2))
            ValuesHeader.Add(New CLS_FieldValues("Observaciones3", .Observaciones3))
            ValuesHeader.Add(New CLS_FieldValues("Observaciones4", .Observaciones4))
            ValuesHeader.Add(New CLS_FieldValues("Observaciones5", .Observaciones5))
            ValuesHeader.Add(New CLS_FieldValues("Observaciones6", .Observaciones6))
            ValuesHeader.Add(New CLS_FieldValues("Observaciones7", .Observaciones7))
            ValuesHeader.Add(New CLS_FieldValues("Observaciones8", .Observaciones8))
            ValuesHeader.Add(New CLS_FieldValues("Observaciones9", .Observaciones9))
            ValuesHeader.Add(New CLS_FieldValues("Observaciones10", .Observaciones10))
            ValuesHeader.Add(New CLS_FieldValues("ExtraNumerico1", .ExtraNumerico1, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("ExtraNumerico2", .ExtraNumerico2, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("ExtraNumerico3", .ExtraNumerico3, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("ExtraNumerico4", .ExtraNumerico4, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("ExtraNumerico5", .ExtraNumerico5, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("ExtraNumerico6", .ExtraNumerico6, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("ExtraNumerico7", .ExtraNumerico7, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("ExtraNumerico8", .ExtraNumerico8, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("ExtraNumerico9", .ExtraNumerico9, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("ExtraNumerico10", .ExtraNumerico10, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("SumaOfertas", .SumaOfertas, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("SumaHoja", .SumaHoja, FieldType.CurrencyType))
            ' ClaveAgente is the only header value tagged TextType explicitly. The other text
            ' values here pass no FieldType at all.
            ValuesHeader.Add(New CLS_FieldValues("ClaveAgente", .AgenteClave, FieldType.TextType))
            ValuesHeader.Add(New CLS_FieldValues("NombreAgente", .AgenteNombre))
            ValuesHeader.Add(New CLS_FieldValues("Ruta", .Ruta))
            ' Taxable bases and their tax amounts are split into buckets whose numbers appear in
            ' both the field and property names. Each bucket is copied straight across.
            ValuesHeader.Add(New CLS_FieldValues("Gravable0", .TotalGravado0, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("Gravable10", .TotalGravado10, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("Gravable15", .TotalGravado15, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("Iva10", .TotalIva10, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("Iva15", .TotalIva15, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("DescEspecial", .DescuentoEspecialImporte, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("DescEspPorc", .DescuentoEspecialPorciento, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("Castigo", .CastigoImporte, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("CastigoPorc", .CastigoPorciento, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("FManejo", .FalsoManejoImporte, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("FManejoPorc", .FalsoManejoPorciento, FieldType.CurrencyType))
            ' Only four EntregarA values are written: name, legal name, Colonia and Estado. Other
            ' parts of EntregarA's address are not sent.
            ValuesHeader.Add(New CLS_FieldValues("EntregarANombre", .EntregarA.NombreComercial))
            ValuesHeader.Add(New CLS_FieldValues("EntregarARazonSocial", .EntregarA.RazonSocial))
            ValuesHeader.Add(New CLS_FieldValues("EntregarAColonia", .EntregarA.DomicilioFical.Colonia))
            ValuesHeader.Add(New CLS_FieldValues("EntregarAEstado", .EntregarA.DomicilioFical.Estado))


            ' The IEPS percentage and amount for the whole operation. The per-line equivalents go
            ' to the DET-suffixed fields in the loop.
            ValuesHeader.Add(New CLS_FieldValues("IepsPorcentaje", .IepsPorciento, FieldType.CurrencyType))
            ValuesHeader.Add(New CLS_FieldValues("IepsImporte", .IepsImporte, FieldType.CurrencyType))
        End With

        ' Detail fields are built per line in Detalle's order. The header list is already complete
        ' at this point and is not touched again.
        For Each Detail As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
            ValuesDetail = New List(Of CLS_FieldValues)
            With Detail
                ' The product key is taken from Identificacion and tagged TextType, the same as
                ' ClaveAgente in the header.
                ValuesDetail.Add(New CLS_FieldValues("ClaveProducto", .Identificacion, FieldType.TextType))
                ValuesDetail.Add(New CLS_FieldValues("Cantidad", .Cantidad, FieldType.CurrencyType))
                ' Medida is always the literal "Pieza", whatever the detail line holds.
                ValuesDetail.Add(New CLS_FieldValues("Medida", "Pieza"))
                ValuesDetail.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                ValuesDetail.Add(New CLS_FieldValues("ValorUnitario", .ValorUnitario, FieldType.CurrencyType))
                ValuesDetail.Add(New CLS_FieldValues("Importe", .Importe, FieldType.CurrencyType))
                ' Grupo is filled from ClaveGrupo; here too the field and property names differ.
                ValuesDetail.Add(New CLS_FieldValues("Grupo", .ClaveGrupo))
                ValuesDetail.Add(New CLS_FieldValues("Laboratorio", .Laboratorio))
                ValuesDetail.Add(New CLS_FieldValues("DescripcionLarga", .DescripcionLarga))
                ' Per-line discount and IVA are each sent as a percentage-and-amount pair, copied
                ' without recomputation.
                ValuesDetail.Add(New CLS_FieldValues("PorcDstoDet", .DescuentoPorciento, FieldType.CurrencyType))
                ValuesDetail.Add(New CLS_FieldValues("CantDstoDet", .DescuentoImporte, FieldType.CurrencyType))
                ValuesDetail.Add(New CLS_FieldValues("IVA", .IvaPorciento, FieldType.CurrencyType))
                ValuesDetail.Add(New CLS_FieldValues("CantIVADet", .IvaImporte, FieldType.CurrencyType))
                ValuesDetail.Add(New CLS_FieldValues("Obsequio", .Obsequio))
                ValuesDetail.Add(New CLS_FieldValues("Ubicacion", .Ubicacion))
                ValuesDetail.Add(New CLS_FieldValues("MargenFarmacia", .MargenFarmacia, FieldType.CurrencyType))
                ValuesDetail.Add(New CLS_FieldValues("Codigo", .Codigo))
                ValuesDetail.Add(New CLS_FieldValues("PrecioPublico", .PrecioPublico, FieldType.CurrencyType))
                ' The Boolean flags are stored numerically. True becomes 1 and False becomes 0,
                ' e.g. ExcluirDelCFD = True sends 1. IIf evaluates both branches, which is
                ' harmless here because both are constants.
                ValuesDetail.Add(New CLS_FieldValues("ExcluirDelCFD", IIf(.ExcluirDelCFD, 1, 0), FieldType.CurrencyType))
                ValuesDetail.Add(New CLS_FieldValues("ExcluirDeImpresion", IIf(.ExcluirDeImpresion, 1, 0), FieldType.CurrencyType))
                ' Per-line observations use the DET-suffixed names (ObservacionesDET, then
                ' ObservacionesDET2 through ObservacionesDET10), keeping them apart from the
                ' header's observation fields.
                ValuesDetail.Add(New CLS_FieldValues("ObservacionesDET", .Observaciones))
                ValuesDetail.Add(New CLS_FieldValues("ObservacionesDET2", .Observaciones2))
                ValuesDetail.Add(New CLS_FieldValues("ObservacionesDET3", .Observaciones3))
                ValuesDetail.Add(New CLS_FieldValues("ObservacionesDET4", .Observaciones4))
                ValuesDetail.Add(New CLS_FieldValues("ObservacionesDET5", .Observaciones5))
                ValuesDetail.Add(New CLS_FieldValues("ObservacionesDET6", .Observaciones6))
                ValuesDetail.Add(New CLS_FieldValues("ObservacionesDET7", .Observaciones7))
                ValuesDetail.Add(New CLS_FieldValues("ObservacionesDET8", .Observaciones8))
                ValuesDetail.Add(New CLS_FieldValues("ObservacionesDET9", .Observaciones9))
                ValuesDetail.Add(New CLS_FieldValues("ObservacionesDET10", .Observaciones10))
                ' The ten per-line extra numerics map by index to ExtraNumericoDET1 through
                ' ExtraNumericoDET10.
                ValuesDetail.Add(New CLS_FieldValues("ExtraNumericoDET1", .ExtraNumerico1, FieldType.CurrencyType))
                ValuesDetail.Add(New CLS_FieldValues("ExtraNumericoDET2", .ExtraNumerico2, FieldType.CurrencyType))
                ValuesDetail.Add(New CLS_FieldValues("ExtraNumericoDET3", .ExtraNumerico3, FieldType.CurrencyType))
                ValuesDetail.Add(New CLS_FieldValues("ExtraNumericoDET4", .ExtraNumerico4, FieldType.CurrencyType))
                ValuesDetail.Add(New CLS_FieldValues("ExtraNumericoDET5", .ExtraNumerico5, FieldType.CurrencyType))
                ValuesDetail.Add(New CLS_FieldValues("ExtraNumericoDET6", .ExtraNumerico6, FieldType.CurrencyType))
                ValuesDetail.Add(New CLS_FieldValues("ExtraNumericoDET7", .ExtraNumerico7, FieldType.CurrencyType))
                ValuesDetail.Add(New CLS_FieldValues("ExtraNumericoDET8", .ExtraNumerico8, FieldType.CurrencyType))
                ValuesDetail.Add(New CLS_FieldValues("ExtraNumericoDET9", .ExtraNumerico9, FieldType.CurrencyType))
                ValuesDetail.Add(New CLS_FieldValues("ExtraNumericoDET10", .ExtraNumerico10, FieldType.CurrencyType))
                ' Offer price, discounted price and per-line IEPS are copied as given, like every
                ' other line value.
                ValuesDetail.Add(New CLS_FieldValues("PrecioOferta", .PrecioOferta, FieldType.CurrencyType))
                ValuesDetail.Add(New CLS_FieldValues("PrecioDescuento", .PrecioDescuento, FieldType.CurrencyType))
                ValuesDetail.Add(New CLS_FieldValues("IepsPorcentajeDET", .IepsPorcentaje, FieldType.CurrencyType))
                ValuesDetail.Add(New CLS_FieldValues("IepsImporteDET", .IepsImporte, FieldType.CurrencyType))

            End With
            ' The line's list is added only once it holds all its values, so every entry in
            ' ListDetail has the same field names in the same order.
            ListDetail.Add(ValuesDetail)
        Next

        ' A single call writes the header and all detail lists under OperacionInfo.Id in the book
        ' from SerieInfo.BookId. If it returns 3 and the Id is 57, the method returns 57. If it
        ' returns 0 or less, the method returns 0. An Id of 0 therefore returns 0 either way. IIf
        ' yields an Object, which is converted to Int32 on return.
        Return IIf(Functions.UpdateinBook(SerieInfo.BookId, ValuesHeader, ListDetail, OperacionInfo.Id) > 0, OperacionInfo.Id, 0)


    End Function

#End Region

End Class
