' Defines the configuration book for a SQL Server connection and delegates saving of client and
' supplier vouchers to the data-access class. GetBookStructure pairs book metadata with a template
' whose fields come from GetFieldCollectionStructure, so neither shared method needs an instance.
' The save methods go through the data-access object created in the constructor. Every method
' catches any exception, writes its message prefixed with the class and method name to the
' console, and rethrows it as a plain Exception.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces

Namespace BusinessLayer.Interfaces

    Public Class CLS_InterfazMsDynamicsGPBAL

#Region " eBook Structure "

        ''' <summary>
        ''' Serves as both the book name and the template description, so the two always match.
        ''' </summary>
        Public Const BookName As String = "Conexion Servidor"

        ''' <summary>
        ''' Created once per instance in the constructor and used by both save methods.
        ''' </summary>
        Private interfaceMsDynamicsGPDAO As CLS_InterfazMsDynamicsGPDAO

        Public Sub New()
            interfaceMsDynamicsGPDAO = New CLS_InterfazMsDynamicsGPDAO()
        End Sub

#Region " Book Structure "

        ''' <summary>
        ''' Builds a book structure for the given assembly from the book info, a fixed documentation
        ''' text and a template holding the four connection fields. Callers receive only a plain
        ''' Exception carrying the prefixed message, not the original exception type.
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure

            Try

                Dim Documentation As String = "Book para almacenar la configuración de la interfaz con Archivos Opera Hotel Costa Serena"

                Dim bInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                With bInfo
                    ' The book starts with both its initial and current folio at 1.
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' Records the login of the current global user, so a user must be set before
                    ' this is called.
                    .LastUser = PROCNASA.[GLOBAL].gUsuario.Login
                    .Name = BookName
                    .Description = "Interfaz Ms Dynamics GP"
                    .Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Activo
                End With

                'Llenado de tema
                Dim tempInfo As New CoreFoundation.eBook.BusinessLayer.CLS_Template
                With tempInfo
                    .Description = BookName
                    ' Fills the template from the shared field builder, so any change to the field
                    ' list changes the template.
                    .Fields = GetFieldCollectionStructure()
                End With

                Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, bInfo, Documentation, tempInfo)

            Catch ex As Exception

                Dim strError As String = String.Format("CLS_InterfazMsDynamicsGPBAL.GetBookStructure: {0}", ex.Message)

                Console.WriteLine(strError)
                Throw New Exception(strError)

            End Try

        End Function

#End Region

#Region " Field Structure "

        ''' <summary>
        ''' Returns four mandatory, editable text fields of length 50 in section 'E', in this order:
        ''' server, database, user and password. They stack vertically at X 5, with Y rising by 20
        ''' from 5 through 25 and 45 to 65. The error prefix names this method as
        ''' GetFieldCollection.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

            Try

                Dim fields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

                Dim field As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                '======================================================================================= Datos del servidor sql
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Servidor SQL"
                    .Documentation = "Nombre de la Instancia del Servidor SQL"
                    .FieldName = "Servidorsql"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 50
                    ' Only the first field sets a letter; the other three use an empty one.
                    .Letter = "A"
                    .Read_Only = False
                    .SectionType = "E"c
                    ' Tab order values are 0, 10, 15 and 20, so their gaps are uneven but the
                    ' order still follows the layout from top to bottom.
                    .TabIndex = 0
                End With
                fields.Add(field)

                '=======================================================================================
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Base de Datos"
                    .Documentation = "Nombre de la Base de Datos"
                    .FieldName = "BasedeDatos"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 10
                End With
                fields.Add(field)

                '=======================================================================================
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Usuario"
                    .Documentation = "Usuario de Conexion a Base de Datos"
                    .FieldName = "UsuarioSql"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 15
                End With
                fields.Add(field)


                '=======================================================================================
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Contraseña"
                    .Documentation = "Contraseña del Usuario de Conexion a Base de Datos"
                    .FieldName = "Contrasea"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 20
                End With
                fields.Add(field)


                Return fields

            Catch ex As Exception

                Dim strError As String = String.Format("CLS_InterfazMsDynamicsGPBAL.GetFieldCollection: {0}", ex.Message)

                Console.WriteLine(strError)
                Throw New Exception(strError)

            End Try

        End Function

#End Region

#End Region

#Region " Empresa Cliente Ms Dynamics GP "

        ''' <summary>
        ''' Saves a client voucher by passing both arguments straight to the data-access layer.
        ''' Unlike the supplier method, the operation argument here is an
        ''' EntityObjects.CLS_InterfaseGenericOperationInfo.
        ''' </summary>
        Public Sub Guardar_MsDynamicsGP_CLT(ByVal GenericSQLOperation As EntityObjects.CLS_InterfaseGenericOperationInfo, ByVal ComprobanteInfo As CLS_ComprobanteInfo)

            Try
                interfaceMsDynamicsGPDAO.Guardar_MsDynamicsGP_CLT(GenericSQLOperation, ComprobanteInfo)
            Catch ex As Exception
                Dim strError As String = String.Format("CLS_InterfazMsDynamicsGPBAL.Guardar_MsDynamicsGP_CLT: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try

        End Sub

#End Region

#Region " Proveedor Ms Dynamics GP "

        ''' <summary>
        ''' Saves a supplier voucher through the shared data-access object, with the operation
        ''' passed as a CLS_OperacionInfo.
        ''' </summary>
        Public Sub Guardar_MsDynamicsGP_PRO(ByVal GenericSQLOperation As CLS_OperacionInfo, ByVal ComprobanteInfo As CLS_ComprobanteInfo)

            Try
                interfaceMsDynamicsGPDAO.Guardar_MsDynamicsGP_PRO(GenericSQLOperation, ComprobanteInfo)
            Catch ex As Exception
                Dim strError As String = String.Format("CLS_InterfazMsDynamicsGPBAL.Guardar_MsDynamicsGP_PRO: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try

        End Sub

        ''' <summary>
        ''' Creates its own data-access object instead of using the instance field and returns that
        ''' object's document id. Unlike the other methods, it does not catch or wrap exceptions, so
        ''' they reach the caller unchanged.
        ''' </summary>
        Public Function GetDocumentId() As Integer

            Dim InterfazMsDynamicsGPDAO As New CLS_InterfazMsDynamicsGPDAO()
            Return InterfazMsDynamicsGPDAO.GetDocumentId()

        End Function

#End Region

    End Class

End Namespace
