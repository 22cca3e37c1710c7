' Describes the storage book for an invoice addenda as a fixed, ordered list of template fields
' plus the book record that carries them. GetFieldCollectionStructure builds each field from
' literal settings on every call. GetBookStructure puts a fresh copy of that list into a template,
' adds folio, status and current-user data, and passes everything to a CLS_BookStructure
' constructor. Fields fall into two groups by SectionType, 'E' and 'D', and the order of the Add
' calls is the order of the resulting list. Both methods handle failure the same way: they write a
' prefixed message to the console and throw a new Exception.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Namespace BusinessLayer.Addendas
''' <summary>
''' All members are Shared or Const, so callers never create an instance. Each call builds its field
''' list and book structure from scratch, with no caching between calls.
''' </summary>
Public Class CLS_AddendaLiverpoolBAL

    ''' <summary>
    ''' GetBookStructure uses this value for both BookInfo.Name and Template.Description, so
    ''' changing it renames the book and its template together.
    ''' </summary>
    Public Const BookName As String = "eFact_AddendaLiverpool"
    Public Const AddendaTypeCode As String = "Liverpool"

    ''' <summary>
    ''' Returns a new collection on each call, so a caller can change it without affecting later
    ''' calls. Fields are added in the order written below. TabIndex rises in steps of 5 from 10,
    ''' except for the two hidden link fields at 0.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Try
            ' Field is one variable that points to a new CLS_Template_Fields instance before each
            ' block. Any property a block does not set keeps that new instance's own default, for
            ' example Width and DefaultValue on the first two fields.
            Dim Collection As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim Field As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

            ' First of two hidden, non-mandatory link fields. Its Documentation says it holds the
            ' id of the pre-invoice this addenda belongs to. It has TabIndex 0 and Letter "A",
            ' unlike the visible fields that follow.
            Field.Coord_X = 5
            Field.Coord_Y = 5
            Field.Description = "Id Operacion"
            Field.Documentation = "En este campo se guarda el id de la prefactura a la cual está ligada esta."
            Field.FieldName = "OperacionId"
            Field.FieldType = "NUMERO"
            Field.isMandatory = False
            Field.Hide = True
            Field.Length = 50
            Field.Letter = "A"
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 0
            Collection.Add(Field)

            ' Second hidden link field, holding the book id of that same pre-invoice, with Letter
            ' "AA". It uses Coord_Y 25, the same as the visible "type" field below, and Hide is
            ' True here.
            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 25
            Field.Description = "Id Book Operacion"
            Field.Documentation = "En este campo se guarda el id del book de la prefactura a la cual está ligada esta."
            Field.FieldName = "OperacionBookId"
            Field.FieldType = "NUMERO"
            Field.isMandatory = False
            Field.Hide = True
            Field.Length = 50
            Field.Letter = "AA"
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 0
            Collection.Add(Field)

            ' First visible field. Visible fields get TabIndex values starting at 10, and Coord_Y
            ' advances by 20 per field from here through the header group. The default is a fixed
            ' literal that the field is expected to carry unchanged.
            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 25
            Field.DefaultValue = "SimpleInvoiceType"
            Field.Description = "Type :"
            Field.Documentation = ""
            Field.FieldName = "type"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Hide = False
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 10
            Field.Width = 100
            Collection.Add(Field)

            ' From this field on, Hide is never assigned, so each field keeps whatever Hide value
            ' a new instance starts with. The default version string is a plain literal.
            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 45
            Field.DefaultValue = "1.3.1"
            Field.Description = "Content Version :"
            Field.Documentation = ""
            Field.FieldName = "contentVersion"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 15
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 65
            Field.DefaultValue = "AMC8.1"
            Field.Description = "Document Structure Version :"
            Field.Documentation = ""
            Field.FieldName = "DSVersion"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 20
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 20
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 85
            ' The allowed values ORIGINAL, DELETE, COPY and REEMPLAZA appear only in the
            ' Documentation text. Nothing in this method limits the field to them.
            Field.DefaultValue = "ORIGINAL"
            Field.Description = "Document Status :"
            Field.Documentation = "Función del mensaje. ORIGINAL, DELETE, COPY, REEMPLAZA."
            Field.FieldName = "DStatus"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 20
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 25
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 105
            Field.DefaultValue = "INVOICE"
            Field.Description = "Entity Type :"
            Field.Documentation = "INVOICE = Factura; DEBIT_NOTE = Nota de debito; CREDIT_NOTE = Nota de crédito; LEASE_RECEIPT = Recibo de arrendamiento; HONORARY_RECEIPT = Recibo de honorarios; PARTIAL_INVOICE = Comprobante de pago a plazos; TRANSPORT_DOCUMENT = Carta porte."
            Field.FieldName = "entityType"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 30
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 30
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 125
            Field.DefaultValue = "ZZZ"
            Field.Description = "Code :"
            Field.Documentation = "AAB=Condiciones de pago; DUT = Información de impuestos (Pedimentos); PUR = Información de compras; ZZZ = Importe con letra."
            Field.FieldName = "code"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            ' A Length of 3 matches the three-letter codes listed in Documentation. The default
            ' ZZZ is the one the text marks as the amount written in words, which links it to the
            ' "text" field that follows.
            Field.Length = 3
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 35
            Field.Width = 50
            Collection.Add(Field)

            ' At 500, this field has the largest Length and Width in the header group. Its default
            ' is empty even though isMandatory is True.
            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 145
            Field.DefaultValue = ""
            Field.Description = "Text :"
            Field.Documentation = "Proporciona información de texto que aplica a todo el mensaje de la factura. La información estará en función al código del tema de texto. Ejemplo: Importe con Letra"
            Field.FieldName = "text"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 500
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 40
            Field.Width = 500
            Collection.Add(Field)

            ' The order number the invoice refers to. It is limited to Length 20 and drawn wider
            ' (Width 300) than most header fields.
            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 165
            Field.DefaultValue = ""
            Field.Description = "Order Reference Identification :"
            Field.Documentation = "Número de  pedido (comprador) a la que hace referencia la factura. Número de pedido u orden de compra Liverpool."
            Field.FieldName = "OIRIdentification"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 20
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 45
            Field.Width = 300
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 185
            Field.DefaultValue = "ON"
            Field.Description = "Order Reference Identification Type :"
            Field.Documentation = ""
            Field.FieldName = "OIRIdentificationType"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            ' A Length of 2 exactly fits the default "ON".
            Field.Length = 2
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 50
            Field.Width = 50
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 205
            Field.DefaultValue = ""
            Field.Description = "Order Identification Reference Date :"
            Field.Documentation = "Fecha del pedido mencionado en la etiqueta anterior. AAAAMMDD, Donde: AAAA = Año, MM = Mes, DD = Dias"
            Field.FieldName = "OIRDate"
            ' FECHA is used only here and for DNRDate. Documentation asks for eight digits in
            ' year, month, day order.
            Field.FieldType = "FECHA"
            Field.isMandatory = True
            Field.Length = 20
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 55
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 225
            ' The default ACE is one of the codes listed in Documentation. Length 3 also accepts
            ' the two-letter codes in the same list, such as CK or ON.
            Field.DefaultValue = "ACE"
            Field.Description = "Ref Identification Type :"
            Field.Documentation = "Identificador de la referencia adicional. AAE= Cuenta predial; CK = Número de cheque; ACE= Numero de documento(Remisión); ATZ = Número de aprobación; AWR = Numero de documento que  se reemplaza; ON  = Número de pedido (comprador); DQ = Folio de recibo de mercancías; IV = Número de Factura"
            Field.FieldName = "AIRItype"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 3
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 60
            Field.Width = 50
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 245
            Field.DefaultValue = ""
            Field.Description = "Reference Identification :"
            Field.Documentation = "Número de referencia adicional"
            Field.FieldName = "AIRIIdentification"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 20
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 65
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 265
            Field.DefaultValue = ""
            Field.Description = "Delivery Note Reference Identification :"
            Field.Documentation = "Número de folio. Número emitido por el comprador cuando recibe la mercancía que es facturada.Número de contra-recibo."
            ' Receipt number the buyer assigns when goods arrive, kept to Length 20 like the other
            ' reference identifiers.
            Field.FieldName = "DNRIdentification"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 20
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 70
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 285
            Field.DefaultValue = ""
            Field.Description = "Delivery Note Reference Date :"
            Field.Documentation = "Fecha en que fue asignado el contra-recibo."
            Field.FieldName = "DNRDate"
            Field.FieldType = "FECHA"
            Field.isMandatory = True
            ' This date field has Length 100 and Width 200, while OIRDate uses 20 and 100. The two
            ' date fields are therefore sized differently.
            Field.Length = 100
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 75
            Field.Width = 200
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 305
            ' The default equals the location number written in this field's own Documentation, so
            ' both strings must change together if it ever differs.
            Field.DefaultValue = "7504000107903"
            Field.Description = "Numero (GLN) del Comprador Liverpool :"
            Field.Documentation = "Se indica el número global de localización (GLN) del Comprador Liverpool: 7504000107903"
            Field.FieldName = "SGLN"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 80
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 325
            Field.DefaultValue = ""
            Field.Description = "Person or Department Name :"
            Field.Documentation = "Contacto de compras: Núm.de departamento Liverpool.(ej:0450, de 4 dígitos)"
            Field.FieldName = "PoDNtext"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            ' Documentation gives a four-digit department number as its example. Length 10 leaves
            ' room beyond that.
            Field.Length = 10
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 85
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 345
            Field.DefaultValue = ""
            Field.Description = "Numero (GLN) del Vendedor :"
            Field.Documentation = "Se indica el número global de localización (GLN) del vendedor."
            ' The seller's location number, with an empty default, unlike the buyer's number
            ' above, which has one.
            Field.FieldName = "BGLN"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 90
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 365
            Field.DefaultValue = ""
            Field.Description = "Seller Alternate Party Identification :"
            Field.Documentation = "Identificación secundaria del proveedor."
            Field.FieldName = "SAlternatePartyIdentification"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 95
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 385
            ' The default is the first of the two codes listed in Documentation; the other is
            ' IEPS_REFERENCE.
            Field.DefaultValue = "SELLER_ASSIGNED_IDENTIFIER_FOR_A_PARTY"
            Field.Description = "Alternate Party Identification Type :"
            Field.Documentation = "Código para identificar qué tipo de identificación secundaria se le asignó al proveedor.  Número de emisor F.E. Liverpool. SELLER_ASSIGNED_IDENTIFIER_FOR_A_PARTY = Número interno del proveedor; IEPS_REFERENCE = Referencia signada para el IEPS"
            Field.FieldName = "SAIType"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 100
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 405
            ' Pairs with ACSettlementType below. This field says whether the entry is a charge or
            ' a discount, and the next says how it is applied.
            Field.DefaultValue = "ALLOWANCE_GLOBAL"
            Field.Description = "Allowance Charge Type :"
            Field.Documentation = "Indicador de cargo o descuento. ALLOWANCE_GLOBAL; CHARGE_GLOBAL"
            Field.FieldName = "ACtype"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 105
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 425
            Field.DefaultValue = "OFF_INVOICE"
            Field.Description = "Allowance Charge Settlement Type :"
            Field.Documentation = "Imputación de descuento o cargo.  Información del por qué se genera el cargo o descuento. BILL_BACK = Reclamación; OFF_INVOICE = Fuera de factura"
            Field.FieldName = "ACSettlementType"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 50
            ' Besides the two hidden link fields, this is the only field with a non-empty Letter.
            Field.Letter = "C"
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 110
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 445
            ' Uses the same default AJ as SSType further down, both with Length 3.
            Field.DefaultValue = "AJ"
            Field.Description = "Allowance Charge Special Services Type :"
            Field.Documentation = "Este atributo sólo se utiliza si el comprador conoce el tipo de descuento o cargo. En el archivo XML se utilizarán los mismos códigos que en EDIFACT."
            Field.FieldName = "ACSSType"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 3
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 115
            Field.Width = 50
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 465
            ' The default INVOICE_VALUE names the base that RPercentage applies to.
            Field.DefaultValue = "INVOICE_VALUE"
            Field.Description = "Rate Base :"
            Field.Documentation = "Base del porcentaje que se aplicará."
            Field.FieldName = "RBase"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 20
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 120
            Field.Width = 50
            Collection.Add(Field)

            ' Numeric percentage with no default. By its Documentation, 5 with base INVOICE_VALUE
            ' would mean 5 percent of the invoice value. This method only declares the field; it
            ' neither computes nor checks it.
            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 485
            Field.DefaultValue = ""
            Field.Description = "Rate Percentage :"
            Field.Documentation = "Porcentaje de descuento que se está aplicando según se ha indicado en el campo anterior a toda la factura. Importante: Contactar al departamento de pago a proveedores Liverpool para identificar los decuentos que deben ser aplicados en la Factura."
            Field.FieldName = "RPercentage"
            Field.FieldType = "NUMERO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 125
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 505
            Field.DefaultValue = "SimpleInvoiceLineItemType"
            Field.Description = "Line Item Type"
            Field.Documentation = "Tipo de línea de detalle"
            Field.FieldName = "dLIType"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            ' First field with SectionType 'D'. From here through dNAAmount the descriptions
            ' concern a single item line, while Coord_Y and TabIndex keep rising from the header
            ' values.
            Field.SectionType = "D"c
            Field.TabIndex = 130
            Field.Width = 50
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 525
            ' The default is the string "0", stored in a TEXTO field.
            Field.DefaultValue = "0"
            Field.Description = "Trade Item Identification GTIN :"
            Field.Documentation = "Código EAN del artículo solicitado. GTIN = Código de producto."
            Field.FieldName = "dTIIGtin"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "D"c
            Field.TabIndex = 135
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 545
            ' Per Documentation, this alternate identifier type is used when no GTIN is given. The
            ' default BUYER_ASSIGNED is the first of the four listed options.
            Field.DefaultValue = "BUYER_ASSIGNED"
            Field.Description = "Alternate Trade Item Identification Type :"
            Field.Documentation = "Tipo de identificación adicional. En caso de no utilizar el código EAN de artículo (GTIN), el artículo se puede indicar de forma alternativa mediante los siguientes conceptos: BUYER_ASSIGNED; SUPPLIER_ASSIGNED; GLOBAL_TRADE_ITEM_IDENTIFICATION; SERIAL_NUMBER"
            Field.FieldName = "dATIITType"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "D"c
            Field.TabIndex = 140
            Field.Width = 300
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 565
            Field.DefaultValue = ""
            Field.Description = "Alternate Trade Item Identification :"
            Field.Documentation = "Numero de identificación adicional para el artículo.SKU Liverpool."
            Field.FieldName = "dATIIT"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "D"c
            Field.TabIndex = 145
            Field.Width = 50
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 585
            Field.DefaultValue = "ES"
            Field.Description = "Trade Item Description Information Language :"
            Field.Documentation = "Idioma en que esta la descripción del articulo. ES= Español; EN = Ingles"
            Field.FieldName = "dTIDILanguage"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            ' A Length of 2 fits both listed codes, ES and EN.
            Field.Length = 2
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "D"c
            Field.TabIndex = 150
            Field.Width = 50
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 605
            Field.DefaultValue = ""
            Field.Description = "Long Text :"
            Field.Documentation = "Descripción del artículo solicitado."
            Field.FieldName = "dTIDILongText"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            ' At 1000, this is the largest Length in the collection. After it, Coord_Y jumps by 40
            ' (605 to 645) instead of 20, and TabIndex skips from 155 to 165.
            Field.Length = 1000
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "D"c
            Field.TabIndex = 155
            Field.Width = 500
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 645
            Field.DefaultValue = ""
            Field.Description = "Invoices Quantity :"
            Field.Documentation = "Cantidad facturada del producto en la línea de articulo actual."
            Field.FieldName = "dInvoicesQuantity"
            Field.FieldType = "NUMERO"
            Field.isMandatory = True
            Field.Length = 100
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "D"c
            Field.TabIndex = 165
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 665
            ' The default "PZ" has two characters, within the Length of 3.
            Field.DefaultValue = "PZ"
            Field.Description = "Unit of Measure :"
            Field.Documentation = "Unidad de medida. Solo se utiliza si el producto que se está identificando es de cantidad variable: PZ."
            Field.FieldName = "dUoMeasure"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 3
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "D"c
            Field.TabIndex = 170
            Field.Width = 50
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 685
            Field.DefaultValue = ""
            Field.Description = "Gross Price Amount :"
            ' Gross unit price before charges and discounts. Its Documentation says it repeats for
            ' each item line.
            Field.Documentation = "Precio Bruto del artículo sin incluir descuento ni cargos.Costo unitario Liverpool. Se repite por cada artículo."
            Field.FieldName = "dGPAmount"
            Field.FieldType = "NUMERO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "D"c
            Field.TabIndex = 175
            Field.Width = 50
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 705
            Field.DefaultValue = ""
            Field.Description = "Net Price Amount :"
            Field.Documentation = "Precio neto de cada artículo."
            Field.FieldName = "dNPAmount"
            Field.FieldType = "NUMERO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "D"c
            Field.TabIndex = 180
            Field.Width = 50
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 725
            Field.DefaultValue = ""
            Field.Description = "Gross Amount :"
            ' The formula in Documentation is descriptive text only. For example, quantity 3 at
            ' unit price 10 with charge 2 and discount 1 gives 3 × 10 + 2 − 1 = 31. No code here
            ' derives or checks it.
            Field.Documentation = "Importe bruto de la línea de artículo; Importe bruto = (Cantidad * Precio Bruto Unitario) + Cargos – Descuentos"
            Field.FieldName = "dGAAmount"
            Field.FieldType = "NUMERO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "D"c
            Field.TabIndex = 185
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 745
            Field.DefaultValue = ""
            Field.Description = "Net Amount"
            ' The Documentation formula is quantity times net unit price. The method stores it as
            ' text and computes nothing.
            Field.Documentation = "Importe neto de la línea de artículo Importe neto =(Cantidad * Precio Neto Unitario) Nota debería ser Precio Bruto Unitario."
            Field.FieldName = "dNAAmount"
            Field.FieldType = "NUMERO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "D"c
            Field.TabIndex = 190
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            ' Back to SectionType 'E'. Coord_Y restarts at 505, the same values the first 'D'
            ' fields use, while TabIndex continues at 195 after the detail fields.
            Field.Coord_Y = 505
            Field.DefaultValue = ""
            Field.Description = "Total Amount"
            Field.Documentation = "Monto total de las líneas de artículos."
            Field.FieldName = "TAAmount"
            Field.FieldType = "NUMERO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 195
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 525
            Field.DefaultValue = "ALLOWANCE"
            Field.Description = "Total Allowance Charge Type"
            ' The default ALLOWANCE is one of the two words in Documentation, ALLOWANCE and
            ' CHARGE.
            Field.Documentation = "Indicador de cargos o descuentos consolidados. ALLOWANCE CHARGE"
            Field.FieldName = "TACType"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 200
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 545
            Field.DefaultValue = "AJ"
            Field.Description = "Special Services Type "
            Field.Documentation = "Este atributo sólo se utiliza si el comprador conoce el tipo de descuento o cargo."
            Field.FieldName = "SSType"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 3
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 205
            Field.Width = 100
            Collection.Add(Field)

            Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 565
            ' Unlike every other DefaultValue, this one is assigned the integer 0 rather than a
            ' string literal. VB converts it to whatever type DefaultValue declares.
            Field.DefaultValue = 0
            Field.Description = "Special Services Amount :"
            Field.Documentation = "Monto total de los cargos o descuentos. Importe total a pagar."
            Field.FieldName = "SSTAmount"
            Field.FieldType = "NUMERO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 210
            Field.Width = 100
            Collection.Add(Field)
            ' Reached only after all Adds succeed. Any failure partway through goes to the Catch
            ' block, and no partial collection is returned.
            Return Collection
        Catch ex As Exception
            ' The method-name prefix says which builder failed. The new Exception carries only
            ' this text and no InnerException, so callers lose the original exception type and
            ' stack trace.
            Dim Message As String = $"CLS_AddendaLiverpoolBAL.GetFieldCollection: {ex.Message}"
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Combines a fresh field collection with new book metadata into one CLS_BookStructure.
    ''' AssemblyName is passed through without checks.
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Try
            ' This text goes to the CLS_BookStructure constructor, separately from the shorter
            ' BookInfo.Description set below.
            Dim BookDescription As String = "Book para almacenar la información de la addenda de Liverpool."
            Dim BookInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            ' ActualFolio and InitialFolio both start at 1 for a newly described book.
            BookInfo.ActualFolio = 1
            BookInfo.InitialFolio = 1
            ' Reads the login from shared global state at call time, so the result depends on
            ' which user is set there when this method runs.
            BookInfo.LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login
            BookInfo.Name = BookName
            BookInfo.Description = "Addenda Liverpool"
            ' A new structure is always marked with the Creado status.
            BookInfo.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Creado
            Dim Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template
            Template.Description = BookName
            ' Calls GetFieldCollectionStructure, so each book structure gets its own field list.
            ' Any exception from that call is wrapped again by the Catch block below.
            Template.Fields = GetFieldCollectionStructure()
            Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName,
                                                                            BookInfo,
                                                                            BookDescription,
                                                                            Template)
        Catch ex As Exception
            ' Same pattern as the field builder: prefixed message to the console, then a new
            ' Exception with only that text.
            Dim Message As String = $"CLS_AddendaLiverpoolBAL.GetBookStructure: {ex.Message}"
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

End Class
End Namespace
