' Defines the eBook book that stores Wellario addenda data: a template of nine fields and the book
' record that holds it. GetBookStructure fills the book info, calls GetFieldCollectionStructure
' for the fields, and passes both with the caller's assembly name to a new CLS_BookStructure. Each
' method writes any failure to the console and rethrows it as a new Exception carrying only the
' message, prefixed with a class and method label. An error in the field list therefore reaches
' the caller wrapped twice.
Imports System.Data.SqlClient
Imports CFDLib.Entities
Imports CFDLib.Business
Imports System.Xml
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer.Addendas
Public Class CLS_AddendaWellarioBAL
    ''' <summary>
    ''' Serves as both the book's Name and its template's Description, so changing it changes both
    ''' together.
    ''' </summary>
    Public Const BookName = "eFact_AddendaWellario"
    Public Const AddendaTypeCode = "Wellario"

    Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
        Try
            Dim FieldCollection As New CLS_Template_Field_Collection
            Dim field As CLS_Template_Fields

            ' The two id fields are hidden, optional and at tab index 0. They are the same
            ' OperacionId and OperacionBookId pair that the Comex book defines.
            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 5
            field.Description = "Id Operacion"
            field.Documentation = "En este campo se guarda el id de la prefactura a la cual está ligada esta."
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

            ' This hidden field shares position X 5, Y 25 with the Version field below, and only
            ' Version is displayed there.
            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 25
            field.Description = "Id BookOperacion"
            field.Documentation = "En este campo se guarda el id de la prefactura a la cual está ligada esta."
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

            ' Version is read-only with a default of 1, so the user cannot edit it, and a length
            ' of 4 bounds its text.
            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 25
            field.DefaultValue = "1"
            field.Description = "Versión utilizada"
            field.Documentation = "Versión del XML"
            field.FieldName = "Version"
            field.FieldType = "TEXTO"
            field.isMandatory = True
            field.Length = 4
            field.Letter = ""
            field.Read_Only = True
            field.SectionType = "E"
            field.TabIndex = 5
            field.Width = 170

            FieldCollection.Add(field)

            ' This field is read-only with a default of INVOICE, so the user always sees that
            ' value. A length of 100 leaves room for any of the codes named in the documentation.
            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 45
            field.DefaultValue = "INVOICE"
            field.Description = "Tipo Operacion"
            field.Documentation = "Se recibiran Notas de crédito/débito solo para servicios (se excluye materiales: PMT) FA = Factura Electrónica, NC = Nota de Crédito, ND = Nota de Débito"
            field.FieldName = "TipoOperacion"
            field.FieldType = "TEXTO"
            field.isMandatory = True
            field.Length = 100
            field.Letter = ""
            field.Read_Only = True
            field.SectionType = "E"
            field.TabIndex = 10
            field.Width = 170

            FieldCollection.Add(field)

            ' The editable fields continue down at X 5 in steps of 20 in Y, from 65 to 145. Their
            ' tab order rises by 5, from 15 to 35, in the same vertical order.
            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 65
            field.Description = "No. Pedido"
            field.Documentation = "Numero del Pedido que soporta la Factura"
            field.FieldName = "NoPedido"
            field.FieldType = "TEXTO"
            field.isMandatory = True
            field.Length = 100
            field.Letter = ""
            field.Read_Only = False
            field.SectionType = "E"
            field.TabIndex = 15
            field.Width = 170

            FieldCollection.Add(field)

            ' The two FECHA fields leave Width unset, unlike the text fields, which all use 170.
            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 85
            field.Description = "Fecha Pedido"
            field.Documentation = "Fecha en la cual se generó esta factura."
            field.FieldName = "FechaPedido"
            field.FieldType = "FECHA"
            field.isMandatory = True
            field.Length = 50
            field.Letter = ""
            field.Read_Only = False
            field.SectionType = "E"
            field.TabIndex = 20

            FieldCollection.Add(field)

            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 105
            field.Description = "Fecha Entrega"
            field.Documentation = "Fecha en la cual se entregará el Pedido."
            field.FieldName = "FechaEntrega"
            field.FieldType = "FECHA"
            field.isMandatory = True
            field.Length = 50
            field.Letter = ""
            field.Read_Only = False
            field.SectionType = "E"
            field.TabIndex = 25

            FieldCollection.Add(field)

            ' The two warehouse keys are mandatory free-text fields of up to 100 characters,
            ' entered one below the other.
            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 125
            field.Description = "Bodega Destino"
            field.Documentation = "Clave de la Bodega Destino"
            field.FieldName = "BodegaDestino"
            field.FieldType = "TEXTO"
            field.isMandatory = True
            field.Length = 100
            field.Letter = ""
            field.Read_Only = False
            field.SectionType = "E"
            field.TabIndex = 30
            field.Width = 170

            FieldCollection.Add(field)

            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 145
            field.Description = "Bodega Receptora"
            field.Documentation = "Clave de la Bodega Receptora"
            field.FieldName = "BodegaReceptora"
            field.FieldType = "TEXTO"
            field.isMandatory = True
            field.Length = 100
            field.Letter = ""
            field.Read_Only = False
            field.SectionType = "E"
            field.TabIndex = 35
            field.Width = 170

            FieldCollection.Add(field)

            Return FieldCollection
        Catch ex As Exception
            ' The label names GetFieldCollection rather than the full method name, and it is what
            ' callers see ahead of the original message.
            Dim ErrorInfo As String = String.Format("CLS_AddendaWellarioBAL.GetFieldCollection: {0}", ex.Message)
            Console.WriteLine(ErrorInfo)
            Throw New Exception(ErrorInfo)
        End Try
    End Function

    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try
            Dim ObjBook As CLS_BookInfo
            Dim ObjTemplate As CLS_Template
            Dim BookDescription As String = "Book para almacenar la información de la addenda de Wellario."

            ObjBook = New CLS_BookInfo
            ' A new book starts both its initial and its current folio at 1.
            ObjBook.ActualFolio = 1
            ObjBook.InitialFolio = 1
            ' The last user is read from the global logged-in user at build time. A current user
            ' must be set before this call, or this line throws and the catch below reports the
            ' error.
            ObjBook.LastUser = PROCNASA.GLOBAL.gUsuario.Login
            ObjBook.Name = BookName
            ObjBook.Description = "Addenda Wellario"
            ObjBook.Status = CLS_BookInfo.eStatus.Active

            ObjTemplate = New CLS_Template
            ObjTemplate.Description = BookName
            ' If the field list fails, its already-wrapped exception is wrapped again here with
            ' this method's prefix.
            ObjTemplate.Fields = GetFieldCollectionStructure()

            Return New CLS_BookStructure(AssemblyName, ObjBook, BookDescription, ObjTemplate)
        Catch ex As Exception
            Dim ErrorInfo As String = String.Format("CLS_AddendaWellarioBAL.GetBookStructure: {0}", ex.Message)
            Console.WriteLine(ErrorInfo)
            Throw New Exception(ErrorInfo)
        End Try
    End Function

End Class
End Namespace
