' Describes one addenda type as data: a fixed list of template field definitions and a book record
' that carries them. GetFieldCollectionStructure builds a fresh collection on each call, header
' fields tagged SectionType "E" and then detail-row fields tagged "D", each with position, tab
' order, type, length and, for numeric ones, a formula Letter. GetBookStructure calls it, wraps
' the result in a CLS_Template, pairs that with a draft CLS_BookInfo named by BookName and returns
' both inside a CLS_BookStructure for the given assembly name. No state is kept between calls;
' apart from the constants, the only outside values read are gUsuario.Login and
' DefaultBooks.Client.GetOrCreateRFCHelp.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA

Namespace BusinessLayer.Addendas
    ''' <summary>
    ''' Holds no instance state: every member is Shared or Const, so callers use the class name
    ''' directly and never need an instance.
    ''' </summary>
    Public Class CLS_AddendaDalvolioBAL

        ''' <summary>
        ''' GetBookStructure uses this both as the book's Name and as the template's Description, so
        ''' changing it renames both together.
        ''' </summary>
        Public Const BookName = "eFact_AddendaDalvolio"
        ''' <summary>
        ''' Neither method below reads this constant; it is exposed publicly for callers.
        ''' </summary>
        Public Const AddendaTypeCode = "Dalvolio"

        ''' <summary>
        ''' Builds the list by reusing the single variable LField: each block assigns a new
        ''' CLS_Template_Fields, fills it inside a With and adds it. Because a fresh instance is
        ''' created before every block, no property carries over from the previous field, so a field
        ''' without a DefaultValue line keeps the class default rather than its predecessor's value.
        ''' Header entries are added first, then detail entries; within each section TabIndex rises
        ''' in steps of 5, which leaves room to place a new field between two without renumbering.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
            Try
                Dim LfieldList As New CLS_Template_Field_Collection

                'Sección: E (Encabezado)
                Dim LField As New CLS_Template_Fields

                ' OperacionId and the next field, OperacionBookId, are hidden and have TabIndex 0,
                ' so they sit outside the visible tab order. Per their Documentation they hold the
                ' identifiers linking this addenda to its pre-invoice. Both are NUMERO with
                ' Letters A and AA, while the plain text header fields keep an empty Letter.
                With LField
                    .Coord_X = 305
                    .Coord_Y = 5
                    .Description = "Id Operacion"
                    .Documentation = "En este se guarda el id de la prefactura a la cual está ligada esta ."
                    .FieldName = "OperacionId"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "A"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 305
                    .Coord_Y = 25
                    .Description = "Book Id Operacion"
                    .Documentation = "En este se guarda el id del book de la prefactura a la cual está ligada esta ."
                    .FieldName = "OperacionBookId"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "AA"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                ' Visible header fields lie on a three-column grid, Coord_X of 5, 305 or 605, with
                ' Coord_Y stepping by 20 per row from 5 to 165. The two hidden fields occupy
                ' column 305 at Y 5 and 25, next to RFC and RazonSocial. RFC is mandatory TEXTO,
                ' pre-filled with a default, and is the only field with Length 20.
                With LField
                    .Coord_X = 5
                    .Coord_Y = 5
                    .DefaultValue = "TSO991022PB6"
                    .Description = "RFC"
                    .Documentation = "RFC del receptor de esta addenda."
                    .FieldName = "RFC"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    ' The only field in the collection given a HelpId; the value is read from
                    ' DefaultBooks.Client.GetOrCreateRFCHelp each time the collection is built, so
                    ' whatever that member does runs on every call, and a failure there lands in
                    ' the Catch below.
                    .HelpId = DefaultBooks.Client.GetOrCreateRFCHelp
                    .Length = 20
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 10
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                ' RazonSocial has the largest Length in the collection, 100, and is the only field
                ' with an explicit Width, 300; every other field keeps the Width default of
                ' CLS_Template_Fields.
                With LField
                    .Coord_X = 5
                    .Coord_Y = 25
                    .DefaultValue = "TIENDAS DALVOLIO, S.A. DE C.V."
                    .Description = "Razon Social"
                    .Documentation = "Razon social de la empresa que emite esta addenda."
                    .FieldName = "RazonSocial"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 15
                    .Width = 300
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Proveedor"
                    .Documentation = "Número de Proveedor (Proporcionado por Dalvolio)."
                    .FieldName = "Proveedor"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                ' One of only two FECHA fields, the other being FechaEntregaMercancia; all
                ' remaining fields are TEXTO or NUMERO.
                With LField
                    .Coord_X = 305
                    .Coord_Y = 45
                    .Description = "Fecha Factura"
                    .Documentation = "Fecha en la cual se generó esta factura."
                    .FieldName = "FechaFactura"
                    .FieldType = "FECHA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 25
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 605
                    .Coord_Y = 45
                    .Description = "Tienda"
                    .Documentation = "Número de la tienda a la que se dirige la remisión según catálogo [Tiendas]."
                    .FieldName = "Tienda"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 30
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                ' TipoMoneda, TipoBulto and EntregaMercancia carry catalog numbers but are typed
                ' TEXTO with an empty Letter, so they cannot be referenced by a Formula. The first
                ' two start with the text "1"; EntregaMercancia has no default.
                With LField
                    .Coord_X = 5
                    .Coord_Y = 65
                    .DefaultValue = "1"
                    .Description = "Tipo Moneda"
                    .Documentation = "Número del tipo de moneda según catálogo [TipoMoneda]."
                    .FieldName = "TipoMoneda"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 35
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 305
                    .Coord_Y = 65
                    .DefaultValue = "1"
                    .Description = "Tipo Bulto"
                    .Documentation = "Número del tipo de bulto según catálogo [TipoBulto]."
                    .FieldName = "TipoBulto"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 40
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 605
                    .Coord_Y = 65
                    .Description = "Entrega Mercancia"
                    .Documentation = "Número de entrega mercancía según catálogo [EntregaMercancía]."
                    .FieldName = "EntregaMercancia"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 45
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Subtotal"
                    .Documentation = "Importe del subtotal de la remisión."
                    .FieldName = "Subtotal"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "C"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 50
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                ' Descuentos and IEPS are mandatory yet start at "0", so they arrive filled; IVA,
                ' also mandatory, has no DefaultValue and starts empty.
                With LField
                    .Coord_X = 305
                    .Coord_Y = 85
                    .DefaultValue = "0"
                    .Description = "Descuentos"
                    .Documentation = "Importe de los descuentos aplicados en la remisión."
                    .FieldName = "Descuentos"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "D"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 55
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 605
                    .Coord_Y = 85
                    .DefaultValue = "0"
                    .Description = "IEPS"
                    .Documentation = "Importe del IEPS ( Si no aplica indicar 0 )."
                    .FieldName = "IEPS"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "E"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 60
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "IVA"
                    .Documentation = "Importe del IVA ( Si no aplica indicar 0 )."
                    .FieldName = "IVA"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "F"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 65
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 305
                    .Coord_Y = 105
                    .DefaultValue = "0"
                    .Description = "Otros impuestos"
                    .Documentation = "Importe de otros impuestos ( Ej. Retenciones )."
                    .FieldName = "OtrosImpuestos"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "G"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 70
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                ' Total is not mandatory, unlike Subtotal, Descuentos, IEPS and IVA;
                ' OtrosImpuestos above is the other optional amount.
                With LField
                    .Coord_X = 605
                    .Coord_Y = 105
                    .Description = "Total"
                    .Documentation = "Importe del total de la remisión."
                    .FieldName = "Total"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "H"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 75
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                ' A count stored as TEXTO with no Letter, so it is not a formula operand;
                ' CantidadPedidos beside it is the same type but mandatory.
                With LField
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Cantidad Bultos"
                    .Documentation = "Cantidad de bultos que se entregarán con la remisión."
                    .FieldName = "CantidadBultos"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 80
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 305
                    .Coord_Y = 125
                    .Description = "Cantidad Pedidos"
                    .Documentation = "Cantidad de los pedidos de la remisión."
                    .FieldName = "CantidadPedidos"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 85
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                ' Mandatory FECHA in the last header column of row Y 125; its Documentation
                ' restricts it to in-store delivery, while the isMandatory flag itself is
                ' unconditional.
                With LField
                    .Coord_X = 605
                    .Coord_Y = 125
                    .Description = "Fecha Entrega Mercancia"
                    .Documentation = "Fecha de entrega de la mercancía sólo cuando la entrega es en tienda."
                    .FieldName = "FechaEntregaMercancia"
                    .FieldType = "FECHA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 90
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    ' Cita and FolioNotaEntrada both default to the text "0" and are optional, so
                    ' they start filled even when unused.
                    .Coord_X = 5
                    .Coord_Y = 145
                    .DefaultValue = "0"
                    .Description = "Cita"
                    .Documentation = "Número de Cita asignado para Almacenes Centrales o CEDIS Perecederos."
                    .FieldName = "Cita"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 95
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                ' EmpaqueEnCajas and EmpaqueEnTarimas hold the words True or False as TEXTO, not
                ' as a boolean type, and have no default, so they start empty.
                With LField
                    .Coord_X = 305
                    .Coord_Y = 145
                    .Description = "Empaque en Cajas"
                    .Documentation = "Indica si la mercancía de la remisión se empaca en cajas. Valores Admitidos True = Si. False = No."
                    .FieldName = "EmpaqueEnCajas"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 100
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 605
                    .Coord_Y = 145
                    .Description = "Empaque en Tarimas"
                    .Documentation = "Indica si la mercancía de la remisión se empaca en tarimas. Valores Admitidos True = Si. False = No."
                    .FieldName = "EmpaqueEnTarimas"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 105
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                ' isMandatory is False; the rule in Documentation that it becomes required when
                ' either packing field is required is text only and is not expressed by any
                ' property here.
                With LField
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = "Cantidad Cajas Tarimas"
                    .Documentation = "Cantidad de cajas/tarimas que se embarcan para la remisión NO es requerido para el caso de que en los campos EmpaqueEncajas y EmpaqueEnTarimas  no esten requeridos de lo contrario si alguno de ellos esta como requerido entonces SÍ se requiere capturar el valor a este campo."
                    .FieldName = "CantidadCajasTarimas"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 110
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 305
                    .Coord_Y = 165
                    .DefaultValue = "0"
                    .Description = "Folio Nota Entrada"
                    .Documentation = "Se utiliza para pedidos de pie de camión."
                    .FieldName = "FolioNotaEntrada"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 115
                End With

                LfieldList.Add(LField)

                'Sección: D (Detalles)
                LField = New CLS_Template_Fields

                ' Detail section starts here. Every detail field has Coord_X and Coord_Y of 0, so
                ' coordinates do not tell them apart; TabIndex, 5 to 50, is the only ordering
                ' value that differs between them.
                With LField
                    .Coord_X = 0
                    .Coord_Y = 0
                    ' Every new row starts with "001"; the uniqueness per supplier, remission and
                    ' branch described in Documentation is not checked by this code, so rows that
                    ' share those values need different numbers entered.
                    .DefaultValue = "001"
                    .Description = "Numero Caja Tarima"
                    .Documentation = "Es el número o identificador numérico que el proveedor le asigna a la caja o tarima, este valor debe de ser único para el mismo Proveedor, Remisión y Sucursal a distribuir."
                    .FieldName = "NumeroCajaTarima"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 5
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Folio Pedido"
                    .Documentation = "Folio del Pedido"
                    .FieldName = "FolioPedido"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 10
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Sucursal a Distribuir"
                    .Documentation = "Es la determinante de la sucursal hacia la que se distribuirá la mercancía."
                    .FieldName = "SucursalDistribuir"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 15
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                ' Starts as the text "0"; the 13-digit rule in Documentation is not reflected in
                ' Length, which is 50 like the other detail fields.
                With LField
                    .Coord_X = 0
                    .Coord_Y = 0
                    .DefaultValue = "0"
                    .Description = "Codigo Barra Caja Tarima"
                    .Documentation = "Es el código de barra que el proveedor le asigna a la caja o tarima, este valor debe de ser único para el mismo Proveedor, Remisión, Número de Caja / Tarima y sucursal a distribuir y debe de contener 13 dígitos incluyendo el digito verificador.."
                    .FieldName = "CodigoBarraCajaTarima"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 20
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Codigo"
                    .Documentation = "Código de barras del artículo que se esta incluyendo en la remisión."
                    .FieldName = "Codigo"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 25
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Cantidad Unidad Compra"
                    .Documentation = "Es la cantidad de unidades de compra o piezas dependiendo de la forma en que se entregue el producto."
                    .FieldName = "CantidadUnidadCompra"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "I"
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 30
                    .isTotalizable = True
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Costo Neto Unidad Compra"
                    .Documentation = "Cantidad que se surte en unidades de compra (Piezas totales / Capacidad de empaque)."
                    .FieldName = "CostoNetoUnidadCompra"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 50
                    ' Letter J is the second operand of the Importe formula "I*J". CantidadUnidadCompra
                    ' and Importe are the only two in the collection marked isTotalizable.
                    .Letter = "J"
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 35
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 0
                    .Coord_Y = 0
                    .DefaultValue = "0"
                    .Description = "Porcentaje IEPS"
                    .Documentation = "Porcentaje de IEPS del artículo. (Si no procede indicar 0). Ej. Para 20% indicar 20"
                    .FieldName = "PorcentajeIEPS"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "K"
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 40
                End With

                LfieldList.Add(LField)

                ' Percentages are whole numbers, so the default "16" means 16 percent, not 0.16;
                ' PorcentajeIEPS above follows the same convention with default "0". Neither
                ' Letter K nor L appears in any Formula in this collection.
                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 0
                    .Coord_Y = 0
                    .DefaultValue = "16"
                    .Description = "Porcentaje IVA"
                    .Documentation = "Porcentaje de IVA del artículo (Si no procede indicar 0). Ej. Para 15% indicar 15"
                    .FieldName = "PorcentajeIVA"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "L"
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 45
                End With

                LfieldList.Add(LField)

                LField = New CLS_Template_Fields

                With LField
                    .Coord_X = 0
                    .Coord_Y = 0
                    .DefaultValue = "0"
                    .Description = "Importe"
                    .Documentation = "Es el importe obtenido de la cantidad multiplicado por el costo unitario"
                    .FieldName = "Importe"
                    .FieldType = "NUMERO"
                    .Formula = "I*J"
                    .isMandatory = False
                    .isTotalizable = True
                    .Length = 50
                    .Letter = "M"
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 50
                End With

                LfieldList.Add(LField)

                ' The returned collection holds 34 fields, 24 header and 10 detail, in the order
                ' of the Add calls; it is built anew on every call, so a caller changing it does
                ' not affect later calls.
                Return LfieldList
            Catch ex As Exception
                ' Any failure is rethrown as a new Exception whose message is this prefix followed
                ' by the original message; only the message text is carried over, and it is also
                ' written to the console before the throw.
                Dim rr As New Exception(String.Format("CLS_AddendaDalvolioBAL.GetFieldCollection: {0}", ex.Message))
                Console.WriteLine(rr.Message)
                Throw rr
            End Try
        End Function

        ''' <summary>
        ''' AssemblyName is passed unchanged to the CLS_BookStructure constructor; the field list is
        ''' obtained by calling GetFieldCollectionStructure, so each book structure gets its own
        ''' collection.
        ''' </summary>
        Public Shared Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Try
                ' Passed to CLS_BookStructure as its description, separate from the shorter
                ' Description set on LAddendaBook below.
                Dim BookDescription As String = "Book para almacenar la configuración de los tipos de addendas."
                Dim LAddendaBook As New CLS_BookInfo
                Dim LTemplate As CLS_Template

                With LAddendaBook
                    ' Both folio counters start at 1, so a newly created book begins numbering
                    ' from its first folio.
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' Reads the global gUsuario; if it is Nothing, the resulting
                    ' NullReferenceException is caught below and rethrown with this method's
                    ' prefix.
                    .LastUser = gUsuario.Login
                    .Name = BookName
                    .Description = "Addenda Dalvolio"
                    ' The book is created in draft status, Borrador, rather than as an active
                    ' book.
                    .Status = CLS_BookInfo.eStatus.Borrador
                End With

                'Create Template
                LTemplate = New CLS_Template

                ' The template Description reuses BookName, so the template and the book carry the
                ' same identifying text.
                With LTemplate
                    .Description = BookName
                    .Fields = GetFieldCollectionStructure()
                End With

                ' Book info, description and template are combined only after all three are fully
                ' built, so the constructor never receives a partially filled object.
                Return New CLS_BookStructure(AssemblyName, LAddendaBook, BookDescription, LTemplate)
            Catch ex As Exception
                ' Same wrapping as in GetFieldCollectionStructure: a failure from that method
                ' arrives here already prefixed and is prefixed again with this method's name.
                Dim rr As New Exception(String.Format("CLS_AddendaDalvolioBAL.GetBookStructure: {0}", ex.Message))
                Console.WriteLine(rr.Message)
                Throw rr
            End Try

        End Function

    End Class
End Namespace
