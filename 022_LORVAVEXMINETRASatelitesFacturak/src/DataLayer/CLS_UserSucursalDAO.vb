Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
Public Class CLS_UserSucursalDAO
        Inherits CLS_BaseDataObject

#Region "Declaraciones"
        Public Const m_BookNamePrefix As String = "eFact_UserSucursal"
    #End Region

        ''' <summary>
        ''' Consulta las sucursales de un usuario
        ''' </summary>
        ''' <param name="Filtro">Filtro Sql</param>
        ''' <returns>Lista</returns>
        Public Function GetUserSucursal(ByVal Filtro As String) As List(Of CLS_UserSucursalInfo)
        Dim m_qry As String = ""
        Dim result As List(Of CLS_UserSucursalInfo) = Nothing
        Try
            Dim dts As DataTable
            Dim m_lista As New List(Of CLS_UserSucursalInfo)
            Dim m_maestra As New CLS_MAESTRA
            With m_maestra
                .ConnectionString = ConnectionString
                Dim m_bookName As String = m_maestra.GetHeaderTableName(m_BookNamePrefix)

                If String.IsNullOrEmpty(m_bookName) Then
                    Throw New Exception("No existe book eFact_UserSucursal...")
                End If
                m_qry = String.Format("select * from {0} where (num_doc>0) and {1};", m_bookName, Filtro)
            End With

            dts = SqlHelper.ExecuteDatatable(m_qry, ConnectionString)
            If Not dts Is Nothing And dts.Rows.Count > 0 Then
                For Each dr As DataRow In dts.Rows
                    Dim item As New CLS_UserSucursalInfo
                    With item
                        .Id = dr("num_doc")
                        If Not IsDBNull(dr("AsignadoAUsuario")) Then .Usuario = dr("AsignadoAUsuario")
                        If Not IsDBNull(dr("Sucursal")) Then .Sucursal = dr("Sucursal")
                    End With
                    m_lista.Add(item)
                Next
            End If

            result = m_lista
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Guarda un User Sucursal
    ''' </summary>
    ''' <param name="UserSucursalInfo">Datos del user sucursal a guardar</param>
    ''' <returns>Valor Entero 0 si fue exitoso o diferente de 0 si falló</returns>
    ''' <remarks>Si la inserción Falla devuelve una excepción</remarks>
    Public Function Insert(ByVal UserSucursalInfo As CLS_UserSucursalInfo) As Integer
        Try
            If UserSucursalInfo IsNot Nothing Then
                Dim m_fvalues As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                With UserSucursalInfo
                    m_fvalues.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario, ModEnums.FieldType.Normal))
                    m_fvalues.Add(New CLS_FieldValues("Sucursal", .Sucursal, ModEnums.FieldType.Normal))
                End With
                Return InsertinBook(m_BookNamePrefix, m_fvalues, Nothing, ConnectionString)
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_UserInfoDAO.Insert: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Modificar los datos de un user sucursal
    ''' </summary>
    ''' <param name="UserSucursalInfo">Datos del user sucursal a modificar</param>
    ''' <returns>Valor Entero 0 si fue exitoso o diferente de 0 si falló</returns>
    ''' <remarks>Si la modificación Falla devuelve una excepción</remarks>
    Public Function Update(ByVal UserSucursalInfo As CLS_UserSucursalInfo) As Integer
        Try
            If UserSucursalInfo IsNot Nothing Then
                With UserSucursalInfo
                    Dim m_fvalues As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                    m_fvalues.Add(New CLS_FieldValues("num_doc", .Id, ModEnums.FieldType.Key))
                    m_fvalues.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario, ModEnums.FieldType.Normal))
                    m_fvalues.Add(New CLS_FieldValues("Sucursal", .Sucursal, ModEnums.FieldType.Normal))

                    Return UpdateinBook(m_BookNamePrefix, m_fvalues, Nothing, UserSucursalInfo.Id)

                End With
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_UserSucursalInfoDAO.Update: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Estblece la cancelación de un user sucursal
    ''' </summary>
    ''' <param name="UserSucursalInfo">Datos del user sucursal a cancelar</param>
    ''' <returns>Valor Entero 0 si fue exitoso o diferente de 0 si falló</returns>
    ''' <remarks>Si la Cancelación Falla devuelve una excepción</remarks>
    Public Function Delete(ByVal UserSucursalInfo As CLS_UserSucursalInfo) As Integer
        Try
            If UserSucursalInfo IsNot Nothing Then
                With UserSucursalInfo
                    Dim tableName As String = GetHeaderTableName(m_BookNamePrefix)
                    Dim sql As String = String.Format("DELETE FROM {0} WHERE ASIGNADOAUSUARIO='{1}' AND SUCURSAL='{2}';", tableName,
                                                      Replace(UserSucursalInfo.Usuario, "'", "''"), Replace(UserSucursalInfo.Sucursal, "'", "''"))
                    Return SqlHelper.ExecuteNonQuery(sql, Me.ConnectionString)
                End With
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_UserSucursalInfoDAO.Delete: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Establece la cancelación de las user sucursales de un usuario
    ''' </summary>
    ''' <param name="Filtro">Datos del user sucursal a cancelar</param>
    ''' <returns>Valor Entero 0 si fue exitoso o diferente de 0 si falló</returns>
    ''' <remarks>Si la Cancelación Falla devuelve una excepción</remarks>
    Public Function DeleteByUser(ByVal Filtro As String) As Integer
        Try
            If Not String.IsNullOrEmpty(Filtro) Then
                Dim tableName As String = GetHeaderTableName(m_BookNamePrefix)
                Dim sql As String = String.Format("DELETE FROM {0} WHERE {1};", tableName,
                                                  Filtro)
                Return SqlHelper.ExecuteNonQuery(sql, Me.ConnectionString)
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_UserSerieInfoDAO.DeleteByUser: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
End Class
End Namespace
