' Defines the eBook book that stores Comex addenda data: a template of five fields and the book
' record that holds it. GetBookStructure fills the book info, calls GetFieldCollectionStructure
' for the template fields, and passes both with the caller's assembly name to a new
' CLS_BookStructure. Each method writes any failure to the console and rethrows it as a new
' Exception carrying only the message, prefixed with a class and method label.
Imports System.Data.SqlClient
Imports CFDLib.Entities
Imports CFDLib.Business
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer.Addendas
Public Class CLS_AddendaComexBAL
    ''' <summary>
    ''' Serves as both the book's Name and its template's Description, so changing it changes both
    ''' together.
    ''' </summary>
    Public Const BookName = "eFact_AddendaComex"
    Public Const AddendaTypeCode = "Comex"

    Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
        Try
            Dim FieldCollection As New CLS_Template_Field_Collection
            Dim field As CLS_Template_Fields

            ' The first two fields are hidden, optional and at tab index 0, placed apart at X 305.
            ' Their documentation says they hold the ids of the linked operation and of its book.
            field = New CLS_Template_Fields
            field.Coord_X = 305
            field.Coord_Y = 5
            field.Description = "Id Operacion"
            field.Documentation = "En este campo se guarda el id de la prefactura a la cual está ligada esta ."
            field.FieldName = "OperacionId"
            field.FieldType = "NUMERO"
            field.isMandatory = False
            field.Hide = True
            field.Length = 50
            field.Letter = "A"
            field.Read_Only = False
            field.SectionType = "E"
            field.TabIndex = 0

            FieldCollection.Add(field)

            field = New CLS_Template_Fields
            field.Coord_X = 305
            field.Coord_Y = 25
            field.Description = "Id Book Operacion"
            field.Documentation = "En este campo se guarda el id del book de la prefactura a la cual está ligada esta ."
            field.FieldName = "OperacionBookId"
            field.FieldType = "NUMERO"
            field.isMandatory = False
            field.Hide = True
            field.Length = 50
            field.Letter = "AA"
            field.Read_Only = False
            field.SectionType = "E"
            field.TabIndex = 0

            FieldCollection.Add(field)

            ' Visible fields stack at X 5 in steps of 20 in Y (5, 25, 45), and their tab order of
            ' 10, 15, 20 follows that vertical order.
            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 5
            field.Description = "Número Pedido"
            field.Documentation = "Número de Pedido a mandar para COMEX"
            field.FieldName = "nodepedido"
            field.FieldType = "NUMERO"
            field.isMandatory = True
            field.Length = 50
            field.Letter = "A"
            field.Read_Only = False
            field.SectionType = "E"
            field.TabIndex = 10
            field.Width = 100

            FieldCollection.Add(field)

            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 25
            field.DefaultValue = "MXN"
            field.Description = "Moneda"
            field.Documentation = "Identificador de la moneda.(MXN:Moneda Nacional, USD:Dólar Americano, CAD:Dólar Canadiense, EUR:Euro, CHE:Franco Suizo, GBP:Libra Esterlina)"
            field.FieldName = "moneda"
            field.FieldType = "TEXTO"
            field.isMandatory = True
            ' A length of 3 fits the three-letter codes listed in the documentation, such as the
            ' default MXN.
            field.Length = 3
            field.Letter = ""
            field.Read_Only = False
            field.SectionType = "E"
            field.TabIndex = 15
            field.Width = 300

            FieldCollection.Add(field)

            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 45
            ' The default of 1 is the value the documentation asks for with the peso, so it agrees
            ' with the MXN currency default.
            field.DefaultValue = "1"
            field.Description = "Tipo de Cambio"
            field.Documentation = "Paridad, valor de la moneda. En caso de ser peso mexicano poner valor 1"
            field.FieldName = "paridad"
            field.FieldType = "NUMERO"
            field.isMandatory = True
            field.Length = 100
            field.Letter = "B"
            field.Read_Only = False
            field.SectionType = "E"
            field.TabIndex = 20

            FieldCollection.Add(field)

            Return FieldCollection
        Catch ex As Exception
            ' Callers see only this prefixed message. The original exception object is not
            ' attached to the new one.
            Dim ErrorInfo As String = String.Format("CLS_AddendaComexBAL.GetFieldCollection: {0}", ex.Message)
            Console.WriteLine(ErrorInfo)
            Throw New Exception(ErrorInfo)
        End Try
    End Function

    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try
            Dim ObjBook As CLS_BookInfo
            Dim ObjTemplate As CLS_Template
            Dim BookDescription As String = "Book para almacenar la información de la addenda de Comex."

            ObjBook = New CLS_BookInfo
            ' A new book starts both its initial and its current folio at 1.
            ObjBook.ActualFolio = 1
            ObjBook.InitialFolio = 1
            ' The last user is read from the global logged-in user when the structure is built. A
            ' current user must therefore be set first, or this line throws and the catch below
            ' reports the error.
            ObjBook.LastUser = PROCNASA.GLOBAL.gUsuario.Login
            ObjBook.Name = BookName
            ObjBook.Description = "Addenda Comex"
            ObjBook.Status = CLS_BookInfo.eStatus.Active

            ObjTemplate = New CLS_Template
            ObjTemplate.Description = BookName
            ' If GetFieldCollectionStructure fails, its already-wrapped exception is wrapped again
            ' here with this method's prefix.
            ObjTemplate.Fields = GetFieldCollectionStructure()

            Return New CLS_BookStructure(AssemblyName, ObjBook, BookDescription, ObjTemplate)
        Catch ex As Exception
            Dim ErrorInfo As String = String.Format("CLS_AddendaComexBAL.GetBookStructure: {0}", ex.Message)
            Console.WriteLine(ErrorInfo)
            Throw New Exception(ErrorInfo)
        End Try
    End Function


End Class
End Namespace
