' Builds the eBook definition for the Volkswagen addenda: a fixed, ordered list of 23 template
' fields and a book structure that wraps that list with book metadata. GetFieldCollectionStructure
' creates the fields, and GetBookStructure calls it to fill the template's Fields, then passes the
' template, a BookInfo and the caller's assembly name to the CLS_BookStructure constructor. Fields
' with SectionType "E" (15 of them) form the header and are placed by Coord_X/Coord_Y; fields with
' "D" (8) are the item rows, with coordinates set to zero and a Width per column. No state is kept
' between calls: each call builds new objects, so the methods can be called in any order and any
' number of times. Both methods print any exception to the console, prefixed with the class and a
' method label, then throw a new plain Exception that carries only that text.
Imports LORVAVEX.MINETRA.CoreFoundation

Namespace BusinessLayer.Addendas
    ''' <summary>
    ''' Only shared members and constants, so callers use the class without creating an instance.
    ''' </summary>
    Public Class CLS_AddendaVolkswagenBAL

        ''' <summary>
        ''' Used both as BookInfo.Name and as the template Description in GetBookStructure.
        ''' </summary>
        Public Const BookName As String = "eFact_AddendaVolkswagen"
        Public Const AddendaTypeCode As String = "Volkswagen"

        ''' <summary>
        ''' Returns a new collection on every call, with fields in the order they are added: the two
        ''' hidden link ids (TabIndex 0), then header fields with TabIndex 10 to 80, then detail
        ''' columns with TabIndex 85 to 120, always rising in steps of at least 5.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As eBOOK.BusinessLayer.CLS_Template_Field_Collection

            Try

                Dim Template_Fields_Collection As New eBOOK.BusinessLayer.CLS_Template_Field_Collection

                ' Field is assigned a new instance before each With block that follows, so each
                ' Add gets its own object instead of one that is edited again later.
                Dim Field As New eBook.BusinessLayer.CLS_Template_Fields

                With Field
                    ' Header fields all share Coord_X 5, and Coord_Y rises by 20 for each visible
                    ' field (45, 65, 85 … 265), which gives a single column.
                    .Coord_X = 5
                    .Coord_Y = 5

                    .Description = "Id Operacion"
                    .Documentation = "En este campo se guarda el id de la prefactura a la cual está ligada esta."

                    .FieldName = "OperacionId"
                    .FieldType = "NUMERO"


                    ' The two link ids are the only optional fields; all 21 others have
                    ' isMandatory = True.
                    .isMandatory = False

                    ' Hidden and placed first, with TabIndex 0 shared with OperacionBookId.
                    .Hide = True
                    .Length = 50
                    .Letter = "A"

                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0

                End With

                Template_Fields_Collection.Add(Field)

                ' Second link field, with the same hidden, optional, numeric setup as OperacionId
                ' but Letter "AA" instead of "A".
                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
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
                Template_Fields_Collection.Add(Field)

                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    ' PMT uses the same 5,25 position as OperacionBookId; both entries are hidden.
                    .Coord_X = 5
                    .Coord_Y = 25
                    .DefaultValue = "http://www.vwnovedades.com/volkswagen/kanseilab/shcp/2009/Addenda/PMT"
                    .Description = "PMT"
                    .Documentation = "Materiales todos los tipos"
                    .FieldName = "PMT"
                    .FieldType = "TEXTO"

                    ' Mandatory but hidden, with a preset DefaultValue; its Length 1000 and Width
                    ' 700 are the largest in the template.
                    .isMandatory = True
                    .Hide = True
                    .Length = 1000
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 10
                    .Width = 700

                End With
                Template_Fields_Collection.Add(Field)

                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 45
                    ' The default "1.0" is three characters, within the Length of 4.
                    .DefaultValue = "1.0"
                    .Description = "Versión utilizada"
                    .Documentation = "Versión del XML"
                    .FieldName = "version"
                    .FieldType = "TEXTO"

                    .isMandatory = True
                    .Length = 4
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 15
                    .Width = 170
                End With
                Template_Fields_Collection.Add(Field)


                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 65
                    ' Only the default "FA" is set here; the codes listed in Documentation are not
                    ' checked anywhere in this class.
                    .DefaultValue = "FA"
                    .Description = "Tipo de documento"
                    .Documentation = "Se recibiran Notas de crédito/débito solo para servicios (se excluye materiales: PMT) FA = Factura Electrónica, NC = Nota de Crédito, ND = Nota de Débito"
                    .FieldName = "tipodocumento"
                    .FieldType = "TEXTO"

                    .isMandatory = True
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                    .Width = 170
                End With
                Template_Fields_Collection.Add(Field)


                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Tipo de Documento VWM"
                    .Documentation = "Tipo de ADENDA. PMT / PSV / PSG / PFL / PCN /"
                    ' No default, unlike tipodocumento; Length 4 fits three-letter codes such as
                    ' "PMT" or "PSV".
                    .FieldName = "tipodocumentovwm"
                    .FieldType = "TEXTO"

                    .isMandatory = True
                    .Length = 4
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 25
                    .Width = 170
                End With
                Template_Fields_Collection.Add(Field)

                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "División"
                    .Documentation = "Compañía a la que se factura. VW / INFODE / VWSP"
                    .FieldName = "division"
                    .FieldType = "TEXTO"

                    .isMandatory = True
                    ' Length 10 is enough for the longest listed division, "INFODE" (6
                    ' characters).
                    .Length = 10
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 30
                    .Width = 170
                End With
                Template_Fields_Collection.Add(Field)

                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Tipo Moneda"
                    ' TabIndex jumps from 30 (division) to 45 here, so the tab order stays rising
                    ' even though the step is not a constant 5.
                    .DefaultValue = "mxn"
                    .Documentation = "De acuerdo a código VWM"
                    .FieldName = "tipomoneda"
                    .FieldType = "TEXTO"

                    .isMandatory = True
                    .Length = 10
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 45
                    .Width = 170
                End With
                Template_Fields_Collection.Add(Field)

                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "Código Impuesto"
                    .Documentation = "De acuerdo a código VWM"
                    .FieldName = "codigoimpuesto"
                    .FieldType = "TEXTO"

                    .isMandatory = True
                    .Length = 10
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 50
                    .Width = 170
                End With
                Template_Fields_Collection.Add(Field)

                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = "Código"
                    ' The pattern given in Documentation is 10 characters, well under the Length
                    ' of 200.
                    .Documentation = "Número de proveedor VWM. Código VWM 6001XXXXXX"
                    .FieldName = "codigo"
                    .FieldType = "TEXTO"

                    .isMandatory = True
                    .Length = 200
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 55
                    .Width = 170
                End With
                Template_Fields_Collection.Add(Field)


                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 185
                    .Description = "Nombre del Proveedor"
                    .Documentation = "Nombre del proveedor"
                    .FieldName = "nombreProveedor"
                    .FieldType = "TEXTO"

                    .isMandatory = True
                    .Length = 200
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 60
                    .Width = 170
                End With
                Template_Fields_Collection.Add(Field)

                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 205
                    .Description = "Destino código"
                    ' Marked mandatory for every document even though Documentation limits it to
                    ' PMT; isMandatory does not depend on tipodocumentovwm here.
                    .Documentation = "Planta VWM de acuerdo a OC. Solo aplica para PMT"
                    .FieldName = "destinocodigo"
                    .FieldType = "TEXTO"

                    .isMandatory = True
                    .Length = 12
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 65
                    .Width = 170
                End With
                Template_Fields_Collection.Add(Field)

                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 225
                    .Description = "Referencia Proveedor"
                    .Documentation = "Número de referencia interna del proveedor"
                    .FieldName = "referenciaProveedor"
                    .FieldType = "TEXTO"

                    .isMandatory = True
                    .Length = 12
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 70
                    .Width = 170
                End With
                Template_Fields_Collection.Add(Field)

                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 245
                    .Description = "Remisión"
                    ' Length 12 applies to every kind of reference described in Documentation
                    ' (folio, consolidated number, TSL or remission).
                    .Documentation = "En caso de entrgar materiales con factura, indicar número de folio fiscal. JIT - Número de concentrado TSL - Número de TSL. Todos los demás - Número de Remisión"
                    .FieldName = "remision"
                    .FieldType = "TEXTO"

                    .isMandatory = True
                    .Length = 12
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 75
                    .Width = 170
                End With
                Template_Fields_Collection.Add(Field)


                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 265
                    .Description = "Nota"
                    ' Empty Documentation, yet the field is mandatory like the other header
                    ' fields.
                    .Documentation = ""
                    .FieldName = "nota"
                    .FieldType = "TEXTO"

                    .isMandatory = True
                    .Length = 12
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 80
                    .Width = 170
                End With
                Template_Fields_Collection.Add(Field)

                'Llenado de secciones Detalle (Items)
                Field = New eBook.BusinessLayer.CLS_Template_Fields
                ' Detail columns keep Coord_X and Coord_Y at 0 and are told apart by Width,
                ' TabIndex and their order in the collection.
                With Field
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Posición"
                    .Documentation = "Posición de OC"
                    .FieldName = "posicion"
                    .FieldType = "TEXTO"

                    .isMandatory = True
                    .Length = 12
                    .Letter = ""
                    .Read_Only = False
                    ' "D" puts the field in the repeating item section; every field before this
                    ' one uses "E".
                    .SectionType = "D"
                    .TabIndex = 85
                    .Width = 100

                End With
                Template_Fields_Collection.Add(Field)

                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Número Material"
                    ' Mandatory on each row even though Documentation limits it to PMT materials.
                    .Documentation = "Aplica solo para PMT. Solo materiales"
                    .FieldName = "numeroMaterial"
                    .FieldType = "TEXTO"

                    .isMandatory = True
                    .Length = 12
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 90
                    .Width = 100

                End With
                Template_Fields_Collection.Add(Field)

                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Descripción Material"
                    .Documentation = "Concepto."
                    .FieldName = "descripcionMaterial"
                    .FieldType = "TEXTO"

                    .isMandatory = True
                    .Length = 12
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 95
                    ' Width 400 makes the description the widest detail column; the others use
                    ' 100.
                    .Width = 400

                End With
                Template_Fields_Collection.Add(Field)

                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Cantidad Material"
                    .Documentation = ""
                    .FieldName = "cantidadMaterial"
                    ' NUMERO, like precio, montoLinea and ordenCompra; the other detail columns
                    ' are TEXTO.
                    .FieldType = "NUMERO"

                    .isMandatory = True
                    .Length = 12
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 100
                    .Width = 100

                End With
                Template_Fields_Collection.Add(Field)

                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Unidad Medida"
                    .Documentation = "UM de OC."
                    .FieldName = "unidadMedida"
                    .FieldType = "TEXTO"

                    .isMandatory = True
                    .Length = 12
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 105
                    .Width = 100

                End With
                Template_Fields_Collection.Add(Field)

                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Precio Unitario"
                    .Documentation = "Unitario"
                    .FieldName = "precio"
                    .FieldType = "NUMERO"

                    .isMandatory = True
                    .Length = 12
                    ' The only detail field with a non-empty Letter.
                    .Letter = "B"
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 110
                    .Width = 100

                End With
                Template_Fields_Collection.Add(Field)


                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Monto Línea"
                    .Documentation = ""
                    .FieldName = "montoLinea"
                    .FieldType = "NUMERO"

                    .isMandatory = True
                    .Length = 12
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 115
                    .Width = 100

                End With
                Template_Fields_Collection.Add(Field)

                Field = New eBook.BusinessLayer.CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Orden Compra"
                    .Documentation = ""
                    .FieldName = "ordenCompra"
                    ' Typed NUMERO while posicion, the other order-related column, is TEXTO.
                    .FieldType = "NUMERO"

                    .isMandatory = True
                    .Length = 12
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 120
                    .Width = 100

                End With
                Template_Fields_Collection.Add(Field)

                ' Reached only if every Add succeeded, so the caller gets either all 23 fields or
                ' an exception.
                Return Template_Fields_Collection

            Catch ex As Exception
                ' Adds a method label to the message, writes it to the console, and throws a new
                ' Exception that keeps only the text and not the original exception object.
                Dim Msg As String = String.Format("CLS_AddendaVolkswagenBAL.GetFieldCollection: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try

        End Function

        ''' <summary>
        ''' AssemblyName is passed unchanged to the CLS_BookStructure constructor; everything else
        ''' comes from this class and the global current user.
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure

            Try

                'Definición del Book
                '--------------------------------------
                Dim DescriptionBook As String = "Book para almacenar la información de la addenda de Volkswagen."
                Dim BookInfo As New eBook.EntityObjects.CLS_BookInfo

                With BookInfo

                    ' Initial and current folio both start at 1.
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' Needs LORVAVEX.PROCNASA.GLOBAL.gUsuario to be assigned before the call; if
                    ' it is Nothing, the NullReferenceException is caught below and thrown again
                    ' as a plain Exception.
                    .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login
                    .Name = BookName
                    .Description = "Addenda Volkswagen"
                    .Status = 0

                End With

                'Definición del Template
                '--------------------------------------
                Dim Template As New eBook.BusinessLayer.CLS_Template

                With Template
                    ' Uses the same BookName as BookInfo.Name, so the book and its template share
                    ' one identifier.
                    .Description = BookName
                    ' A failure inside GetFieldCollectionStructure is wrapped twice: for an inner
                    ' message "x", the caller sees "CLS_AddendaVolkswagenBAL.GetBookStructure:
                    ' CLS_AddendaVolkswagenBAL.GetFieldCollection: x", and both prefixed lines are
                    ' written to the console.
                    .Fields = GetFieldCollectionStructure()
                End With

                ' DescriptionBook goes to the constructor as its own argument, separate from the
                ' shorter BookInfo.Description "Addenda Volkswagen".
                Return New eBOOK.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, DescriptionBook, Template)

            Catch ex As Exception

                ' Same handling as in GetFieldCollectionStructure, with this method's name as the
                ' prefix.
                Dim Msg As String = String.Format("CLS_AddendaVolkswagenBAL.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try

        End Function

    End Class
End Namespace
