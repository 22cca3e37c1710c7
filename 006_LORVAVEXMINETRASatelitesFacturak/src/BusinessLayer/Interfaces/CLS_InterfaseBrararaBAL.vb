' Describes the Brarara interface's configuration as an eBook book definition and passes through
' the interface's document id. GetBookStructure calls GetFieldCollectionStructure for the
' five-field layout, puts it in a template described by BookName, and pairs that template with
' book info named by the same constant to build a CLS_BookStructure for the caller's assembly
' name. The two shared builders create fresh objects on each call. Any failure inside them is
' written to the console and rethrown as a new exception whose message carries a method prefix.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Namespace BusinessLayer.Interfaces
''' <summary>
''' Holds the layout of the configuration book for the Brarara interface and reads the document id
''' through its DAO. It keeps no state between calls.
''' </summary>
Public Class CLS_InterfaseBrararaBAL
    ''' <summary>
    ''' Serves as both the book info Name and the template Description in GetBookStructure, so
    ''' changing it renames both together.
    ''' </summary>
    Public Const BookName As String = "InterfaseBrararaCfg"


    ''' <summary>
    ''' Builds five fields in Add order. They are stacked at X 5, with Y rising by 20 (5 to 85) and
    ''' TabIndex rising by 5 (0 to 20), so a sixth field that follows the pattern would take Y 105
    ''' and TabIndex 25. Each NUMERO field gets the next letter in sequence (A, B, C), and each
    ''' TEXTO field gets an empty letter.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Try

            Dim p_FieldCollection As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection()
            Dim p_Field As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 5
            p_Field.Description = "Ruta Base de Datos:"
            p_Field.Documentation = "Indica la ruta completa con el nombre de la base de datos utilizar."
            p_Field.FieldName = "DatabasePath"
            p_Field.FieldType = "TEXTO"
            p_Field.isMandatory = True
            ' DatabasePath is the only field here with length 1000 and an explicit Width; the
            ' other four leave Width unset.
            p_Field.Length = 1000
            p_Field.Letter = ""
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 0
            p_Field.Width = 300
            p_FieldCollection.Add(p_Field)

            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 25
            p_Field.Description = "Serie Default"
            p_Field.Documentation = "Indica la serie que debe utilizar esta interfaz."
            p_Field.FieldName = "DefaulSerie"
            p_Field.FieldType = "TEXTO"
            p_Field.isMandatory = True
            p_Field.Length = 50
            p_Field.Letter = ""
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 5
            p_FieldCollection.Add(p_Field)

            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 45
            p_Field.Description = "Ultimo folio"
            p_Field.Documentation = "Indica el ultimo folio importado por la interfaz."
            p_Field.FieldName = "LastFolio"
            p_Field.FieldType = "NUMERO"
            p_Field.isMandatory = True
            p_Field.Length = 50
            p_Field.Letter = "A"
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 10
            p_FieldCollection.Add(p_Field)

            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 65
            p_Field.Description = "Tipo Interfaz:"
            ' The documentation lists modes 1 and 2, but the field is only a NUMERO entry here,
            ' and nothing in this method limits its value.
            p_Field.Documentation = "Indica el tipo de importacion que debe ejecutar la interfaz. (1 - Base de datos tipo brarara, 2 - Base de datos tipo Rio)"
            p_Field.FieldName = "BrararaMode"
            p_Field.FieldType = "NUMERO"
            p_Field.isMandatory = True
            p_Field.Length = 50
            p_Field.Letter = "B"
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 15
            p_FieldCollection.Add(p_Field)

            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 85
            p_Field.Description = "Id Empresa:"
            p_Field.Documentation = "Indica el Id de la empresa que esta interfaz va a importar."
            p_Field.FieldName = "IdEmpresa"
            p_Field.FieldType = "NUMERO"
            p_Field.isMandatory = True
            p_Field.Length = 50
            p_Field.Letter = "C"
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 20
            p_FieldCollection.Add(p_Field)

            Return p_FieldCollection

        Catch ex As System.Exception
            ' The new exception holds only the prefixed text, so the caller gets the original
            ' message but not the original exception object or its stack trace.
            Dim msg As String = String.Format("CLS_InterfazBrararaBAL.GetFieldCollection: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New System.Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Assembles the book from three parts: book info built here, a template whose fields come from
    ''' GetFieldCollectionStructure, and the description text. A failure in the field builder
    ''' arrives here already prefixed and is prefixed a second time.
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Try
            ' create the information of the book
            Dim p_Description As String = "Book para almacenar la configuración de la interfaz con Base de datos Access de Brarara"
            Dim p_BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            ' Actual and initial folio both start at 1 for a newly described book.
            p_BookInfo.ActualFolio = 1
            p_BookInfo.InitialFolio = 1
            ' Reads the login from the global gUsuario, so a user must be set before this is
            ' called.
            p_BookInfo.LastUser = gUsuario.Login
            p_BookInfo.Name = BookName
            p_BookInfo.Description = "Interfaz Brarara"
            p_BookInfo.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Activo

            ' Create its template
            Dim p_Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template
            p_Template.Description = BookName
            p_Template.Fields = GetFieldCollectionStructure()

            ' create the book
            Dim p_book As New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure( _
                                                AssemblyName, _
                                                p_BookInfo, _
                                                p_Description, _
                                                p_Template)

            ' return the book
            Return p_book
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_InterfazBrararaBAL.GetBookStructure: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New System.Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Creates a new DAO on every call and returns its result unchanged; there is no Try here, so
    ''' DAO errors reach the caller as they are.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Dim _dao As New CLS_InterfaseBrararaDAO
        Return _dao.GetDocumentId
    End Function
End Class
End Namespace
