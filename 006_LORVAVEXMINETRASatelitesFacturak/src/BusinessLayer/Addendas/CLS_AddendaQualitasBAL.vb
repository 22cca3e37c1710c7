' Builds the Qualitas addenda definition as data for the eBook template layer. One method fills a
' collection of template field descriptors. The other wraps that collection in a template and
' pairs it with book metadata to form a book structure. GetBookStructure calls
' GetFieldCollectionStructure, so every request for a book structure rebuilds the full field list
' from scratch, and nothing is cached between calls. The only shared values are the two public
' constants, and BookName labels both the book info and the template. Both methods catch any
' exception, print a prefixed message to the console and throw a new plain Exception that carries
' that message.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessLayer

Namespace BusinessLayer.Addendas

    ''' <summary>
    ''' Has only Shared members and constants, so callers use the class name directly and no
    ''' instance state exists to keep in sync.
    ''' </summary>
    Public Class CLS_AddendaQualitasBAL

#Region "   Atributos   "
        ''' <summary>
        ''' GetBookStructure assigns this to both the book info Name and the template Description,
        ''' so changing it changes both values together.
        ''' </summary>
        Public Const BookName As String = "eFact_AddendaQualitas"
        ''' <summary>
        ''' Public constant holding the addenda type code string, reachable through the class name.
        ''' </summary>
        Public Const AddendaTypeCode As String = "Qualitas"
#End Region

#Region "   Metodos publicos    "

        ''' <summary>
        ''' Devuelve una colección con los campos que se usaran en la definición de plantillas 
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As eBOOK.BusinessLayer.CLS_Template_Field_Collection
            ' Declared outside the Try so the Return after End Try can see it. That Return runs
            ' only when the Try completes, because the Catch always throws.
            Dim obj As eBOOK.BusinessLayer.CLS_Template_Field_Collection

            ' A single Try covers every entry, so a failure in any setter or Add call aborts the
            ' whole build, and the caller gets an exception instead of a partial list.
            Try
                'Creamos el objeto que se va a devolver
                obj = New eBOOK.BusinessLayer.CLS_Template_Field_Collection

                'CREAMOS LA COLECCION DE FIELDS
                Dim fld As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = Nothing

                'id de prefactura.
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                ' The first two entries are the only ones with isMandatory False and Hide True,
                ' and the only ones with TabIndex 0. Every visible entry has a TabIndex of 10 or
                ' more, so these two sort ahead of all of them. They also set no DefaultValue and
                ' no Width.
                fld.Coord_X = 5
                fld.Coord_Y = 5
                fld.Description = "Id Operacion"
                fld.Documentation = "En este campo se guarda el id de la prefactura a la cual está ligada esta."
                fld.FieldName = "OperacionId"
                fld.FieldType = "NUMERO"
                fld.isMandatory = False
                fld.Hide = True
                fld.Length = 50
                ' Letter is non-empty on only four entries: OperacionId "A", OperacionBookId "AA",
                ' tipo "B" and mntBase "C". All four are NUMERO fields, and every other entry
                ' assigns an empty string.
                fld.Letter = "A"
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 0
                obj.Add(fld)

                'id Book De la prefactura.
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                ' Same shape as the entry above, differing only in name, descriptive texts,
                ' Coord_Y and Letter.
                fld.Coord_X = 5
                fld.Coord_Y = 25
                fld.Description = "Id Book Operacion"
                fld.Documentation = "En este campo se guarda el id del book de la prefactura a la cual está ligada esta."
                fld.FieldName = "OperacionBookId"
                fld.FieldType = "NUMERO"
                fld.isMandatory = False
                fld.Hide = True
                fld.Length = 50
                fld.Letter = "AA"
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 0
                obj.Add(fld)

                'TIPO DE DOCUMENTO
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                ' Every DefaultValue in this method is a String, so this NUMERO field gets its
                ' default as the text "33". The alternatives 56 and 61 appear only in the
                ' Documentation text, and nothing here checks that the entered value is one of the
                ' three codes.
                fld.Coord_X = 5
                fld.Coord_Y = 25
                fld.DefaultValue = "33"
                fld.Description = "Tipo de Documento :"
                fld.Documentation = "33 = Factura; 56 = Nota de Cargo; 61 = Nota de Crédito. Elemento correspondiente al tipo de comprobante a emitir"
                fld.FieldName = "tipo"
                fld.FieldType = "NUMERO"
                ' From this entry on, isMandatory is True on every field, including the free-use
                ' default1 and default2.
                fld.isMandatory = True
                ' Hide is assigned only on the first three entries. Later entries never set it, so
                ' they keep whatever value the field class starts with.
                fld.Hide = False
                fld.Length = 100
                fld.Letter = "B"
                fld.Read_Only = False
                fld.SectionType = "E"c
                ' TabIndex starts at 10 here, jumps to 15 on the next entry and then rises by 5
                ' per entry up to 240 on the last one. A new field placed between two others needs
                ' a value in the gap, for example 17 between 15 and 20, or a renumbering of
                ' everything after it.
                fld.TabIndex = 10
                fld.Width = 100
                obj.Add(fld)

                'NUMERO INTERNO
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                ' Coord_X is 5 on every entry. Coord_Y climbs by 20 per entry from 45 here to 945
                ' on the last one, so the coordinates follow the same order as the Add calls.
                fld.Coord_X = 5
                fld.Coord_Y = 45
                ' Declared TEXTO, unlike tipo. The two-character default "04" is kept as a string
                ' and fits in Length 3, and so do the other documented codes 09, 13 and 50.
                fld.DefaultValue = "04"
                fld.Description = "No. Interno :"
                fld.Documentation = "04 = Refacciones; 09 = Cromadoras; 13 = Llantas y Amortiguadores; 50 = Refaccionaria Equipo Pesado. Elemento correspondiente a cualquier identificador del documento. Qualitas = Tipo de Prestador"
                fld.FieldName = "numeroInterno"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 3
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 15
                fld.Width = 100
                obj.Add(fld)

                'NOMBRE EMISOR TIPO Vendedor, empleado, sucursal, agencia, departamento, transportista, distribuidor, matriz, otro
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 65
                ' The default "MATRIZ" has six characters, well within Length 30. The other
                ' contact types listed in Documentation are only descriptive, and no value list is
                ' attached to the field.
                fld.DefaultValue = "MATRIZ"
                fld.Description = "Emisor Tipo :"
                fld.Documentation = "Vendedor, empleado, sucursal, agencia, departamento, transportista, distribuidor, matriz, otro. Este Elemento hace referencia al tipo de contacto del emisor."
                fld.FieldName = "emisorTipo"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 30
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 20
                fld.Width = 200
                obj.Add(fld)

                'NOMBRE EMISOR 
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 85
                ' A mandatory field with an empty DefaultValue means the template itself supplies
                ' nothing for it. Most of the entries that follow repeat this pairing.
                fld.DefaultValue = ""
                fld.Description = "Emisor Nombre :"
                fld.Documentation = "Elemento que contiene el Nombre del contacto."
                fld.FieldName = "emisorNombre"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 200
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 25
                fld.Width = 400
                obj.Add(fld)

                'EMAIL EMISOR 
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                ' Same layout as the name entry, with a shorter Length of 100 and Width 300. The
                ' telephone entry that follows is identical apart from its names and position.
                fld.Coord_X = 5
                fld.Coord_Y = 105
                fld.DefaultValue = ""
                fld.Description = "Emisor eMail :"
                fld.Documentation = "Elemento que contiene la dirección de correo electrónico del contacto."
                fld.FieldName = "emisorEmail"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 100
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 30
                fld.Width = 300
                obj.Add(fld)

                'TELEFONO EMISOR 
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 125
                fld.DefaultValue = ""
                fld.Description = "Emisor Teléfono :"
                fld.Documentation = "Elemento que contiene el número telefónico del contacto."
                fld.FieldName = "emisorTelefono"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 100
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 35
                fld.Width = 300
                obj.Add(fld)

                'Tipo Clave Comercio
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 145
                ' The default "INT" and the alternative "EXT" are both exactly three characters,
                ' matching Length 3.
                fld.DefaultValue = "INT"
                fld.Description = "TpoCdgIntRecep :"
                fld.Documentation = "INT = Clave que la aseguradora utiliza para identificarse a si misma; EXT = Clave que el proveedor utiliza para identificar a la aseguradora que recibe el CFD."
                fld.FieldName = "TpoCdgIntRecep"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 3
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 40
                fld.Width = 100
                obj.Add(fld)

                'Clave de la aseguradora
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 165
                ' Holds the key whose kind the previous entry selects. The two are tied only by
                ' their adjacent order and their Documentation text, and no property links them.
                fld.DefaultValue = ""
                fld.Description = "CdgIntRecep :"
                fld.Documentation = "Valor del dato, correspondiente a la(s) clave(s) asignada(s) en el campo anterior."
                fld.FieldName = "CdgIntRecep"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 45
                fld.Width = 300
                obj.Add(fld)

                'CALLE RECEPTOR
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                ' Starts a run of seven address entries, from street through postal code, that
                ' differ only in names, texts, Length and Width. Street gets Length 200, exterior
                ' number and postal code get 20, and the rest get 100.
                fld.Coord_X = 5
                fld.Coord_Y = 185
                fld.DefaultValue = ""
                fld.Description = "Recepción Calle :"
                fld.Documentation = "Elemento que contiene la información de la avenida, calle, camino o carretera del domicilio fiscal."
                fld.FieldName = "LugarRecepcalle"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 200
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 50
                fld.Width = 500
                obj.Add(fld)

                'NO. EXTERIOR RECEPTOR
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 205
                fld.DefaultValue = ""
                fld.Description = "Recepción No. Exterior :"
                fld.Documentation = "Elemento que contiene la información del número exterior del domicilio fiscal."
                fld.FieldName = "LugarRecepNoExterior"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 20
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 55
                fld.Width = 100
                obj.Add(fld)

                'COLONIA RECEPTOR
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 225
                fld.DefaultValue = ""
                fld.Description = "Recepción Colonia :"
                fld.Documentation = "Elemento que contiene la información de la colonia del domicilio fiscal."
                fld.FieldName = "LugarRecepColonia"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 100
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 60
                fld.Width = 200
                obj.Add(fld)

                'MUNICIPIO RECEPTOR
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 245
                fld.DefaultValue = ""
                fld.Description = "Recepción Municipio :"
                fld.Documentation = "Elemento que contiene el nombre del municipio o delegación (en el caso del Distrito Federal)."
                fld.FieldName = "LugarRecepMunicipio"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 100
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 65
                fld.Width = 200
                obj.Add(fld)

                'Estado RECEPTOR
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 265
                fld.DefaultValue = ""
                fld.Description = "Recepción Estado :"
                fld.Documentation = "Elemento que contiene el Nombre del estado de la república Mexicana Define el estado o entidad federativa."
                fld.FieldName = "LugarRecepEstado"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 100
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 70
                fld.Width = 200
                obj.Add(fld)

                'PAIS RECEPTOR
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 285
                fld.DefaultValue = ""
                fld.Description = "Recepción País :"
                fld.Documentation = "Elemento que contiene el nombre del país en donde se encuentra el domicilio fiscal."
                fld.FieldName = "LugarRecepPais"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 100
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 75
                fld.Width = 200
                obj.Add(fld)

                'CP RECEPTOR
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 305
                fld.DefaultValue = ""
                fld.Description = "Recepción C.P. :"
                fld.Documentation = "Elemento que contiene el código postal en donde se encuentra el domicilio fiscal."
                fld.FieldName = "LugarRecepCP"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 20
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 80
                fld.Width = 100
                obj.Add(fld)

                'TIPO RECEPTOR
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                ' Mirrors emisorTipo on the receiving side but has no preset value and allows
                ' Length 50 instead of 30.
                fld.Coord_X = 5
                fld.Coord_Y = 325
                fld.DefaultValue = ""
                fld.Description = "Recepción Tipo :"
                fld.Documentation = "Vendedor, empleado, sucursal, distribuidor, matriz, coordinador, agencia, departamento, transportista, otro. Este elemento hace referencia al tipo de contacto del receptor."
                fld.FieldName = "recepTipo"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 85
                fld.Width = 200
                obj.Add(fld)

                'RECEPTOR NOMBRE
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                ' The receiver name, email and telephone entries repeat the sender contact
                ' entries, with slightly different Length and Width values.
                fld.Coord_X = 5
                fld.Coord_Y = 345
                fld.DefaultValue = ""
                fld.Description = "Recepción Nombre :"
                fld.Documentation = "Elemento que contiene el Nombre del contacto."
                fld.FieldName = "recepNombre"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 100
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 90
                fld.Width = 300
                obj.Add(fld)

                'RECEPTOR EMAIL
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 365
                fld.DefaultValue = ""
                fld.Description = "Recepción Email :"
                fld.Documentation = "Elemento que contiene la dirección de correo electrónico del contacto"
                fld.FieldName = "recepEmail"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 100
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 95
                fld.Width = 200
                obj.Add(fld)

                'RECEPTOR TELEFONO
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 385
                fld.DefaultValue = ""
                fld.Description = "Recepción Teléfono :"
                fld.Documentation = "Elemento que contiene el número telefónico del contacto."
                fld.FieldName = "recepTelefono"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 100
                fld.Width = 100
                obj.Add(fld)

                'TIPO MONEDA
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 405
                ' The default "MXN" and the alternative "USD" are three-letter codes that exactly
                ' fill Length 3.
                fld.DefaultValue = "MXN"
                fld.Description = "Tipo Moneda :"
                fld.Documentation = "MXN = Pesos Mexicanos; USD = Dólar Americano. Elemento que indica el tipo de divisa utilizada."
                fld.FieldName = "moneda"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 3
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 105
                fld.Width = 50
                obj.Add(fld)

                'MONTO BASE
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                ' The only amount entry with a non-empty Letter. The later labour and parts
                ' amounts are also NUMERO but leave Letter empty.
                fld.Coord_X = 5
                fld.Coord_Y = 425
                fld.DefaultValue = ""
                fld.Description = "Monto Base :"
                fld.Documentation = "Elemento que contiene el importe SubTotal, menos descuentos, antes de impuestos."
                fld.FieldName = "mntBase"
                fld.FieldType = "NUMERO"
                fld.isMandatory = True
                fld.Length = 100
                fld.Letter = "C"
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 110
                fld.Width = 50
                obj.Add(fld)

                'MONTO EN LETRA
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 445
                ' Free text with Length 500. Nothing in this method derives it from mntBase, so
                ' the two values are entered independently.
                fld.DefaultValue = ""
                fld.Description = "Monto en Letra :"
                fld.Documentation = "Elemento que contiene la leyenda que especifica el monto a pagar en letras,"
                fld.FieldName = "vlrPalabras"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 500
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 115
                fld.Width = 500
                obj.Add(fld)

                'Tipo de impuesto
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 465
                ' Preset to "IVA". The other documented tax type, IEPS, exists only in the
                ' Documentation string.
                fld.DefaultValue = "IVA"
                fld.Description = "Tipo de Impuesto :"
                fld.Documentation = "IVA o IEPS. Elemento que indica el Tipo de impuesto trasladado."
                fld.FieldName = "tipoImp"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 500
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 120
                fld.Width = 500
                obj.Add(fld)

                'Numero de poliza o Folio de autorización de la aseguradora.
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                ' Starts the policy and claim identifiers. Policy, report and claim numbers are
                ' all mandatory TEXTO fields with empty defaults, so the template presets none of
                ' them.
                fld.Coord_X = 5
                fld.Coord_Y = 485
                fld.DefaultValue = ""
                fld.Description = "No. de Póliza :"
                fld.Documentation = "Elemento que indica el número de póliza."
                fld.FieldName = "numeroPoliza"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 125
                fld.Width = 500
                obj.Add(fld)

                'Número de inciso que indica el inciso de la póliza.
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 505
                ' The default "0001" is a four-character string within Length 10. As TEXTO, its
                ' leading zeros stay part of the value.
                fld.DefaultValue = "0001"
                fld.Description = "Inciso de Póliza :"
                fld.Documentation = "Elemento que indica el inciso de la póliza, utilizado para flotillas."
                fld.FieldName = "incisoPoliza"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 10
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 130
                fld.Width = 50
                obj.Add(fld)

                'Tipo cliente.
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 525
                ' The default "0" marks the documented Asegurado case and "1" would mark Tercero.
                ' Both are stored as text within Length 2.
                fld.DefaultValue = "0"
                fld.Description = "Tipo Cliente :"
                fld.Documentation = "0 = Asegurado; 1 = Tercero. Elemento que indica si la atención se prestó a un asegurado o a un tercero."
                fld.FieldName = "tipoCliente"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 2
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 135
                fld.Width = 50
                obj.Add(fld)

                'Número de reporte
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 545
                fld.DefaultValue = ""
                fld.Description = "Nó. Reporte :"
                fld.Documentation = "Elemento que indica el número de reporte proporcionado por la Aseguradora."
                fld.FieldName = "numeroReporte"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 30
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 140
                fld.Width = 300
                obj.Add(fld)

                'Número de siniestro
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 565
                fld.DefaultValue = ""
                fld.Description = "Nó. Siniestro :"
                fld.Documentation = "Elemento que indica el número de siniestro proporcionado por la Aseguradora."
                fld.FieldName = "numeroSiniestro"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 30
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 145
                fld.Width = 300
                obj.Add(fld)

                'Tipo de vehiculo particular.
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 585
                ' The default "PARTICULAR" uses 10 of the 30 characters allowed. The public
                ' variants in Documentation are descriptive only.
                fld.DefaultValue = "PARTICULAR"
                fld.Description = "Tipo Vehículo :"
                fld.Documentation = "Particular, público, público federal. Elemento que indica el tipo de vehículo afectado o utilizado."
                fld.FieldName = "tipoVehiculo"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 30
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 150
                fld.Width = 300
                obj.Add(fld)

                'Marca del vehículo
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                ' Starts the vehicle description entries: brand, model, year, colour, serial
                ' number and plate. They share Coord_X, SectionType and mandatory status, and none
                ' of them has a preset value.
                fld.Coord_X = 5
                fld.Coord_Y = 605
                fld.DefaultValue = ""
                fld.Description = "Marca del Vehículo :"
                fld.Documentation = "Elemento que indica la marca del vehículo afectado o utilizado."
                fld.FieldName = "marcaVehiculo"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 155
                fld.Width = 300
                obj.Add(fld)

                'Modelo del vehículo
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 625
                fld.DefaultValue = ""
                fld.Description = "Modelo del Vehículo :"
                fld.Documentation = "Elemento que indica el modelo del auto afectado o utilizado."
                fld.FieldName = "modeloVehiculo"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 160
                fld.Width = 300
                obj.Add(fld)

                'Año del vehículo.
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 645
                fld.DefaultValue = ""
                fld.Description = "Año del Vehículo :"
                fld.Documentation = "Elemento que indica el Año de fabricación del auto afectado o utilizado."
                fld.FieldName = "anoVehiculo"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                ' Declared TEXTO with Length 4, which holds a four-digit year as a string instead
                ' of a number.
                fld.Length = 4
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 165
                fld.Width = 100
                obj.Add(fld)

                'Color del vehículo
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 665
                fld.DefaultValue = ""
                fld.Description = "Color del Vehículo :"
                fld.Documentation = "Elemento que indica el Color del auto afectado o utilizado. Para el caso de refaccionarias no aplica, considerar el valor default X"
                fld.FieldName = "colorVehiculo"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 170
                fld.Width = 100
                obj.Add(fld)

                'Número de serie
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 685
                fld.DefaultValue = ""
                fld.Description = "Nó. Serie Vehículo :"
                fld.Documentation = "Elemento que indica el Número de serie del auto afectado o utilizado."
                fld.FieldName = "serieVehiculo"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 175
                fld.Width = 100
                obj.Add(fld)

                'Placas del auto afectado o utilizado.
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 705
                fld.DefaultValue = ""
                fld.Description = "Placas Vehículo :"
                ' The PERMISO wording for a missing plate is guidance inside Documentation, and
                ' the field itself starts empty.
                fld.Documentation = "Elemento que indica la Placa del auto afectado. En ausencia de la placa indicar PERMISO"
                fld.FieldName = "placaVehiculo"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 180
                fld.Width = 100
                obj.Add(fld)

                'Monto de mano de obra.
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 725
                ' A NUMERO amount with an empty Letter, unlike mntBase. The parts amount below
                ' uses the same settings apart from its names, texts and position.
                fld.DefaultValue = ""
                fld.Description = "Mto Mano de Obra :"
                fld.Documentation = "Elemento que contiene el monto de la Mano de Obra, si el concepto no aplica favor de colocar el valor por default 0.00"
                fld.FieldName = "mtoManoObra"
                fld.FieldType = "NUMERO"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 185
                fld.Width = 100
                obj.Add(fld)

                'Monto de refacciones.
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 745
                fld.DefaultValue = ""
                fld.Description = "Mto Refacciones :"
                fld.Documentation = "Elemento que contiene el monto de la Mano de Refacciones, si el concepto no aplica favor de colocar el valor por default 0.00"
                fld.FieldName = "mtoRefacciones"
                fld.FieldType = "NUMERO"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 190
                fld.Width = 100
                obj.Add(fld)

                'Fecha de finiquito.
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 765
                fld.DefaultValue = ""
                fld.Description = "Fecha Finiquito :"
                fld.Documentation = "Elemento que contiene la fecha en que se entregaron la factura para su pago. Este debe ser mayor o igual a la fecha de facturación."
                fld.FieldName = "fhaFiniquito"
                ' One of only two FECHA entries. The rule in Documentation that this date must be
                ' on or after the invoice date is not checked anywhere in this method.
                fld.FieldType = "FECHA"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 195
                fld.Width = 100
                obj.Add(fld)

                'Fecha de entrega de refaccion (es).
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 785
                fld.DefaultValue = ""
                fld.Description = "Fha Entrega Ref :"
                fld.Documentation = "Elemento que contiene la fecha en que se entregaron(las) refacciones.Este(debe) ser menor o igual a la fecha de facturación."
                fld.FieldName = "fhaRefacciones"
                ' The other FECHA entry. Its Documentation asks for a date on or before the
                ' invoice date, which is the opposite direction from fhaFiniquito, and this method
                ' enforces neither rule.
                fld.FieldType = "FECHA"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 200
                fld.Width = 100
                obj.Add(fld)

                'Número de oficina donde se entrego la factura.
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 805
                ' The office number and the electronic folio are both mandatory TEXTO entries with
                ' Length 50 and no preset value.
                fld.DefaultValue = ""
                fld.Description = "Of. Entrega :"
                fld.Documentation = "Elemento que contiene el número de Oficina donde entrego su factura."
                fld.FieldName = "ofEntrega"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 205
                fld.Width = 100
                obj.Add(fld)

                'Número de folio.
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 825
                fld.DefaultValue = ""
                fld.Description = "Folio Electrónico :"
                fld.Documentation = "Elemento que contiene el número de Folio para cada servicio."
                fld.FieldName = "folelect"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 210
                fld.Width = 100
                obj.Add(fld)

                'Default 1.
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 845
                ' Unlike the other mandatory free-text entries, default1 and default2 start with
                ' the one-character value "." instead of an empty string, so the template already
                ' carries a non-empty value for them.
                fld.DefaultValue = "."
                fld.Description = "Default 1 :"
                fld.Documentation = "Elemento disponible."
                fld.FieldName = "default1"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 215
                fld.Width = 100
                obj.Add(fld)

                'Default 2.
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 865
                fld.DefaultValue = "."
                fld.Description = "Default 2 :"
                fld.Documentation = "Elemento disponible."
                fld.FieldName = "default2"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 220
                fld.Width = 100
                obj.Add(fld)

                'TIPO DE DOCUMENTO
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 885
                ' Starts the reference block. The default "FE" and the alternative "NC" are two
                ' characters, within Length 3.
                fld.DefaultValue = "FE"
                fld.Description = "Tipo Documento"
                fld.Documentation = "FE = Factura Electrónica; NC = Nota de Crédito. Elemento utilizado para indicar la clave del tipo de documento de referencia."
                fld.FieldName = "tipoDocRef"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 3
                fld.Letter = ""
                fld.Read_Only = False
                ' The last four entries use SectionType "D", while every earlier entry uses "E".
                ' All "E" entries are added before all "D" entries, so the list is grouped by
                ' section in Add order.
                fld.SectionType = "D"c
                fld.TabIndex = 225
                fld.Width = 50
                obj.Add(fld)

                'Serie DE DOCUMENTO
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 905
                fld.DefaultValue = ""
                fld.Description = "Serie Referencia"
                fld.Documentation = "Elemento que contiene la serie a la que corresponde el documento referenciado (cuando se trata de CFD´s)."
                fld.FieldName = "serieRef"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                ' Serie and folio of the referenced document are both capped at Length 10, far
                ' shorter than most text fields here.
                fld.Length = 10
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "D"c
                fld.TabIndex = 230
                fld.Width = 50
                obj.Add(fld)

                'Folio DE DOCUMENTO
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 925
                fld.DefaultValue = ""
                fld.Description = "Folio Referencia"
                fld.Documentation = "Elemento utilizado para especificar un número de documento o un folio que identifica al documento referenciado.."
                fld.FieldName = "folioRef"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                ' Same Length 10 as serieRef, but with Width 100 instead of 50.
                fld.Length = 10
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "D"c
                fld.TabIndex = 235
                fld.Width = 100
                obj.Add(fld)

                'RAZON DE REFERENCIA 
                fld = New eBook.BusinessLayer.CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 945
                fld.DefaultValue = ""
                fld.Description = "Razón Referencia"
                fld.Documentation = "Elemento que permite describir de forma específica la razón por la cual se realiza la referencia del documento."
                fld.FieldName = "razonRef"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                ' Shares the largest Length in the method, 500, with vlrPalabras and tipoImp, as
                ' free text explaining why the document is referenced.
                fld.Length = 500
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "D"c
                fld.TabIndex = 240
                fld.Width = 500
                obj.Add(fld)

            Catch ex As Exception
                ' The Catch replaces the original exception with a new one whose message is this
                ' prefix plus ex.Message. The original exception is not attached as an inner
                ' exception, so only its message text reaches the caller.
                Dim strMensaje As String
                strMensaje = String.Format("CLS_AddendaVSupernetoBAL.GetFieldCollection: {0}", ex.Message)
                Console.WriteLine(strMensaje)
                Throw New Exception(strMensaje)
            End Try

            ' Reached only after every Add has succeeded, so callers always receive the full
            ' collection in the order the entries were added.
            Return obj
        End Function

        ''' <summary>
        ''' Devuelve un objeto de la clase CLS_TemplateStructure, para usarse en la creación de plantillas
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            ' Assigned only at the end of the Try, after the book info and template are fully
            ' built.
            Dim obj As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure

            Try

                Dim strBookDescription As String

                'asignamos el nombre del parametro 
                strBookDescription = "Book para almacenar la información de la addenda de Qualitas."

                Dim entInfo As New eBook.EntityObjects.CLS_BookInfo

                ' ActualFolio and InitialFolio are both 1, so the book info starts with its
                ' current folio equal to its starting folio.
                entInfo.ActualFolio = 1
                entInfo.InitialFolio = 1
                ' Reads the login from the shared global user object. If that object is Nothing,
                ' the resulting NullReferenceException is caught below and rethrown with this
                ' method's prefix.
                entInfo.LastUser = PROCNASA.[GLOBAL].gUsuario.Login
                entInfo.Name = BookName
                entInfo.Description = "Addenda Qualitas"
                ' The book info is always created with status Inactivo, whatever AssemblyName is
                ' passed in.
                entInfo.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Inactivo

                Dim tmp As New CoreFoundation.eBook.BusinessLayer.CLS_Template

                tmp.Description = BookName
                ' Rebuilds the field list on every call. An exception from that method already
                ' carries its own prefix and is wrapped again below, so the final message has two
                ' prefixes in sequence.
                tmp.Fields = GetFieldCollectionStructure()

                ' AssemblyName is passed to the constructor unchanged. This method neither
                ' inspects nor validates it, so an empty or Nothing name reaches the constructor
                ' as given.
                obj = New eBook.BusinessLayer.CLS_BookStructure(AssemblyName, entInfo, strBookDescription, tmp)

            Catch ex As Exception
                ' The message becomes "CLS_AddendaQualitasBAL.GetBookStructure: " followed by the
                ' inner message. When the failure started in GetFieldCollectionStructure, that
                ' inner message already begins with that method's own prefix.
                Dim strMensaje As String
                strMensaje = String.Format("CLS_AddendaQualitasBAL.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(strMensaje)
                Throw New Exception(strMensaje)
            End Try

            ' Returns a newly built structure, so two calls never share the same template or field
            ' objects.
            Return obj
        End Function

#End Region

    End Class

End Namespace
