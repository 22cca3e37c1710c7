' Keeps one row per input file in table dbFilesProcessed, holding its file names, processed and
' error flags, operation and comprobante ids, date and folio. A row is created once, and the
' identity it gets is written back onto the CLS_FileInfo so later updates can address it by ID.
' From then on the row is either fully rewritten or only its flags change. Lookups go the other
' way: a row is found by file name and mapped into a new object, or all pending rows are returned
' raw as a table. Each method opens its own connection from CONFIG.SystemConnectionString and
' closes it before returning, so no connection state is shared between calls.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports System.Data.SqlClient

Public Class CLS_FileInfoDAO

    ''' <summary>
    ''' Text columns are passed as parameters, and Nothing is replaced by an empty string. The
    ''' flags, the ids and Fecha (as month/day/year text) are spliced into the statement text. Any
    ''' failure is rethrown as a new Exception whose message carries the method name; the original
    ''' exception type is not passed on.
    ''' </summary>
    Public Function Insert(FilesInfo As CLS_FileInfo) As Integer
        Try
            Dim rc As Integer
            Dim sqlquery As String

            sqlquery = "insert into dbFilesProcessed(fileName,fileNameEnc,fileNameDet,fileNameCCE,isProcessed,ID_Operation,ID_Comprobante,Error,fecha,FolioSerie,FolioNumber)"
            ' Example: IsProcessed=True and IsError=False put 1 into {0} and 0 into {3}, so both
            ' columns receive plain integer literals.
            sqlquery &= String.Format("values(@fileName,@fileNameEnc,@fileNameDet,@fileNameCCE,{0},{1},{2},'{3}','{4}',@folioSerie,@folioNumber);",
                                      IIf(FilesInfo.IsProcessed, 1, 0),
                                      FilesInfo.OperationID,
                                      FilesInfo.ComprobanteID,
                                      IIf(FilesInfo.IsError, 1, 0),
                                      Format(FilesInfo.Fecha, "MM/dd/yyyy"))
            ' Runs in the same batch as the insert, so ExecuteScalar returns the identity of the
            ' new row rather than a row count.
            sqlquery &= " select @@IDENTITY"


            Using cn As New SqlClient.SqlConnection(CONFIG.SystemConnectionString)
                Using cm As New SqlClient.SqlCommand(sqlquery, cn)
                    cm.Parameters.AddWithValue("@fileName", If(FilesInfo.FileName, String.Empty))
                    cm.Parameters.AddWithValue("@fileNameEnc", If(FilesInfo.FileEncabezado, String.Empty))
                    cm.Parameters.AddWithValue("@fileNameDet", If(FilesInfo.FileDetalle, String.Empty))
                    cm.Parameters.AddWithValue("@fileNameCCE", If(FilesInfo.FileCCE, String.Empty))
                    cm.Parameters.AddWithValue("@folioSerie", If(FilesInfo.FolioSerie, String.Empty))
                    cm.Parameters.AddWithValue("@folioNumber", FilesInfo.FolioNumber)
                    cn.Open()
                    rc = cm.ExecuteScalar()
                    ' Stored on the caller's object as well as returned, so a later Update or
                    ' UpdateStatusProcessed on the same object targets this row.
                    FilesInfo.ID = rc
                    cn.Close()
                End Using
            End Using
            Return rc
        Catch ex As Exception
            Throw New Exception($"CLS_FileInfoDAO.Insert: {ex.Message}")
        End Try

    End Function

    ''' <summary>
    ''' Overwrites every tracked column of the row whose ID equals FileInfo.ID, so ID must already
    ''' be set by Insert or GetFileInfoByName. Returns the number of rows affected, which is 0 when
    ''' no row has that ID. Failures are rewrapped as in Insert.
    ''' </summary>
    Public Function Update(FileInfo As CLS_FileInfo) As Integer
        Try
            Dim rc As Integer
            Dim sqlquery As String

            sqlquery = "update dbFilesProcessed "
            sqlquery &= "set FileName=@fileName,"
            sqlquery &= "FileNameEnc=@fileNameEnc,"
            sqlquery &= "FileNameDet=@fileNameDet,"
            sqlquery &= "FileNameCCE=@fileNameCCE,"
            sqlquery &= "IsProcessed=" & IIf(FileInfo.IsProcessed, 1, 0) & ","
            sqlquery &= "ID_OPERATION=" & FileInfo.OperationID.ToString & ","
            sqlquery &= "ID_COMPROBANTE=" & FileInfo.ComprobanteID.ToString & ","
            sqlquery &= "Error=" & IIf(FileInfo.IsError, 1, 0) & ","
            sqlquery &= "Fecha='" & Format(FileInfo.Fecha, "MM/dd/yyyy") & "',"
            sqlquery &= "FolioSerie=@folioSerie,"
            sqlquery &= "FolioNumber=" & FileInfo.FolioNumber.ToString & " "
            ' Each full update also resets IsSaved, IsGenerated and IsSend to 0, marking the row
            ' as not yet saved, generated or sent.
            sqlquery &= ","
            sqlquery &= "IsSaved=0,"
            sqlquery &= "IsGenerated=0,"
            sqlquery &= "IsSend=0 "
            sqlquery &= "where (ID=" & FileInfo.ID.ToString & ")"


            Using cn As New SqlClient.SqlConnection(CONFIG.SystemConnectionString)
                Using cm As New SqlClient.SqlCommand(sqlquery, cn)
                    cm.Parameters.AddWithValue("@fileName", If(FileInfo.FileName, String.Empty))
                    cm.Parameters.AddWithValue("@fileNameEnc", If(FileInfo.FileEncabezado, String.Empty))
                    cm.Parameters.AddWithValue("@fileNameDet", If(FileInfo.FileDetalle, String.Empty))
                    cm.Parameters.AddWithValue("@fileNameCCE", If(FileInfo.FileCCE, String.Empty))
                    cm.Parameters.AddWithValue("@folioSerie", If(FileInfo.FolioSerie, String.Empty))
                    cn.Open()
                    rc = cm.ExecuteNonQuery()
                    cn.Close()
                End Using
            End Using
            Return rc
        Catch ex As Exception
            Throw New Exception($"CLS_FileInfoDAO.Update: {ex.Message}")
        End Try

    End Function

    ''' <summary>
    ''' Changes only isProcessed and Error and leaves all other columns alone. There is no Try here,
    ''' so database exceptions reach the caller unwrapped. Returns the affected row count.
    ''' </summary>
    Public Function UpdateStatusProcessed(FileInfo As CLS_FileInfo) As Integer
        Dim rc As Integer
        Dim sqlquery As String

        sqlquery = "update dbFilesProcessed set isProcessed=" & IIf(FileInfo.IsProcessed, 1, 0) & ", Error=" & IIf(FileInfo.IsError, 1, 0) & " where ID=" & FileInfo.ID & ";"
        Using cn As New SqlClient.SqlConnection(CONFIG.SystemConnectionString)
            Using cm As New SqlClient.SqlCommand(sqlquery, cn)
                cn.Open()
                rc = cm.ExecuteNonQuery()
                cn.Close()
            End Using
        End Using

        Return rc
    End Function

    ''' <summary>
    ''' The name is trimmed before matching, so a Nothing argument fails at Trim. When several rows
    ''' share the name, only the first returned row is used. Returns Nothing when no row matches.
    ''' Numeric columns holding DBNull leave the object's property untouched, while text columns
    ''' become empty strings through ToString.
    ''' </summary>
    Public Function GetFileInfoByName(FileName As String) As CLS_FileInfo
        Dim sqlQuery As String
        Dim dt As New DataTable

        sqlQuery = "SELECT * FROM dbFilesProcessed WHERE fileName=@fileName"

        Using cn As New SqlClient.SqlConnection(CONFIG.SystemConnectionString)
            Using cm As New SqlClient.SqlCommand(sqlQuery, cn)
                cm.Parameters.AddWithValue("@fileName", FileName.Trim)
                Using da As New SqlClient.SqlDataAdapter(cm)
                    cn.Open()
                    da.Fill(dt)
                    cn.Close()
                End Using
            End Using
        End Using

        If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
            Dim rc As New CLS_FileInfo
            With rc
                If Not IsDBNull(dt.Rows(0)("ID")) Then
                    .ID = dt.Rows(0)("ID")
                End If
                .FileName = dt.Rows(0)("fileName").ToString.Trim
                .FileEncabezado = dt.Rows(0)("fileNameEnc").ToString.Trim
                .FileDetalle = dt.Rows(0)("fileNameDet").ToString.Trim
                .FileCCE = dt.Rows(0)("fileNameCCE").ToString.Trim
                If Not IsDBNull(dt.Rows(0)("isProcessed")) Then
                    .IsProcessed = dt.Rows(0)("isProcessed")
                End If
                If Not IsDBNull(dt.Rows(0)("ID_Operation")) Then
                    .OperationID = dt.Rows(0)("ID_Operation")
                End If
                If Not IsDBNull(dt.Rows(0)("ID_Comprobante")) Then
                    .ComprobanteID = dt.Rows(0)("ID_Comprobante")
                End If
                If Not IsDBNull(dt.Rows(0)("FolioNumber")) Then
                    .FolioNumber = dt.Rows(0)("FolioNumber")
                End If
                .FolioSerie = dt.Rows(0)("FolioSerie").ToString.Trim
                ' Assigned without a DBNull guard, so this relies on the error column holding a
                ' value in the matched row.
                .IsError = dt.Rows(0)("error")
            End With
            Return rc
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the pending rows as an untyped table, which is empty when none are pending. Under
    ''' SQL comparison rules a NULL in isProcessed or error makes the condition unknown, so such
    ''' rows are not returned either.
    ''' </summary>
    Public Function GetFilesToProcesses() As DataTable
        Dim rc As New DataTable
        Dim sqlQuery As String

        sqlQuery = "select * from dbFilesProcessed where (isProcessed<>1)and(error<>1)"

        Using cn As New SqlClient.SqlConnection(CONFIG.SystemConnectionString)
            Using cm As New SqlClient.SqlCommand(sqlQuery, cn)
                Using da As New SqlClient.SqlDataAdapter(cm)
                    cn.Open()
                    da.Fill(rc)
                    cn.Close()
                End Using
            End Using
        End Using

        Return rc
    End Function
End Class
