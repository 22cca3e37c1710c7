' Defines the eBook book that stores template change requests. GetBookStructure builds it from a
' five-field template, Save appends one request row to it, and GetRequestTable reads back the
' header rows that match a fixed filter. GetBookStructure gets its fields from the shared
' GetFieldCollectionStructure. The field names declared there (idOperation, status, name, type,
' idRequest) are the same column names Save writes, so renaming one side alone breaks the other.
' All three members find the book through the BookName constant, so changing that constant moves
' them to a different book together.
Namespace BusinessLayer
''' <summary>
''' Esta clase permite manipular las operaciones de la solicitud de cambio de plantilla.
''' </summary>
Public Class CLS_RequestTemplateBAL

    ''' <summary>
    ''' Nombre del eLibro.
    ''' </summary>
    Public Const BookName As String = "eFact_RequestTemplates"

    ''' <summary>
    ''' Versión de la plantilla.
    ''' </summary>
    Public Const TemplateVersion As String = "3.6.6.8"

    ''' <summary>
    ''' Obtiene la tabla byt la cual pueden ser recuperadas las solicitudes de cambio de plantilla.
    ''' </summary>
    Public Function GetRequestTable() As DataTable
        Try
            ' The dataset is loaded with BookName and a filter string that keeps only rows where
            ' Num_Doc is above 0 and Status equals 0.
            Dim blBookDs As New Lorvavex.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(BookName, "Num_Doc > 0 and Status = 0")
            Return blBookDs.HeaderTable
        Catch ex As Exception
            Dim sMessage As String
            ' The message is prefixed with the class and method name, printed to the console, and
            ' rethrown as a plain Exception. Callers that catch a specific exception type will no
            ' longer see the original type.
            sMessage = String.Format("CLS_RequestTemplateBAL.GetRequestTable: {0}", ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try
    End Function

    ''' <summary>
    ''' Guarda un registro de solicitud de template.
    ''' </summary>
    Public Function Save(ByVal RequestTemplate As EntityObjects.CLS_RequestTemplateInfo) As Integer
        Dim i As Integer
        Dim blBook As New Lorvavex.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
        Dim blInfo As Lorvavex.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo

        ' GetBook resolves the book by name, so the book must already exist under BookName before
        ' any request can be stored.
        blInfo = blBook.GetBook(BookName)
        ' If the book is not found or has no positive Id, nothing is written and no exception is
        ' raised.
        If Not blInfo Is Nothing AndAlso blInfo.Id > 0 Then
            ' The document object is built from the found book info and exposes dtEnc, the table
            ' the new request row goes into.
            Dim blBookDoc As New Lorvavex.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(blInfo)
            ' If dtEnc is Nothing, the request is also skipped without an error.
            If Not blBookDoc.dtEnc Is Nothing Then
                Dim normal As DataRow
                ' NewRow gives a row with dtEnc's schema. Each column name assigned below must
                ' exist in that table, or the DataRow indexer throws. The entity's idOperacion
                ' property feeds the idOperation column.
                normal = blBookDoc.dtEnc.NewRow
                normal("idOperation") = RequestTemplate.idOperacion
                normal("idRequest") = RequestTemplate.idRequest
                normal("name") = RequestTemplate.name
                normal("status") = RequestTemplate.status
                normal("type") = RequestTemplate.type
                ' Adding the row changes only the in-memory table. The document's Save call that
                ' follows is the step that persists it, so the two must stay in this order.
                blBookDoc.dtEnc.Rows.Add(normal)
                blBookDoc.Save()
            End If
        End If
        Return i
    End Function

    ''' <summary>
    ''' Obtiene la estructura de los campos de la solicitud de cambio de plantilla.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As Lorvavex.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Try
            ' Lays out five header fields. Four sit at X = 5 with Y = 5, 25, 45 and 65, and the
            ' fifth is at X = 305, Y = 85. TabIndex values are 0, 10, 15, 20 and 25, so a field
            ' inserted between two others needs a free tab value and Y position.
            Dim blFields As New Lorvavex.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection()
            Dim blField As New Lorvavex.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            With blField
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Id Operacion :"
                .Documentation = "Id de la transacción que regresa el servicio de soporte."
                .FieldName = "idOperation"
                .FieldType = "NUMERO"
                .isMandatory = False
                ' idOperation is the only field here that is hidden and the only one with a
                ' non-empty Letter. It is also optional, as is idRequest.
                .Hide = True
                .Length = 50
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 0
            End With
            blFields.Add(blField)
            blField = New Lorvavex.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            With blField
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Estatus :"
                ' status is mandatory and numeric. Its documentation fixes 0 as pending and 1 as
                ' finished.
                .Documentation = "Estado en que se encuentra la solicitud. 0 = Pendiente, 1 = Terminado"
                .FieldName = "status"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
                .Width = 100
            End With
            blFields.Add(blField)
            blField = New Lorvavex.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            With blField
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Nombre :"
                .Documentation = "Nombre del archivo que se guardó."
                .FieldName = "name"
                ' name is the one text field besides type. It is the widest field at 300.
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
                .Width = 300
            End With
            blFields.Add(blField)
            blField = New Lorvavex.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            With blField
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Tipo :"
                .Documentation = "Para indicar si es Operación o Regla de impresión"
                .FieldName = "type"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 20
            End With
            blFields.Add(blField)
            blField = New Lorvavex.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            With blField
                ' idRequest is the only field shifted right to X = 305, on the lowest row at Y =
                ' 85.
                .Coord_X = 305
                .Coord_Y = 85
                .Description = "id Solicitud :"
                .Documentation = "Id de la solicitud generada por el servicio."
                .FieldName = "idRequest"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 25
                .Width = 100
            End With
            blFields.Add(blField)

            Return blFields
        Catch ex As Exception
            Dim sMessage As String
            ' The logged prefix reads GetFieldCollection rather than the full method name, so
            ' search for that text when tracing this error.
            sMessage = String.Format("CLS_RequestTemplateBAL.GetFieldCollection: {0}", ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try
    End Function

    ''' <summary>
    ''' Obtiene la estructura del libro y de la plantilla que se utiliza para almacenar las solicitudes de cambio de plantilla.
    ''' </summary>
    Public Function GetBookStructure(AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Try
            Dim Description As String
            Description = "Book para almacenar la información de las solicitudes de cambio de plantilla."
            ' A new book starts with both folios at 1 and status 0. LastUser is read from the
            ' global gUsuario's Login at call time, and any failure there is caught below like
            ' other errors.
            Dim Info As New Lorvavex.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo()
            Dim Template As Lorvavex.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template
            With Info
                .ActualFolio = 1
                .InitialFolio = 1
                .LastUser = Lorvavex.PROCNASA.GLOBAL.gUsuario.Login
                .Name = BookName
                ' The book info gets the short text "Request Templates", while the longer Spanish
                ' Description is passed separately to CLS_BookStructure.
                .Description = "Request Templates"
                .Status = 0
            End With
            ' The template is named after the book and versioned with TemplateVersion. Its fields
            ' come from the same shared builder callers can use directly.
            Template = New CoreFoundation.eBook.BusinessLayer.CLS_Template()
            With Template
                .Description = BookName
                .Fields = GetFieldCollectionStructure()
                .Version = TemplateVersion
            End With
            ' AssemblyName is passed through unchanged to the structure.
            Return New Lorvavex.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, Info, Description, Template)
        Catch ex As Exception
            Dim sMessage As String
            sMessage = String.Format("CLS_RequestTemplateBAL.GetBookStructure: {0}", ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try
    End Function
End Class
End Namespace
