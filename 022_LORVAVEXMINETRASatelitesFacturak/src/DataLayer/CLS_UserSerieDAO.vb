Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
Public Class CLS_UserSerieDAO
    Inherits CLS_BaseDataObject

#Region "Declaraciones"
    Public Const m_BookNamePrefix As String = "eFact_UserSerie"
#End Region

    ''' <summary>
    ''' Consulta las series de un usuario
    ''' </summary>
    ''' <param name="Filtro">Filtro Sql</param>
    ''' <returns>Lista</returns>
    Public Function GetUserSerie(ByVal Filtro As String) As List(Of CLS_UserSerieInfo)
        Dim m_qry As String = ""
        Dim result As List(Of CLS_UserSerieInfo) = Nothing
        Try
            Dim dts As DataTable
            Dim m_lista As New List(Of CLS_UserSerieInfo)
            Dim m_maestra As New CLS_MAESTRA
            With m_maestra
                .ConnectionString = ConnectionString
                Dim m_bookName As String = m_maestra.GetHeaderTableName(m_BookNamePrefix)

                If String.IsNullOrEmpty(m_bookName) Then
                    Throw New Exception("No existe book eFact_UserSerie...")
                End If
                m_qry = String.Format("select * from {0} where (num_doc>0) and {1};", m_bookName, Filtro)
            End With

            dts = SqlHelper.ExecuteDatatable(m_qry, ConnectionString)
            If Not dts Is Nothing AndAlso dts.Rows.Count > 0 Then
                For Each dr As DataRow In dts.Rows
                    Dim item As New CLS_UserSerieInfo
                    With item
                        .Id = dr("num_doc")
                        If Not IsDBNull(dr("AsignadoAUsuario")) Then .Usuario = dr("AsignadoAUsuario")
                        If Not IsDBNull(dr("Serie")) Then .Serie = dr("Serie")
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
    ''' Consulta las series de un usuario
    ''' </summary>
    ''' <param name="Filtro">Filtro Sql</param>
    ''' <returns>Tabla</returns>
    Public Function GetUserSerieAsDataTable(ByVal Filtro As String) As DataTable
        Dim m_qry As String = ""
        Dim result As DataTable = Nothing
        Try
            Dim dts As DataTable
            Dim m_lista As New List(Of CLS_UserSerieInfo)
            Dim m_maestra As New CLS_MAESTRA
            With m_maestra
                .ConnectionString = ConnectionString
                Dim m_bookName As String = m_maestra.GetHeaderTableName(m_BookNamePrefix)
                Dim m_foliosBookName As String = m_maestra.GetHeaderTableName("eFact_Folios")

                If String.IsNullOrEmpty(m_bookName) Then
                    Throw New Exception("No existe book eFact_UserSerie...")
                End If
                m_qry = String.Format("select us.AsignadoAUsuario, us.Serie, s.* from {0} us inner join {2} s on us.serie=s.series where (us.num_doc>0) and s.num_doc>0 and s.Active=1 and {1};", m_bookName, Filtro, m_foliosBookName)
            End With

            dts = SqlHelper.ExecuteDatatable(m_qry, ConnectionString)
            result = dts
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Guarda un User Serie
    ''' </summary>
    ''' <param name="UserSerieInfo">Datos del user serie a guardar</param>
    ''' <returns>Valor Entero 0 si fue exitoso o diferente de 0 si falló</returns>
    ''' <remarks>Si la inserción Falla devuelve una excepción</remarks>
    Public Function Insert(ByVal UserSerieInfo As CLS_UserSerieInfo) As Integer
        Try
            If UserSerieInfo IsNot Nothing Then
                Dim m_fvalues As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                With UserSerieInfo
                    m_fvalues.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario, ModEnums.FieldType.Normal))
                    m_fvalues.Add(New CLS_FieldValues("Serie", .Serie, ModEnums.FieldType.Normal))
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
    ''' Modificar los datos de un user serie
    ''' </summary>
    ''' <param name="UserSerieInfo">Datos del user serie a modificar</param>
    ''' <returns>Valor Entero 0 si fue exitoso o diferente de 0 si falló</returns>
    ''' <remarks>Si la modificación Falla devuelve una excepción</remarks>
    Public Function Update(ByVal UserSerieInfo As CLS_UserSerieInfo) As Integer
        Try
            If UserSerieInfo IsNot Nothing Then
                With UserSerieInfo
                Dim m_fvalues As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                    m_fvalues.Add(New CLS_FieldValues("num_doc", .Id, ModEnums.FieldType.Key))
                    m_fvalues.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario, ModEnums.FieldType.Normal))
                    m_fvalues.Add(New CLS_FieldValues("Serie", .Serie, ModEnums.FieldType.Normal))

                    Return UpdateinBook(m_BookNamePrefix, m_fvalues, Nothing, UserSerieInfo.Id, ConnectionString)

                End With
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_UserSerieInfoDAO.Update: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Estblece la cancelación de un user serie
    ''' </summary>
    ''' <param name="UserSerieInfo">Datos del user serie a cancelar</param>
    ''' <returns>Valor Entero 0 si fue exitoso o diferente de 0 si falló</returns>
    ''' <remarks>Si la Cancelación Falla devuelve una excepción</remarks>
    Public Function Delete(ByVal UserSerieInfo As CLS_UserSerieInfo) As Integer
        Try
            If UserSerieInfo IsNot Nothing Then
                With UserSerieInfo
                    Dim tableName As String = GetHeaderTableName(m_BookNamePrefix)
                    Dim sql As String = String.Format("DELETE FROM {0} WHERE ASIGNADOAUSUARIO='{1}' AND SERIE='{2}';", tableName,
                                                      Replace(UserSerieInfo.Usuario, "'", "''"), Replace(UserSerieInfo.Serie, "'", "''"))
                    Return SqlHelper.ExecuteNonQuery(sql, Me.ConnectionString)
                End With
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_UserSerieInfoDAO.Delete: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Establece la cancelación de los user series un usuario
    ''' </summary>
    ''' <param name="Filtro">Datos del user serie a cancelar</param>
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
