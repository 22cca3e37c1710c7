' Describes the eBook that stores the generic stored-procedure interface setting, and exposes a
' document id from its DAO. GetFieldCollectionStructure builds a template with a single field
' holding the procedure name. GetBookStructure wraps that template with a book header and the
' caller's assembly name. Errors are printed to the console and rethrown with a prefix naming the
' method.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.PROCNASA.[GLOBAL]

Namespace BusinessLayer.Interfaces

#Region "Interfaz Generica SP"
Public Class CLS_InterfazStoreProcedureBAL
    ''' <summary>
    ''' This is used as both the book Name and the template Description.
    ''' </summary>
    Public Const BookName As String = "InterfazStoreProcCfg"
    Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
        Try
            Dim nFields As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
            Dim nField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

            ' This New replaces the instance created in the declaration above, and only this one
            ' is added to the collection.
            nField = New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Fields()
            With nField
                .Coord_X = 5
                .Coord_Y = 5
                ' Unless edited, the default procedure name is "usp_InsertInvoiceToFacturak".
                .DefaultValue = "usp_InsertInvoiceToFacturak"
                .Description = "Procedimiento [SP]"
                .Documentation = "Store Procedure que realiza el Proceso de Importacion de Datos."
                .FieldName = "StoreProcedure"
                .FieldType = "TEXTO"
                .isMandatory = True
                ' Length 250 bounds the procedure name that can be stored.
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 30
                .Width = 300
            End With
            nFields.Add(nField)

            Return nFields
        Catch ex As System.Exception
            Dim strMessage = $"CLS_InterfazStoreProcedureBAL.GetFieldCollection: {ex.Message}"

            Console.WriteLine(strMessage)
            Throw New System.Exception(strMessage)
        End Try
    End Function
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Try
            Dim nTemplate As CoreFoundation.eBook.BusinessLayer.CLS_Template
            ' This text is passed as is as the functionality description.
            Dim strBookFunctionalityDescription As String = "Book para almacenar la configuración de la interfaz con Archivos Opera Hotel Ejemplo"
            Dim BookInfo = New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            With BookInfo
                .ActualFolio = 1
                .InitialFolio = 1
                ' LastUser comes from the global gUsuario, so a user must be logged in before this
                ' is called.
                .LastUser = gUsuario.Login
                .Name = BookName
                .Description = "Interfaz Generic Store Procedure"
                .Status = eBook.EntityObjects.CLS_BookInfo.eStatus.Activo
            End With

            nTemplate = New CoreFoundation.eBook.BusinessLayer.CLS_Template
            With nTemplate
                .Description = BookName
                ' The single field comes from GetFieldCollectionStructure. No Version is set on
                ' this template.
                .Fields = CLS_InterfazStoreProcedureBAL.GetFieldCollectionStructure
            End With

            Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, strBookFunctionalityDescription, nTemplate)
        Catch ex As System.Exception
            Dim strMessage As String = $"CLS_InterfazStoreProcedureBAL.GetBookStructure: {ex.Message}"

            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function
    ''' <summary>
    ''' A new CLS_InterfazStoreProcedureDAO is created on every call, and its id is returned
    ''' unchanged.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Dim nDAOInterfazSP = New CLS_InterfazStoreProcedureDAO
        Return nDAOInterfazSP.GetDocumentId
    End Function

End Class
#End Region
End Namespace
