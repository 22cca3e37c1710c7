' Builds, in code, the input form for one invoice addenda and packages it as a book definition for
' the eBOOK layer. GetFieldCollectionStructure creates a new, ordered collection of field
' descriptors. Each descriptor gives one value's screen position, width, tab order, type, length,
' default and help text. Header and total values use section "E" and line-item values use section
' "D". GetBookStructure fills a template with that collection, pairs it with book metadata whose
' folio starts at 1, and passes both to a CLS_BookStructure along with the caller's assembly name.
' Nothing is shared between calls, and each method reports failure by writing a prefixed message
' to the console and throwing a new Exception with that text.
Imports LORVAVEX.MINETRA.CoreFoundation

Namespace BusinessLayer.Addendas
''' <summary>
''' All members are Shared or Const, so callers use the class without creating an instance.
''' </summary>
Public Class CLS_AddendaLiverpoolBAL
    ''' <summary>
    ''' GetBookStructure uses this value as both the book's Name and the template's Description, so
    ''' changing it changes both and they always match.
    ''' </summary>
    Public Const BookName As String = "eFact_AddendaLiverpool"
    Public Const AddendaTypeCode As String = "Liverpool"
    ''' <summary>
    ''' Returns a newly built collection of 42 descriptors on every call: 30 in section "E" and 12
    ''' in section "D". A caller can modify the result without affecting later calls. Descriptors
    ''' are added in ascending TabIndex order, apart from the two hidden id fields that share
    ''' TabIndex 0.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As eBOOK.BusinessLayer.CLS_Template_Field_Collection
        ' If building or adding any descriptor throws, control goes to the catch below and the
        ' partly built collection is discarded.
        Try
            Dim fCol As New eBOOK.BusinessLayer.CLS_Template_Field_Collection
            ' This one variable is reused for every descriptor, and each block starts by assigning
            ' a New instance, so no values carry over from the previous block.
            Dim fld As eBook.BusinessLayer.CLS_Template_Fields

            ' The first two descriptors are the only ones with Hide True and isMandatory False.
            ' They store the id of the linked pre-invoice and of its book, set no Width, and sit
            ' at TabIndex 0, outside the 10-to-210 sequence of the visible fields.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Id Operacion"
                .Documentation = "En este campo se guarda el id de la prefactura a la cual está ligada esta."
                .FieldName = "OperacionId"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Hide = True
                .Length = 50
                ' Letter is "A" here and "AA" on the next hidden field. Apart from "C" on
                ' ACSettlementType, every other descriptor sets it to an empty string.
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 0

            End With
            fCol.Add(fld)

            ' Companion to OperacionId: together the two values identify the pre-invoice record
            ' and the book it lives in.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Id Book Operacion"
                .Documentation = "En este campo se guarda el id del book de la prefactura a la cual está ligada esta."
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
            fCol.Add(fld)

            ' First visible descriptor. TabIndex starts at 10 and rises by 5 per field, for
            ' example 10, 15 and 20 for type, contentVersion and DSVersion.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 25
                .DefaultValue = "SimpleInvoiceType"
                .Description = "Type :"
                .Documentation = ""
                .FieldName = "type"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Hide = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
                .Width = 100

            End With
            fCol.Add(fld)

            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                ' From this descriptor onward Hide is not assigned, so it keeps whatever default
                ' CLS_Template_Fields gives it.
                .Coord_X = 5
                .Coord_Y = 45
                .DefaultValue = "1.3.1"
                .Description = "Content Version :"
                .Documentation = ""
                .FieldName = "contentVersion"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
                .Width = 100
            End With
            fCol.Add(fld)

            ' Coord_Y increases by 20 per descriptor, for example 45 for contentVersion, 65 here
            ' and 85 for DStatus. Inserting a field means shifting every later Coord_Y and
            ' TabIndex by hand.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 65
                .DefaultValue = "AMC8.1"
                .Description = "Document Structure Version :"
                .Documentation = ""
                .FieldName = "DSVersion"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 20
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 20
                .Width = 100
            End With
            fCol.Add(fld)

            ' Length 20 comfortably fits the longest status listed in Documentation, REEMPLAZA,
            ' which has 9 characters.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 85
                .DefaultValue = "ORIGINAL"
                .Description = "Document Status :"
                .Documentation = "Función del mensaje. ORIGINAL, DELETE, COPY, REEMPLAZA."
                .FieldName = "DStatus"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 20
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 25
                .Width = 100
            End With
            fCol.Add(fld)

            ' Length 30 fits every code listed in Documentation. The longest, TRANSPORT_DOCUMENT,
            ' has 18 characters.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 105
                .DefaultValue = "INVOICE"
                .Description = "Entity Type :"
                .Documentation = "INVOICE = Factura; DEBIT_NOTE = Nota de debito; CREDIT_NOTE = Nota de crédito; LEASE_RECEIPT = Recibo de arrendamiento; HONORARY_RECEIPT = Recibo de honorarios; PARTIAL_INVOICE = Comprobante de pago a plazos; TRANSPORT_DOCUMENT = Carta porte."
                .FieldName = "entityType"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 30
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 30
                .Width = 100
            End With
            fCol.Add(fld)

            ' Length 3 matches the three-letter codes AAB, DUT, PUR and ZZZ, and Width drops to 50
            ' for such short input. The default ZZZ goes with the text field below, whose help
            ' text gives the amount in words as its example.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 125
                .DefaultValue = "ZZZ"
                .Description = "Code :"
                .Documentation = "AAB=Condiciones de pago; DUT = Información de impuestos (Pedimentos); PUR = Información de compras; ZZZ = Importe con letra."
                .FieldName = "code"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 3
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 35
                .Width = 50
            End With
            fCol.Add(fld)

            ' Together with Width 500, this is the widest header field. It is marked mandatory yet
            ' has an empty default.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 145
                .DefaultValue = ""
                .Description = "Text :"
                .Documentation = "Proporciona información de texto que aplica a todo el mensaje de la factura. La información estará en función al código del tema de texto. Ejemplo: Importe con Letra"
                .FieldName = "text"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 40
                .Width = 500
            End With
            fCol.Add(fld)

            ' Width 300 with Length 20 shows that Width and Length are set independently
            ' throughout the collection; one is never derived from the other.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 165
                .DefaultValue = ""
                .Description = "Order Reference Identification :"
                .Documentation = "Número de  pedido (comprador) a la que hace referencia la factura. Número de pedido u orden de compra Liverpool."
                .FieldName = "OIRIdentification"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 20
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 45
                .Width = 300
            End With
            fCol.Add(fld)

            ' The default "ON" exactly fills Length 2. The same code appears among the reference
            ' types listed for AIRItype below.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 185
                .DefaultValue = "ON"
                .Description = "Order Reference Identification Type :"
                .Documentation = ""
                .FieldName = "OIRIdentificationType"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 2
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 50
                .Width = 50
            End With
            fCol.Add(fld)

            ' First of the two FECHA descriptors. Documentation asks for eight digits in AAAAMMDD
            ' order, which fits within Length 20.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 205
                .DefaultValue = ""
                .Description = "Order Identification Reference Date :"
                .Documentation = "Fecha del pedido mencionado en la etiqueta anterior. AAAAMMDD, Donde: AAAA = Año, MM = Mes, DD = Dias"
                .FieldName = "OIRDate"
                .FieldType = "FECHA"
                .isMandatory = True
                .Length = 20
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 55
                .Width = 100
            End With
            fCol.Add(fld)

            ' Length 3 fits every listed code: three-letter ones such as AAE, ACE, ATZ and AWR,
            ' and two-letter ones such as CK, ON, DQ and IV.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 225
                .DefaultValue = "ACE"
                .Description = "Ref Identification Type :"
                .Documentation = "Identificador de la referencia adicional. AAE= Cuenta predial; CK = Número de cheque; ACE= Numero de documento(Remisión); ATZ = Número de aprobación; AWR = Numero de documento que  se reemplaza; ON  = Número de pedido (comprador); DQ = Folio de recibo de mercancías; IV = Número de Factura"
                .FieldName = "AIRItype"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 3
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 60
                .Width = 50
            End With
            fCol.Add(fld)

            ' Holds the reference number whose kind AIRItype selects; the two descriptors form a
            ' pair.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 245
                .DefaultValue = ""
                .Description = "Reference Identification :"
                .Documentation = "Número de referencia adicional"
                .FieldName = "AIRIIdentification"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 20
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 65
                .Width = 100
            End With
            fCol.Add(fld)

            ' Starts the delivery-note pair. DNRDate below supplies the date assigned to this
            ' number.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 265
                .DefaultValue = ""
                .Description = "Delivery Note Reference Identification :"
                .Documentation = "Número de folio. Número emitido por el comprador cuando recibe la mercancía que es facturada.Número de contra-recibo."
                .FieldName = "DNRIdentification"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 20
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 70
                .Width = 100
            End With
            fCol.Add(fld)

            ' This second FECHA descriptor uses Length 100 and Width 200, whereas OIRDate uses 20
            ' and 100.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 285
                .DefaultValue = ""
                .Description = "Delivery Note Reference Date :"
                .Documentation = "Fecha en que fue asignado el contra-recibo."
                .FieldName = "DNRDate"
                .FieldType = "FECHA"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 75
                .Width = 200
            End With
            fCol.Add(fld)

            ' The default pre-fills the buyer's GLN, the same digits quoted in Documentation, so
            ' the two strings must be edited together if that number changes.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 305
                .DefaultValue = "7504000107903"
                .Description = "Numero (GLN) del Comprador Liverpool :"
                .Documentation = "Se indica el número global de localización (GLN) del Comprador Liverpool: 7504000107903"
                .FieldName = "SGLN"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 80
                .Width = 100
            End With
            fCol.Add(fld)

            ' Length 10 leaves room beyond the four-digit department number that Documentation
            ' gives as an example.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 325
                .DefaultValue = ""
                .Description = "Person or Department Name :"
                .Documentation = "Contacto de compras: Núm.de departamento Liverpool.(ej:0450, de 4 dígitos)"
                .FieldName = "PoDNtext"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 10
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 85
                .Width = 100
            End With
            fCol.Add(fld)

            ' Unlike SGLN, this descriptor has no default, so the seller's GLN must be typed in.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 345
                .DefaultValue = ""
                .Description = "Numero (GLN) del Vendedor :"
                .Documentation = "Se indica el número global de localización (GLN) del vendedor."
                .FieldName = "BGLN"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 90
                .Width = 100
            End With
            fCol.Add(fld)

            ' Paired with SAIType below, which states what kind of secondary identifier this value
            ' is.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 365
                .DefaultValue = ""
                .Description = "Seller Alternate Party Identification :"
                .Documentation = "Identificación secundaria del proveedor."
                .FieldName = "SAlternatePartyIdentification"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 95
                .Width = 100
            End With
            fCol.Add(fld)

            ' Length 50 fits the default SELLER_ASSIGNED_IDENTIFIER_FOR_A_PARTY, which has 38
            ' characters, and the alternative IEPS_REFERENCE.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 385
                .DefaultValue = "SELLER_ASSIGNED_IDENTIFIER_FOR_A_PARTY"
                .Description = "Alternate Party Identification Type :"
                .Documentation = "Código para identificar qué tipo de identificación secundaria se le asignó al proveedor.  Número de emisor F.E. Liverpool. SELLER_ASSIGNED_IDENTIFIER_FOR_A_PARTY = Número interno del proveedor; IEPS_REFERENCE = Referencia signada para el IEPS"
                .FieldName = "SAIType"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 100
                .Width = 100
            End With
            fCol.Add(fld)

            ' The two documented values, ALLOWANCE_GLOBAL with 16 characters and CHARGE_GLOBAL
            ' with 13, both fit within Length 50.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 405
                .DefaultValue = "ALLOWANCE_GLOBAL"
                .Description = "Allowance Charge Type :"
                .Documentation = "Indicador de cargo o descuento. ALLOWANCE_GLOBAL; CHARGE_GLOBAL"
                .FieldName = "ACtype"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 105
                .Width = 100
            End With
            fCol.Add(fld)

            ' Letter "C" here is the only non-empty Letter on a visible descriptor.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 425
                .DefaultValue = "OFF_INVOICE"
                .Description = "Allowance Charge Settlement Type :"
                .Documentation = "Imputación de descuento o cargo.  Información del por qué se genera el cargo o descuento. BILL_BACK = Reclamación; OFF_INVOICE = Fuera de factura"
                .FieldName = "ACSettlementType"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = "C"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 110
                .Width = 100
            End With
            fCol.Add(fld)

            ' The default "AJ" repeats on SSType in the totals block. Changing one without the
            ' other makes header and totals defaults disagree.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 445
                .DefaultValue = "AJ"
                .Description = "Allowance Charge Special Services Type :"
                .Documentation = "Este atributo sólo se utiliza si el comprador conoce el tipo de descuento o cargo. En el archivo XML se utilizarán los mismos códigos que en EDIFACT."
                .FieldName = "ACSSType"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 3
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 115
                .Width = 50
            End With
            fCol.Add(fld)

            ' The default INVOICE_VALUE, with 13 characters, fits Length 20 even though the box is
            ' only 50 wide.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 465
                .DefaultValue = "INVOICE_VALUE"
                .Description = "Rate Base :"
                .Documentation = "Base del porcentaje que se aplicará."
                .FieldName = "RBase"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 20
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 120
                .Width = 50
            End With
            fCol.Add(fld)

            ' Uses RBase above as its base. For example, 5 with base INVOICE_VALUE means a 5
            ' percent reduction of the invoice value. This class stores only the field definition
            ' and computes nothing from it.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 485
                .DefaultValue = ""
                .Description = "Rate Percentage :"
                .Documentation = "Porcentaje de descuento que se está aplicando según se ha indicado en el campo anterior a toda la factura. Importante: Contactar al departamento de pago a proveedores Liverpool para identificar los decuentos que deben ser aplicados en la Factura."
                .FieldName = "RPercentage"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 125
                .Width = 100
            End With
            fCol.Add(fld)

            ' Line-item descriptors begin here. SectionType switches to "D", and every "D"
            ' FieldName, from dLIType through dNAAmount, starts with a lowercase d.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 505
                .DefaultValue = "SimpleInvoiceLineItemType"
                .Description = "Line Item Type"
                .Documentation = "Tipo de línea de detalle"
                .FieldName = "dLIType"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 130
                .Width = 50
            End With
            fCol.Add(fld)

            ' The default is the text "0" rather than an empty string, and the field is TEXTO
            ' rather than NUMERO.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 525
                .DefaultValue = "0"
                .Description = "Trade Item Identification GTIN :"
                .Documentation = "Código EAN del artículo solicitado. GTIN = Código de producto."
                .FieldName = "dTIIGtin"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 135
                .Width = 100
            End With
            fCol.Add(fld)

            ' Documentation lists the four alternatives used when no GTIN is given. dATIIT below
            ' holds the matching identifier value.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 545
                .DefaultValue = "BUYER_ASSIGNED"
                .Description = "Alternate Trade Item Identification Type :"
                .Documentation = "Tipo de identificación adicional. En caso de no utilizar el código EAN de artículo (GTIN), el artículo se puede indicar de forma alternativa mediante los siguientes conceptos: BUYER_ASSIGNED; SUPPLIER_ASSIGNED; GLOBAL_TRADE_ITEM_IDENTIFICATION; SERIAL_NUMBER"
                .FieldName = "dATIITType"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 140
                .Width = 300
            End With
            fCol.Add(fld)

            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 565
                .DefaultValue = ""
                .Description = "Alternate Trade Item Identification :"
                .Documentation = "Numero de identificación adicional para el artículo.SKU Liverpool."
                .FieldName = "dATIIT"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 145
                .Width = 50
            End With
            fCol.Add(fld)

            ' Length 2 matches the two codes listed in Documentation, ES and EN.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 585
                .DefaultValue = "ES"
                .Description = "Trade Item Description Information Language :"
                .Documentation = "Idioma en que esta la descripción del articulo. ES= Español; EN = Ingles"
                .FieldName = "dTIDILanguage"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 2
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 150
                .Width = 50
            End With
            fCol.Add(fld)

            ' Length 1000 is the largest in the collection. The next descriptor is placed 40
            ' lower, at Y 645, rather than 20, and TabIndex jumps from 155 to 165.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 605
                .DefaultValue = ""
                .Description = "Long Text :"
                .Documentation = "Descripción del artículo solicitado."
                .FieldName = "dTIDILongText"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 1000
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 155
                .Width = 500
            End With
            fCol.Add(fld)

            ' Quantity that the line-amount formulas in dGAAmount and dNAAmount multiply by.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 645
                .DefaultValue = ""
                .Description = "Invoices Quantity :"
                .Documentation = "Cantidad facturada del producto en la línea de articulo actual."
                .FieldName = "dInvoicesQuantity"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 165
                .Width = 100
            End With
            fCol.Add(fld)

            ' The default PZ fits Length 3.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 665
                .DefaultValue = "PZ"
                .Description = "Unit of Measure :"
                .Documentation = "Unidad de medida. Solo se utiliza si el producto que se está identificando es de cantidad variable: PZ."
                .FieldName = "dUoMeasure"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 3
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 170
                .Width = 50
            End With
            fCol.Add(fld)

            ' Gross and net unit prices follow as a pair. Both are NUMERO, mandatory and empty by
            ' default.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 685
                .DefaultValue = ""
                .Description = "Gross Price Amount :"
                .Documentation = "Precio Bruto del artículo sin incluir descuento ni cargos.Costo unitario Liverpool. Se repite por cada artículo."
                .FieldName = "dGPAmount"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 175
                .Width = 50
            End With
            fCol.Add(fld)

            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 705
                .DefaultValue = ""
                .Description = "Net Price Amount :"
                .Documentation = "Precio neto de cada artículo."
                .FieldName = "dNPAmount"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 180
                .Width = 50
            End With
            fCol.Add(fld)

            ' Documentation defines the line amount as quantity times gross unit price, plus
            ' charges, minus allowances. For example, 3 at 100 with no charges and 10 of
            ' allowances gives 3 × 100 + 0 − 10 = 290. Only the help text carries this formula;
            ' nothing here computes it.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 725
                .DefaultValue = ""
                .Description = "Gross Amount :"
                .Documentation = "Importe bruto de la línea de artículo; Importe bruto = (Cantidad * Precio Bruto Unitario) + Cargos – Descuentos"
                .FieldName = "dGAAmount"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 185
                .Width = 100
            End With
            fCol.Add(fld)

            ' Documentation gives quantity times net unit price, so 3 at 95 gives 285. Like
            ' dGAAmount, the value is entered, not calculated, in this class.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 745
                .DefaultValue = ""
                .Description = "Net Amount"
                .Documentation = "Importe neto de la línea de artículo Importe neto =(Cantidad * Precio Neto Unitario) Nota debería ser Precio Bruto Unitario."
                .FieldName = "dNAAmount"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 190
                .Width = 100
            End With
            fCol.Add(fld)

            ' Totals return to section "E". Coord_Y restarts at 505 and climbs 525, 545 and 565,
            ' while TabIndex continues from 195 to 210, so tab order runs after the line items.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 505
                .DefaultValue = ""
                .Description = "Total Amount"
                .Documentation = "Monto total de las líneas de artículos."
                .FieldName = "TAAmount"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 195
                .Width = 100
            End With
            fCol.Add(fld)

            ' The default is ALLOWANCE, and Documentation names CHARGE as the other value.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 525
                .DefaultValue = "ALLOWANCE"
                .Description = "Total Allowance Charge Type"
                .Documentation = "Indicador de cargos o descuentos consolidados. ALLOWANCE CHARGE"
                .FieldName = "TACType"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 200
                .Width = 100
            End With
            fCol.Add(fld)

            ' Length 3 with Width 100, whereas the header's ACSSType uses the same default with
            ' Width 50.
            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 545
                .DefaultValue = "AJ"
                .Description = "Special Services Type "
                .Documentation = "Este atributo sólo se utiliza si el comprador conoce el tipo de descuento o cargo."
                .FieldName = "SSType"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 3
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 205
                .Width = 100
            End With
            fCol.Add(fld)

            fld = New eBook.BusinessLayer.CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 565
                .DefaultValue = 0
                .Description = "Special Services Amount :"
                .Documentation = "Monto total de los cargos o descuentos. Importe total a pagar."
                .FieldName = "SSTAmount"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 210
                .Width = 100
            End With
            fCol.Add(fld)

            ' The 42 descriptors come back in the order they were added.
            Return fCol

        Catch ex As Exception
            ' The message adds a prefix with the class name and a method label. Only that text
            ' travels with the new Exception, so the original exception's type is not passed to
            ' the caller.
            Dim msg As String
            msg = String.Format("CLS_AddendaLiverpoolBAL.GetFieldCollection: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' AssemblyName is passed unchanged to the CLS_BookStructure constructor; this method does not
    ''' inspect or validate it.
    ''' </summary>
    Public Shared Function GetBookStructure(AssemblyName As String) As eBOOK.BusinessLayer.CLS_BookStructure
        Try
            Dim bookDescription As String

            ' This longer text becomes the structure's description, while the BookInfo below gets
            ' the shorter Description.
            bookDescription = "Book para almacenar la información de la addenda de Liverpool."

            ' ActualFolio and InitialFolio both start at 1, and the book is created with status
            ' Activo.
            Dim bBook As New eBOOK.EntityObjects.CLS_BookInfo
            With bBook
                .ActualFolio = 1
                .InitialFolio = 1
                ' Reads the login of the global current user, so a session user must be set before
                ' this call. Any exception raised while reading it is handled by the catch below.
                .LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login
                .Name = BookName
                .Description = "Addenda Liverpool"
                .Status = eBOOK.EntityObjects.CLS_BookInfo.eStatus.Activo
            End With

            Dim bTemplate As eBook.BusinessLayer.CLS_Template

            ' The template's Description reuses BookName, and Fields receives a new collection. If
            ' building it fails, the prefixed message from that method is prefixed again here, so
            ' the caller sees both method labels, GetBookStructure's outermost.
            bTemplate = New eBOOK.BusinessLayer.CLS_Template
            With bTemplate
                .Description = BookName
                .Fields = GetFieldCollectionStructure()
            End With


            ' Constructor arguments go in this order: assembly name, book info, description text,
            ' template.
            Return New eBOOK.BusinessLayer.CLS_BookStructure(AssemblyName, bBook, bookDescription, bTemplate)

        Catch ex As Exception
            ' Handled the same way as in GetFieldCollectionStructure: the prefixed message is
            ' written to the console and rethrown as a plain Exception.
            Dim msg As String
            msg = String.Format("CLS_AddendaLiverpoolBAL.GetBookStructure: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try

    End Function


End Class
End Namespace
