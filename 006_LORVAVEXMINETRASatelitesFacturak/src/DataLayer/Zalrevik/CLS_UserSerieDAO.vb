' Reads, inserts, updates and deletes rows that assign a series to a user, kept in a book whose
' real table is found from the prefix Aud_UserSerie. GetUserSerie and DeleteByUser first resolve
' that table name and then run SQL built around a WHERE fragment the caller supplies. Insert and
' Update instead pass a list of field values to the shared book functions by prefix. Rows map to
' CLS_UserSerieInfo with num_doc as Id, and Update uses that Id to find the row again. The
' connection string comes from the base data object and is used by the lookups and queries.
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

    Public Class CLS_UserSerieDAO
        Inherits CLS_BaseDataObject


        ''' <summary>
        ''' Both the table-name lookup and the book insert and update helpers take this prefix, so
        ''' it ties all four methods to the same table.
        ''' </summary>
        Public Const m_BookNamePrefix As String = "Aud_UserSerie"



#Region "FUNCTIONS"

        ''' <summary>
        ''' Filtro is placed verbatim after "(num_doc&gt;0) and", so it must be a complete,
        ''' non-empty SQL boolean expression, for example AsignadoAUsuario='ana' giving "... where
        ''' (num_doc&gt;0) and AsignadoAUsuario='ana';".
        ''' </summary>
        Public Function GetUserSerie(ByVal Filtro As String) As List(Of CLS_UserSerieInfo)
            Dim lst As List(Of CLS_UserSerieInfo) = Nothing
            Dim dtVal As DataTable
            Dim UserSerieInfoList As New List(Of CLS_UserSerieInfo)
            Try

                Dim obd As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                ' CLS_MAESTRA turns the prefix into the physical table name. An empty result means
                ' the book is not set up, and the query is never attempted.
                Dim BookName As String = obd.GetHeaderTableName(m_BookNamePrefix)
                If String.IsNullOrEmpty(BookName) Then
                    Throw New Exception("No existe book Aud_UserSerie...")
                End If
                dtVal = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0) and {1};", BookName, Filtro), Me.ConnectionString)
                ' When the query finds no rows, the method returns an empty list rather than
                ' Nothing.
                If dtVal IsNot Nothing And dtVal.Rows.Count > 0 Then
                    For Each drVal As DataRow In dtVal.Rows
                        Dim UserSerieInfo As New CLS_UserSerieInfo
                        With UserSerieInfo
                            ' CInt on num_doc fails if that column is null. The two text columns
                            ' are only assigned when not null, so they otherwise keep the entity's
                            ' defaults.
                            .Id = CInt(drVal("num_doc"))
                            If Not IsDBNull(drVal("AsignadoAUsuario")) Then .Usuario = drVal("AsignadoAUsuario")
                            If Not IsDBNull(drVal("Serie")) Then .Serie = drVal("Serie")
                        End With
                        UserSerieInfoList.Add(UserSerieInfo)
                    Next
                End If
                lst = UserSerieInfoList

            Catch ex As Exception
                Throw ex
            End Try
            Return lst
        End Function

        ''' <summary>
        ''' Only AsignadoAUsuario and Serie are sent and no num_doc is given. The integer that
        ''' InsertinBook returns is passed back unchanged.
        ''' </summary>
        Public Function Insert(ByVal UserSerieInfo As CLS_UserSerieInfo) As Integer
            Try
                If UserSerieInfo Is Nothing Then
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If

                Dim lstFields As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                With UserSerieInfo
                    lstFields.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario))
                    lstFields.Add(New CLS_FieldValues("Serie", .Serie))
                End With

                Dim Res As Integer = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookNamePrefix, lstFields, Nothing, Me.ConnectionString)

                Return Res

            Catch ex As Exception
                ' Errors are written to the console and rethrown as a new exception whose message
                ' starts with "CLS_UserSerieDAO.Insert: " followed by the original message.
                Dim sMsg As String = String.Format("CLS_UserSerieDAO.Insert: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' num_doc is sent as a numeric field, and Id is passed again as the row key. A Nothing
        ''' argument skips to the throw below, and the catch rewraps that message with the method
        ''' prefix.
        ''' </summary>
        Public Function Update(ByVal UserSerieInfo As CLS_UserSerieInfo) As Integer
            Try
                If UserSerieInfo IsNot Nothing Then
                    With UserSerieInfo
                        Dim lstFields As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                        lstFields.Add(New CLS_FieldValues("num_doc", .Id, ModEnums.FieldType.NumberField))
                        lstFields.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario))
                        lstFields.Add(New CLS_FieldValues("Serie", .Serie))
                        Dim Res As Integer
                        Res = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, lstFields, Nothing, UserSerieInfo.Id, Me.ConnectionString)

                        Return Res
                    End With
                End If
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            Catch ex As Exception
                Dim sMsg As String = String.Format("CLS_UserSerieDAO.Update: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' The whole WHERE clause is Filtro, so every matching row is removed and the affected-row
        ''' count is returned. An empty or Nothing filter is refused before any SQL runs.
        ''' </summary>
        Public Function DeleteByUser(ByVal Filtro As String) As Integer
            Try
                If Not String.IsNullOrEmpty(Filtro) Then
                    Dim TableName As String
                    ' Here the table name comes from Functions.GetHeaderTableName rather than
                    ' through CLS_MAESTRA, and no empty-name check follows.
                    TableName = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(m_BookNamePrefix)
                    Return SqlHelper.ExecuteNonQuery(String.Format("DELETE FROM {0} WHERE {1};", TableName, Filtro), Me.ConnectionString)
                End If
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            Catch ex As Exception
                Dim sMsg As String = String.Format("CLS_UserSerieDAO.DeleteByUser: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

#End Region


    End Class

End Namespace
