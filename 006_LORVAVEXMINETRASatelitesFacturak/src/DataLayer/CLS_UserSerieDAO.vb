Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
    Public Class CLS_UserSerieDAO
        Inherits CLS_BaseDataObject

#Region "Parámetros"
        Public Const m_BookNamePrefix As String = "eFact_UserSerie"
#End Region

#Region "(M), (S) Consultas"
        ''' <summary>
        ''' Obtiene la relación de series asignadas al usuario de acuerdo al filtro especificado.
        ''' </summary>
        ''' <param name="Filtro">Texto de filtro,
        ''' p.ej.
        '''     "ASIGNADOAUSUARIO='USUARIO1'"
        ''' </param>
        ''' <returns>Objeto List(Of CLS_UserSerieInfo) que contiene los registros recuperados y cargados en
        ''' objetos CLS_UserSerieInfo.</returns>
        Public Function GetUserSerie(Filtro As String) As List(Of CLS_UserSerieInfo)
            Dim ResultList As List(Of CLS_UserSerieInfo) = Nothing
            Dim DataTable As DataTable
            Dim UserSerieList As New List(Of CLS_UserSerieInfo)
            Dim HeaderTableName As String
            Dim oBook As New CLS_MAESTRA

            Try
                oBook.ConnectionString = Me.ConnectionString
                HeaderTableName = oBook.GetHeaderTableName(m_BookNamePrefix)

                If (String.IsNullOrEmpty(HeaderTableName)) Then
                    Throw New Exception("No existe book eFact_UserSerie...")
                End If

                'Hacemos la consulta para recuperar los datos
                DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0) and {1};",
                                                            HeaderTableName, Filtro),
                                                        Me.ConnectionString)

                If Not DataTable Is Nothing AndAlso DataTable.Rows.Count > 0 Then
                    For Each Row As DataRow In DataTable.Rows
                        Dim UserSerieInfo As New CLS_UserSerieInfo
                        With UserSerieInfo
                            .Id = CType(Row.Item("num_doc"), Integer)

                            If Not IsDBNull(Row.Item("AsignadoAUsuario")) Then .Usuario = CStr(Row.Item("AsignadoAUsuario"))
                            If Not IsDBNull(Row.Item("Serie")) Then .Serie = CStr(Row.Item("Serie"))
                        End With
                        UserSerieList.Add(UserSerieInfo)
                    Next
                End If

                ResultList = UserSerieList

            Catch ex As Exception
                Throw ex
            End Try
            Return ResultList
        End Function

        Public Function GetUserSerieAsDataTable(Filtro As String) As DataTable
            Dim ResultDT As DataTable = Nothing
            Dim UserSerieList As New List(Of CLS_UserSerieInfo)
            Dim SerieHeaderTableName As String

            Try
                Dim oBook As New CLS_MAESTRA
                oBook.ConnectionString = Me.ConnectionString
                Dim UserSerieHeaderTableName As String = oBook.GetHeaderTableName(m_BookNamePrefix)
                SerieHeaderTableName = oBook.GetHeaderTableName("eFact_Folios")

                If (String.IsNullOrEmpty(UserSerieHeaderTableName)) Then
                    Throw New Exception("No existe book eFact_UserSerie...")
                End If

                'Hacemos la consulta para recuperar los datos
                ResultDT = SqlHelper.ExecuteDatatable(String.Format("select us.AsignadoAUsuario, us.Serie, s.* from {0} us inner join {2} s on us.serie=s.series where (us.num_doc>0) and s.num_doc>0 and s.Active=1 and {1};",
                                                            UserSerieHeaderTableName, Filtro, SerieHeaderTableName),
                                                        Me.ConnectionString)

            Catch ex As Exception
                Throw ex
            End Try
            Return ResultDT
        End Function
#End Region

#Region "(I), (M), (D) Modificaciones"
        ''' <summary>
        ''' Inserta en la base de datos la serie asignada al usuario especificado 
        ''' </summary>
        ''' <param name="UserSerieInfo">Datos de la serie a insertar en la base de datos.</param>
        ''' <returns>Número del registro insertado.</returns>
        Public Function Insert(UserSerieInfo As CLS_UserSerieInfo) As Integer
            Dim result As Integer

            Try
                If Not UserSerieInfo Is Nothing Then
                    Dim Values As New List(Of CLS_FieldValues)

                    With UserSerieInfo
                        Values.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.txt))
                        Values.Add(New CLS_FieldValues("Serie", .Serie, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.txt))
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
        ''' <param name="UserSerieInfo">Datos del usuario a actualizar en la base de datos</param>
        ''' <returns>Número de registros actualizados en la base de datos</returns>
        Public Function Update(UserSerieInfo As CLS_UserSerieInfo) As Integer
            Dim result As Integer

            Try
                If Not UserSerieInfo Is Nothing Then
                    With UserSerieInfo
                        Dim Values As New List(Of CLS_FieldValues)

                        Values.Add(New CLS_FieldValues("num_doc", .Id, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.key))
                        Values.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.txt))
                        Values.Add(New CLS_FieldValues("Serie", .Serie, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.txt))

                        result = UpdateinBook(m_BookNamePrefix, Values, Nothing, UserSerieInfo.Id)
                    End With
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
                End If

            Catch ex As Exception
                Dim sTrace As String = String.Format("CLS_UserSerieInfoDAO.Update: {0}", ex.Message)
                Console.WriteLine(sTrace)
                Throw New Exception(sTrace)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Elimina el registro del usuario especificado 
        ''' </summary>
        ''' <param name="UserSerieInfo">Datos del usuario a eliminar en la base de datos</param>
        ''' <returns>Número de registros eliminados.</returns>
        Public Function Delete(UserSerieInfo As CLS_UserSerieInfo) As Integer
            Dim result As Integer

            Try
                If Not UserSerieInfo Is Nothing Then
                    'Recuperamos el nombre del libro.
                    Dim HeaderTableName As String = GetHeaderTableName(m_BookNamePrefix)

                    'Ya tengo el detalle en base de datos, ahora hago la eliminación.
                    result = SqlHelper.ExecuteNonQuery(String.Format("DELETE FROM {0} WHERE ASIGNADOAUSUARIO='{1}' AND SERIE='{2}';",
                                                                      HeaderTableName,
                                                                      If(UserSerieInfo.Usuario, "").Replace("'", "''"),
                                                                      If(UserSerieInfo.Serie, "").Replace("'", "''")),
                                                       Me.ConnectionString)
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
                End If

            Catch ex As Exception
                Dim sTrace As String = String.Format("CLS_UserSerieInfoDAO.Delete: {0}", ex.Message)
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
