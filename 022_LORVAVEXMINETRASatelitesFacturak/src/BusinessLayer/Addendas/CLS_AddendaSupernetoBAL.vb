' Builds the fixed eBook definition for the Superneto addenda. GetFieldCollectionStructure creates
' an ordered list of field descriptors, and GetBookStructure wraps that list in a template
' together with a new book record, returning both as a CLS_BookStructure. Nothing is read from
' storage: every field, coordinate, length and default is hard-coded, so the result is the same on
' every call except for the last-user login. Both methods catch any exception, write a prefixed
' message to the console and throw a new plain Exception carrying only that message text, so
' callers see neither the original type nor its stack trace.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA

Namespace BusinessLayer.Addendas
''' <summary>
''' Holds only constants and shared functions, so it keeps no instance state and needs no
''' construction before use.
''' </summary>
Public Class CLS_AddendaSupernetoBAL
    ''' <summary>
    ''' Serves both as the book's Name and as the template's Description in GetBookStructure, which
    ''' ties the two together.
    ''' </summary>
    Public Const BookName As String = "eFact_AddendaSuperneto"
    ''' <summary>
    ''' Mirrors the AddendaTypeCode constant declared on CLS_AddendaSantanderBAL.
    ''' </summary>
    Public Const AddendaTypeCode As String = "Superneto"

    ''' <summary>
    ''' Permite obtener la estructura de la Prefactura
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
        Try
            ' The list order is the order in which the fields are returned to the template; the
            ' tab indexes below rise in the same order.
            Dim _FieldCollection As New CLS_Template_Field_Collection
            ' A single variable is reused for every field, so a fresh instance must be assigned
            ' after each Add; otherwise the next With block would overwrite a descriptor already
            ' in the list.
            Dim campo As New CLS_Template_Fields
            'Se agrega la sección que se usará en la Factura:

            With campo
                ' The first two fields are hidden and optional, and their documentation text says
                ' they hold the id and the book id of the linked pre-invoice.
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Id Operacion"
                .Documentation = "En este campo se guarda el id de la prefactura a la cual está ligada esta."
                .FieldName = "OperacionId"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Hide = True
                .Length = 50
                .Letter = "A"
                .Read_Only = False
                ' The first five fields use section 'E'; from folio onward every field uses
                ' section 'D'.
                .SectionType = "E"c
                ' Both hidden fields share tab index 0, while the visible fields start at 10.
                .TabIndex = 0
            End With
            _FieldCollection.Add(campo)
            ' Without this new instance, the next With block would change OperacionId, which is
            ' already in the list.
            campo = New CLS_Template_Fields
            With campo
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Id Book Operacion"
                .Documentation = "En este campo se guarda el id del book de la prefactura a la cual está ligada esta."
                .FieldName = "OperacionBookId"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Hide = True
                .Length = 50
                ' This hidden field takes Letter "AA", while the first one takes "A".
                .Letter = "AA"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            _FieldCollection.Add(campo)
            campo = New CLS_Template_Fields

            With campo
                .Coord_X = 5
                ' This field shares Y = 25 with the hidden OperacionBookId field. From here each
                ' visible field sits 20 units lower: 25, 45, 65, and so on down to 265 for
                ' impuesto.
                .Coord_Y = 25
                ' The default is set explicitly to an empty string here, while most other fields
                ' leave DefaultValue unset.
                .DefaultValue = ""
                .Description = "Observaciones :"
                .Documentation = "Atributo opcional para agregar información relevante relacionada con la Orden de Compra."
                .FieldName = "Observaciones"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Hide = False
                .Length = 1000
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
                ' Observaciones is the widest field (700) and the longest (1000), matching its
                ' free-text use.
                .Width = 700
            End With
            _FieldCollection.Add(campo)
            campo = New CLS_Template_Fields

            With campo
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Plazo de Pago :"
                .Documentation = "Atributo requerido para expresar el plazo de pago de acuerdo con las condiciones y momento de compra."
                .FieldName = "plazodePago"
                .FieldType = "TEXTO"
                .isMandatory = True
                ' Hide and DefaultValue are not assigned here, so they keep whatever a new
                ' CLS_Template_Fields holds.
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 15
                .Width = 300
            End With
            _FieldCollection.Add(campo)
            campo = New CLS_Template_Fields

            With campo
                .Coord_X = 5
                .Coord_Y = 65
                ' Length 2 fits this default and the other codes its documentation lists: FE, NC
                ' and ND.
                .DefaultValue = "FE"
                .Description = "Tipo de comprobante :"
                .Documentation = "Atributo requerido para expresar el tipo de operación de acuerdo con el tipo de comprobante. Factura (FE), Nota de Crédito (NC), Nota de Débito (ND)."
                .FieldName = "tipodeComprobante"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 2
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 20
                .Width = 50
            End With
            _FieldCollection.Add(campo)
            campo = New CLS_Template_Fields

            With campo
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "Folio"
                .Documentation = "Atributo requerido para especificar el folio de la Orden de compra."
                .FieldName = "folio"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                ' Section switches to 'D' from this field onward.
                .SectionType = "D"c
                .TabIndex = 25
                .Width = 100
            End With
            _FieldCollection.Add(campo)
            campo = New CLS_Template_Fields

            With campo
                .Coord_X = 5
                .Coord_Y = 105
                .Description = "Precio unitario pieza"
                .Documentation = "Atributo requerido para definir el precio unitario del producto recibido."
                .FieldName = "precioUnitarioPieza"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 10
                .Letter = "B"
                .Read_Only = False
                .SectionType = "D"c
                .TabIndex = 30
                .Width = 100
            End With
            _FieldCollection.Add(campo)
            campo = New CLS_Template_Fields

            With campo
                .Coord_X = 5
                .Coord_Y = 125
                .Description = "Piezas Entregadas"
                .Documentation = "Atributo requerido para definir la cantidad de piezas recibidas contenidas en el numero de cajas especificadas anteriormente."
                .FieldName = "piezasEntregadas"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 10
                .Letter = "C"
                .Read_Only = False
                .SectionType = "D"c
                ' Tab index jumps from 30 to 45 here. The sequence is still increasing, so tab
                ' order still follows list order.
                .TabIndex = 45
                .Width = 100
            End With
            _FieldCollection.Add(campo)
            campo = New CLS_Template_Fields

            With campo
                .Coord_X = 5
                .Coord_Y = 145
                .Description = "Precio Unitario Caja"
                .Documentation = "Atributo requerido para definir el precio unitario por caja recibida."
                .FieldName = "precioUnitarioCaja"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 10
                .Letter = "D"
                .Read_Only = False
                .SectionType = "D"c
                .TabIndex = 50
                .Width = 100
            End With
            _FieldCollection.Add(campo)
            campo = New CLS_Template_Fields

            With campo
                .Coord_X = 5
                .Coord_Y = 165
                .Description = "Cajas Entregadas"
                .Documentation = "Atributo requerido para definir la cantidad de cajas recibidas en centro de distribucion y puntos de venta correspendientes al numero de piezas entregadas."
                .FieldName = "cajasEntregadas"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 10
                .Letter = "E"
                .Read_Only = False
                .SectionType = "D"c
                .TabIndex = 55
                .Width = 150
            End With
            _FieldCollection.Add(campo)
            campo = New CLS_Template_Fields

            With campo
                .Coord_X = 5
                .Coord_Y = 185
                .Description = "Código de Barras"
                .Documentation = "Atributo requerido para la expresión del identificador o número de producto."
                .FieldName = "codigodeBarras"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"c
                .TabIndex = 60
                .Width = 150
            End With
            _FieldCollection.Add(campo)
            campo = New CLS_Template_Fields

            With campo
                .Coord_X = 5
                .Coord_Y = 205
                .Description = "Total de impuestos trasladados"
                .Documentation = "Atributo opcional para expresar el total de los impuestos trasladados que se desprenden de los conceptos expresados en el comprobante fiscal digital"
                .FieldName = "totalImpuestosTrasladados"
                .FieldType = "NUMERO"
                .isMandatory = True
                ' The two tax amount fields allow 12 characters, while the per-unit amounts and
                ' counts above allow 10.
                .Length = 12
                .Letter = "F"
                .Read_Only = False
                .SectionType = "D"c
                .TabIndex = 65
                .Width = 200
            End With
            _FieldCollection.Add(campo)
            campo = New CLS_Template_Fields

            With campo
                .Coord_X = 5
                .Coord_Y = 225
                .Description = "Importe"
                .Documentation = "Atributo requerido para definir el importe o monto del impuesto trasladado."
                .FieldName = "importe"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 12
                .Letter = "G"
                .Read_Only = False
                .SectionType = "D"c
                .TabIndex = 70
                .Width = 100
            End With
            _FieldCollection.Add(campo)
            campo = New CLS_Template_Fields

            With campo
                .Coord_X = 5
                .Coord_Y = 245
                .Description = "Tasa"
                .Documentation = "Atributo requerido para señalar la tasa del impuesto que se traslada por cada concepto amparado en el comprobante."
                .FieldName = "tasa"
                .FieldType = "NUMERO"
                .isMandatory = True
                ' Length 3 limits the rate to three characters.
                .Length = 3
                .Letter = "H"
                .Read_Only = False
                .SectionType = "D"c
                .TabIndex = 75
                .Width = 50
            End With
            _FieldCollection.Add(campo)
            campo = New CLS_Template_Fields

            With campo
                .Coord_X = 5
                .Coord_Y = 265
                .Description = "Impuesto"
                ' Length 5 is just enough for the longer of the two codes named in the
                ' documentation, IVAEX.
                .DefaultValue = "IVA"
                .Documentation = "Atributo requerido para definir el tipo de impuesto trasladado (IVA, IVAEX)."
                .FieldName = "impuesto"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 5
                .Letter = "I"
                .Read_Only = False
                .SectionType = "D"c
                .TabIndex = 80
                .Width = 100
            End With
            _FieldCollection.Add(campo)

            ' The list holds 15 fields: 2 hidden link fields, 3 more in section 'E', and 10 in
            ' section 'D'.
            Return _FieldCollection
        Catch ex As Exception
            Dim msg As String
            ' The prefix identifies the failing routine in the console output and in the message
            ' of the new exception.
            msg = String.Format("CLS_AddendaVSupernetoBAL.GetFieldCollection: {0}", ex.Message)
            Console.WriteLine(msg)
            ' A new Exception is thrown with no inner exception, so only the message text of the
            ' original failure reaches the caller.
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Obtiene la estructura del Template
    ''' </summary>
    ''' <param name="AssemblyName">Indica el nombre del Libro</param>
    ''' <returns>CLS_BookStructure</returns>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try
            Dim Book As New CLS_BookInfo
            Dim Template As CLS_Template
            ' This longer text goes to the CLS_BookStructure constructor, while the book record
            ' itself gets the shorter "Addenda Superneto" description.
            Dim Description As String = "Book para almacenar la información de la addenda de Comercios Superneto."

            'Book
            With Book
                ' Both the actual and the initial folio start at 1 for a newly defined book.
                .ActualFolio = 1
                .InitialFolio = 1
                ' The login is read from global state at call time, so the result depends on the
                ' current user. Any exception raised while reading it is caught below and rethrown
                ' with this method's prefix.
                .LastUser = [GLOBAL].gUsuario.Login
                .Name = BookName
                .Description = "Addenda Superneto"
                ' The book is created already enabled.
                .Status = CLS_BookInfo.eStatus.ENABLE
            End With

            'Template
            Template = New CLS_Template
            With Template
                .Description = BookName
                ' The field list is rebuilt on every call, so each returned template owns its own
                ' list and descriptors.
                .Fields = GetFieldCollectionStructure()
            End With

            ' AssemblyName is passed through unchanged. The caller supplies it, and this class
            ' never checks it.
            Return New CLS_BookStructure(AssemblyName, Book, Description, Template)
        Catch ex As Exception
            Dim msg As String
            ' The prefix names this method so that a failure can be told apart from one raised
            ' inside GetFieldCollectionStructure. That inner failure reaches here already wrapped,
            ' so its message carries both prefixes.
            msg = String.Format("CLS_AddendaSupernetoBAL.GetBookStructure: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function


End Class
End Namespace
