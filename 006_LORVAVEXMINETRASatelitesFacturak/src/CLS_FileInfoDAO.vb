Imports LORVAVEX.PROCNASA.GLOBAL
Imports System.Data.SqlClient

''' <summary>
''' Clase para la captura de los comprobantes o documentos
''' que previamente ya se han leido y procesado por alguna
''' de las aplicaciones ocos
''' </summary>
''' <remarks></remarks>
Public Class CLS_FileInfoDAO
    ''' <summary>
    ''' Funcion que inserta un comprobante en la base de datos
    ''' </summary>
    ''' <param name="FilesInfo">Objeto con los datos a insertar</param>
    ''' <returns>0 si no se pudo insertar, un numero mayor si tuvo exito</returns>
    ''' <remarks></remarks>
    Public Function Insert(ByVal FilesInfo As CLS_FileInfo) As Integer
        Dim SQL As String = ""
        Dim nId As Integer = 0
        Try
            ' File names go in as parameters, with Nothing stored as an empty string. The
            ' flags are written as 1 or 0, and Fecha as month/day/year text.
            SQL = "insert into dbFilesProcessed(fileName,fileNameEnc,fileNameDet,fileNameCCE,isProcessed,ID_Operation,ID_Comprobante,Error,fecha,FolioSerie,FolioNumber)"
            SQL = SQL & String.Format("values(@FileName,@FileEncabezado,@FileDetalle,@FileCCE,{0},{1},{2},'{3}','{4}',@FolioSerie,@FolioNumber);", _
                                      IIf(FilesInfo.IsProcessed, 1, 0), _
                                      FilesInfo.OperationID, _
                                      FilesInfo.ComprobanteID, _
                                      IIf(FilesInfo.IsError, 1, 0), _
                                      Format(FilesInfo.Fecha, "MM/dd/yyyy"))
            ' The trailing select makes ExecuteScalar return the new row's identity, which is
            ' also written back to FilesInfo.ID.
            SQL = SQL & " select @@IDENTITY"
            Using cnn As New SqlConnection(CONFIG.SystemConnectionString)
                Using Comm As New SqlCommand(SQL, cnn)
                    Comm.Parameters.AddWithValue("@FileName", If(FilesInfo.FileName, ""))
                    Comm.Parameters.AddWithValue("@FileEncabezado", If(FilesInfo.FileEncabezado, ""))
                    Comm.Parameters.AddWithValue("@FileDetalle", If(FilesInfo.FileDetalle, ""))
                    Comm.Parameters.AddWithValue("@FileCCE", If(FilesInfo.FileCCE, ""))
                    Comm.Parameters.AddWithValue("@FolioSerie", If(FilesInfo.FolioSerie, ""))
                    Comm.Parameters.AddWithValue("@FolioNumber", FilesInfo.FolioNumber)
                    cnn.Open()
                    nId = Comm.ExecuteScalar
                    FilesInfo.ID = nId
                    cnn.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw New Exception("CLS_FileInfoDAO.Insert: " & ex.Message)
        End Try
        Return nId
    End Function
    ''' <summary>
    ''' Funcion que actualiza un comprobante en la BD.
    ''' </summary>
    ''' <param name="FileInfo">Objeto con los datos a actualizar</param>
    ''' <returns>Entero</returns>
    ''' <remarks></remarks>
    Public Function Update(ByVal FileInfo As CLS_FileInfo) As Integer
        Dim SQL As String = ""
        Dim nId As Integer = 0
        Try
            ' Every update also resets IsSaved, IsGenerated and IsSend to 0, so any change
            ' returns the file to an unsaved, ungenerated and unsent state.
            SQL = "update dbFilesProcessed "
            SQL = SQL & "set FileName=@FileName,"
            SQL = SQL & "FileNameEnc=@FileEncabezado,"
            SQL = SQL & "FileNameDet=@FileDetalle,"
            SQL = SQL & "FileNameCCE=@FileCCE,"
            SQL = SQL & "IsProcessed=" & IIf(FileInfo.IsProcessed, 1, 0) & ","
            SQL = SQL & "ID_OPERATION=" & FileInfo.OperationID.ToString & ","
            SQL = SQL & "ID_COMPROBANTE=" & FileInfo.ComprobanteID.ToString & ","
            SQL = SQL & "Error=" & IIf(FileInfo.IsError, 1, 0) & ","
            SQL = SQL & "Fecha='" & Format(FileInfo.Fecha, "MM/dd/yyyy") & "',"
            SQL = SQL & "FolioSerie=@FolioSerie,"
            SQL = SQL & "FolioNumber=" & FileInfo.FolioNumber.ToString & " "
            SQL += ","
            SQL += "IsSaved=0,"
            SQL += "IsGenerated=0,"
            SQL += "IsSend=0 "
            ' The row is matched by ID only. An ID that doesn't exist updates nothing and
            ' raises no error.
            SQL = SQL & "where (ID=" & FileInfo.ID.ToString & ")"
            Using cnn As New SqlConnection(CONFIG.SystemConnectionString)
                Using Comm As New SqlCommand(SQL, cnn)
                    Comm.Parameters.AddWithValue("@FileName", If(FileInfo.FileName, ""))
                    Comm.Parameters.AddWithValue("@FileEncabezado", If(FileInfo.FileEncabezado, ""))
                    Comm.Parameters.AddWithValue("@FileDetalle", If(FileInfo.FileDetalle, ""))
                    Comm.Parameters.AddWithValue("@FileCCE", If(FileInfo.FileCCE, ""))
                    Comm.Parameters.AddWithValue("@FolioSerie", If(FileInfo.FolioSerie, ""))
                    cnn.Open()
                    ' Returns the number of rows updated, 0 when no row has that ID.
                    nId = Comm.ExecuteNonQuery
                    cnn.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw New Exception("CLS_FileInfoDAO.Update: " & ex.Message)
        End Try
        Return nId
    End Function
    ''' <summary>
    ''' Actualizacion especial para que el archivo se pueda volver a llenar
    ''' </summary>
    ''' <param name="FileInfo">Objeto con los datos a actualizar</param>
    ''' <returns>Entero</returns>
    ''' <remarks></remarks>
    Public Function UpdateStatusProcessed(ByVal FileInfo As CLS_FileInfo) As Integer
        ' Touches only the two flags. Setting both to False makes the row qualify again for
        ' GetFilesToProcesses. Returns the number of rows affected, which is 0 when the ID is
        ' not found.
        Dim SQL As String = "update dbFilesProcessed set isProcessed=" & IIf(FileInfo.IsProcessed, 1, 0) & ", Error=" & IIf(FileInfo.IsError, 1, 0) & " where ID=" & FileInfo.ID & ";"
        Using cnn As New SqlConnection(CONFIG.SystemConnectionString)
            Using Comm As New SqlCommand(SQL, cnn)
                cnn.Open()
                UpdateStatusProcessed = Comm.ExecuteNonQuery
                cnn.Close()
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Obtiene un comprobante por su nombre
    ''' </summary>
    ''' <param name="FileName">Nombre a buscar</param>
    ''' <returns>si lo enncuentra, un objeto cargado con los valores buscados, si no, nada</returns>
    ''' <remarks></remarks>
    Public Function GetFileInfoByName(ByVal FileName As String) As CLS_FileInfo
        Dim DT As New DataTable
        ' The name is trimmed before matching, and a Nothing name throws. When several rows
        ' share the name, only the first one returned is used.
        Dim SQL As String = "SELECT * FROM dbFilesProcessed WHERE fileName=@FileName"
        Using cnn As New SqlConnection(CONFIG.SystemConnectionString)
            Using Comm As New SqlCommand(SQL, cnn)
                Comm.Parameters.AddWithValue("@FileName", FileName.Trim)
                Using DA As New SqlDataAdapter(Comm)
                    cnn.Open()
                    DA.Fill(DT)
                    cnn.Close()
                End Using
            End Using
        End Using
        If (Not DT Is Nothing) AndAlso (DT.Rows.Count > 0) Then
            Dim tmp As New CLS_FileInfo
            With tmp
                If Not IsDBNull(DT.Rows(0)("ID")) Then .ID = CInt(DT.Rows(0)("ID"))
                ' DBNull.ToString gives an empty string, so the text properties never come
                ' back as Nothing.
                .FileName = DT.Rows(0)("fileName").ToString.Trim
                .FileEncabezado = DT.Rows(0)("fileNameEnc").ToString.Trim
                .FileDetalle = DT.Rows(0)("fileNameDet").ToString.Trim
                .FileCCE = DT.Rows(0)("fileNameCCE").ToString.Trim
                If Not IsDBNull(DT.Rows(0)("isProcessed")) Then .IsProcessed = CBool(DT.Rows(0)("isProcessed"))
                If Not IsDBNull(DT.Rows(0)("ID_Operation")) Then .OperationID = CInt(DT.Rows(0)("ID_Operation"))
                If Not IsDBNull(DT.Rows(0)("ID_Comprobante")) Then .ComprobanteID = CInt(DT.Rows(0)("ID_Comprobante"))
                If Not IsDBNull(DT.Rows(0)("FolioNumber")) Then .FolioNumber = DT.Rows(0)("FolioNumber")
                .FolioSerie = DT.Rows(0)("FolioSerie").ToString.Trim
                .IsError = DT.Rows(0)("error")

            End With
            GetFileInfoByName = tmp
        Else
            GetFileInfoByName = Nothing
        End If
    End Function
    ''' <summary>
    ''' Funcion que nos regresa todos los archivos pendientes por procesar
    ''' </summary>
    ''' <returns>Devuelve un datatable</returns>
    ''' <remarks></remarks>
    Public Function GetFilesToProcesses() As DataTable
        Dim DT As New DataTable
        ' Rows with NULL in isProcessed or error never qualify, because comparing NULL with <>
        ' is not true in SQL. Insert always writes 0 or 1 to both columns.
        Dim SQL = "select * from dbFilesProcessed where (isProcessed<>1)and(error<>1)"
        Using cnn As New SqlConnection(CONFIG.SystemConnectionString)
            Using Comm As New SqlCommand(SQL, cnn)
                Using da As New SqlDataAdapter(Comm)
                    cnn.Open()
                    da.Fill(DT)
                    cnn.Close()
                End Using
            End Using
        End Using
        Return DT
    End Function
End Class
