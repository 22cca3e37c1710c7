' Saves an invoice-like operation, made of one header and its detail lines, into a book through
' eBOOK.DataLayer.Functions, and reads one header back. Insert and Update build the same set of
' header column/value pairs from a CLS_OperacionInfo. They also build one list of column/value
' pairs per item in its Detalle, then pass both collections with SerieInfo.BookId to InsertinBook
' or UpdateinBook. GetOperacionBySerieFolio resolves the book's header table name, queries it for
' the row whose observaciones column equals Observaciones1, and maps that row into a new
' CLS_OperacionInfo. The column names written in Insert and Update are the same names the lookup
' reads, so renaming one side breaks the round trip.
Imports LORVAVEX.MINETRA.CoreFoundation
Namespace DataLayer.Soldenia
''' <summary>
''' Replaces the base DAO's Insert and Update with this book's column layout and adds a header
''' lookup keyed on observation text; ConnectionString and ExecuteDatatable come from the base
''' class.
''' </summary>
Public Class CLS_SoldeniaOperacionDAO
    Inherits CLS_OperacionDAO

    ''' <summary>
    ''' Collects header fields and per-line fields, then returns InsertinBook's Integer result
    ''' unchanged; OperacionInfo, its ExpedidoEn, Receptor (with DomicilioFical), EntregarA and
    ''' Detalle must all be non-Nothing, or the member accesses below throw NullReferenceException.
    ''' </summary>
    Public Overrides Function Insert(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        ' Pairs built without a FieldType argument take whatever default CLS_FieldValues gives
        ' them; every amount and percentage below passes dbNumeric explicitly.
        Dim fields As New List(Of Common.DataLayer.CLS_FieldValues)
        With OperacionInfo
            ' The eleven Exp* columns copy the issuing location member by member; ExpReferencia
            ' comes from ExpedidoEn.Referencia.
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpedidoEn", .ExpedidoEn.Nombre))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpCalle", .ExpedidoEn.Calle))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpNoExterior", .ExpedidoEn.NoExterior))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpNoInterior", .ExpedidoEn.NoInterior))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpReferencia", .ExpedidoEn.Referencia))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpColonia", .ExpedidoEn.Colonia))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpLocalidad", .ExpedidoEn.Localidad))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpMunicipio", .ExpedidoEn.Municipio))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpEstado", .ExpedidoEn.Estado))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpPais", .ExpedidoEn.Pais))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpCodigoPostal", .ExpedidoEn.CodigoPostal))
            ' Receptor columns use bare names (RFC, Calle, Colonia...), while the issuing location
            ' uses the Exp prefix, so both addresses fit in one header row.
            fields.Add(New Common.DataLayer.CLS_FieldValues("RFC", .Receptor.Rfc))
            fields.Add(New Common.DataLayer.CLS_FieldValues("NombreComercial", .Receptor.NombreComercial))
            fields.Add(New Common.DataLayer.CLS_FieldValues("RazonSocial", .Receptor.RazonSocial))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Calle", .Receptor.DomicilioFical.Calle))
            fields.Add(New Common.DataLayer.CLS_FieldValues("NoExterior", .Receptor.DomicilioFical.noExterior))
            fields.Add(New Common.DataLayer.CLS_FieldValues("NoInterior", .Receptor.DomicilioFical.noInterior))
            ' The Referencia column is filled from Receptor.ClaveCliente, not from
            ' DomicilioFical.Referencia; GetOperacionBySerieFolio reads this column back into
            ' DomicilioFical.Referencia.
            fields.Add(New Common.DataLayer.CLS_FieldValues("Referencia", .Receptor.ClaveCliente))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Colonia", .Receptor.DomicilioFical.Colonia))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Localidad", .Receptor.DomicilioFical.Localidad))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Municipio", .Receptor.DomicilioFical.Municipio))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Estado", .Receptor.DomicilioFical.Estado))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Pais", .Receptor.DomicilioFical.Pais))
            fields.Add(New Common.DataLayer.CLS_FieldValues("CodigoPostal", .Receptor.DomicilioFical.CodigoPostal))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Email", .Receptor.Email))
            ' MetododePago and FormadePago use this casing on write, and GetOperacionBySerieFolio
            ' reads MetodoDePago and FormaDePago.
            fields.Add(New Common.DataLayer.CLS_FieldValues("CondicionesPago", .CondicionesPago))
            fields.Add(New Common.DataLayer.CLS_FieldValues("MetododePago", .MetodoPago))
            fields.Add(New Common.DataLayer.CLS_FieldValues("FormadePago", .FormaPago))
            ' Currency is always the literal MXN, whatever the operation carries.
            fields.Add(New Common.DataLayer.CLS_FieldValues("Moneda", "MXN"))
            ' NumeroOrden is stored under the column name NodeOrden.
            fields.Add(New Common.DataLayer.CLS_FieldValues("NodeOrden", .NumeroOrden))
            fields.Add(New Common.DataLayer.CLS_FieldValues("MotivoDescuento", .MotivoDescuento))
            ' The discount is stored twice, as a percentage (deDescuento) and as an amount
            ' (Descuento); neither is derived from the other here.
            fields.Add(New Common.DataLayer.CLS_FieldValues("deDescuento", .DescuentoPorciento, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Descuento", .DescuentoImporte, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            ' In Insert, numIVA follows the discount columns; Update adds it right after Moneda.
            ' Both methods send the same set of header columns.
            fields.Add(New Common.DataLayer.CLS_FieldValues("numIVA", .TasaIva, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            ' Subtotal, TotalImporte and TotalIva are copied as given; no total is recomputed in
            ' this class.
            fields.Add(New Common.DataLayer.CLS_FieldValues("TOT_Importe", .Subtotal, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("TotalaPagar", .TotalImporte, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("IVACalculado", .TotalIva, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))

            ' Observaciones1 goes to the plain Observaciones column, which is the column
            ' GetOperacionBySerieFolio matches on, so this text acts as the lookup key.
            fields.Add(New Common.DataLayer.CLS_FieldValues("Observaciones", .Observaciones1))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Observaciones2", .Observaciones2))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Observaciones3", .Observaciones3))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Observaciones4", .Observaciones4))
            fields.Add(New Common.DataLayer.CLS_FieldValues("SumaOfertas", .SumaOfertas, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("SumaHoja", .SumaHoja, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))

            ' ClaveAgente is the one header string that passes an explicit dbNVarchar type.
            fields.Add(New Common.DataLayer.CLS_FieldValues("ClaveAgente", .AgenteClave, eBOOK.DataLayer.ModEnums.FieldType.dbNVarchar))
            fields.Add(New Common.DataLayer.CLS_FieldValues("NombreAgente", .AgenteNombre))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Ruta", .Ruta))

            ' Taxable bases are stored for the 0, 10 and 15 rate buckets, and tax amounts only for
            ' 10 and 15, since the zero bucket has no tax column.
            fields.Add(New Common.DataLayer.CLS_FieldValues("Gravable0", .TotalGravado0, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Gravable10", .TotalGravado10, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Gravable15", .TotalGravado15, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Iva10", .TotalIva10, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Iva15", .TotalIva15, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))

            ' Special discount, penalty (Castigo) and FManejo are each stored as an
            ' amount/percentage pair taken directly from OperacionInfo.
            fields.Add(New Common.DataLayer.CLS_FieldValues("DescEspecial", .DescuentoEspecialImporte, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("DescEspPorc", .DescuentoEspecialPorciento, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Castigo", .CastigoImporte, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("CastigoPorc", .CastigoPorciento, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("FManejo", .FalsoManejoImporte, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("FManejoPorc", .FalsoManejoPorciento, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            ' Only the names, Colonia and Estado of the delivery party are stored; its other
            ' address parts are not written.
            fields.Add(New Common.DataLayer.CLS_FieldValues("EntregarANombre", .EntregarA.NombreComercial))
            fields.Add(New Common.DataLayer.CLS_FieldValues("EntregarARazonSocial", .EntregarA.RazonSocial))
            fields.Add(New Common.DataLayer.CLS_FieldValues("EntregarAColonia", .EntregarA.DomicilioFical.Colonia))
            fields.Add(New Common.DataLayer.CLS_FieldValues("EntregarAEstado", .EntregarA.DomicilioFical.Estado))

            'obtiene los impuestos por partida e inserta los renglones
        End With
        ' One inner field list per detail line, in Detalle's enumeration order; an empty Detalle
        ' yields an empty outer list, which is still passed to InsertinBook.
        Dim detalleV As New List(Of List(Of Common.DataLayer.CLS_FieldValues))
        Dim itemFieldsV As List(Of Common.DataLayer.CLS_FieldValues)
        For Each itemInfo As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
            ' A fresh list for each line is required; reusing one instance would make every row in
            ' detalleV the same list, holding the fields of all lines.
            itemFieldsV = New List(Of Common.DataLayer.CLS_FieldValues)
            With itemInfo
                ' ClaveProducto comes from Identificacion and is typed dbNVarchar, as ClaveAgente
                ' is in the header.
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("ClaveProducto", .Identificacion, eBOOK.DataLayer.ModEnums.FieldType.dbNVarchar))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("Cantidad", .Cantidad, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
                ' Every line's unit of measure is the literal Pieza, regardless of the item.
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("Medida", "Pieza"))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("ValorUnitario", .ValorUnitario, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("Importe", .Importe, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("Grupo", .ClaveGrupo))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("Laboratorio", .Laboratorio))
                ' IVA here is the line's own percentage (IvaPorciento), separate from the
                ' header-level TasaIva.
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("IVA", .IvaPorciento, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("Obsequio", .Obsequio))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("Ubicacion", .Ubicacion))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("MargenFarmacia", .MargenFarmacia, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("Codigo", .Codigo))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("PrecioPublico", .PrecioPublico, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            End With
            detalleV.Add(itemFieldsV)
        Next
        ' The header fields, the line field lists and the target book id go to InsertinBook in a
        ' single call.
        Return eBOOK.DataLayer.Functions.InsertinBook(SerieInfo.BookId, fields, detalleV)
    End Function

    ''' <summary>
    ''' Sends the same header and line mapping as Insert, plus OperacionInfo.Id, to UpdateinBook. It
    ''' returns that Id when at least one row changed and 0 otherwise: Id 57 with NumRows 1 gives
    ''' 57, and with NumRows 0 gives 0.
    ''' </summary>
    Public Overrides Function Update(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Dim NumRows As Integer
        Dim fields As New List(Of Common.DataLayer.CLS_FieldValues)
        With OperacionInfo
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpedidoEn", .ExpedidoEn.Nombre))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpCalle", .ExpedidoEn.Calle))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpNoExterior", .ExpedidoEn.NoExterior))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpNoInterior", .ExpedidoEn.NoInterior))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpReferencia", .ExpedidoEn.Referencia))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpColonia", .ExpedidoEn.Colonia))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpLocalidad", .ExpedidoEn.Localidad))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpMunicipio", .ExpedidoEn.Municipio))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpEstado", .ExpedidoEn.Estado))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpPais", .ExpedidoEn.Pais))
            fields.Add(New Common.DataLayer.CLS_FieldValues("ExpCodigoPostal", .ExpedidoEn.CodigoPostal))
            fields.Add(New Common.DataLayer.CLS_FieldValues("RFC", .Receptor.Rfc))
            fields.Add(New Common.DataLayer.CLS_FieldValues("NombreComercial", .Receptor.NombreComercial))
            fields.Add(New Common.DataLayer.CLS_FieldValues("RazonSocial", .Receptor.RazonSocial))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Calle", .Receptor.DomicilioFical.Calle))
            fields.Add(New Common.DataLayer.CLS_FieldValues("NoExterior", .Receptor.DomicilioFical.noExterior))
            fields.Add(New Common.DataLayer.CLS_FieldValues("NoInterior", .Receptor.DomicilioFical.noInterior))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Referencia", .Receptor.ClaveCliente))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Colonia", .Receptor.DomicilioFical.Colonia))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Localidad", .Receptor.DomicilioFical.Localidad))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Municipio", .Receptor.DomicilioFical.Municipio))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Estado", .Receptor.DomicilioFical.Estado))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Pais", .Receptor.DomicilioFical.Pais))
            fields.Add(New Common.DataLayer.CLS_FieldValues("CodigoPostal", .Receptor.DomicilioFical.CodigoPostal))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Email", .Receptor.Email))
            fields.Add(New Common.DataLayer.CLS_FieldValues("CondicionesPago", .CondicionesPago))
            fields.Add(New Common.DataLayer.CLS_FieldValues("MetododePago", .MetodoPago))
            fields.Add(New Common.DataLayer.CLS_FieldValues("FormadePago", .FormaPago))
            ' Moneda is forced to MXN on update too, so any other stored currency is overwritten.
            fields.Add(New Common.DataLayer.CLS_FieldValues("Moneda", "MXN"))
            ' Here numIVA sits before NodeOrden, unlike in Insert; the same column set is sent
            ' either way.
            fields.Add(New Common.DataLayer.CLS_FieldValues("numIVA", .TasaIva, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("NodeOrden", .NumeroOrden))
            fields.Add(New Common.DataLayer.CLS_FieldValues("MotivoDescuento", .MotivoDescuento))
            fields.Add(New Common.DataLayer.CLS_FieldValues("deDescuento", .DescuentoPorciento, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Descuento", .DescuentoImporte, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))

            fields.Add(New Common.DataLayer.CLS_FieldValues("TOT_Importe", .Subtotal, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("TotalaPagar", .TotalImporte, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("IVACalculado", .TotalIva, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))

            ' Updating Observaciones1 changes the key GetOperacionBySerieFolio uses to find this
            ' record.
            fields.Add(New Common.DataLayer.CLS_FieldValues("Observaciones", .Observaciones1))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Observaciones2", .Observaciones2))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Observaciones3", .Observaciones3))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Observaciones4", .Observaciones4))
            fields.Add(New Common.DataLayer.CLS_FieldValues("SumaOfertas", .SumaOfertas, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("SumaHoja", .SumaHoja, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))

            fields.Add(New Common.DataLayer.CLS_FieldValues("ClaveAgente", .AgenteClave, eBOOK.DataLayer.ModEnums.FieldType.dbNVarchar))
            fields.Add(New Common.DataLayer.CLS_FieldValues("NombreAgente", .AgenteNombre))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Ruta", .Ruta))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Gravable0", .TotalGravado0, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Gravable10", .TotalGravado10, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Gravable15", .TotalGravado15, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Iva10", .TotalIva10, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Iva15", .TotalIva15, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))

            fields.Add(New Common.DataLayer.CLS_FieldValues("DescEspecial", .DescuentoEspecialImporte, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("DescEspPorc", .DescuentoEspecialPorciento, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("Castigo", .CastigoImporte, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("CastigoPorc", .CastigoPorciento, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("FManejo", .FalsoManejoImporte, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("FManejoPorc", .FalsoManejoPorciento, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
            fields.Add(New Common.DataLayer.CLS_FieldValues("EntregarANombre", .EntregarA.NombreComercial))
            fields.Add(New Common.DataLayer.CLS_FieldValues("EntregarARazonSocial", .EntregarA.RazonSocial))
            fields.Add(New Common.DataLayer.CLS_FieldValues("EntregarAColonia", .EntregarA.DomicilioFical.Colonia))
            fields.Add(New Common.DataLayer.CLS_FieldValues("EntregarAEstado", .EntregarA.DomicilioFical.Estado))

            'obtiene los impuestos por partida e inserta los renglones

        End With

        Dim detalleV As New List(Of List(Of Common.DataLayer.CLS_FieldValues))
        Dim itemFieldsV As List(Of Common.DataLayer.CLS_FieldValues)
        ' The line lists are rebuilt from the current Detalle; all handling of the existing lines
        ' for this Id is left to UpdateinBook.
        For Each itemInfo As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
            itemFieldsV = New List(Of Common.DataLayer.CLS_FieldValues)
            With itemInfo
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("ClaveProducto", .Identificacion, eBOOK.DataLayer.ModEnums.FieldType.dbNVarchar))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("Cantidad", .Cantidad, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("Medida", "Pieza"))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("ValorUnitario", .ValorUnitario, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("Importe", .Importe, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("Grupo", .ClaveGrupo))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("Laboratorio", .Laboratorio))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("IVA", .IvaPorciento, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("Obsequio", .Obsequio))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("Ubicacion", .Ubicacion))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("MargenFarmacia", .MargenFarmacia, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("Codigo", .Codigo))
                itemFieldsV.Add(New Common.DataLayer.CLS_FieldValues("PrecioPublico", .PrecioPublico, eBOOK.DataLayer.ModEnums.FieldType.dbNumeric))

            End With

            detalleV.Add(itemFieldsV)
        Next
        ' UpdateinBook receives OperacionInfo.Id to identify the record and reports how many rows
        ' it affected.
        NumRows = eBOOK.DataLayer.Functions.UpdateinBook(SerieInfo.BookId, fields, detalleV, OperacionInfo.Id)
        ' IIf evaluates both branches and returns Object, which is converted implicitly to the
        ' Integer return type.
        Return IIf(NumRows > 0, OperacionInfo.Id, 0)
    End Function

    ''' <summary>
    ''' Looks up a header by the exact text of OperacionInfo.Observaciones1 rather than by serie or
    ''' folio; it reads only that field, SerieInfo.BookId and SerieInfo.Serie. Returns a new object
    ''' with header data only (Detalle is not loaded), or Nothing if no row matches.
    ''' </summary>
    Public Function GetOperacionBySerieFolio(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Dim sql As String
        Dim dt As DataTable
        Dim row As DataRow

        ' obj stays Nothing unless a row is found, which is what callers see on no match.
        Dim obj As CLS_OperacionInfo = Nothing
        Try
            'obtiene la informacion 
            Dim dao = New eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            ' The header table name is resolved per book, so the same query works for any BookId
            ' that CLS_MAESTRA knows under this connection string.
            Dim tableName As String = dao.GetHeaderTableName(SerieInfo.BookId)

            ' Single quotes in the observation text are doubled to keep the SQL literal intact:
            ' O'Hara becomes O''Hara. Rows with num_doc of zero or less are excluded.
            sql = String.Format("select * from {0} where (num_doc>0)and(observaciones='{1}')", tableName,
                                Replace(OperacionInfo.Observaciones1, "'", "''"))

            ' The query runs with no parameters and no transaction, through the inherited
            ' ExecuteDatatable.
            dt = Me.ExecuteDatatable(sql, Nothing, Nothing)

            ' With no ORDER BY, if several rows share the same observation text, which one is
            ' Rows(0) depends on the order the database returns them in.
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                row = dt.Rows(0)
                ' Writing to obj.ExpedidoEn and obj.Receptor.DomicilioFical right away relies on
                ' the CLS_OperacionInfo constructor creating those nested objects.
                obj = New CLS_OperacionInfo
                ' num_doc and fha_alta are assigned without a DBNull check, so a null in either
                ' makes the implicit conversion throw; the Catch below passes that on.
                obj.Id = row.Item("num_doc")
                obj.FechaFactura = row.Item("fha_alta")
                ' ToString turns a DBNull text column into an empty string, so the string
                ' properties never become Nothing from a null column.
                obj.FormaPago = row.Item("FormaDePago").ToString
                obj.CondicionesPago = row.Item("CondicionesPago").ToString
                obj.MotivoDescuento = row.Item("MotivoDescuento").ToString
                obj.MetodoPago = row.Item("MetodoDePago").ToString

                obj.ExpedidoEn.Nombre = row.Item("ExpedidoEn").ToString
                obj.ExpedidoEn.Calle = row.Item("ExpCalle").ToString
                obj.ExpedidoEn.NoExterior = row.Item("ExpNoExterior").ToString
                obj.ExpedidoEn.NoInterior = row.Item("ExpNoInterior").ToString
                obj.ExpedidoEn.Referencia = row.Item("ExpReferencia").ToString
                obj.ExpedidoEn.Colonia = row.Item("ExpColonia").ToString
                obj.ExpedidoEn.Localidad = row.Item("ExpLocalidad").ToString
                obj.ExpedidoEn.Municipio = row.Item("ExpMunicipio").ToString
                obj.ExpedidoEn.Estado = row.Item("ExpEstado").ToString
                obj.ExpedidoEn.Pais = row.Item("ExpPais").ToString
                obj.ExpedidoEn.CodigoPostal = row.Item("ExpCodigoPostal").ToString
                obj.Receptor.Rfc = row.Item("RFC").ToString
                obj.Receptor.NombreComercial = row.Item("NombreComercial").ToString
                obj.Receptor.RazonSocial = row.Item("RazonSocial").ToString
                obj.Receptor.DomicilioFical.Calle = row.Item("Calle").ToString
                obj.Receptor.DomicilioFical.noExterior = row.Item("noExterior").ToString
                obj.Receptor.DomicilioFical.noInterior = row.Item("noInterior").ToString
                ' This reads back the column Insert filled from Receptor.ClaveCliente, and it
                ' lands in DomicilioFical.Referencia.
                obj.Receptor.DomicilioFical.Referencia = row.Item("Referencia").ToString
                obj.Receptor.DomicilioFical.Colonia = row.Item("Colonia").ToString
                obj.Receptor.DomicilioFical.Localidad = row.Item("Localidad").ToString
                obj.Receptor.DomicilioFical.Municipio = row.Item("Municipio").ToString
                obj.Receptor.DomicilioFical.Estado = row.Item("Estado").ToString
                obj.Receptor.DomicilioFical.Pais = row.Item("Pais").ToString
                obj.Receptor.DomicilioFical.CodigoPostal = row.Item("CodigoPostal").ToString
                obj.Receptor.Email = row.Item("Email").ToString
                ' Null amounts default to 0: a null TOT_importe gives Subtotal 0. IIf evaluates
                ' both arguments, which is harmless here because reading Item does not throw.
                obj.Subtotal = IIf(Not IsDBNull(row.Item("TOT_importe")), row.Item("TOT_importe"), 0)
                obj.DescuentoImporte = IIf(Not IsDBNull(row.Item("Descuento")), row.Item("Descuento"), 0)
                ' The percentage and special-discount, penalty and per-rate columns written by
                ' Insert are not mapped back; only these five amounts plus numIVA are restored.
                obj.TasaIva = IIf(Not IsDBNull(row.Item("numIVA")), row.Item("numIVA"), 0)
                obj.TotalIva = IIf(Not IsDBNull(row.Item("IvaCalculado")), row.Item("IvaCalculado"), 0)
                obj.TotalImporte = IIf(Not IsDBNull(row.Item("TotalAPagar")), row.Item("TotalAPagar"), 0)

                ' IsGenerated is never written by Insert or Update here; a null value maps to
                ' False.
                obj.IsGenerated = IIf(Not IsDBNull(row.Item("IsGenerated")), row.Item("IsGenerated"), False)

                ' FolioSerie comes from the caller's SerieInfo, not from the row.
                obj.FolioSerie = SerieInfo.Serie
            End If

        Catch ex As Exception
            ' Any failure in the table-name lookup, the query or the mapping reaches the caller;
            ' nothing is swallowed and no partial object is returned.
            Throw ex
        End Try
        ' Returns the mapped header, or Nothing when no row matched.
        Return obj
    End Function

End Class

End Namespace
