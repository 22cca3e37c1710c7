' Reads, inserts, updates and deletes user-to-series assignments kept in the Aud_UserSerie book,
' using the ConnectionString inherited from CLS_BaseDataObject. Reads and deletes look up the
' book's header table name at run time and run SQL built by hand through SqlHelper, with the
' caller's filter text appended as the WHERE condition. Inserts and updates instead pass a list of
' CLS_FieldValues to the eBOOK Functions helpers, keyed by the constant book name. Insert, Update
' and DeleteByUser write any failure to the console, then throw a new exception whose message
' starts with the class and method name.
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
''' Book [Aud_UserSerie] Access Class
''' </summary>
Public Class CLS_UserSerieDAO
    Inherits CLS_BaseDataObject
    ''' <summary>
    ''' Book Name
    ''' </summary>
    Public Const m_BookNamePrefix As String = "Aud_UserSerie"

    ''' <summary>
    ''' Does no setup of its own; every method below reads ConnectionString from the base class.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Gets the series defined for the users that match the filter
    ''' </summary>
    ''' <param name="Filtro">Filter String</param>
    ''' <returns>List of user-series relationships</returns>
    Public Function GetUserSerie(Filtro As String) As List(Of CLS_UserSerieInfo)
        ' Looks up the physical header table for the book, selects its rows that match the filter
        ' and maps each row to a CLS_UserSerieInfo; when the query returns no rows, the list comes
        ' back empty.
        Dim m_Statement As String = ""
        Dim oTable As DataTable = Nothing
        Dim oList As New List(Of CLS_UserSerieInfo)
        Dim m_BaseDatosDAO As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim HeaderTbl As String
        Try
            m_BaseDatosDAO = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }

            ' An empty or null table name means the book is not defined, so the method stops here
            ' rather than build SQL against a blank table name.
            HeaderTbl = m_BaseDatosDAO.GetHeaderTableName(m_BookNamePrefix)
            If String.IsNullOrEmpty(HeaderTbl) Then Throw New Exception("No existe book Aud_UserSerie...")

            ' Filtro is inserted word for word as a SQL condition, so it must be a complete
            ' boolean expression; for example, Serie = 'A' gives select * from <table> where
            ' (num_doc>0) and Serie = 'A';
            m_Statement = String.Format("select * from {0} where (num_doc>0) and {1};", HeaderTbl, Filtro)
            oTable = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(m_Statement, ConnectionString)
            If ((Not (oTable) Is Nothing) And (oTable.Rows.Count > 0)) Then
                For Each objRow As DataRow In oTable.Rows
                    Dim oUserSerieInfo As New CLS_UserSerieInfo
                    With oUserSerieInfo
                        ' num_doc is read without a DBNull check; the num_doc>0 condition in the
                        ' query already drops rows whose num_doc is NULL, because NULL > 0 is not
                        ' true.
                        .Id = CInt(objRow.Item("num_doc"))
                        ' NULL columns are skipped, which leaves Usuario or Serie at the default
                        ' that CLS_UserSerieInfo gives them.
                        If (Not IsDBNull(objRow.Item("AsignadoAUsuario"))) Then .Usuario = CStr(objRow.Item("AsignadoAUsuario"))
                        If (Not IsDBNull(objRow.Item("Serie"))) Then .Serie = CStr(objRow.Item("Serie"))
                    End With
                    oList.Add(oUserSerieInfo)
                Next
            End If
            Return oList
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Inserts a relationship between an User and a Serie
    ''' </summary>
    ''' <param name="UserSerieInfo">User-Serie Entity</param>
    ''' <returns>Number of inserted rows</returns>
    Public Function Insert(UserSerieInfo As CLS_UserSerieInfo) As Integer
        Try
            ' A Nothing entity raises an exception that the Catch below wraps again, so the caller
            ' sees a message starting with CLS_UserSerieDAO.Insert: followed by the original text.
            If (Not (UserSerieInfo) Is Nothing) Then
                Dim fldlst As New List(Of CLS_FieldValues)
                With UserSerieInfo
                    ' Only the user and series columns are sent; num_doc is not part of the insert
                    ' field list.
                    fldlst.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario, ModEnums.FieldType.dtCHAR))
                    fldlst.Add(New CLS_FieldValues("Serie", .Serie, ModEnums.FieldType.dtCHAR))
                End With

                ' The returned count is whatever InsertinBook reports for this book name and field
                ' list.
                Return Functions.InsertinBook(m_BookNamePrefix, fldlst, Nothing, ConnectionString)
            Else
                Throw New System.Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' The new exception carries only the prefixed message text, not the type or stack of
            ' the exception that was caught.
            Dim msg As String = String.Format("CLS_UserSerieDAO.Insert: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New System.Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Updates a relationship between an User and a Serie
    ''' </summary>
    ''' <param name="UserSerieInfo">User-Serie Entity</param>
    ''' <returns>Number of updated rows</returns>
    Public Function Update(UserSerieInfo As CLS_UserSerieInfo) As Integer
        Try
            If (Not (UserSerieInfo) Is Nothing) Then
                With UserSerieInfo
                    Dim fldlst As New List(Of CLS_FieldValues)
                    ' Id is sent both as the num_doc field and as a separate argument to
                    ' UpdateinBook; GetUserSerie fills Id from num_doc, so an entity read there
                    ' can be passed back after its Usuario or Serie is changed.
                    fldlst.Add(New CLS_FieldValues("num_doc", CStr(.Id), ModEnums.FieldType.dtINTCOD))
                    fldlst.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario, ModEnums.FieldType.dtCHAR))
                    fldlst.Add(New CLS_FieldValues("Serie", .Serie, ModEnums.FieldType.dtCHAR))

                    Return Functions.UpdateinBook(m_BookNamePrefix, fldlst, Nothing, UserSerieInfo.Id, ConnectionString)
                End With
            Else
                Throw New System.Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_UserSerieDAO.Update: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New System.Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Removes a defined relationship between user and series
    ''' </summary>
    ''' <param name="Filtro">Filter condition</param>
    ''' <returns>Number of deleted rows</returns>
    Public Function DeleteByUser(Filtro As String) As Integer
        Try
            ' A null or empty filter is rejected before any SQL is built, so this method never
            ' sends a DELETE without a WHERE clause.
            If (Not (String.IsNullOrEmpty(Filtro))) Then
                ' Here the table name comes from the shared Functions.GetHeaderTableName, not from
                ' a CLS_MAESTRA instance as in GetUserSerie.
                Dim tName As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(m_BookNamePrefix)
                ' Filtro is raw SQL, as in GetUserSerie, but without the num_doc>0 condition; for
                ' example, AsignadoAUsuario = 'U1' removes every series row assigned to that user.
                Dim m_Statement As String = String.Format("DELETE FROM {0} WHERE {1};", tName, Filtro)
                ' Returns the affected-row count that ExecuteNonQuery reports.
                Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(m_Statement, ConnectionString)
            Else
                Throw New System.Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_UserSerieDAO.DeleteByUser: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New System.Exception(msg)
        End Try
    End Function

End Class
End Namespace
