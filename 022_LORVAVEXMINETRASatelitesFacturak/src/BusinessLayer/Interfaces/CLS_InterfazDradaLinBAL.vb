' Describes the configuration book for an interface: the editable fields it holds, their defaults
' and their layout, plus the book record itself. GetBookStructure calls
' GetFieldCollectionStructure to fill the template, then wraps the book, template, description and
' the caller's assembly name into a CLS_BookStructure. Both shared builders create new objects on
' every call and keep no state. Both turn any failure into a new Exception whose message is
' prefixed with the class and method name and also printed to the console. GetDocumentId is an
' instance method that creates a data-layer object and returns its GetDocumentId result.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces

Namespace BusinessLayer.Interfaces
Public Class CLS_InterfazDradaLinBAL

#Region "Constantes"

    ''' <summary>
    ''' Used both as the book's Name and as the template's Description, so the two carry the same
    ''' text.
    ''' </summary>
    Public Const BookName As String = "InterfazDradaLinCfg"

#End Region

#Region "Funciones y Metodos Compartidos"

    ''' <summary>
    ''' Regresa la Estructura de Campos del Libro de EBOOK
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' Nota: Desde esta Estructura se puede modificar los valores que vienen de Default para la SESION INICIAL de los BOOKS.
    ''' </remarks>
    Public Shared Function GetFieldCollectionStructure() As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
        Try
            ' Six fields are added in the order shown. Every one is mandatory, editable, in
            ' section E and placed at X=5. Y grows down the form (5, 25, 45, 65, 85, 125) and
            ' TabIndex rises (0, 10, 15, 20, 25, 30), so tabbing follows the vertical order.
            Dim Fields As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection

            'Declaramos el Objeto de Campos
            Dim field As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            'Id Sucursal
            With field
                ' The branch id is the only field given no DefaultValue here.
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Id Sucursal"
                .Documentation = "Establece el id de la sucursal a utilizar para la interfaz."
                .FieldName = "SucursalId"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 50
                ' Only SucursalId and ISHPorciento set a Letter (A and B), while the text fields
                ' set it to an empty string.
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            Fields.Add(field)

            'Reset Object
            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            'Condiciones Pago
            With field
                .Coord_X = 5
                .Coord_Y = 25
                .DefaultValue = "30 Dias"
                .Description = "Condiciones Pago"
                .Documentation = "Establece las condiciones de pago otorgadas para este cliente."
                .FieldName = "CondicionesPago"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
            End With
            Fields.Add(field)

            'Reset Object
            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            'Forma Pago
            With field
                .Coord_X = 5
                .Coord_Y = 45
                .DefaultValue = "Pago en una sola exhibición"
                .Description = "Forma de Pago"
                .Documentation = "Establece la forma en la cual se realizará el pago de esta factura."
                .FieldName = "FormaPago"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 15
            End With
            Fields.Add(field)

            'Reset Object
            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            'Metodo Pago
            With field
                .Coord_X = 5
                .Coord_Y = 65
                .DefaultValue = "Efectivo"
                .Description = "Metodo de Pago"
                .Documentation = "Establece el método de pago que se utilizará para pagar esta factura."
                .FieldName = "MetodoPago"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 20
            End With
            Fields.Add(field)

            'Reset Object
            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            'ISH Porciento
            With field
                .Coord_X = 5
                .Coord_Y = 85
                ' The percentage default is stored as the text "2", like every DefaultValue here,
                ' even though the field type is NUMERO.
                .DefaultValue = "2"
                .Description = "ISH Porciento"
                .Documentation = "Establece el porcentaje de impuesto sobre hospedaje que se utilizará en esta interface."
                .FieldName = "ISHPorciento"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 50
                .Letter = "B"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 25
            End With
            Fields.Add(field)

            'Reset Object
            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            'Store Procedure
            With field
                .Coord_X = 5
                .Coord_Y = 125
                .DefaultValue = "usp_NavisionInterfaseFacturak"
                .Description = "Procedimiento [SP]"
                .Documentation = "Store Procedure que realiza el Proceso de Importacion de Datos Navision"
                .FieldName = "StoreProcedure"
                .FieldType = "TEXTO"
                .isMandatory = True
                ' The procedure name field is the only one with Length 250 and a Width of 300. The
                ' others keep Length 50 and set no Width.
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 30
                .Width = 300
            End With
            Fields.Add(field)

            Return Fields

        Catch ex As Exception
            ' The caller receives a plain Exception carrying only this text, so the original
            ' exception's type and stack trace are not passed on.
            Dim Message As String = String.Format("CLS_InterfazDradaLinBAL.GetFieldCollection: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Retorna la Estructura del Libro de EBOOK
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Try
            Dim BookDescription As String = "Book para almacenar la configuración de la interfaz con Archivos Opera Hotel Costa Ejemplo"

            'Declaramos el Objeto de Libro
            Dim book As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            ' The book starts with both the initial and the current folio at 1 and is marked Open.
            ' LastUser is read from the global current user's Login, so that user object must be
            ' set before this method runs.
            With book
                .ActualFolio = 1
                .InitialFolio = 1
                .LastUser = PROCNASA.[GLOBAL].gUsuario.Login
                .Name = BookName
                .Description = "Interfaz Hotel Costa Ejemplo"
                .Status = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Open
            End With

            Dim plantilla As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template

            'Declaramos el Objeto de Plantilla
            plantilla = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template
            ' The field list is rebuilt on each call through GetFieldCollectionStructure. A
            ' failure there surfaces as this method's wrapped message, which contains the inner
            ' wrapped message.
            With plantilla
                .Description = BookName
                .Fields = GetFieldCollectionStructure()
            End With

            'Regresamos la Estructura
            Return New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, book, BookDescription, plantilla)

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_InterfazDradaLinBAL.GetBookStructure: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Regresa el Valor de la Secuencia para el Identificador del Documento
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDocumentId() As Integer
        'Llamamos a la Clase del Data de la Interfaz
        Dim Interfaz As New CLS_InterfazDradaLinDAO()
        'Retornamos el Resultado
        Return Interfaz.GetDocumentId()
    End Function

#End Region

End Class
End Namespace
