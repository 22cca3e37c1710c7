' Defines the layout of the configuration book for the invoice concentrator and passes data
' operations through to CLS_ConcentradorDAO. GetBookStructure builds a CLS_BookInfo named by
' BookName, gives it a template whose fields come from GetFieldCollectionStructure, and wraps both
' with the assembly name in a CLS_BookStructure. The two Shared builders need no instance. The
' instance methods each create a DAO and return its result unchanged. Errors in the builders are
' written to the console and rethrown, while DAO errors propagate untouched.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA.[GLOBAL]
Namespace BusinessLayer.Interfaces

    Public Class CLS_ConcentradorBAL
        ''' <summary>
        ''' Only LoadGeneralConfiguracion assigns this, replacing it on each call, and no other
        ''' method here reads it.
        ''' </summary>
        Private m_ConcentradorDAO As CLS_ConcentradorDAO
        ''' <summary>
        ''' Serves as both the book name and the template description, so the two always match.
        ''' </summary>
        Public Const BookName As String = "ConcentradorCfg"

        ''' <summary>
        ''' Builds five field definitions in one column at X 5, with Coord_Y stepping by 20 from 5
        ''' to 85 and TabIndex rising 0, 5, 15, 20, 25. The first three fields are in section "E"
        ''' and the last two in section "D".
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection

            Try
                Dim fields As New CLS_Template_Field_Collection

                Dim templateField As New CLS_Template_Fields()

                'Clave Sucursal
                With templateField

                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Clave Sucursal :"
                    .Documentation = "Clave de la Sucursal que será identificada por el proyecto raiz"
                    .FieldName = "claveSucursal"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 10
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    .Width = 100

                End With

                fields.Add(templateField)

                ' Starts from a fresh instance so values set for the previous field do not carry
                ' into the next one.
                templateField = New CLS_Template_Fields

                'Id Proyecto raíz a escribir
                With templateField

                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Id Proyecto a Escribir :"
                    .Documentation = "Numero de PRoyecto en donde se vaciarán las facturas"
                    .FieldName = "idProyectoRaiz"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 10
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 5
                    .Width = 100

                End With

                fields.Add(templateField)

                templateField = New CLS_Template_Fields

                'Fecha Ultimo Proceso
                With templateField

                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Fecha Proceso :"
                    .Documentation = "Última fecha en que se proceso el concentrador"
                    .FieldName = "fechaProceso"
                    .FieldType = "FECHA"
                    .isMandatory = False
                    ' This is the only field marked hidden and the only one marked optional among
                    ' the five.
                    .Hide = True
                    .Length = 10
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 15
                    .Width = 100

                End With

                fields.Add(templateField)

                templateField = New CLS_Template_Fields

                'Serie Sucursal
                With templateField

                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Serie Sucursal"
                    .Documentation = "Serie que se mandará al proyecto raíz"
                    .FieldName = "serieSucursal"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 10
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 20
                    .Width = 100

                End With

                fields.Add(templateField)

                templateField = New CLS_Template_Fields

                'Book Destino
                With templateField

                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Book Destino"
                    .Documentation = "Book a escribir del proyecto raíz"
                    .FieldName = "bookDestino"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    ' The destination book name gets 500 characters, while every other field
                    ' allows 10.
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 25
                    .Width = 100

                End With

                fields.Add(templateField)

                Return fields

            Catch ex As Exception
                ' The new exception carries only the message text, so the inner exception and its
                ' stack trace are not kept.
                Dim ErrDesc As String = "CLS_ConcentradorBAL.GetFieldCollection: " + ex.Message
                Console.WriteLine(ErrDesc)
                Throw New Exception(ErrDesc)
            End Try

        End Function

        ''' <summary>
        ''' AssemblyName is not checked or changed. It is passed straight into CLS_BookStructure.
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure

            Try

                Dim bookDescription As String = "Book para almacenar la configuración del Concentrador de Facturas"

                Dim newBook As New CLS_BookInfo

                With newBook
                    ' Both folio counters begin at 1 for a newly described book.
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' Reads the login from the global gUsuario, so the current user must be set up
                    ' before this is called.
                    .LastUser = gUsuario.Login
                    .Name = BookName
                    .Description = "COnfiguración del Concentrado"
                    .Status = CLS_BookInfo.eStatus.Active
                End With

                Dim newTemplate As New CLS_Template

                With newTemplate
                    .Description = BookName
                    .Fields = GetFieldCollectionStructure()
                End With

                Return New CLS_BookStructure(AssemblyName, newBook, bookDescription, newTemplate)

            Catch ex As Exception
                Dim ErrDesc As String = "CLS_ConcentradorBAL.GetBookStructure: " + ex.Message
                Console.WriteLine(ErrDesc)
                Throw New Exception(ErrDesc)
            End Try

        End Function

        ''' <summary>
        ''' Each call uses its own DAO instance, so no state is shared with other methods of this
        ''' class.
        ''' </summary>
        Public Function GetDocumentId() As Integer

            'Se inicializa la capa de acceso a datos
            Dim BAC As New CLS_ConcentradorDAO

            Return BAC.GetDocumentId

        End Function

        ''' <summary>
        ''' Unlike the other instance methods, this keeps the DAO in m_ConcentradorDAO after
        ''' returning its configuration.
        ''' </summary>
        Public Function LoadGeneralConfiguracion() As CLS_ConcentradorInfo

            m_ConcentradorDAO = New CLS_ConcentradorDAO

            Return m_ConcentradorDAO.GetGeneralConfiguracion

        End Function

        Public Function GetDetailsTable() As DataTable

            Dim BAC As New CLS_ConcentradorDAO

            Return BAC.ConcentradorConfigurationDetailsTable

        End Function

        ''' <summary>
        ''' No return type is declared, so the result of the DAO call comes back as Object.
        ''' </summary>
        Public Function InsertToHub(ByVal row As DataRow, ByVal project As CLS_ProjectInfo, ByVal hub As CLS_ConcentradorInfo, ByVal connectionStringLocal As String, ByVal connectionStringRemote As String)

            'Se inicializa la capa de acceso a datos
            Dim bac As New CLS_ConcentradorDAO

            Return bac.InsertToHub(row, project, hub, connectionStringLocal, connectionStringRemote)

        End Function
        ''' <summary>
        ''' bookId_SerieHub and remoteConnection are forwarded unchanged. No local connection string
        ''' is used here, unlike InsertToHub.
        ''' </summary>
        Public Function InsertToHubPrefactura(OperationInfo As CLS_OperacionInfo, project As CLS_ProjectInfo, ByVal bookId_SerieHub As Integer, remoteConnection As String)

            'Se inicializa la capa de acceso a datos
            Dim bac As New CLS_ConcentradorDAO

            Return bac.InsertToHubPrefactura(OperationInfo, project, bookId_SerieHub, remoteConnection)

        End Function

        ''' <summary>
        ''' Visual Basic names are case-insensitive, so this bookName parameter hides the BookName
        ''' constant inside the method. The caller's value is what reaches the DAO.
        ''' </summary>
        Public Function Update(ByVal ConcentradorInfo As CLS_ConcentradorInfo, ByVal bookName As String)

            'Se inicializa la capa de acceso a datos
            Dim BAC As New CLS_ConcentradorDAO

            Return BAC.Update(ConcentradorInfo, bookName)

        End Function

    End Class

End Namespace
