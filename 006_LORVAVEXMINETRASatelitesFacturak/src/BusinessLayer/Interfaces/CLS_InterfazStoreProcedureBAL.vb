' Defines the configuration book for a stored-procedure import interface.
' GetFieldCollectionStructure returns a single mandatory text field that holds the procedure name.
' GetBookStructure wraps that field with a book header into a CLS_BookStructure. GetDocumentId
' fetches a document Id through CLS_InterfazStoreProcedureDAO. The builders are Shared and work in
' memory; their failures are printed and rethrown with a method label, so errors from the field
' builder arrive wrapped twice.
Option Strict Off
Option Explicit On

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.PROCNASA
Imports Ope = LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports EO = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces


Namespace BusinessLayer.Interfaces
Public Class CLS_InterfazStoreProcedureBAL

    Public Const BookName As String = "InterfazStoreProcCfg"


    ''' <summary>
    ''' Obtiene la estructura de Campos necesarios para crear la configuracion del sistema.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetFieldCollectionStructure() As eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Try
            Dim fields As New eBOOK.BusinessLayer.CLS_Template_Field_Collection

            Dim Dto As New eBook.BusinessLayer.CLS_Template_Fields


            Dto = New eBook.BusinessLayer.CLS_Template_Fields
            With Dto
                .Coord_X = 5
                .Coord_Y = 5
                ' The one field defaults to the procedure name given here; Length 250 bounds the
                ' name, and TabIndex 30 is its only tab position.
                .DefaultValue = "usp_InsertInvoiceToFacturak"
                .Description = "Procedimiento [SP]"
                .Documentation = "Store Procedure que realiza el Proceso de Importacion de Datos."
                .FieldName = "StoreProcedure"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 30
                .Width = 300
                fields.Add(Dto)
            End With

            Return fields
        Catch ex As Exception
            Dim Msg = String.Format("CLS_InterfazStoreProcedureBAL.GetFieldCollection: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' LastUser reads the global gUsuario, which must be set before calling; unlike
    ''' CLS_InterfaseBetaConfigBAL, no Template.Version or IsForModule is set.
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure
        Try
            Dim Description As String = "Book para almacenar la configuración de la interfaz con Archivos Opera Hotel Brisamar"
            Dim BookInfo As New eBook.EntityObjects.CLS_BookInfo

            BookInfo.ActualFolio = 1
            BookInfo.InitialFolio = 1
            BookInfo.LastUser = gUsuario.Login
            BookInfo.Name = BookName
            BookInfo.Description = "Interfaz Generic Store Procedure"
            BookInfo.Status = 0

            Dim Template As New eBook.BusinessLayer.CLS_Template
            Template.Description = BookName
            Template.Fields = GetFieldCollectionStructure()

            Return New eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, Description, Template)
        Catch ex As Exception
            Dim Msg = String.Format("CLS_InterfazStoreProcedureBAL.GetBookStructure: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' Creates a new DAO on each call and returns its result unchanged; DAO exceptions are not
    ''' wrapped.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Dim DAO As New Ope.CLS_InterfazStoreProcedureDAO
        Return DAO.GetDocumentId()
    End Function

End Class
End Namespace
