' Business logic for delivery-address records kept in an eBook book registered under BookName.
' Lookups go through a new CLS_DeliveryDAO on each call. GetBookStructure combines the book's
' metadata with a template built by GetFieldCollectionStructure and stamped with TemplateVersion,
' and returns the result as a CLS_BookStructure. VerifyClientHelpInFieldDelivery and
' GetDeliveryHelpConfiguration both read the book registered under BookName. The first links the
' client help to the template's RFC field. The second finds or creates a help entry that lists the
' book's Clave and NombreSucursal values.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer
    Public Class CLS_DeliveryBAL
        ''' <summary>
        ''' Key used by every GetBook lookup in this class. It is also the name of the book and the
        ''' description of its template in GetBookStructure, so renaming it breaks lookups of books
        ''' created under the old name.
        ''' </summary>
        Public Const BookName As String = "efact_DeliveryInfo"
        ''' <summary>
        ''' Stamped on the template built in GetBookStructure.
        ''' </summary>
        Public Const TemplateVersion As String = "3.6.6.8"

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Loads a single delivery record by numeric id through the data layer.
        ''' </summary>
        Public Function GetDeliveryInfo(ByVal Id As Integer) As CLS_DeliveryInfo
            Dim DeliveryDAO As New CLS_DeliveryDAO
            Return DeliveryDAO.GetEntityObject(Id)
        End Function

        ''' <summary>
        ''' Looks up a record by the RFC and Clave pair, which are the first two mandatory fields in
        ''' the template.
        ''' </summary>
        Public Function GetDeliveryInfo(ByVal RFC As String, ByVal Clave As String) As CLS_DeliveryInfo
            Dim DeliveryDAO As New CLS_DeliveryDAO
            Return DeliveryDAO.GetEntityObject(RFC, Clave)
        End Function

        ''' <summary>
        ''' Passes the given entity to the data layer as the search filter. Which of its properties
        ''' act as criteria depends on CLS_DeliveryDAO.FindBy.
        ''' </summary>
        Public Function FindBy(ByVal DeliveryInfo As CLS_DeliveryInfo) As List(Of CLS_DeliveryInfo)
            Dim DeliveryDAO As New CLS_DeliveryDAO
            Return DeliveryDAO.FindBy(DeliveryInfo)
        End Function

        ''' <summary>
        ''' Gets or creates the client help id, then finds the RFC field in section "E" of this
        ''' book's template. It sets that field's HelpId and saves it. When no field matches,
        ''' nothing is saved, but the help returned by GetOrCreateHelp is still obtained first.
        ''' </summary>
        Public Sub VerifyClientHelpInFieldDelivery()
            Try
                Dim ayudaId As Integer = CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client.GetOrCreateHelp()
                Dim bookBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim book As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = bookBAL.GetBook(BookName)

                Dim field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .FieldName = "RFC"
                    .SectionType = "E"c
                    .TemplateId = book.TemplateId
                End With
                ' The filter matches on FieldName, SectionType and TemplateId. Only the first
                ' returned match is updated.
                Dim fields As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(field)

                If Not fields Is Nothing AndAlso fields.Count > 0 Then
                    field = fields(0)
                    field.HelpId = ayudaId
                    field.Save()
                End If
            Catch ex As Exception
                ' Errors reach the caller as the same exception object.
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Builds a new collection of eleven text fields, all in section "E". Every field sits at X
        ''' = 5, and Y rises by 20 from 5 to 205. TabIndex rises by 4 from 0 to 40. For example, the
        ''' fourth field, Calle, gets Y = 65 and TabIndex = 12. Only RFC, Clave and NombreSucursal
        ''' are mandatory.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Try
                Dim collection As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
                Dim field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    ' BaseField numbers 1 to 3 are set only on the three mandatory fields. The
                    ' others keep the default value.
                    .BaseField = 1
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "RFC"
                    .Documentation = "En este campo se guarda el RFC de cliente de esta direccion de entrega de mercancia"
                    .FieldName = "RFC"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 30
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 0
                End With
                collection.Add(field)

                ' A new instance is needed before each With block. Reusing the old one would add
                ' the same object to the collection again and overwrite the fields already added.
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .BaseField = 2
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Clave"
                    .Documentation = "En este campo se guarda la clave de esta información de entrega de mercancia."
                    .FieldName = "Clave"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4
                End With
                collection.Add(field)

                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .BaseField = 3
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Nombre Sucursal"
                    .Documentation = "En este campo se guarda el nombre de la sucursal de entrega."
                    .FieldName = "NombreSucursal"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 70
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 8
                    ' NombreSucursal is the only field given an explicit Width.
                    .Width = 300
                End With
                collection.Add(field)

                ' The optional address fields start here and follow the same layout pattern.
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Calle"
                    .Documentation = "En este campo se guarda la calle de la dirección de entrega."
                    .FieldName = "Calle"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 12
                End With
                collection.Add(field)

                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "No. Exterior"
                    .Documentation = "En este campo se guarda el numero exterior de la dirección de entrega."
                    .FieldName = "NumeroExterior"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 16
                End With
                collection.Add(field)

                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "No. Interior"
                    .Documentation = "En este campo se guarda el numero interior de la dirección de entrega."
                    .FieldName = "NumeroInterior"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 20
                End With
                collection.Add(field)

                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Colonia"
                    .Documentation = "En este campo se guarda la colonia de la dirección de entrega."
                    .FieldName = "Colonia"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 24
                End With
                collection.Add(field)

                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "Codigo Postal"
                    .Documentation = "En este campo se guarda el codigo postal de la dirección de entrega."
                    .FieldName = "CodigoPostal"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    ' The postal code allows the shortest length of all the fields, 10.
                    .Length = 10
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 28
                End With
                collection.Add(field)

                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = "Ciudad"
                    .Documentation = "En este campo se guarda la ciudad de la dirección de entrega."
                    .FieldName = "Ciudad"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 32
                End With
                collection.Add(field)

                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 185
                    .Description = "Estado"
                    .Documentation = "En este campo se guarda el estado de la dirección de entrega."
                    .FieldName = "Estado"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 36
                End With
                collection.Add(field)

                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 205
                    .Description = "Pais"
                    .Documentation = "En este campo se guarda el pais de la dirección de entrega."
                    .FieldName = "Pais"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 40
                End With
                collection.Add(field)
                Return collection
            Catch ex As Exception
                ' The console gets the message before it is rethrown. The new exception carries
                ' only the message text, with no inner exception.
                Dim msg As String = String.Format("CLS_DeliveryBAL.GetFieldCollection: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Assembles everything needed to register the delivery book. Both folios start at 1, the
        ''' status is Activo, and LastUser is the current global user's login. The template's field
        ''' list comes from GetFieldCollectionStructure.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try
                Dim DeliveryModuleDoc As String = "Book para almacenar la información de direcciones de entrega para los clientes."

                Dim bookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                With bookInfo
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' Reads the login from the global user object, so a user must be set before
                    ' this is called.
                    .LastUser = PROCNASA.GLOBAL.gUsuario.Login
                    .Name = BookName
                    .Description = "Direcciones de entrega"
                    .Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Activo
                End With

                Dim wTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template
                With wTemplate
                    ' The template description is the book name, the same key the lookups
                    ' elsewhere in the class use.
                    .Description = BookName
                    .Fields = GetFieldCollectionStructure()
                    .Version = TemplateVersion
                End With

                ' The arguments are the assembly name, the book info, the book's documentation
                ' text and the template, in that order.
                Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, bookInfo, DeliveryModuleDoc, wTemplate)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_DeliveryBAL.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Returns the id of the delivery help entry. It searches for an entry by its fixed
        ''' description and creates one when none is found. If the book's Id is not positive, no
        ''' search happens and the Integer default of 0 is returned.
        ''' </summary>
        Public Shared Function GetDeliveryHelpConfiguration() As Integer
            Try
                Dim book As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim bookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = book.GetBook(BookName)
                Dim helpBAL As Integer
                ' Only a book with an existing positive id has a header table to list from.
                If bookInfo.Id > 0 Then
                    Dim bal As New CoreFoundation.eBook.BusinessLayer.CLS_HELP
                    Dim filter As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
                    filter.Description = "AYUDA-ENTREGARMERCA"
                    ' Only the first entry with this description is used.
                    Dim helps As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = bal.FindBy(filter)
                    If Not helps Is Nothing AndAlso helps.Count > 0 Then
                        helpBAL = helps(0).Id
                    Else
                        ' The same filter object is reused, so the saved entry keeps the
                        ' "AYUDA-ENTREGARMERCA" description, and the FindBy above will return it
                        ' on later calls instead of creating a duplicate.
                        filter.Field1 = "Clave"
                        filter.Field2 = "NombreSucursal"
                        ' The code embeds the book id. For example, book Id 17 gives "AF4-17".
                        filter.Code = String.Format("AF4-{0}", bookInfo.Id.ToString)
                        filter.Header1 = "Clave"
                        filter.Header2 = "Sucursal"
                        ' The help lists rows from the book's header table, showing the Clave and
                        ' NombreSucursal columns under the headers Clave and Sucursal. Save
                        ' returns the new entry's id.
                        filter.TableName = bookInfo.HeaderTableName
                        helpBAL = bal.Save(filter)
                    End If
                End If
                ' The value is zero when the book was not found with a positive id.
                Return helpBAL
            Catch ex As Exception
                ' Errors reach the caller as the same exception object.
                Throw ex
            End Try
        End Function

    End Class
End Namespace
