' Builds a configuration book for an external accounting-system interface and passes save requests
' for that interface to a data layer. The shared GetBookStructure fills the book's header info and
' gets its template fields from GetFieldCollectionStructure, which defines four mandatory text
' inputs for a database connection: server instance, database, user and password. The instance
' methods forward two kinds of save, each paired with a receipt, to a data-layer object held by
' the instance. GetDocumentId asks a new data-layer object for an id. Each method that has a try
' block prints a message prefixed with the class and method name to the console and throws a new
' Exception with that text.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.PROCNASA.[GLOBAL]

Namespace BusinessLayer.Interfaces
    Public Class CLS_InterfazMsDynamicsGPBAL
#Region "VARIABLES PRIVADAS"
        ''' <summary>
        ''' Used both as the book's name and as its template's description, so the book and its
        ''' template carry the same text.
        ''' </summary>
        Public Const BookName As String = "Conexion Servidor"
#End Region
#Region "VARIABLES COMPARTIDAS"
        ''' <summary>
        ''' Each instance creates its own data-layer object here; both save methods use it, while
        ''' GetDocumentId does not.
        ''' </summary>
        Private interfaceMsDynamicsGPDAO As New DataLayer.Interfaces.CLS_InterfazMsDynamicsGPDAO
#End Region
#Region "PROPIEDADES"
#End Region
#Region "CONSTRUCTOR"
#End Region
#Region "METODOS COMPARTIDOS"
        ''' <summary>
        ''' AssemblyName goes to the book structure unchanged; the folio counter starts at 1 for
        ''' both its actual and initial values.
        ''' </summary>
        Public Overloads Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim bookDescription As String = "Book para almacenar la configuración de la interfaz con Archivos Opera Hotel Costa Ejemplo"

                Dim bookInfo As New CLS_BookInfo

                bookInfo.ActualFolio = 1
                bookInfo.InitialFolio = 1
                ' Reads the login of the global current user, so that user must be set before this
                ' is called; otherwise the error is caught below and rethrown with this method's
                ' prefix.
                bookInfo.LastUser = gUsuario.Login
                bookInfo.Name = BookName
                bookInfo.Description = "Interfaz Ms Dynamics GP"
                bookInfo.Status = CLS_BookInfo.eStatus.ACT

                Dim template As New CLS_Template
                template.Description = BookName
                template.Fields = GetFieldCollectionStructure()

                ' The long description goes to the structure itself, while bookInfo.Description
                ' holds only the short label.
                Return New CLS_BookStructure(AssemblyName, bookInfo, bookDescription, template)

            Catch ex As Exception
                Dim message As String = String.Format("CLS_InterfazMsDynamicsGPBAL.GetBookStructure: {0}", ex.Message)

                Console.WriteLine(message)

                ' The new Exception carries only the formatted text, so callers see the method
                ' prefix followed by the original message.
                Throw New Exception(message)
            End Try
        End Function
        ''' <summary>
        ''' Returns a new collection on every call; fields sit at X=5 with Y stepping by 20 (5, 25,
        ''' 45, 65) and tab order 0, 10, 15, 20, so they are stacked top to bottom in the order they
        ''' are added.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
            Try
                Dim fldc As New CLS_Template_Field_Collection
                Dim fld As New CLS_Template_Fields
                '**************************************************************************************************************
                'Asignar los datos de cada campo:
                '**************************************************************************************************************
                fld.Coord_X = 5
                fld.Coord_Y = 5
                fld.Description = "Servidor SQL"
                fld.Documentation = "Nombre de la Instancia del Servidor SQL"
                fld.FieldName = "Servidorsql"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 50
                ' Only this first field gets a letter; the other three set it to an empty string.
                fld.Letter = "A"
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 0
                fldc.Add(fld)

                fld = New CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 25
                fld.Description = "Base de Datos"
                fld.Documentation = "Nombre de la Base de Datos"
                fld.FieldName = "BasedeDatos"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 10
                fldc.Add(fld)

                fld = New CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 45
                fld.Description = "Usuario"
                fld.Documentation = "Usuario de Conexion a Base de Datos"
                fld.FieldName = "UsuarioSql"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 15
                fldc.Add(fld)

                fld = New CLS_Template_Fields
                fld.Coord_X = 5
                fld.Coord_Y = 65
                fld.Description = "Contraseña"
                fld.Documentation = "Contraseña del Usuario de Conexion a Base de Datos"
                fld.FieldName = "Contrasea"
                fld.FieldType = "TEXTO"
                fld.isMandatory = True
                fld.Length = 50
                fld.Letter = ""
                fld.Read_Only = False
                fld.SectionType = "E"c
                fld.TabIndex = 20
                fldc.Add(fld)

                Return fldc

            Catch ex As Exception
                Dim message As String = String.Format("CLS_InterfazMsDynamicsGPBAL.GetFieldCollection: {0}", ex.Message)

                Console.WriteLine(message)

                Throw New Exception(message)
            End Try
        End Function
#End Region
#Region "METODOS PRIVADOS"
#End Region
#Region "METODOS PUBLICOS"
        ''' <summary>
        ''' Passes the operation and receipt straight to the data layer, and differs from
        ''' Guardar_MsDynamicsGP_PRO only in taking the EntityObjects operation type instead of
        ''' CLS_OperacionInfo.
        ''' </summary>
        Public Sub Guardar_MsDynamicsGP_CLT(ByVal GenericSQLOperation As EntityObjects.CLS_InterfaseGenericOperationInfo, ByVal ComprobanteInfo As CLS_ComprobanteInfo)
            Try
                interfaceMsDynamicsGPDAO.Guardar_MsDynamicsGP_CLT(GenericSQLOperation, ComprobanteInfo)
            Catch ex As Exception
                Dim message As String = String.Format("CLS_InterfazMsDynamicsGPBAL.Guardar_MsDynamicsGP_CLT: {0}", ex.Message)

                Console.WriteLine(message)

                Throw New Exception(message)
            End Try
        End Sub
        Public Sub Guardar_MsDynamicsGP_PRO(ByVal GenericSQLOperation As CLS_OperacionInfo, ByVal ComprobanteInfo As CLS_ComprobanteInfo)
            Try
                interfaceMsDynamicsGPDAO.Guardar_MsDynamicsGP_PRO(GenericSQLOperation, ComprobanteInfo)
            Catch ex As Exception
                Dim message As String = String.Format("CLS_InterfazMsDynamicsGPBAL.Guardar_MsDynamicsGP_PRO: {0}", ex.Message)

                Console.WriteLine(message)

                Throw New Exception(message)
            End Try
        End Sub
        ''' <summary>
        ''' Unlike the save methods, this creates its own data-layer object and has no try/catch, so
        ''' any error from the data layer reaches the caller without the class prefix.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Dim interfaceMsDynamicsGPDAO As New DataLayer.Interfaces.CLS_InterfazMsDynamicsGPDAO
            Return interfaceMsDynamicsGPDAO.GetDocumentId()
        End Function
#End Region
    End Class
End Namespace
