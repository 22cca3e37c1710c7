' Builds, in code, the definition of a data book that stores a Qualitas addenda: a named book, its
' folio settings and a template whose entry fields describe each value captured for the invoice
' addenda. GetBookStructure is the entry point. It fills a CLS_BookInfo, calls
' GetFieldCollectionStructure to build the template's fields, and wraps both in a
' CLS_BookStructure for the assembly name it receives. Nothing is cached, so each call builds new
' objects and callers get separate copies of the same definition. The only outside state read is
' gUsuario.Login, which must be available before GetBookStructure runs. Both methods report
' failures by writing to the console and throwing a new Exception whose message starts with a
' method prefix.
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports LORVAVEX.MINETRA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

Namespace BusinessLayer.Addendas
''' <summary>
''' Holds no instance state. Both methods are Shared and the two constants identify the book, so the
''' class works as a static factory for a single book definition.
''' </summary>
Public Class CLS_AddendaQualitasBAL
    ''' <summary>
    ''' Used as the CLS_BookInfo name and as the template Description in GetBookStructure, so
    ''' changing it renames both at once.
    ''' </summary>
    Public Const BookName As String = "eFact_AddendaQualitas"
    ''' <summary>
    ''' Public constant holding the type code for this addenda kind. A Const value is compiled into
    ''' any caller that reads it, so changing it requires rebuilding those callers.
    ''' </summary>
    Public Const AddendaTypeCode As String = "Qualitas"

    ''' <summary>
    ''' Returns a new collection of 49 field definitions in a fixed order. Two hidden link fields
    ''' come first, then 43 more fields with SectionType E, then 4 fields with SectionType D for the
    ''' referenced document. Every field uses Coord_X 5. From tipo onward, Coord_Y grows by 20 and
    ''' TabIndex by 5 per field, so a field's position follows from its TabIndex. Example:
    ''' tipoDocRef has TabIndex 225, which is (225 - 10) / 5 = 43 steps after tipo, giving Coord_Y
    ''' 25 + 43 * 20 = 885. Inserting a field means shifting every later Coord_Y and TabIndex to
    ''' keep this spacing.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Try
            ' Accumulates the definitions, which are added in the same order as their TabIndex
            ' values, from 0 up to 240.
            Dim fc As New eBOOK.BusinessLayer.CLS_Template_Field_Collection
            ' Only this variable is reused. Each block below assigns a New instance before setting
            ' properties, so every Add receives a separate object and setting a later field cannot
            ' change an earlier one.
            Dim _field As New eBook.BusinessLayer.CLS_Template_Fields
            ' First of two hidden link fields. Both set Hide True and TabIndex 0 and leave Width
            ' unset, and their Documentation says they hold the numeric ids tying this addenda
            ' record to its prefactura and to that prefactura's book.
            With _field
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Id Operacion"
                .Documentation = "En este campo se guarda el id de la prefactura a la cual está ligada esta."
                .FieldName = "OperacionId"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Hide = True
                .Length = 50
                ' Letter is set to a non-empty value on only four fields: OperacionId (A),
                ' OperacionBookId (AA), tipo (B) and mntBase (C). Every other field sets it to an
                ' empty string.
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 0
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                ' This Coord_Y of 25 is the same as the next field, tipo, where the 20-unit steps
                ' of the visible layout begin.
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
            fc.Add(_field)

            ' First field with a non-zero TabIndex. The sequence runs 10, 15, 20 and so on, adding
            ' 5 per field up to 240 on razonRef.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 25
                ' Defaults to 33. The Documentation lists 33, 56 and 61 as the document codes, but
                ' the list exists only in that help text. No value list is set on the field.
                .DefaultValue = "33"
                .Description = "Tipo de Documento :"
                .Documentation = "33 = Factura; 56 = Nota de Cargo; 61 = Nota de Crédito. Elemento correspondiente al tipo de comprobante a emitir"
                .FieldName = "tipo"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Hide = False
                .Length = 100
                .Letter = "B"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
                .Width = 100
            End With
            fc.Add(_field)

            ' This block does not set Hide, unlike the three blocks above it, so Hide keeps
            ' whatever value the field class starts with.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 45
                .DefaultValue = "04"
                .Description = "No. Interno :"
                .Documentation = "04 = Refacciones; 09 = Cromadoras; 13 = Llantas y Amortiguadores; 50 = Refaccionaria Equipo Pesado. Elemento correspondiente a cualquier identificador del documento. Qualitas = Tipo de Prestador"
                .FieldName = "numeroInterno"
                ' Stored as TEXTO even though the codes are digits, so the leading zero in
                ' defaults such as 04 is part of the string. Length 3 covers the two-digit codes
                ' listed in the Documentation.
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 3
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
                .Width = 100
            End With
            fc.Add(_field)

            ' Starts the four emisor contact fields: type, name, email and phone, at Coord_Y 65 to
            ' 125. All are mandatory, and only emisorTipo has a non-empty default, MATRIZ.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 65
                .DefaultValue = "MATRIZ"
                .Description = "Emisor Tipo :"
                .Documentation = "Vendedor, empleado, sucursal, agencia, departamento, transportista, distribuidor, matriz, otro. Este Elemento hace referencia al tipo de contacto del emisor."
                .FieldName = "emisorTipo"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 30
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 20
                .Width = 200
            End With
            fc.Add(_field)

            ' emisorNombre allows Length 200, twice the 100 used for the emisor email and phone
            ' fields.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 85
                .DefaultValue = ""
                .Description = "Emisor Nombre :"
                .Documentation = "Elemento que contiene el Nombre del contacto."
                .FieldName = "emisorNombre"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 200
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 25
                .Width = 400
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 105
                .DefaultValue = ""
                .Description = "Emisor eMail :"
                .Documentation = "Elemento que contiene la dirección de correo electrónico del contacto."
                .FieldName = "emisorEmail"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 30
                .Width = 300
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 125
                .DefaultValue = ""
                .Description = "Emisor Teléfono :"
                .Documentation = "Elemento que contiene el número telefónico del contacto."
                .FieldName = "emisorTelefono"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 35
                .Width = 300
            End With
            fc.Add(_field)

            ' TpoCdgIntRecep and the following CdgIntRecep work as a pair. This field holds the
            ' kind of code (INT or EXT, default INT) and CdgIntRecep holds the code value itself,
            ' so a change to one field's meaning has to be matched in the other.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 145
                .DefaultValue = "INT"
                .Description = "TpoCdgIntRecep :"
                .Documentation = "INT = Clave que la aseguradora utiliza para identificarse a si misma; EXT = Clave que el proveedor utiliza para identificar a la aseguradora que recibe el CFD."
                .FieldName = "TpoCdgIntRecep"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 3
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 40
                .Width = 100
            End With
            fc.Add(_field)

            ' Holds the value for the kind chosen in TpoCdgIntRecep. It has no default, so it must
            ' be filled for each record.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 165
                .DefaultValue = ""
                .Description = "CdgIntRecep :"
                .Documentation = "Valor del dato, correspondiente a la(s) clave(s) asignada(s) en el campo anterior."
                .FieldName = "CdgIntRecep"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 45
                .Width = 300
            End With
            fc.Add(_field)

            ' Starts the seven LugarRecep fields for the receiving address: street, exterior
            ' number, colonia, municipio, estado, país and C.P. They sit at Coord_Y 185 through
            ' 305 and TabIndex 50 through 80.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 185
                .DefaultValue = ""
                .Description = "Recepción Calle :"
                .Documentation = "Elemento que contiene la información de la avenida, calle, camino o carretera del domicilio fiscal."
                .FieldName = "LugarRecepcalle"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 200
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 50
                .Width = 500
            End With
            fc.Add(_field)

            ' Length 20 here and on LugarRecepCP is the smallest in the address group. The street
            ' allows 200 and the other address fields allow 100.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 205
                .DefaultValue = ""
                .Description = "Recepción No. Exterior :"
                .Documentation = "Elemento que contiene la información del número exterior del domicilio fiscal."
                .FieldName = "LugarRecepNoExterior"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 20
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 55
                .Width = 100
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 225
                .DefaultValue = ""
                .Description = "Recepción Colonia :"
                .Documentation = "Elemento que contiene la información de la colonia del domicilio fiscal."
                .FieldName = "LugarRecepColonia"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 60
                .Width = 200
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 245
                .DefaultValue = ""
                .Description = "Recepción Municipio :"
                .Documentation = "Elemento que contiene el nombre del municipio o delegación (en el caso del Distrito Federal)."
                .FieldName = "LugarRecepMunicipio"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 65
                .Width = 200
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 265
                .DefaultValue = ""
                .Description = "Recepción Estado :"
                .Documentation = "Elemento que contiene el Nombre del estado de la república Mexicana Define el estado o entidad federativa."
                .FieldName = "LugarRecepEstado"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 70
                .Width = 200
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 285
                .DefaultValue = ""
                .Description = "Recepción País :"
                .Documentation = "Elemento que contiene el nombre del país en donde se encuentra el domicilio fiscal."
                .FieldName = "LugarRecepPais"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 75
                .Width = 200
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 305
                .DefaultValue = ""
                .Description = "Recepción C.P. :"
                .Documentation = "Elemento que contiene el código postal en donde se encuentra el domicilio fiscal."
                .FieldName = "LugarRecepCP"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 20
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 80
                .Width = 100
            End With
            fc.Add(_field)

            ' The receiver contact block mirrors the emisor one with recepTipo, recepNombre,
            ' recepEmail and recepTelefono. The difference is that recepTipo has an empty default
            ' while emisorTipo defaults to MATRIZ.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 325
                .DefaultValue = ""
                .Description = "Recepción Tipo :"
                .Documentation = "Vendedor, empleado, sucursal, distribuidor, matriz, coordinador, agencia, departamento, transportista, otro. Este elemento hace referencia al tipo de contacto del receptor."
                .FieldName = "recepTipo"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 85
                .Width = 200
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 345
                .DefaultValue = ""
                .Description = "Recepción Nombre :"
                .Documentation = "Elemento que contiene el Nombre del contacto."
                .FieldName = "recepNombre"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 90
                .Width = 300
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 365
                .DefaultValue = ""
                .Description = "Recepción Email :"
                .Documentation = "Elemento que contiene la dirección de correo electrónico del contacto"
                .FieldName = "recepEmail"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 95
                .Width = 200
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 385
                .DefaultValue = ""
                .Description = "Recepción Teléfono :"
                .Documentation = "Elemento que contiene el número telefónico del contacto."
                .FieldName = "recepTelefono"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 100
                .Width = 100
            End With
            fc.Add(_field)

            ' Defaults to MXN. Length 3 fits the three-letter currency codes named in the
            ' Documentation, MXN and USD.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 405
                .DefaultValue = "MXN"
                .Description = "Tipo Moneda :"
                .Documentation = "MXN = Pesos Mexicanos; USD = Dólar Americano. Elemento que indica el tipo de divisa utilizada."
                .FieldName = "moneda"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 3
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 105
                .Width = 50
            End With
            fc.Add(_field)

            ' mntBase is one of four NUMERO fields that are not hidden: tipo, mntBase, mtoManoObra
            ' and mtoRefacciones. Apart from the two FECHA dates, every other field from tipo
            ' onward is TEXTO.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 425
                .DefaultValue = ""
                .Description = "Monto Base :"
                .Documentation = "Elemento que contiene el importe SubTotal, menos descuentos, antes de impuestos."
                .FieldName = "mntBase"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 100
                .Letter = "C"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 110
                .Width = 50
            End With
            fc.Add(_field)

            ' vlrPalabras is meant to hold the base amount written out in words. No link to
            ' mntBase is defined in this method, so the two values are separate fields.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 445
                .DefaultValue = ""
                .Description = "Monto en Letra :"
                .Documentation = "Elemento que contiene la leyenda que especifica el monto a pagar en letras,"
                .FieldName = "vlrPalabras"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 115
                .Width = 500
            End With
            fc.Add(_field)

            ' Defaults to IVA. The Documentation names IVA and IEPS as the transferred taxes this
            ' field identifies.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 465
                .DefaultValue = "IVA"
                .Description = "Tipo de Impuesto :"
                .Documentation = "IVA o IEPS. Elemento que indica el Tipo de impuesto trasladado."
                .FieldName = "tipoImp"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 120
                .Width = 500
            End With
            fc.Add(_field)

            ' numeroPoliza and the following incisoPoliza identify the policy and, for fleets, the
            ' item within it. incisoPoliza defaults to 0001 and is TEXTO, so its leading zeros
            ' stay in the value.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 485
                .DefaultValue = ""
                .Description = "No. de Póliza :"
                .Documentation = "Elemento que indica el número de póliza."
                .FieldName = "numeroPoliza"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 125
                .Width = 500
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 505
                .DefaultValue = "0001"
                .Description = "Inciso de Póliza :"
                .Documentation = "Elemento que indica el inciso de la póliza, utilizado para flotillas."
                .FieldName = "incisoPoliza"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 10
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 130
                .Width = 50
            End With
            fc.Add(_field)

            ' TEXTO with default 0. The Documentation maps 0 to service given to the insured party
            ' and 1 to a third party, and Length 2 leaves room for these one-character codes.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 525
                .DefaultValue = "0"
                .Description = "Tipo Cliente :"
                .Documentation = "0 = Asegurado; 1 = Tercero. Elemento que indica si la atención se prestó a un asegurado o a un tercero."
                .FieldName = "tipoCliente"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 2
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 135
                .Width = 50
            End With
            fc.Add(_field)

            ' numeroReporte and the following numeroSiniestro both hold numbers issued by the
            ' insurer. They share Length 30 and Width 300.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 545
                .DefaultValue = ""
                .Description = "Nó. Reporte :"
                .Documentation = "Elemento que indica el número de reporte proporcionado por la Aseguradora."
                .FieldName = "numeroReporte"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 30
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 140
                .Width = 300
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 565
                .DefaultValue = ""
                .Description = "Nó. Siniestro :"
                .Documentation = "Elemento que indica el número de siniestro proporcionado por la Aseguradora."
                .FieldName = "numeroSiniestro"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 30
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 145
                .Width = 300
            End With
            fc.Add(_field)

            ' Starts the seven vehicle fields, from tipoVehiculo through placaVehiculo at Coord_Y
            ' 585 to 705. Only tipoVehiculo has a non-empty default, PARTICULAR.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 585
                .DefaultValue = "PARTICULAR"
                .Description = "Tipo Vehículo :"
                .Documentation = "Particular, público, público federal. Elemento que indica el tipo de vehículo afectado o utilizado."
                .FieldName = "tipoVehiculo"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 30
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 150
                .Width = 300
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 605
                .DefaultValue = ""
                .Description = "Marca del Vehículo :"
                .Documentation = "Elemento que indica la marca del vehículo afectado o utilizado."
                .FieldName = "marcaVehiculo"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 155
                .Width = 300
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 625
                .DefaultValue = ""
                .Description = "Modelo del Vehículo :"
                .Documentation = "Elemento que indica el modelo del auto afectado o utilizado."
                .FieldName = "modeloVehiculo"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 160
                .Width = 300
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 645
                .DefaultValue = ""
                .Description = "Año del Vehículo :"
                .Documentation = "Elemento que indica el Año de fabricación del auto afectado o utilizado."
                .FieldName = "anoVehiculo"
                .FieldType = "TEXTO"
                .isMandatory = True
                ' Length 4 fits a four-digit year, and the value is stored as TEXTO rather than as
                ' NUMERO or FECHA.
                .Length = 4
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 165
                .Width = 100
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 665
                .DefaultValue = ""
                .Description = "Color del Vehículo :"
                .Documentation = "Elemento que indica el Color del auto afectado o utilizado. Para el caso de refaccionarias no aplica, considerar el valor default X"
                .FieldName = "colorVehiculo"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 170
                .Width = 100
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 685
                .DefaultValue = ""
                .Description = "Nó. Serie Vehículo :"
                .Documentation = "Elemento que indica el Número de serie del auto afectado o utilizado."
                .FieldName = "serieVehiculo"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 175
                .Width = 100
            End With
            fc.Add(_field)


            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 705
                .DefaultValue = ""
                .Description = "Placas Vehículo :"
                .Documentation = "Elemento que indica la Placa del auto afectado. En ausencia de la placa indicar PERMISO"
                .FieldName = "placaVehiculo"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 180
                .Width = 100
            End With
            fc.Add(_field)
            ' mtoManoObra and the following mtoRefacciones are the two NUMERO amounts that split
            ' the charge into labour and parts. Their Documentation asks for 0.00 when a concept
            ' does not apply.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 725
                .DefaultValue = ""
                .Description = "Mto Mano de Obra :"
                .Documentation = "Elemento que contiene el monto de la Mano de Obra, si el concepto no aplica favor de colocar el valor por default 0.00"
                .FieldName = "mtoManoObra"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 185
                .Width = 100
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 745
                .DefaultValue = ""
                .Description = "Mto Refacciones :"
                .Documentation = "Elemento que contiene el monto de la Mano de Refacciones, si el concepto no aplica favor de colocar el valor por default 0.00"
                .FieldName = "mtoRefacciones"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 190
                .Width = 100
            End With
            fc.Add(_field)

            ' fhaFiniquito and the following fhaRefacciones are the only FECHA fields. Their
            ' Documentation sets opposite bounds against the invoice date: the settlement date
            ' must be on or after it, and the parts delivery date on or before it. These rules
            ' exist only as help text in this definition, and nothing in this class compares the
            ' dates.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 765
                .DefaultValue = ""
                .Description = "Fecha Finiquito :"
                .Documentation = "Elemento que contiene la fecha en que se entregaron la factura para su pago. Este debe ser mayor o igual a la fecha de facturación."
                .FieldName = "fhaFiniquito"
                .FieldType = "FECHA"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 195
                .Width = 100
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 785
                .DefaultValue = ""
                .Description = "Fha Entrega Ref :"
                .Documentation = "Elemento que contiene la fecha en que se entregaron(las) refacciones.Este(debe) ser menor o igual a la fecha de facturación."
                .FieldName = "fhaRefacciones"
                .FieldType = "FECHA"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 200
                .Width = 100
            End With
            fc.Add(_field)

            ' ofEntrega and the following folelect are the last insurer-specific TEXTO fields
            ' before the two spare ones, both mandatory with Length 50.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 805
                .DefaultValue = ""
                .Description = "Of. Entrega :"
                .Documentation = "Elemento que contiene el número de Oficina donde entrego su factura."
                .FieldName = "ofEntrega"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 205
                .Width = 100
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 825
                .DefaultValue = ""
                .Description = "Folio Electrónico :"
                .Documentation = "Elemento que contiene el número de Folio para cada servicio."
                .FieldName = "folelect"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 210
                .Width = 100
            End With
            fc.Add(_field)

            ' default1 and the following default2 are spare mandatory TEXTO fields whose
            ' Documentation calls them available. Both default to a single dot, so each starts
            ' with a non-empty value.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 845
                .DefaultValue = "."
                .Description = "Default 1 :"
                .Documentation = "Elemento disponible."
                .FieldName = "default1"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 215
                .Width = 100
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 865
                .DefaultValue = "."
                .Description = "Default 2 :"
                .Documentation = "Elemento disponible."
                .FieldName = "default2"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 220
                .Width = 100
            End With
            fc.Add(_field)

            ' SectionType changes from E to D here. The last four fields (tipoDocRef, serieRef,
            ' folioRef and razonRef) describe the referenced document, while every earlier field
            ' uses E. tipoDocRef defaults to FE, and the Documentation lists FE and NC.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 885
                .DefaultValue = "FE"
                .Description = "Tipo Documento"
                .Documentation = "FE = Factura Electrónica; NC = Nota de Crédito. Elemento utilizado para indicar la clave del tipo de documento de referencia."
                .FieldName = "tipoDocRef"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 3
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 225
                .Width = 50
            End With
            fc.Add(_field)

            ' serieRef and the following folioRef both allow Length 10. The Documentation says
            ' serieRef applies when the referenced document is a CFD.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 905
                .DefaultValue = ""
                .Description = "Serie Referencia"
                .Documentation = "Elemento que contiene la serie a la que corresponde el documento referenciado (cuando se trata de CFD´s)."
                .FieldName = "serieRef"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 10
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 230
                .Width = 50
            End With
            fc.Add(_field)

            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 925
                .DefaultValue = ""
                .Description = "Folio Referencia"
                .Documentation = "Elemento utilizado para especificar un número de documento o un folio que identifica al documento referenciado.."
                .FieldName = "folioRef"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 10
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 235
                .Width = 100
            End With
            fc.Add(_field)

            ' razonRef is the last field, and its TabIndex 240 and Coord_Y 945 are the end points
            ' of the layout sequence. It allows free text up to Length 500.
            _field = New eBook.BusinessLayer.CLS_Template_Fields
            With _field
                .Coord_X = 5
                .Coord_Y = 945
                .DefaultValue = ""
                .Description = "Razón Referencia"
                .Documentation = "Elemento que permite describir de forma específica la razón por la cual se realiza la referencia del documento."
                .FieldName = "razonRef"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 240
                .Width = 500
            End With
            fc.Add(_field)

            ' Reached only after all 49 Add calls succeed. Any exception jumps to the handler, so
            ' a partly filled collection is never returned.
            Return fc

        Catch ex As Exception
            ' The handler writes the formatted message to the console and throws a new Exception
            ' holding only that text. The original exception is not passed as InnerException, so
            ' its type and stack trace do not reach the caller.
            Dim msg As String = String.Format("CLS_AddendaVSupernetoBAL.GetFieldCollection: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function


    ''' <summary>
    ''' AssemblyName is passed unchanged to the CLS_BookStructure constructor. The method builds the
    ''' book info, then a template with a fresh field collection, and combines them with a
    ''' description text.
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As eBOOK.BusinessLayer.CLS_BookStructure
        Try
            ' Longer description given to CLS_BookStructure. It is separate from the short text
            ' Addenda Qualitas that info.Description receives below.
            Dim description As String = "Book para almacenar la información de la addenda de Qualitas."

            Dim info As New eBook.EntityObjects.CLS_BookInfo
            With info
                ' Both the initial and the current folio start at 1 in this book definition.
                .ActualFolio = 1
                .InitialFolio = 1
                ' Reads the current login from gUsuario each time the method runs, so LastUser
                ' records whoever builds the structure. If reading it throws, the error is caught
                ' below and rethrown with this method's prefix.
                .LastUser = gUsuario.Login
                .Name = BookName
                .Description = "Addenda Qualitas"
                ' The book is defined with the Activo status from the start.
                .Status = eBook.EntityObjects.CLS_BookInfo.eStatus.Activo
            End With

            ' The template Description reuses BookName rather than the longer text. Its Fields
            ' come from a new call to GetFieldCollectionStructure, so each book structure gets its
            ' own field objects.
            Dim Template As New eBook.BusinessLayer.CLS_Template
            With Template
                .Description = BookName
                ' An exception raised in GetFieldCollectionStructure arrives here already wrapped
                ' with that method's prefix. The catch below wraps it again, so the final message
                ' carries both prefixes, this method's first.
                .Fields = GetFieldCollectionStructure()

            End With

            ' The constructor receives, in order, the caller's assembly name, the filled info, the
            ' long description and the template.
            Return New eBOOK.BusinessLayer.CLS_BookStructure(AssemblyName, info, description, Template)


        Catch ex As Exception
            ' Same reporting pattern as the field method: the text goes to the console and a new
            ' Exception carrying only that text is thrown, without the original as InnerException.
            Dim msg As String = String.Format("CLS_AddendaQualitasBAL.GetBookStructure: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

End Class
End Namespace
