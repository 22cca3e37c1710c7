' Describes the eBook that stores the AdminPaq interface settings, and exposes a document id read
' from the AdminPaq data layer. GetFieldCollectionStructure builds the five-field template, and
' GetBookStructure wraps it with a book header and the caller's assembly name. Both shared
' builders print errors to the console and rethrow them with a prefix. GetDocumentId is an
' instance method that delegates to a new CLS_DBFContpaqAdminPaq on each call.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.PROCNASA.[GLOBAL]

Namespace BusinessLayer.Interfaces

#Region "Interfaz AdminPaq"
Public Class CLS_InterfazAdminPaqBAL

    ''' <summary>
    ''' This is used as both the book Name and the template Description.
    ''' </summary>
    Public Const BookName As String = "AdminPaqDBFCfg"
    ''' <summary>
    ''' A new collection is built on every call, so callers may change it without affecting later
    ''' calls.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
        Try
            Dim nFields As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
            Dim nField As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

            nField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With nField
                ' Fields sit at Coord_X 5, and Coord_Y rises by 20 per field (5, 25, 45, 65, 85).
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Directorio Admin Paq"
                .Documentation = "Establece el Directorio Admin Paq utilizar para la interfaz."
                .FieldName = "dirAdminPaq"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 0
                ' Width 500 is wider than the 300 used by the payment fields. idSucursal sets no
                ' Width.
                .Width = 500
            End With
            nFields.Add(nField)
            nField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With nField
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "IdSucursal"
                .Documentation = "Establece el id de la sucursal a utilizar para la interfaz."
                .FieldName = "idSucursal"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 50
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"
                ' This field shares TabIndex 0 and Letter "A" with the directory field. The other
                ' fields follow at 10, 15 and 20.
                .TabIndex = 0
            End With
            nFields.Add(nField)
            nField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With nField
                .Coord_X = 5
                .Coord_Y = 45
                ' The three payment fields carry text defaults: "30 Dias", "Pago en una sola
                ' exhibición" and "Efectivo". All five fields are mandatory.
                .DefaultValue = "30 Dias"
                .Description = "Condiciones Pago"
                .Documentation = "Establece las condiciones de pago otorgadas para este cliente."
                .FieldName = "CondicPago"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
                .Width = 300
            End With
            nFields.Add(nField)
            nField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With nField
                .Coord_X = 5
                .Coord_Y = 65
                .DefaultValue = "Pago en una sola exhibición"
                .Description = "Forma de Pago"
                .Documentation = "Establece la forma en la cual se realizará el pago de esta factura."
                .FieldName = "FormaPago"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
                .Width = 300
            End With
            nFields.Add(nField)

            nField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With nField
                .Coord_X = 5
                .Coord_Y = 85
                .DefaultValue = "Efectivo"
                .Description = "Metodo de Pago"
                .Documentation = "Establece el método de pago que se utilizará para pagar esta factura."
                .FieldName = "MetodoPago"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 20
                .Width = 300
            End With
            nFields.Add(nField)
            Return nFields
        Catch ex As System.Exception
            Dim strMessage = $"CLS_InterfazAdminPaqBAL.GetFieldCollection: {ex.Message}"

            Console.WriteLine(strMessage)
            Throw New System.Exception(strMessage)
        End Try
    End Function
    ''' <summary>
    ''' The functionality description string is passed as the third argument. Unlike the beta
    ''' configuration book, no Version or IsForModule is set.
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Try
            Dim nTemplate As CoreFoundation.eBook.BusinessLayer.CLS_Template
            Dim strBookFunctionalityDescription As String = "Book para almacenar la configuración de la interfaz con AdminPaq DBFs"
            Dim BookInfo = New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            With BookInfo
                .ActualFolio = 1
                .InitialFolio = 1
                ' LastUser comes from the global gUsuario, so a user must be logged in before this
                ' is called.
                .LastUser = gUsuario.Login
                .Name = BookName
                .Description = "Interfaz Admin Paq"
                .Status = eBook.EntityObjects.CLS_BookInfo.eStatus.Activo
            End With

            nTemplate = New CoreFoundation.eBook.BusinessLayer.CLS_Template
            With nTemplate
                .Description = BookName
                ' The fields come from GetFieldCollectionStructure, so changes to the field layout
                ' belong there.
                .Fields = CLS_InterfazAdminPaqBAL.GetFieldCollectionStructure
            End With

            Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, strBookFunctionalityDescription, nTemplate)
        Catch ex As System.Exception
            Dim strMessage As String = $"CLS_InterfazAdminPaqBAL.GetBookStructure: {ex.Message}"

            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function
    ''' <summary>
    ''' This is not shared, unlike the builders above. A new DAO is created on every call, and its
    ''' result is returned unchanged.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Dim nDAOInterfazAP = New CLS_DBFContpaqAdminPaq
        Return nDAOInterfazAP.GetDocumentId
    End Function
End Class
#End Region
End Namespace
