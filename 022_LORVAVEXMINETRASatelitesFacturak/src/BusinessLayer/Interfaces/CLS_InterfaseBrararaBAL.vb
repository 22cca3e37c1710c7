Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace BusinessLayer.Interfaces
    ''' <summary>
    ''' Configuration book for the Brarara Access-database interface: the fields of its form and the
    ''' book that holds them. GetDocumentId only passes the call on to CLS_InterfaseBrararaDAO.
    ''' </summary>
    Public Class CLS_InterfaseBrararaBAL
        ''' <summary>
        ''' Used both as the book name and as the template description, so changing it renames both.
        ''' </summary>
        Public Const BookName As String = "InterfaseBrararaCfg"

        ''' <summary>
        ''' Builds the fields in form order. Rows are 20 units apart on Coord_Y and tab stops are 5
        ''' apart, which leaves room to insert a field between two others without renumbering the
        ''' rest.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Try
                Dim fields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
                Dim field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    ' This path field is the only one in this template with Width 300 and Length
                    ' 1000, so a full path with the file name fits.
                    .Coord_X = 5                    'Posición X o Columna de la forma
                    .Coord_Y = 5                    'Posición Y o Renglón de la forma
                    .Description = "Ruta Base de Datos:"    'Descripcion del campo
                    .Documentation = "Indica la ruta completa con el nombre de la base de datos utilizar."    'Documentación del campo
                    .FieldName = "DatabasePath"             'Nombre del campo
                    .FieldType = "TEXTO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = True                     'Determina si el campo es obligatorio
                    .Length = 1000                           'Longitud del campo
                    .Letter = ""                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 00                          'Indice del tabulador
                    .Width = 300
                End With
                fields.Add(field)
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5                    'Posición X o Columna de la forma
                    .Coord_Y = 25                    'Posición Y o Renglón de la forma
                    .Description = "Serie Default"    'Descripcion del campo
                    .Documentation = "Indica la serie que debe utilizar esta interfaz."    'Documentación del campo
                    ' Keep this FieldName spelled exactly as it is. It is the field's name in the
                    ' template, not the label text.
                    .FieldName = "DefaulSerie"             'Nombre del campo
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
                    .Description = "Ultimo folio"    'Descripcion del campo
                    .Documentation = "Indica el ultimo folio importado por la interfaz."    'Documentación del campo
                    .FieldName = "LastFolio"             'Nombre del campo
                    .FieldType = "NUMERO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = True                     'Determina si el campo es obligatorio
                    .Length = 50                           'Longitud del campo
                    ' In this template only the numeric fields get a macro letter (A, B, C). The
                    ' text fields leave Letter empty.
                    .Letter = "A"                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 10                          'Indice del tabulador
                End With
                fields.Add(field)
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5                    'Posición X o Columna de la forma
                    .Coord_Y = 65                    'Posición Y o Renglón de la forma
                    .Description = "Tipo Interfaz:"    'Descripcion del campo
                    ' The documentation lists modes 1 and 2. Nothing in this class checks the
                    ' stored value against that list.
                    .Documentation = "Indica el tipo de importacion que debe ejecutar la interfaz. (1 - Base de datos tipo brarara, 2 - Base de datos tipo Rio)"    'Documentación del campo
                    .FieldName = "BrararaMode"             'Nombre del campo
                    .FieldType = "NUMERO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = True                     'Determina si el campo es obligatorio
                    .Length = 50                           'Longitud del campo
                    .Letter = "B"                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 15                          'Indice del tabulador
                End With
                fields.Add(field)
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5                    'Posición X o Columna de la forma
                    .Coord_Y = 85                    'Posición Y o Renglón de la forma
                    .Description = "Id Empresa:"    'Descripcion del campo
                    .Documentation = "Indica el Id de la empresa que esta interfaz va a importar."    'Documentación del campo
                    .FieldName = "IdEmpresa"             'Nombre del campo
                    .FieldType = "NUMERO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = True                     'Determina si el campo es obligatorio
                    .Length = 50                           'Longitud del campo
                    .Letter = "C"                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 20                          'Indice del tabulador
                End With
                fields.Add(field)
                Return fields
            Catch ex As Exception
                ' Any failure is rethrown as a new Exception whose message starts with the class
                ' and method name. Only the text is carried; the original exception is not
                ' attached.
                Dim Message As String = String.Format("CLS_InterfazBrararaBAL.GetFieldCollection: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Wraps the field template in a book named BookName under the given assembly name.
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try
                Dim strComment As String = "Book para almacenar la configuración de la interfaz con Base de datos Access de Brarara"
                Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                Dim tpl As New CoreFoundation.eBook.BusinessLayer.CLS_Template

                With BookInfo
                    ' A new book starts its folio counter at 1.
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' This needs a logged-in user in gUsuario. A failure here ends in the Catch
                    ' below, with the same message wrapping.
                    .LastUser = gUsuario.Login
                    .Name = BookName
                    .Description = "Interfaz Brarara"
                    .Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.ACTIVO
                End With

                With tpl
                    .Description = BookName
                    .Fields = GetFieldCollectionStructure()
                End With

                Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, strComment, tpl)
            Catch ex As Exception
                Dim Message As String = String.Format("CLS_InterfazBrararaBAL.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function


        ''' <summary>
        ''' Creates a new DAO on each call and returns its document id unchanged.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Dim InterfaseBrararaDAO As New CLS_InterfaseBrararaDAO
            Return InterfaseBrararaDAO.GetDocumentId()
        End Function
    End Class
End Namespace
