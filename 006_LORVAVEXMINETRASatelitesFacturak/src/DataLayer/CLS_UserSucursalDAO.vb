Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
    Public Class CLS_UserSucursalDAO
        Inherits CLS_BaseDataObject

#Region "Parámetros"
        Public Const m_BookNamePrefix As String = "eFact_UserSucursal"
#End Region

#Region "(M), (S) Consultas"
        ''' <summary>
        ''' Obtiene la relación de sucursales asignadas al usuario de acuerdo al filtro especificado.
        ''' </summary>
        ''' <param name="Filtro">Texto de filtro,
        ''' p.ej.
        '''     "ASIGNADOAUSUARIO='USUARIO1'"
        ''' </param>
        ''' <returns>Objeto List(Of CLS_UserSucursalInfo) que contiene los registros recuperados y cargados en
        ''' objetos CLS_UserSucursalInfo.</returns>
        Public Function GetUserSucursal(Filtro As String) As List(Of CLS_UserSucursalInfo)
            Dim ResultList As List(Of CLS_UserSucursalInfo) = Nothing
            Dim DataTable As DataTable
            Dim UserSucursalList As New List(Of CLS_UserSucursalInfo)
            Dim HeaderTableName As String
            Dim oBook As New CLS_MAESTRA

            Try
                oBook.ConnectionString = Me.ConnectionString
                HeaderTableName = oBook.GetHeaderTableName(m_BookNamePrefix)

                If (String.IsNullOrEmpty(HeaderTableName)) Then
                    Throw New Exception("No existe book eFact_UserSucursal...")
                End If

                'Hacemos la consulta para recuperar los datos
                DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0) and {1};",
                                                            HeaderTableName, Filtro),
                                                        Me.ConnectionString)

                If Not DataTable Is Nothing And DataTable.Rows.Count > 0 Then
                    For Each Row As DataRow In DataTable.Rows
                        Dim UserSucursalInfo As New CLS_UserSucursalInfo
                        With UserSucursalInfo
                            .Id = CType(Row.Item("num_doc"), Integer)

                            If Not IsDBNull(Row.Item("AsignadoAUsuario")) Then .Usuario = CStr(Row.Item("AsignadoAUsuario"))
                            If Not IsDBNull(Row.Item("Sucursal")) Then .Sucursal = CStr(Row.Item("Sucursal"))
                        End With
                        UserSucursalList.Add(UserSucursalInfo)
                    Next
                End If

                ResultList = UserSucursalList

            Catch ex As Exception
                Throw ex
            End Try
            Return ResultList
        End Function

#End Region

#Region "(I), (M), (D) Modificaciones"
        ''' <summary>
        ''' Inserta en la base de datos la sucursal asignada al usuario especificado 
        ''' </summary>
        ''' <param name="UserSucursalInfo">Datos de la sucursal a insertar en la base de datos.</param>
        ''' <returns>Número del registro insertado.</returns>
        Public Function Insert(UserSucursalInfo As CLS_UserSucursalInfo) As Integer
            Dim result As Integer

            Try
                If Not UserSucursalInfo Is Nothing Then
                    Dim Values As New List(Of CLS_FieldValues)

                    With UserSucursalInfo
                        Values.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.txt))
                        Values.Add(New CLS_FieldValues("Sucursal", .Sucursal, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.txt))
                    End With

                    'Realizamos la inserción en la aplicación
                    result = InsertinBook(m_BookNamePrefix, Values, Nothing, Me.ConnectionString)
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If

            Catch ex As Exception
                Dim sTrace As String = String.Format("CLS_UserInfoDAO.Insert: {0}", ex.Message)
                Console.WriteLine(sTrace)
                Throw New Exception(sTrace)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Realiza la actualización del registro del usuario especificado
        ''' </summary>
        ''' <param name="UserSucursalInfo">Datos del usuario a actualizar en la base de datos</param>
        ''' <returns>Número de registros actualizados en la base de datos</returns>
        Public Function Update(UserSucursalInfo As CLS_UserSucursalInfo) As Integer
            Dim result As Integer

            Try
                If Not UserSucursalInfo Is Nothing Then
                    With UserSucursalInfo
                        Dim Values As New List(Of CLS_FieldValues)

                        Values.Add(New CLS_FieldValues("num_doc", .Id, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.key))
                        Values.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.txt))
                        Values.Add(New CLS_FieldValues("Sucursal", .Sucursal, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.txt))

                        result = UpdateinBook(m_BookNamePrefix, Values, Nothing, UserSucursalInfo.Id)
                    End With
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
                End If

            Catch ex As Exception
                Dim sTrace As String = String.Format("CLS_UserSucursalInfoDAO.Update: {0}", ex.Message)
                Console.WriteLine(sTrace)
                Throw New Exception(sTrace)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Elimina el registro del usuario especificado 
        ''' </summary>
        ''' <param name="UserSucursalInfo">Datos del usuario a eliminar en la base de datos</param>
        ''' <returns>Número de registros eliminados.</returns>
        Public Function Delete(UserSucursalInfo As CLS_UserSucursalInfo) As Integer
            Dim result As Integer

            Try
                If Not UserSucursalInfo Is Nothing Then
                    'Recuperamos el nombre del libro.
                    Dim HeaderTableName As String = GetHeaderTableName(m_BookNamePrefix)

                    'Ya tengo el detalle en base de datos, ahora hago la eliminación.
                    result = SqlHelper.ExecuteNonQuery(String.Format("DELETE FROM {0} WHERE ASIGNADOAUSUARIO='{1}' AND SUCURSAL='{2}';",
                                                                      HeaderTableName,
                                                                      If(UserSucursalInfo.Usuario, "").Replace("'", "''"),
                                                                      If(UserSucursalInfo.Sucursal, "").Replace("'", "''")),
                                                       Me.ConnectionString)
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
                End If

            Catch ex As Exception
                Dim sTrace As String = String.Format("CLS_UserSucursalInfoDAO.Delete: {0}", ex.Message)
                Console.WriteLine(sTrace)
                Throw New Exception(sTrace)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Elimina las asignaciones de un usuario de acuerdo al filtro proporcionado.
        ''' </summary>
        ''' <param name="Filtro">Texto del filtro que se usará en la sentencia SQL.</param>
        ''' <returns>Número de registros eliminados.</returns>
        Public Function DeleteByUser(Filtro As String) As Integer
            Dim result As Integer

            Try
                If Not String.IsNullOrEmpty(Filtro) Then
                    'Recuperamos el nombre del libro.
                    Dim HeaderTableName As String = GetHeaderTableName(m_BookNamePrefix)

                    'Ya tengo el detalle en base de datos, ahora hago la eliminación.
                    result = SqlHelper.ExecuteNonQuery(String.Format("DELETE FROM {0} WHERE {1};",
                                                                      HeaderTableName, Filtro),
                                                       Me.ConnectionString)
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
                End If

            Catch ex As Exception
                Dim sTrace As String = String.Format("CLS_UserSerieInfoDAO.DeleteByUser: {0}", ex.Message)
                Console.WriteLine(sTrace)
                Throw New Exception(sTrace)
            End Try
            Return result
        End Function
#End Region

    End Class
End Namespace
