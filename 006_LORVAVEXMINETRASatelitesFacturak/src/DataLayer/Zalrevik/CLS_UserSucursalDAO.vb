' Manages rows that assign a branch (Sucursal) to a user, stored in the book whose table is
' resolved from the prefix Aud_UserSucursal. Reads and deletes build SQL directly on the resolved
' table name with a caller-supplied condition. Inserts and updates go through the shared book
' functions with a list of field values. Each row becomes a CLS_UserSucursalInfo whose Id is the
' num_doc column, and that Id is the key Update later sends back. Insert, Update and DeleteByUser
' report failures by writing to the console and rethrowing with the class and method name in
' front.
#Region "Imports"

Imports System.Data.SqlClient

Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities.Zalrevik
Imports LORVAVEX.MINETRA.CoreFoundation.Common.CFDTypes
Imports LORVAVEX.MINETRA.CoreFoundation.Common.RulesBase
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Constants
Imports LORVAVEX.PROCNASA.DataAccess

Imports log = LORVAVEX.MINETRA.CoreFoundation.Common.Logger.CLS_Logger
Imports lc = LORVAVEX.MINETRA.CoreFoundation.Common.Constants

#End Region

Namespace DataLayer.Zalrevik

    Public Class CLS_UserSucursalDAO
        Inherits CLS_BaseDataObject


        ''' <summary>
        ''' The lookup in GetUserSucursal, the helper calls in Insert and Update, and the table name
        ''' in DeleteByUser all depend on this prefix.
        ''' </summary>
        Public Const m_BookNamePrefix As String = "Aud_UserSucursal"


#Region "FUNCTIONS"


        ''' <summary>
        ''' Filtro must be a full SQL condition, since it is joined with AND to num_doc&gt;0. For
        ''' example, Sucursal='N01' selects only positive num_doc rows for that branch.
        ''' </summary>
        Public Function GetUserSucursal(ByVal Filtro As String) As List(Of CLS_UserSucursalInfo)
            Dim lst As List(Of CLS_UserSucursalInfo) = Nothing
            Dim dtVal As DataTable
            Dim UserSucursalInfoList As New List(Of CLS_UserSucursalInfo)
            Try

                Dim obd As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                ' The prefix is resolved to a table through CLS_MAESTRA using this object's
                ' connection string. An empty name stops the read with an exception before any SQL
                ' is built.
                Dim BookName As String = obd.GetHeaderTableName(m_BookNamePrefix)
                If String.IsNullOrEmpty(BookName) Then
                    Throw New Exception("No existe book Aud_UserSucursal...")
                End If
                dtVal = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0) and {1};", BookName, Filtro), Me.ConnectionString)
                ' If no rows match, the list stays empty and is still returned, so callers can
                ' iterate without a null check.
                If dtVal IsNot Nothing And dtVal.Rows.Count > 0 Then
                    For Each drVal As DataRow In dtVal.Rows
                        Dim UserSucursalInfo As New CLS_UserSucursalInfo
                        With UserSucursalInfo
                            ' Id always comes from num_doc. AsignadoAUsuario and Sucursal are
                            ' copied only when they are not DBNull.
                            .Id = CInt(drVal("num_doc"))
                            If Not IsDBNull(drVal("AsignadoAUsuario")) Then .Usuario = drVal("AsignadoAUsuario")
                            If Not IsDBNull(drVal("Sucursal")) Then .Sucursal = drVal("Sucursal")
                        End With
                        UserSucursalInfoList.Add(UserSucursalInfo)
                    Next
                End If
                lst = UserSucursalInfoList

            Catch ex As Exception
                Throw ex
            End Try
            Return lst
        End Function

        ''' <summary>
        ''' Only the user and branch fields are passed; the book layer supplies num_doc. Its integer
        ''' result is returned as is.
        ''' </summary>
        Public Function Insert(ByVal UserSucursalInfo As CLS_UserSucursalInfo) As Integer
            Try
                If UserSucursalInfo Is Nothing Then
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If

                Dim lstFields As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                With UserSucursalInfo
                    lstFields.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario))
                    lstFields.Add(New CLS_FieldValues("Sucursal", .Sucursal))
                End With

                Dim Res As Integer = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookNamePrefix, lstFields, Nothing, Me.ConnectionString)

                Return Res

            Catch ex As Exception
                ' The message becomes, for example, "CLS_UserSucursalDAO.Insert: " followed by the
                ' original text. It is printed and thrown again as a plain Exception.
                Dim sMsg As String = String.Format("CLS_UserSucursalDAO.Insert: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' The field list repeats num_doc as a NumberField alongside the user and branch. A Nothing
        ''' argument falls through to the throw after the If, and the catch then rewraps it.
        ''' </summary>
        Public Function Update(ByVal UserSucursalInfo As CLS_UserSucursalInfo) As Integer
            Try
                If UserSucursalInfo IsNot Nothing Then
                    With UserSucursalInfo
                        Dim lstFields As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                        lstFields.Add(New CLS_FieldValues("num_doc", .Id, ModEnums.FieldType.NumberField))
                        lstFields.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario))
                        lstFields.Add(New CLS_FieldValues("Sucursal", .Sucursal))
                        Dim Res As Integer
                        ' This call passes only the prefix, the fields and the Id key, with no
                        ' connection string argument.
                        Res = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, lstFields, Nothing, UserSucursalInfo.Id)

                        Return Res
                    End With
                End If
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            Catch ex As Exception
                Dim sMsg As String = String.Format("CLS_UserSucursalDAO.Update: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' Every row matching Filtro is deleted and the number of deleted rows is returned. An
        ''' empty filter raises the exception below instead of running a DELETE with no condition.
        ''' </summary>
        Public Function DeleteByUser(ByVal Filtro As String) As Integer
            Try
                If Not String.IsNullOrEmpty(Filtro) Then
                    Dim TableName As String
                    TableName = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(m_BookNamePrefix)
                    Return SqlHelper.ExecuteNonQuery(String.Format("DELETE FROM {0} WHERE {1};", TableName, Filtro), Me.ConnectionString)
                End If
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            Catch ex As Exception
                Dim sMsg As String = String.Format("CLS_UserSucursalDAO.DeleteByUser: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

#End Region

    End Class

End Namespace
