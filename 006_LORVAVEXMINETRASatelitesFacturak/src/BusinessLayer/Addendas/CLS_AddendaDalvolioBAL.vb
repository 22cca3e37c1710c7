' Builds, in code, the field template and the book definition for one addenda type and hands them
' to the eBook framework types. GetFieldCollectionStructure creates a new CLS_Template_Fields
' object per field, sets its layout, data type, default, letter and formula, and adds it to one
' collection: header fields (section "E") first, then detail fields (section "D").
' GetBookStructure calls it, wraps the result in a CLS_Template, pairs that with a new
' CLS_BookInfo and returns a CLS_BookStructure for the given assembly name. Both methods are
' shared and keep no state between calls, so every call returns fresh objects the caller may
' change.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer.Addendas
    ''' <summary>
    ''' Defines the field template and the storage book for the Dalvolio addenda. All members are
    ''' shared, so no instance is needed.
    ''' </summary>
    Public Class CLS_AddendaDalvolioBAL
#Region "Constantes"
        ''' <summary>
        ''' BookName is used twice in GetBookStructure, as the book info Name and as the template
        ''' Description, so changing it renames both.
        ''' </summary>
        Public Const BookName As String = "eFact_AddendaDalvolio"
        Public Const AddendaTypeCode As String = "Dalvolio"
#End Region
#Region "Funciones"
        ''' <summary>
        ''' The fields come out in the order they are added: 24 header fields, then 10 detail
        ''' fields, 34 in all. Header fields sit on a grid with X at 5, 305 or 605 and Y starting at
        ''' 5 and rising by 20 per row, so a new field must take a free (X, Y) slot to avoid
        ''' overlapping another.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
            ' Any exception raised while building, including one from the RFC help lookup below,
            ' ends in the Catch, which writes a message to the console and throws a new plain
            ' Exception.
            Try
                Dim Lfcs As New CLS_Template_Field_Collection
                ' One variable is reused for every field, so each block must begin with New;
                ' skipping it would overwrite the previous field's properties and add the same
                ' object to the collection twice.
                Dim LtfNew As eBook.BusinessLayer.CLS_Template_Fields
#Region "SECCION ENCABEZADO"
                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                ' OperacionId and OperacionBookId hold the ids that tie this addenda to its
                ' prefactura; they are hidden, optional and have TabIndex 0, which keeps them out
                ' of the visible tab sequence.
                LtfNew.Coord_X = 305 : LtfNew.Coord_Y = 5 : LtfNew.Description = "Id Operacion"
                LtfNew.Documentation = "En este se guarda el id de la prefactura a la cual está ligada esta ."
                LtfNew.FieldName = "OperacionId" : LtfNew.FieldType = "NUMERO" : LtfNew.isMandatory = False
                ' Every NUMERO field in this method gets a distinct Letter and every TEXTO or
                ' FECHA field gets "", and the Importe formula further down refers to fields by
                ' these letters.
                LtfNew.Hide = True : LtfNew.Length = 50 : LtfNew.Letter = "A" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 0
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 305 : LtfNew.Coord_Y = 25 : LtfNew.Description = "Book Id Operacion"
                LtfNew.Documentation = "En este se guarda el id del book de la prefactura a la cual está ligada esta ."
                LtfNew.FieldName = "OperacionBookId" : LtfNew.FieldType = "NUMERO" : LtfNew.isMandatory = False
                ' "AA" is a separate letter from "A", so both hidden id fields stay addressable on
                ' their own.
                LtfNew.Hide = True : LtfNew.Length = 50 : LtfNew.Letter = "AA" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 0
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                ' RFC is mandatory but ships with a fixed default, and its TabIndex of 10 makes it
                ' the first stop in the visible header tab order.
                LtfNew.Coord_X = 5 : LtfNew.Coord_Y = 5 : LtfNew.DefaultValue = "TSO991022PB6"
                LtfNew.Description = "RFC" : LtfNew.Documentation = "RFC del receptor de esta addenda."
                LtfNew.FieldName = "RFC" : LtfNew.FieldType = "TEXTO" : LtfNew.isMandatory = True
                ' GetOrCreateRFCHelp is evaluated each time this method runs, and whatever it
                ' returns becomes the help link for the RFC field.
                LtfNew.HelpId = DefaultBooks.Client.GetOrCreateRFCHelp : LtfNew.Length = 20 : LtfNew.Letter = ""
                LtfNew.Read_Only = False : LtfNew.SectionType = "E" : LtfNew.TabIndex = 10
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 5 : LtfNew.Coord_Y = 25 : LtfNew.DefaultValue = "TIENDAS DALVOLIO, S.A. DE C.V."
                LtfNew.Description = "Razon Social" : LtfNew.Documentation = "Razon social de la empresa que emite esta addenda."
                LtfNew.FieldName = "RazonSocial" : LtfNew.FieldType = "TEXTO" : LtfNew.isMandatory = True
                LtfNew.Length = 100 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 15
                ' RazonSocial is the only field that sets Width, and with Length 100 it is the
                ' longest header entry; at X 5 a width of 300 reaches the 305 column.
                LtfNew.Width = 300
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 5 : LtfNew.Coord_Y = 45 : LtfNew.Description = "Proveedor"
                ' Proveedor is mandatory with no default, so the user must supply it for every
                ' addenda.
                LtfNew.Documentation = "Número de Proveedor (Proporcionado por Dalvolio)." : LtfNew.FieldName = "Proveedor" : LtfNew.FieldType = "TEXTO" : LtfNew.isMandatory = True
                LtfNew.Length = 50 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 20
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 305 : LtfNew.Coord_Y = 45 : LtfNew.Description = "Fecha Factura"
                ' FechaFactura and FechaEntregaMercancia are the only FECHA fields; every other
                ' non-numeric field is plain TEXTO.
                LtfNew.Documentation = "Fecha en la cual se generó esta factura." : LtfNew.FieldName = "FechaFactura" : LtfNew.FieldType = "FECHA" : LtfNew.isMandatory = True
                LtfNew.Length = 50 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 25
                Lfcs.Add(LtfNew)


                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 605 : LtfNew.Coord_Y = 45 : LtfNew.Description = "Tienda"
                ' Tienda is stored as text; the catalog its documentation names is not consulted
                ' anywhere in this class.
                LtfNew.Documentation = "Número de la tienda a la que se dirige la remisión según catálogo [Tiendas]." : LtfNew.FieldName = "Tienda" : LtfNew.FieldType = "TEXTO" : LtfNew.isMandatory = True
                LtfNew.Length = 50 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 30
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                ' TipoMoneda and TipoBulto both default to the text "1", so a new addenda starts
                ' with catalog entry 1 for each.
                LtfNew.Coord_X = 5 : LtfNew.Coord_Y = 65 : LtfNew.DefaultValue = "1"
                LtfNew.Description = "Tipo Moneda" : LtfNew.Documentation = "Número del tipo de moneda según catálogo [TipoMoneda]." : LtfNew.FieldName = "TipoMoneda" : LtfNew.FieldType = "TEXTO" : LtfNew.isMandatory = True
                LtfNew.Length = 50 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 35
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 305 : LtfNew.Coord_Y = 65 : LtfNew.DefaultValue = "1"
                LtfNew.Description = "Tipo Bulto" : LtfNew.Documentation = "Número del tipo de bulto según catálogo [TipoBulto]." : LtfNew.FieldName = "TipoBulto" : LtfNew.FieldType = "TEXTO" : LtfNew.isMandatory = True
                LtfNew.Length = 50 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 40
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 605 : LtfNew.Coord_Y = 65 : LtfNew.Description = "Entrega Mercancia"
                LtfNew.Documentation = "Número de entrega mercancía según catálogo [EntregaMercancía]." : LtfNew.FieldName = "EntregaMercancia" : LtfNew.FieldType = "TEXTO" : LtfNew.isMandatory = True
                LtfNew.Length = 50 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 45
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                ' The amounts occupy the rows at Y 85 and 105 and take letters C through H in
                ' order; Subtotal, Descuentos, IEPS and IVA are mandatory, while OtrosImpuestos
                ' and Total are optional.
                LtfNew.Coord_X = 5 : LtfNew.Coord_Y = 85 : LtfNew.Description = "Subtotal"
                LtfNew.Documentation = "Importe del subtotal de la remisión." : LtfNew.FieldName = "Subtotal" : LtfNew.FieldType = "NUMERO" : LtfNew.isMandatory = True
                LtfNew.Length = 50 : LtfNew.Letter = "C" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 50
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 305 : LtfNew.Coord_Y = 85 : LtfNew.DefaultValue = "0"
                ' Descuentos, IEPS and OtrosImpuestos default to "0", so they are already filled
                ' when no discount or extra tax applies.
                LtfNew.Description = "Descuentos" : LtfNew.Documentation = "Importe de los descuentos aplicados en la remisión." : LtfNew.FieldName = "Descuentos" : LtfNew.FieldType = "NUMERO" : LtfNew.isMandatory = True
                LtfNew.Length = 50 : LtfNew.Letter = "D" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 55
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 605 : LtfNew.Coord_Y = 85 : LtfNew.DefaultValue = "0"
                LtfNew.Description = "IEPS" : LtfNew.Documentation = "Importe del IEPS ( Si no aplica indicar 0 )." : LtfNew.FieldName = "IEPS" : LtfNew.FieldType = "NUMERO" : LtfNew.isMandatory = True
                LtfNew.Length = 50 : LtfNew.Letter = "E" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 60
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                ' IVA is mandatory with no default, so a value, 0 included, has to be entered by
                ' hand.
                LtfNew.Coord_X = 5 : LtfNew.Coord_Y = 105 : LtfNew.Description = "IVA"
                LtfNew.Documentation = "Importe del IVA ( Si no aplica indicar 0 )." : LtfNew.FieldName = "IVA" : LtfNew.FieldType = "NUMERO" : LtfNew.isMandatory = True
                LtfNew.Length = 50 : LtfNew.Letter = "F" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 65
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 305 : LtfNew.Coord_Y = 105 : LtfNew.DefaultValue = "0"
                LtfNew.Description = "Otros impuestos" : LtfNew.Documentation = "Importe de otros impuestos ( Ej. Retenciones )." : LtfNew.FieldName = "OtrosImpuestos" : LtfNew.FieldType = "NUMERO" : LtfNew.isMandatory = False
                LtfNew.Length = 50 : LtfNew.Letter = "G" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 70
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 605 : LtfNew.Coord_Y = 105 : LtfNew.Description = "Total"
                ' Total has no Formula here, so this template does not derive it from Subtotal and
                ' the tax fields; it holds whatever is entered.
                LtfNew.Documentation = "Importe del total de la remisión." : LtfNew.FieldName = "Total" : LtfNew.FieldType = "NUMERO" : LtfNew.isMandatory = False
                LtfNew.Length = 50 : LtfNew.Letter = "H" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 75
                Lfcs.Add(LtfNew)


                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                ' CantidadBultos and CantidadPedidos hold counts but are typed TEXTO, so numeric
                ' checks tied to NUMERO do not cover them.
                LtfNew.Coord_X = 5 : LtfNew.Coord_Y = 125 : LtfNew.Description = "Cantidad Bultos"
                LtfNew.Documentation = "Cantidad de bultos que se entregarán con la remisión." : LtfNew.FieldName = "CantidadBultos" : LtfNew.FieldType = "TEXTO" : LtfNew.isMandatory = False
                LtfNew.Length = 50 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 80
                Lfcs.Add(LtfNew)


                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 305 : LtfNew.Coord_Y = 125 : LtfNew.Description = "Cantidad Pedidos"
                LtfNew.Documentation = "Cantidad de los pedidos de la remisión." : LtfNew.FieldName = "CantidadPedidos" : LtfNew.FieldType = "TEXTO" : LtfNew.isMandatory = True
                LtfNew.Length = 50 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 85
                Lfcs.Add(LtfNew)


                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 605 : LtfNew.Coord_Y = 125 : LtfNew.Description = "Fecha Entrega Mercancia"
                ' FechaEntregaMercancia is flagged mandatory with no default, so the field has to
                ' be filled even though its text speaks of store delivery only.
                LtfNew.Documentation = "Fecha de entrega de la mercancía sólo cuando la entrega es en tienda." : LtfNew.FieldName = "FechaEntregaMercancia" : LtfNew.FieldType = "FECHA" : LtfNew.isMandatory = True
                LtfNew.Length = 50 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 90
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 5 : LtfNew.Coord_Y = 145 : LtfNew.DefaultValue = "0"
                ' Cita defaults to "0", which fills the optional appointment field when none was
                ' assigned.
                LtfNew.Description = "Cita" : LtfNew.Documentation = "Número de Cita asignado para Almacenes Centrales o CEDIS Perecederos." : LtfNew.FieldName = "Cita" : LtfNew.FieldType = "TEXTO" : LtfNew.isMandatory = False
                LtfNew.Length = 50 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 95
                Lfcs.Add(LtfNew)


                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 305 : LtfNew.Coord_Y = 145 : LtfNew.Description = "Empaque en Cajas"
                ' EmpaqueEnCajas and EmpaqueEnTarimas are TEXTO, so the True/False values their
                ' documentation lists are stored as text and not checked by this template.
                LtfNew.Documentation = "Indica si la mercancía de la remisión se empaca en cajas. Valores Admitidos True = Si. False = No." : LtfNew.FieldName = "EmpaqueEnCajas" : LtfNew.FieldType = "TEXTO" : LtfNew.isMandatory = False
                LtfNew.Length = 50 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 100
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 605 : LtfNew.Coord_Y = 145 : LtfNew.Description = "Empaque en Tarimas"
                LtfNew.Documentation = "Indica si la mercancía de la remisión se empaca en tarimas. Valores Admitidos True = Si. False = No." : LtfNew.FieldName = "EmpaqueEnTarimas" : LtfNew.FieldType = "TEXTO" : LtfNew.isMandatory = False
                LtfNew.Length = 50 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 105
                Lfcs.Add(LtfNew)


                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 5 : LtfNew.Coord_Y = 165 : LtfNew.Description = "Cantidad Cajas Tarimas"
                ' CantidadCajasTarimas is optional here; the conditional requirement described in
                ' its documentation is not expressed through isMandatory.
                LtfNew.Documentation = "Cantidad de cajas/tarimas que se embarcan para la remisión NO es requerido para el caso de que en los campos EmpaqueEncajas y EmpaqueEnTarimas  no esten requeridos de lo contrario si alguno de ellos esta como requerido entonces SÍ se requiere capturar el valor a este campo." : LtfNew.FieldName = "CantidadCajasTarimas" : LtfNew.FieldType = "TEXTO" : LtfNew.isMandatory = False
                LtfNew.Length = 50 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 110
                Lfcs.Add(LtfNew)


                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                ' FolioNotaEntrada is the last header field, at 305,165 with TabIndex 115, the
                ' highest in the header.
                LtfNew.Coord_X = 305 : LtfNew.Coord_Y = 165 : LtfNew.DefaultValue = "0"
                LtfNew.Description = "Folio Nota Entrada" : LtfNew.Documentation = "Se utiliza para pedidos de pie de camión." : LtfNew.FieldName = "FolioNotaEntrada" : LtfNew.FieldType = "TEXTO" : LtfNew.isMandatory = False
                LtfNew.Length = 50 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "E" : LtfNew.TabIndex = 115
                Lfcs.Add(LtfNew)

#End Region
#Region "SECCION DETALLE"
                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                ' Detail fields all use coordinates 0,0 and differ only by TabIndex, which runs
                ' from 5 to 50 in steps of 5; a new detail field should take a value in that
                ' sequence.
                LtfNew.Coord_X = 0 : LtfNew.Coord_Y = 0 : LtfNew.DefaultValue = "001"
                ' The default "001" is text, so its leading zeros are kept as entered.
                LtfNew.Description = "Numero Caja Tarima" : LtfNew.Documentation = "Es el número o identificador numérico que el proveedor le asigna a la caja o tarima, este valor debe de ser único para el mismo Proveedor, Remisión y Sucursal a distribuir." : LtfNew.FieldName = "NumeroCajaTarima" : LtfNew.FieldType = "TEXTO" : LtfNew.isMandatory = False
                LtfNew.Length = 50 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "D" : LtfNew.TabIndex = 5
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 0 : LtfNew.Coord_Y = 0 : LtfNew.Description = "Folio Pedido"
                ' FolioPedido is the only mandatory TEXTO field in the detail section.
                LtfNew.Documentation = "Folio del Pedido" : LtfNew.FieldName = "FolioPedido" : LtfNew.FieldType = "TEXTO" : LtfNew.isMandatory = True
                LtfNew.Length = 50 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "D" : LtfNew.TabIndex = 10
                Lfcs.Add(LtfNew)


                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 0 : LtfNew.Coord_Y = 0 : LtfNew.Description = "Sucursal a Distribuir"
                LtfNew.Documentation = "Es la determinante de la sucursal hacia la que se distribuirá la mercancía." : LtfNew.FieldName = "SucursalDistribuir" : LtfNew.FieldType = "TEXTO" : LtfNew.isMandatory = False
                LtfNew.Length = 50 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "D" : LtfNew.TabIndex = 15
                Lfcs.Add(LtfNew)


                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 0 : LtfNew.Coord_Y = 0 : LtfNew.DefaultValue = "0"
                ' The default is "0" and Length is 50, so the 13-digit rule in the documentation
                ' is not enforced by these settings.
                LtfNew.Description = "Codigo Barra Caja Tarima" : LtfNew.Documentation = "Es el código de barra que el proveedor le asigna a la caja o tarima, este valor debe de ser único para el mismo Proveedor, Remisión, Número de Caja / Tarima y sucursal a distribuir y debe de contener 13 dígitos incluyendo el digito verificador.." : LtfNew.FieldName = "CodigoBarraCajaTarima" : LtfNew.FieldType = "TEXTO" : LtfNew.isMandatory = False
                LtfNew.Length = 50 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "D" : LtfNew.TabIndex = 20
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 0 : LtfNew.Coord_Y = 0 : LtfNew.Description = "Codigo" : LtfNew.Documentation = "Código de barras del artículo que se esta incluyendo en la remisión." : LtfNew.FieldName = "Codigo"
                LtfNew.FieldType = "TEXTO" : LtfNew.isMandatory = False : LtfNew.Length = 50 : LtfNew.Letter = "" : LtfNew.Read_Only = False
                LtfNew.SectionType = "D" : LtfNew.TabIndex = 25
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 0 : LtfNew.Coord_Y = 0 : LtfNew.Description = "Cantidad Unidad Compra"
                ' CantidadUnidadCompra carries letter I, which the Importe formula reads, and is
                ' one of the two totalizable fields.
                LtfNew.Documentation = "Es la cantidad de unidades de compra o piezas dependiendo de la forma en que se entregue el producto." : LtfNew.FieldName = "CantidadUnidadCompra" : LtfNew.FieldType = "NUMERO"
                LtfNew.isMandatory = True : LtfNew.Length = 50 : LtfNew.Letter = "I" : LtfNew.Read_Only = False
                LtfNew.isTotalizable = True
                LtfNew.SectionType = "D" : LtfNew.TabIndex = 30
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 0 : LtfNew.Coord_Y = 0 : LtfNew.Description = "Costo Neto Unidad Compra"
                ' CostoNetoUnidadCompra carries letter J, the second operand of the Importe
                ' formula.
                LtfNew.Documentation = "Cantidad que se surte en unidades de compra (Piezas totales / Capacidad de empaque)." : LtfNew.FieldName = "CostoNetoUnidadCompra" : LtfNew.FieldType = "NUMERO"
                LtfNew.isMandatory = True : LtfNew.Length = 50 : LtfNew.Letter = "J" : LtfNew.Read_Only = False
                LtfNew.SectionType = "D" : LtfNew.TabIndex = 35
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 0 : LtfNew.Coord_Y = 0 : LtfNew.DefaultValue = "0"
                ' Percentages are whole numbers, not fractions: 20 means 20 percent, as the
                ' documentation's example states.
                LtfNew.Description = "Porcentaje IEPS" : LtfNew.Documentation = "Porcentaje de IEPS del artículo. (Si no procede indicar 0). Ej. Para 20% indicar 20" : LtfNew.FieldName = "PorcentajeIEPS"
                LtfNew.FieldType = "NUMERO" : LtfNew.isMandatory = False : LtfNew.Length = 50 : LtfNew.Letter = "K" : LtfNew.Read_Only = False
                LtfNew.SectionType = "D" : LtfNew.TabIndex = 40
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                ' PorcentajeIVA defaults to "16", so each new detail row starts at 16 percent
                ' unless changed.
                LtfNew.Coord_X = 0 : LtfNew.Coord_Y = 0 : LtfNew.DefaultValue = "16"
                LtfNew.Description = "Porcentaje IVA" : LtfNew.Documentation = "Porcentaje de IVA del artículo (Si no procede indicar 0). Ej. Para 15% indicar 15" : LtfNew.FieldName = "PorcentajeIVA"
                LtfNew.FieldType = "NUMERO" : LtfNew.isMandatory = False : LtfNew.Length = 50 : LtfNew.Letter = "L" : LtfNew.Read_Only = False
                LtfNew.SectionType = "D" : LtfNew.TabIndex = 45
                Lfcs.Add(LtfNew)

                LtfNew = New eBook.BusinessLayer.CLS_Template_Fields
                LtfNew.Coord_X = 0 : LtfNew.Coord_Y = 0 : LtfNew.DefaultValue = "0"
                LtfNew.Description = "Importe" : LtfNew.Documentation = "Es el importe obtenido de la cantidad multiplicado por el costo unitario" : LtfNew.FieldName = "Importe" : LtfNew.FieldType = "NUMERO"
                LtfNew.Formula = "I*J" : LtfNew.isMandatory = False : LtfNew.Length = 50 : LtfNew.Letter = "M" : LtfNew.Read_Only = False
                LtfNew.SectionType = "D" : LtfNew.TabIndex = 50
                ' Importe and CantidadUnidadCompra are the only fields marked totalizable in this
                ' collection.
                LtfNew.isTotalizable = True
                Lfcs.Add(LtfNew)
#End Region

                ' The collection is returned with header fields ahead of detail fields, in the
                ' order they were added.
                Return Lfcs
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_AddendaDalvolioBAL.GetFieldCollection: {0}", ex.Message)
                Console.WriteLine(msg)
                ' The thrown Exception carries only the formatted message, so callers catch a
                ' plain Exception rather than the original exception type.
                Throw New Exception(msg)
            End Try

        End Function
        ''' <summary>
        ''' Assembles the book definition: the book info, a template built from a fresh field
        ''' collection, and the description set above, all passed with AssemblyName to the
        ''' CLS_BookStructure constructor.
        ''' </summary>
        Public Shared Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Try
                ' This general description goes to the book structure, while the book info below
                ' gets the shorter name "Addenda Dalvolio".
                Dim Description As String = "Book para almacenar la configuración de los tipos de addendas."
                Dim LboNew As New CLS_BookInfo
                ' Both folio counters start at 1, so the first document in the new book is
                ' numbered 1.
                LboNew.ActualFolio = 1
                LboNew.InitialFolio = 1
                ' The global user must be set before this call; if gUsuario is Nothing, reading
                ' Login raises a NullReferenceException, which the Catch rethrows with this
                ' method's label.
                LboNew.LastUser = LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login
                LboNew.Name = BookName
                LboNew.Description = "Addenda Dalvolio"
                ' The book is created as active rather than left for a later activation step.
                LboNew.Status = CLS_BookInfo.eStatus.Activo

                'Crear objeto Template
                Dim pTemp As New CLS_Template
                pTemp.Description = BookName
                ' A new field collection is built for each call, so templates from separate calls
                ' share no field objects.
                pTemp.Fields = GetFieldCollectionStructure()

                'Creo objeto estructura de libro
                Return New CLS_BookStructure(AssemblyName, LboNew, Description, pTemp)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_AddendaDalvolioBAL.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(msg)
                ' Like GetFieldCollectionStructure, failures are reported on the console and
                ' rethrown as a plain Exception carrying the method label and the original
                ' message.
                Throw New Exception(msg)
            End Try
        End Function
#End Region
    End Class
End Namespace
