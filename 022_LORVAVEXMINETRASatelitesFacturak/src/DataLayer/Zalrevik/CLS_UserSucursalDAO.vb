' Reads, inserts, updates and deletes user-to-branch (Sucursal) assignments kept in the
' Aud_UserSucursal book. Reads and deletes look up the book's header table at run time and run SQL
' built by hand through SqlHelper, with a caller-supplied filter as the WHERE condition. Inserts
' and updates build a list of CLS_FieldValues and pass it to the eBOOK Functions helpers under the
' constant book name. Insert, Update and DeleteByUser write errors to the console and throw a new
' exception whose message is prefixed with the class and method name.
Option Strict Off
Imports System
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities.Zalrevik
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Namespace DataLayer.Zalrevik
''' <summary>
''' Book [Aud_UserSucursal] Access Class
''' </summary>
Public Class CLS_UserSucursalDAO
    Inherits CLS_BaseDataObject
    ''' <summary>
    ''' Book Name
    ''' </summary>
    Public Const m_BookNamePrefix As String = "Aud_UserSucursal"

    ''' <summary>
    ''' Does no setup of its own; the connection string used below is the one inherited from
    ''' CLS_BaseDataObject.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Returns the user-branch rows that match Filtro, mapped to CLS_UserSucursalInfo; when the
    ''' query returns no rows, the list comes back empty.
    ''' </summary>
    Public Function GetUserSucursal(ByVal Filtro As String) As List(Of CLS_UserSucursalInfo)
        Dim m_Statement As String = ""
        Dim oTable As DataTable = Nothing
        Dim oList As New List(Of CLS_UserSucursalInfo)
        Dim m_BaseDatosDAO As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim HeaderTbl As String
        Try
            m_BaseDatosDAO = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }

            ' An empty or null header table name means the book is not defined, and the exception
            ' on the next line stops the read.
            HeaderTbl = m_BaseDatosDAO.GetHeaderTableName(m_BookNamePrefix)
            If String.IsNullOrEmpty(HeaderTbl) Then Throw New Exception("No existe book Aud_UserSucursal...")

            ' Filtro must be a full SQL boolean expression; for example, Sucursal = '01' yields
            ' select * from <table> where (num_doc>0) and Sucursal = '01';
            m_Statement = String.Format("select * from {0} where (num_doc>0) and {1};", HeaderTbl, Filtro)
            oTable = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(m_Statement, ConnectionString)
            If ((Not (oTable) Is Nothing) And (oTable.Rows.Count > 0)) Then
                For Each objRow As DataRow In oTable.Rows
                    Dim oUserSucursalInfo As New CLS_UserSucursalInfo
                    With oUserSucursalInfo
                        ' Rows with a NULL num_doc never reach this line, because NULL > 0 fails
                        ' the query's num_doc>0 condition.
                        .Id = CInt(objRow.Item("num_doc"))
                        ' NULL user or branch columns are skipped, which leaves the property at
                        ' its default.
                        If (Not IsDBNull(objRow.Item("AsignadoAUsuario"))) Then .Usuario = CStr(objRow.Item("AsignadoAUsuario"))
                        If (Not IsDBNull(objRow.Item("Sucursal"))) Then .Sucursal = CStr(objRow.Item("Sucursal"))
                    End With
                    oList.Add(oUserSucursalInfo)
                Next
            End If
            Return oList
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Inserta la relación entre usuario y sucursal
    ''' </summary>
    ''' <param name="UserSucursalInfo">Entidad de datos</param>
    ''' <returns>Cantidad de filas insertadas</returns>
    Public Function Insert(UserSucursalInfo As CLS_UserSucursalInfo) As Integer
        Try
            ' A Nothing entity throws, and the Catch below wraps that error like any other,
            ' prefixed with CLS_UserSucursalDAO.Insert:.
            If (Not (UserSucursalInfo) Is Nothing) Then
                Dim fldlst As New List(Of CLS_FieldValues)
                With UserSucursalInfo
                    ' num_doc is not sent; only the user and branch columns go into the insert
                    ' field list.
                    fldlst.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario, ModEnums.FieldType.dtCHAR))
                    fldlst.Add(New CLS_FieldValues("Sucursal", .Sucursal, ModEnums.FieldType.dtCHAR))
                End With

                Return Functions.InsertinBook(m_BookNamePrefix, fldlst, Nothing, ConnectionString)
            Else
                Throw New System.Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' Only the message text carries over into the new exception; the original exception
            ' type and stack are not kept.
            Dim msg As String = String.Format("CLS_UserSucursalDAO.Insert: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New System.Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Actualiza la relación entre sucursal y usuario
    ''' </summary>
    ''' <param name="UserSucursalInfo">Entidad de datos</param>
    ''' <returns>Cantidad de filas actualizadas</returns>
    Public Function Update(UserSucursalInfo As CLS_UserSucursalInfo) As Integer
        Try
            If (Not (UserSucursalInfo) Is Nothing) Then
                With UserSucursalInfo
                    Dim fldlst As New List(Of CLS_FieldValues)
                    ' The row is identified by Id, which is sent both as the num_doc field and as
                    ' the separate Id argument to UpdateinBook; GetUserSucursal fills Id from
                    ' num_doc.
                    fldlst.Add(New CLS_FieldValues("num_doc", CStr(.Id), ModEnums.FieldType.dtINTCOD))
                    fldlst.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario, ModEnums.FieldType.dtCHAR))
                    fldlst.Add(New CLS_FieldValues("Sucursal", .Sucursal, ModEnums.FieldType.dtCHAR))

                    Return Functions.UpdateinBook(m_BookNamePrefix, fldlst, Nothing, UserSucursalInfo.Id)
                End With
            Else
                Throw New System.Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_UserSucursalDAO.Update: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New System.Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Removes a defined relationship between user and sucursal
    ''' </summary>
    ''' <param name="Filtro">Filter condition</param>
    ''' <returns>Number of deleted rows</returns>
    Public Function DeleteByUser(Filtro As String) As Integer
        Try
            ' A null or empty filter is refused, so no DELETE without a WHERE clause is built.
            If (Not (String.IsNullOrEmpty(Filtro))) Then
                ' The table name comes from the shared Functions.GetHeaderTableName rather than
                ' from the CLS_MAESTRA instance used by GetUserSucursal.
                Dim tName As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(m_BookNamePrefix)
                ' Unlike the select, there is no num_doc>0 condition; for example,
                ' AsignadoAUsuario = 'U1' deletes every branch row assigned to that user.
                Dim m_Statement As String = String.Format("DELETE FROM {0} WHERE {1};", tName, Filtro)
                ' Returns the affected-row count from ExecuteNonQuery.
                Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(m_Statement, ConnectionString)
            Else
                Throw New System.Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_UserSucursalDAO.DeleteByUser: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New System.Exception(msg)
        End Try
    End Function

End Class
End Namespace
