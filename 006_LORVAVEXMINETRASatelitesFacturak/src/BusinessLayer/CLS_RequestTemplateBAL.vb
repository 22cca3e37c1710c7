' Defines the eBook book that holds request-template records, and the operations on it.
' GetBookStructure joins book metadata with the field template from GetFieldCollectionStructure
' into a CLS_BookStructure under BookName and TemplateVersion. GetRequestTable reads back the
' header rows that are still pending, and Save appends one header row. All three reach the book
' through the same BookName constant, and the column names Save writes must match the FieldName
' values declared in the template. When a method here catches an error, it prints the message to
' the console and then rethrows it prefixed with the class and method name.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace BusinessLayer

    Public Class CLS_RequestTemplateBAL

        ''' <summary>
        ''' Shared key of the book: GetRequestTable, Save and GetBookStructure all address the book
        ''' by this name, so changing it moves every operation to a different book.
        ''' </summary>
        Public Const BookName As String = "eFact_RequestTemplates"
        ''' <summary>
        ''' Stamped on the template built in GetBookStructure.
        ''' </summary>
        Public Const TemplateVersion As String = "3.6.6.8"


        ''' <summary>
        ''' Returns the book's header table filtered to rows with a positive Num_Doc and Status 0.
        ''' The status field's documentation defines 0 as pending, so a row with Status 1 (finished)
        ''' or with Num_Doc 0 is left out.
        ''' </summary>
        Public Function GetRequestTable() As DataTable
            Dim dtReturn As DataTable

            Try
                ' The filter text goes to CLS_BookDataset unchanged, so the column names in it
                ' must exist in the book's header table.
                Dim CLSBookDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(BookName, "Num_Doc > 0 and Status = 0")

                dtReturn = CLSBookDataSet.HeaderTable

            Catch ex As Exception
                Dim ExceptionInfo As String = String.Format("CLS_RequestTemplateBAL.GetRequestTable: {0}", ex.Message)
                Console.WriteLine(ExceptionInfo)
                ' The new exception carries only the prefixed message text; the original exception
                ' is not attached to it.
                Throw New Exception(ExceptionInfo)
            End Try

            Return dtReturn
        End Function

        ''' <summary>
        ''' Appends one new header row built from RequestTemplate and saves it through
        ''' CLS_Book_Document. If the book is not found (Nothing or Id 0), or the document has no
        ''' header table, nothing is written and no error is raised.
        ''' </summary>
        Public Function Save(ByVal RequestTemplate As EntityObjects.CLS_RequestTemplateInfo) As Integer
            Dim intReturn As Integer

            Dim oBookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            Dim oCLS_Book As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            oBookInfo = oCLS_Book.GetBook(BookName)

            Dim oRow As DataRow
            If oBookInfo IsNot Nothing AndAlso oBookInfo.Id > 0 Then
                Dim oCLS_Book_Document As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(oBookInfo)
                If oCLS_Book_Document.dtEnc IsNot Nothing Then
                    ' NewRow gives a detached row with the header table's schema; it joins the
                    ' table only at Rows.Add below.
                    oRow = oCLS_Book_Document.dtEnc.NewRow

                    ' The entity property idOperacion feeds the column idOperation. Each column
                    ' name here must match a FieldName from GetFieldCollectionStructure, or the
                    ' Item assignment throws.
                    oRow.Item("idOperation") = RequestTemplate.idOperacion
                    oRow.Item("idRequest") = RequestTemplate.idRequest
                    oRow.Item("name") = RequestTemplate.name
                    oRow.Item("status") = RequestTemplate.status
                    oRow.Item("type") = RequestTemplate.type

                    oCLS_Book_Document.dtEnc.Rows.Add(oRow)
                    ' Nothing in this method catches errors, so a failure while saving reaches the
                    ' caller unchanged.
                    oCLS_Book_Document.Save()
                End If
            End If

            Return intReturn
        End Function

        ''' <summary>
        ''' Shared builder of the five header fields in section "E": idOperation, status, name, type
        ''' and idRequest. Four of them sit at X 5 with Y stepping by 20 from 5 to 65, and idRequest
        ''' is placed apart at X 305, Y 85. TabIndex runs 0, 10, 15, 20, 25, so the tab order
        ''' follows that listing order.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim oFieldCollection As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Try

                oFieldCollection = New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
                Dim oField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                'Line 1
                oField.Coord_X = 5
                oField.Coord_Y = 5
                oField.Description = "Id Operacion :"
                oField.Documentation = "Id de la transacción que regresa el servicio de soporte."
                oField.FieldName = "idOperation"
                oField.FieldType = "NUMERO"
                oField.isMandatory = False
                ' idOperation is the only hidden field and it is optional; its documentation says
                ' the value comes back from the support service.
                oField.Hide = True
                oField.Length = 50
                oField.Letter = "A"
                oField.Read_Only = False
                oField.SectionType = CType("E", Char)
                oField.TabIndex = 0

                oFieldCollection.Add(oField)

                ' Each field gets a new instance, so every Add receives its own object instead of
                ' one shared object that is edited again.
                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields


                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "Estatus :"
                ' The documented values, 0 for pending and 1 for finished, are what the Status = 0
                ' filter in GetRequestTable relies on.
                oField.Documentation = "Estado en que se encuentra la solicitud. 0 = Pendiente, 1 = Terminado"
                oField.FieldName = "status"
                oField.FieldType = "NUMERO"
                oField.isMandatory = True
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = CType("E", Char)
                oField.TabIndex = 10
                oField.Width = 100
                oFieldCollection.Add(oField)


                'Line 2
                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                oField.Coord_X = 5
                oField.Coord_Y = 45
                oField.Description = "Nombre :"
                oField.Documentation = "Nombre del archivo que se guardó."
                oField.FieldName = "name"
                oField.FieldType = "TEXTO"
                oField.isMandatory = True
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = CType("E", Char)
                oField.TabIndex = 15
                oField.Width = 300
                oFieldCollection.Add(oField)


                'Line 3
                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                oField.Coord_X = 5
                oField.Coord_Y = 65
                oField.Description = "Tipo :"
                oField.Documentation = "Para indicar si es Operación o Regla de impresión"
                oField.FieldName = "type"
                oField.FieldType = "TEXTO"
                oField.isMandatory = True
                oField.Length = 100
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = CType("E", Char)
                oField.TabIndex = 20
                oFieldCollection.Add(oField)


                'Line 4
                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                oField.Coord_X = 305
                oField.Coord_Y = 85
                oField.Description = "id Solicitud :"
                oField.Documentation = "Id de la solicitud generada por el servicio."
                oField.FieldName = "idRequest"
                oField.FieldType = "NUMERO"
                oField.isMandatory = False
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = CType("E", Char)
                oField.TabIndex = 25
                oField.Width = 100
                oFieldCollection.Add(oField)

            Catch ex As Exception
                Dim ExceptionInfo As String = String.Format("CLS_RequestTemplateBAL.GetFieldCollection: {0}", ex.Message)
                Console.WriteLine(ExceptionInfo)
                Throw New Exception(ExceptionInfo)
            End Try

            Return oFieldCollection
        End Function

        ' Es la estructura del Libro requerida para este módulo de eBook para posteriormente llevarlo a la etapa de migración.
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Dim oBookStructure As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure

            Try
                Dim strScroll As String = "Book para almacenar la información de las solicitudes de cambio de plantilla."

                ' Folios start at 1. LastUser is the login of the global gUsuario at call time; if
                ' that object is Nothing, the access throws and the error is rethrown with the
                ' GetBookStructure prefix.
                Dim oBookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                oBookInfo.ActualFolio = 1
                oBookInfo.InitialFolio = 1
                oBookInfo.LastUser = PROCNASA.GLOBAL.gUsuario.Login

                oBookInfo.Name = BookName
                oBookInfo.Description = "Request Templates"
                oBookInfo.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Activo

                Dim oTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template
                oTemplate.Description = BookName
                ' The template takes its fields from the shared builder, so the book structure and
                ' any direct caller of GetFieldCollectionStructure see the same layout.
                oTemplate.Fields = GetFieldCollectionStructure()
                oTemplate.Version = TemplateVersion

                oBookStructure = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, oBookInfo, strScroll, oTemplate)


            Catch ex As Exception
                Dim ExceptionInfo As String = String.Format("CLS_RequestTemplateBAL.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(ExceptionInfo)
                Throw New Exception(ExceptionInfo)
            End Try

            Return oBookStructure
        End Function


    End Class

End Namespace
