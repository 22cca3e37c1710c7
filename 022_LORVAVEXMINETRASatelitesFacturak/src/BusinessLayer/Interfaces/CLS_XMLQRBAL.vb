Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces

Namespace BusinessLayer.Interfaces
    ''' <summary>
    ''' Configuration book for the QR hotel XML interface. This class holds only the form fields,
    ''' the book built from them, and the document id lookup.
    ''' </summary>
    Public Class CLS_XMLQRBAL
        Public Const BookName As String = "XMLQRCfg"

        ''' <summary>
        ''' Same layout rules as the other interfaces: rows 20 units apart on Coord_Y, all at
        ''' Coord_X 5, with tab stops 5 apart. The four numeric fields get macro letters A to D in
        ''' form order. The text fields leave Letter empty.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Try
                Dim fields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
                Dim field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5                    'Posición X o Columna de la forma
                    .Coord_Y = 5                    'Posición Y o Renglón de la forma
                    ' Unlike the Navision template, there is no DefaultValue here, so the branch
                    ' id has to be entered.
                    .Description = "Id Sucursal"    'Descripcion del campo
                    .Documentation = "Establece el id de la sucursal a utilizar para la interfaz."    'Documentación del campo
                    .FieldName = "SucursalId"             'Nombre del campo
                    .FieldType = "NUMERO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = True                     'Determina si el campo es obligatorio
                    .Length = 50                           'Longitud del campo
                    .Letter = "A"                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 00                          'Indice del tabulador
                End With
                fields.Add(field)
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5                    'Posición X o Columna de la forma
                    .Coord_Y = 25                    'Posición Y o Renglón de la forma
                    .Description = "Serie"    'Descripcion del campo
                    .Documentation = "Establece la serie que se utilizará en la interfaz."    'Documentación del campo
                    .FieldName = "Serie"             'Nombre del campo
                    .FieldType = "TEXTO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = True                     'Determina si el campo es obligatorio
                    .Length = 50                           'Longitud del campo
                    .Letter = ""                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 05                          'Indice del tabulador
                End With
                fields.Add(field)
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5                    'Posición X o Columna de la forma
                    .Coord_Y = 45                    'Posición Y o Renglón de la forma
                    .Description = "Condiciones Pago"    'Descripcion del campo
                    ' The payment defaults below match the Navision template word for word. The
                    ' two books are still built and stored separately.
                    .DefaultValue = "30 Dias"
                    .Documentation = "Establece las condiciones de pago otorgadas para este cliente."    'Documentación del campo
                    .FieldName = "CondicionesPago"             'Nombre del campo
                    .FieldType = "TEXTO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = True                     'Determina si el campo es obligatorio
                    .Length = 50                           'Longitud del campo
                    .Letter = ""                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 10                          'Indice del tabulador
                End With
                fields.Add(field)
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5                    'Posición X o Columna de la forma
                    .Coord_Y = 65                    'Posición Y o Renglón de la forma
                    .Description = "Forma de Pago"    'Descripcion del campo
                    .DefaultValue = "Pago en una sola exhibición"
                    .Documentation = "Establece la forma en la cual se realizará el pago de esta factura."    'Documentación del campo
                    .FieldName = "FormaPago"             'Nombre del campo
                    .FieldType = "TEXTO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = True                     'Determina si el campo es obligatorio
                    .Length = 50                           'Longitud del campo
                    .Letter = ""                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 15                          'Indice del tabulador
                End With
                fields.Add(field)
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5                    'Posición X o Columna de la forma
                    .Coord_Y = 85                    'Posición Y o Renglón de la forma
                    .Description = "Metodo de Pago"    'Descripcion del campo
                    .DefaultValue = "Efectivo"
                    .Documentation = "Establece el método de pago que se utilizará para pagar esta factura."    'Documentación del campo
                    .FieldName = "MetodoPago"             'Nombre del campo
                    .FieldType = "TEXTO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = True                     'Determina si el campo es obligatorio
                    .Length = 50                           'Longitud del campo
                    .Letter = ""                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 20                          'Indice del tabulador
                End With
                fields.Add(field)
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5                    'Posición X o Columna de la forma
                    .Coord_Y = 105                    'Posición Y o Renglón de la forma
                    .Description = "ISH Porciento"    'Descripcion del campo
                    ' The default here is 2, while the Navision template uses 3. Each book keeps
                    ' its own value.
                    .DefaultValue = "2"
                    .Documentation = "Establece el porcentaje de impuesto sobre hospedaje que se utilizará en esta interface."    'Documentación del campo
                    .FieldName = "ISHPorciento"             'Nombre del campo
                    .FieldType = "NUMERO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = True                     'Determina si el campo es obligatorio
                    .Length = 50                           'Longitud del campo
                    .Letter = "B"                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 25                          'Indice del tabulador
                End With
                fields.Add(field)
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5                    'Posición X o Columna de la forma
                    .Coord_Y = 125                    'Posición Y o Renglón de la forma
                    .Description = "Paridad"    'Descripcion del campo
                    ' The default exchange rate is 1, the same as in the Navision template.
                    .DefaultValue = "1"
                    .Documentation = "Establece el tipo de cambio a utilizar en esta interface."    'Documentación del campo
                    .FieldName = "Paridad"             'Nombre del campo
                    .FieldType = "NUMERO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = True                     'Determina si el campo es obligatorio
                    .Length = 50                           'Longitud del campo
                    .Letter = "C"                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 30                          'Indice del tabulador
                End With
                fields.Add(field)
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5                    'Posición X o Columna de la forma
                    .Coord_Y = 145                    'Posición Y o Renglón de la forma
                    ' Only this template has a VAT field. The default "16" is a whole-number
                    ' percentage, so it means 16 %.
                    .DefaultValue = "16"
                    .Description = "Porcentaje IVA"             'Reglas: para numeros no poner signos ni separadors de miles
                    .Documentation = "Indica el valor del porcentaje de iva a utilizar."    'Documentación del campo
                    .FieldName = "IVAPorciento"             'Nombre del campo
                    .FieldType = "NUMERO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = True                     'Determina si el campo es obligatorio
                    .Length = 50                           'Longitud del campo
                    .Letter = "D"                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 35                          'Indice del tabulador
                End With
                fields.Add(field)
                Return fields
            Catch ex As Exception
                ' Any failure is rethrown as a new Exception whose message starts with the class
                ' and method name. Only the text is carried; the original exception is not
                ' attached.
                Dim Message As String = String.Format("CLS_XMLQRBAL.GetFieldCollection: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Wraps the field template in a book named BookName under the given assembly name. The
        ''' comment and description passed here are descriptive text only.
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try
                Dim strComment As String = "Book para almacenar la configuración de la interfaz con XML de Hotel Ejemplo"
                Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                Dim tpl As New CoreFoundation.eBook.BusinessLayer.CLS_Template

                With BookInfo
                    ' A new book starts its folio counter at 1.
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' Fully qualified because this file does not import LORVAVEX.PROCNASA.GLOBAL.
                    ' It needs a logged-in user; a failure here ends in the Catch below.
                    .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login
                    .Name = BookName
                    .Description = "Interfaz Facturak-QR"
                    .Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.ACTIVO
                End With

                With tpl
                    .Description = BookName
                    .Fields = GetFieldCollectionStructure()
                End With

                Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, strComment, tpl)
            Catch ex As Exception
                Dim Message As String = String.Format("CLS_XMLQRBAL.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Creates a new DAO on each call and returns its document id unchanged.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Dim XMLQRDAO As New CLS_XMLQRDAO
            Return XMLQRDAO.GetDocumentId()
        End Function
    End Class
End Namespace
