' Defines the configuration book for an external interface. GetFieldCollectionStructure lists five
' fields. GetBookStructure wraps them with a book header into a CLS_BookStructure. GetDocumentId
' asks a data-layer object for a document Id. Both Shared builders work only in memory. Because
' GetBookStructure calls GetFieldCollectionStructure, a failure there reaches the caller wrapped
' twice, with both method labels in front of the original message.
Option Strict Off
Option Explicit On

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.PROCNASA
Imports Ope = LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports EO = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces


Namespace BusinessLayer.Interfaces
Public Class CLS_InterfazAdminPaqBAL

    ''' <summary>
    ''' Serves as both the book Name and the template Description.
    ''' </summary>
    Public Const BookName As String = "AdminPaqDBFCfg"


    ''' <summary>
    ''' Obtiene la estructura de Campos necesarios para crear la configuracion del sistema.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetFieldCollectionStructure() As eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Try
            ' Five fields, all mandatory, sit in one column at Coord_X 5, with Coord_Y stepping by
            ' 20 from 5 to 85.
            Dim fields As New eBOOK.BusinessLayer.CLS_Template_Field_Collection

            Dim Dto As New eBook.BusinessLayer.CLS_Template_Fields


            With Dto
                ' Width is set only on this field and on the three payment text fields; idSucursal
                ' leaves it unset.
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
                .Width = 500
                fields.Add(Dto)
            End With

            ' A new instance is assigned before each With so the collection holds distinct
            ' objects; idSucursal repeats Letter A and TabIndex 0 of the first field.
            Dto = New eBook.BusinessLayer.CLS_Template_Fields
            With Dto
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
                .TabIndex = 0
                fields.Add(Dto)
            End With

            Dto = New eBook.BusinessLayer.CLS_Template_Fields
            With Dto
                .Coord_X = 5
                .Coord_Y = 45
                ' The three payment fields are the only ones in this collection that carry a
                ' DefaultValue.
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

                fields.Add(Dto)
            End With

            Dto = New eBook.BusinessLayer.CLS_Template_Fields
            With Dto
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

                fields.Add(Dto)
            End With

            Dto = New eBook.BusinessLayer.CLS_Template_Fields
            With Dto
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

                fields.Add(Dto)
            End With

            Return fields
        Catch ex As Exception
            Dim Msg = String.Format("CLS_InterfazAdminPaqBAL.GetFieldCollection: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' The header starts folios at 1 with Status 0 and reads LastUser from the global gUsuario,
    ''' which must be set. Unlike CLS_InterfaseBetaConfigBAL, it does not set IsForModule.
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure
        Try
            Dim Description As String = "Book para almacenar la configuración de la interfaz con AdminPaq DBFs"
            Dim BookInfo As New eBook.EntityObjects.CLS_BookInfo

            BookInfo.ActualFolio = 1
            BookInfo.InitialFolio = 1
            BookInfo.LastUser = gUsuario.Login
            BookInfo.Name = BookName
            BookInfo.Description = "Interfaz Admin Paq"
            BookInfo.Status = 0

            Dim Template As New eBook.BusinessLayer.CLS_Template
            Template.Description = BookName
            ' Template.Version is left unset here.
            Template.Fields = GetFieldCollectionStructure()

            Return New eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, Description, Template)
        Catch ex As Exception
            Dim Msg = String.Format("CLS_InterfazAdminPaqBAL.GetBookStructure: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' An instance method: it creates a new DAO on each call and returns the DAO's result as is,
    ''' without the Try wrapping used by the builders.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Dim DAO As New Ope.CLS_DBFContpaqAdminPaq
        Return DAO.GetDocumentId()
    End Function

End Class
End Namespace
