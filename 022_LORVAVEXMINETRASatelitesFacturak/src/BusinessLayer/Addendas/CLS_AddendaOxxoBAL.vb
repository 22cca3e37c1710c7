' Builds the definition of the book that stores Oxxo addenda data: a template of field descriptors
' plus book metadata, packaged into a book structure. GetBookStructure calls
' GetFieldCollectionStructure to fill the template, so each call produces new, independent objects
' and no state is shared between calls. BookName is used both as the book name and as the template
' description. Both methods catch any exception, print its message to the console and throw a new
' Exception that carries only that message text.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace BusinessLayer.Addendas
Public Class CLS_AddendaOxxoBAL
    ''' <summary>
    ''' Used by GetBookStructure as both BookInfo.Name and the template description, so the two
    ''' always match.
    ''' </summary>
    Public Const BookName As String = "eFact_AddendaOxxo"
    Public Const AddendaTypeCode As String = "Oxxo"

    ''' <summary>
    ''' Builds the nine field descriptors in a fixed order. Coordinates place them on a grid whose
    ''' columns are at X = 5, 305 and 605 and whose rows step by 20 in Y. Visible fields get
    ''' TabIndex values rising by 5, from 10 to 40.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
        Try
            Dim Fields As New CLS_Template_Field_Collection

            ' A single variable is reused for every field, but a New instance is assigned before
            ' each With block, so fields already added are not overwritten.
            Dim Field As CLS_Template_Fields

            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 305
                .Coord_Y = 5
                .Description = "Id Operacion"
                .Documentation = String.Format("En este campo se guarda el id de la prefactura a la cual está ligada esta .")
                .FieldName = "OperacionId"
                .FieldType = "NUMERO"
                .isMandatory = False
                ' The two linking id fields are hidden and both use TabIndex 0; they are the only
                ' fields given a non-empty Letter ("A" and "AA").
                .Hide = True
                .Length = 50
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 305
                .Coord_Y = 25
                .Description = "Id Book Operacion"
                .Documentation = String.Format("En este campo se guarda el id del book de la prefactura a la cual está ligada esta .")
                .FieldName = "OperacionBookId"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Hide = True
                .Length = 50
                .Letter = "AA"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Clase de Documento"
                .Documentation = "Los valores porsibles son: 1 para Factura, 2 para Nota de Cargo, 3 para Nota de Crédito"
                .FieldName = "claseDoc"
                .FieldType = "TEXTO"
                ' claseDoc, plaza and tipoProv are the only mandatory fields.
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
                .Width = 100
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 5
                .Coord_Y = 25
                ' plaza is the only field that is given a DefaultValue.
                .DefaultValue = "99AAA"
                .Description = "Plaza"
                .Documentation = "Identificador de la plaza OXXO, el formato es 99AAA. Corresponde al CR superior de la plaza, los proveedores de tiendas lo pueden tomar del folio de pago."
                .FieldName = "plaza"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 15
                .Width = 300
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Tipo de Proveedor"
                .Documentation = "Valores posibles: 01 para Directo, 02 para CEDIS, 03 para Activo Fijo, 04 para Servicios, 05 para Intercompañia"
                .FieldName = "tipoProv"
                .FieldType = "TEXTO"
                .isMandatory = True
                ' tipoProv, folioPago, ordenCompra and GLNemisor allow 100 characters, while the
                ' other fields allow 50.
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 20
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 305
                .Coord_Y = 45
                .Description = "Tipo de Localización"
                .Documentation = "Tipo de Localización. Valores posibles: T para Tienda, C para CEDIS, P para Plaza"
                .FieldName = "localizacion"
                .FieldType = "TEXTO"
                ' localizacion, folioPago, ordenCompra and GLNemisor are all non-mandatory. The
                ' conditional requirements tied to provider type and location appear only in their
                ' Documentation text and are not enforced here.
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 25
                .Width = 100
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 605
                .Coord_Y = 45
                .Description = "Folio de Pago"
                .Documentation = "Número de Folio de pago que agrupa las compras semanales de Lunes a Domingo. Es requerido para proveedores Directos (01) y de localización Tienda (T)"
                .FieldName = "folioPago"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 30
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Orden de Compra"
                .Documentation = "Orden de Compra OXXO es requerido solo cuando el tipo de localización es igual a C (CEDIS)"
                .FieldName = "ordenCompra"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 35
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .Coord_X = 305
                .Coord_Y = 65
                .Description = "GLN del emisor"
                .Documentation = "GLN (Global Localization Number). Es requerido solo para proveedores de tipo 01 y 02. Este número lo asigna la AMECE a aquellos proveedores que están afiliados."
                .FieldName = "GLNemisor"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 40
                ' Width is set only on claseDoc (100), plaza (300), localizacion (100) and
                ' GLNemisor (100); the other fields keep whatever default the field class
                ' provides.
                .Width = 100
            End With
            Fields.Add(Field)

            Return Fields
        Catch ex As Exception
            ' The original exception is not attached as an inner exception, so only its message
            ' text reaches callers.
            Dim sMessage As String = String.Format("CLS_AddendaWalmartBAL.GetFieldCollection: {0}", ex.Message)
            Console.WriteLine(sMessage)

            Throw New Exception(sMessage)
        End Try
    End Function

    ''' <summary>
    ''' AssemblyName is passed through unchanged to the CLS_BookStructure constructor.
    ''' </summary>
    Overloads Shared Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Try

            Dim BookDescription As String


            BookDescription = String.Format("Book para almacenar la información de la addenda de Oxxo.")

            Dim BookInfo As New CLS_BookInfo

            With BookInfo
                ' The folio counters start at 1, so the new book begins numbering from its first
                ' folio.
                .ActualFolio = 1
                .InitialFolio = 1
                ' This reads the global gUsuario. If gUsuario is Nothing, the resulting
                ' NullReferenceException is caught below and rethrown as a plain Exception.
                .LastUser = gUsuario.Login

                .Name = BookName
                .Description = "Addenda Oxxo"
                .Status = CLS_BookInfo.eStatus._activo
            End With

            Dim Template As New CLS_Template
            With Template
                .Description = BookName
                ' A failure inside GetFieldCollectionStructure is wrapped twice, so the final
                ' message carries that method's prefix followed by this method's
                ' "CLS_AddendaOxxoBAL.GetBookStructure: " prefix in front of it.
                .Fields = GetFieldCollectionStructure()
            End With

            Return New CLS_BookStructure(AssemblyName, BookInfo, BookDescription, Template)

        Catch ex As Exception
            ' The message has the form "Class.Method: message", for example
            ' "CLS_AddendaOxxoBAL.GetBookStructure: <original message>".
            Dim sMessage As String = String.Format("{0}.{1}: {2}", _
                                                   "CLS_AddendaOxxoBAL", _
                                                   "GetBookStructure", _
                                                   ex.Message)

            Console.WriteLine(sMessage)

            Throw New Exception(sMessage)
        End Try
    End Function


End Class
End Namespace
