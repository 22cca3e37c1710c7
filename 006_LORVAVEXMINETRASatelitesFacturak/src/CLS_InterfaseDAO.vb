' Data access for the dbFilesProcessed table, which records each input file set and its processing
' state, plus two read-only date-range queries over the invoice and payment header tables. Insert
' creates a record and returns its new ID; Update and UpdateStatusProcessed later locate that
' record by FileInfo.ID. GetFileInfoByName and GetFilesToProcesses read stored records, while
' GetFilesToProcessesFromPath builds rows in memory from the *.dig files in a folder without
' saving them. Every statement is built as a SQL string and run through the inherited Execute
' methods.
Imports LORVAVEX.PROCNASA.Funciones

Public Class CLS_InterfaseDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Booleans become 1 or 0 through IIf, text values pass through sqlEscape before quoting, and
    ''' numbers are added unquoted. ErrorMessage is not inserted here.
    ''' </summary>
    Public Function Insert(ByVal FileInfo As CLS_FileInfo) As Integer
        Dim lvalue As Integer
        Try
            Dim lsSQL As String = "insert into dbFilesProcessed(fileName,fileNameEnc,fileNameDet,fileNameCCE,isProcessed,IsGenerated,ID_Operation,ID_Comprobante,Error,fecha, FolioSerie, FolioNumber,status)"
            lsSQL = lsSQL & "values('" & sqlEscape(FileInfo.FileName) & "','" & sqlEscape(FileInfo.FileEncabezado) & "','" & sqlEscape(FileInfo.FileDetalle) & "','" & sqlEscape(FileInfo.FileCCE) & "'," & IIf(FileInfo.IsProcessed, 1, 0) & "," & IIf(FileInfo.IsGenerated, 1, 0) & "," & FileInfo.OperationID.ToString() & "," & FileInfo.ComprobanteID.ToString()
            lsSQL = lsSQL & "," & IIf(FileInfo.IsError, 1, 0) & ",'" & Format(FileInfo.Fecha, "MM/dd/yyyy") & "','" & sqlEscape(FileInfo.FolioSerie) & "'," & FileInfo.FolioNumber.ToString() & ",'" & sqlEscape(FileInfo.Estatus) & "')"
            ' This runs in the same batch as the INSERT, so ExecuteScalar returns @@IDENTITY, the
            ' last identity generated in this session. CInt turns that value into the new row's
            ' ID.
            lsSQL = lsSQL & " select @@IDENTITY"
            lvalue = CInt(Me.ExecuteScalar(lsSQL, Nothing, Nothing))
        Catch ex As Exception
            Throw ex
        End Try
        Return lvalue
    End Function
    ''' <summary>
    ''' Rewrites every tracked column of the row whose ID equals FileInfo.ID and returns the number
    ''' of affected rows. Each call resets IsSaved and IsSend to 0. The status column is not
    ''' touched.
    ''' </summary>
    Public Function Update(ByVal FileInfo As CLS_FileInfo) As Integer
        Dim lvalue As Integer
        Try
            Dim lsSQL As String = "update dbFilesProcessed "
            lsSQL = lsSQL & "set FileName='" & sqlEscape(FileInfo.FileName) & "',"
            lsSQL = lsSQL & "FileNameEnc='" & sqlEscape(FileInfo.FileEncabezado) & "',"
            lsSQL = lsSQL & "FileNameDet='" & sqlEscape(FileInfo.FileDetalle) & "',"
            lsSQL = lsSQL & "FileNameCCE='" & sqlEscape(FileInfo.FileCCE) & "',"
            lsSQL = lsSQL & "IsProcessed=" & IIf(FileInfo.IsProcessed, 1, 0) & ","
            lsSQL = lsSQL & "ID_OPERATION=" & FileInfo.OperationID.ToString() & ","
            lsSQL = lsSQL & "ID_COMPROBANTE=" & FileInfo.ComprobanteID.ToString() & ","
            lsSQL = lsSQL & "Error=" & IIf(FileInfo.IsError, 1, 0) & ","
            ' When ErrorMessage equals String.Empty the column is set to ''.
            lsSQL = lsSQL & "ErrorMessage='" & IIf(FileInfo.ErrorMessage <> String.Empty, sqlEscape(FileInfo.ErrorMessage), "") & "',"
            lsSQL = lsSQL & "Fecha='" & Format(FileInfo.Fecha, "MM/dd/yyyy") & "',"
            lsSQL = lsSQL & "FolioSerie='" & sqlEscape(FileInfo.FolioSerie) & "',"
            lsSQL = lsSQL & "FolioNumber=" & FileInfo.FolioNumber.ToString() & ","
            lsSQL = lsSQL & "IsSaved=0,"
            lsSQL = lsSQL & "IsGenerated=" & IIf(FileInfo.IsGenerated, 1, 0) & ","
            lsSQL = lsSQL & "IsSend=0,"
            ' TotalIva and Total are written unquoted, as numeric literals.
            lsSQL = lsSQL & "iva=" & FileInfo.TotalIva.ToString() & ","
            lsSQL = lsSQL & "total=" & FileInfo.Total.ToString() & " "
            lsSQL = lsSQL & "where (ID=" & FileInfo.ID.ToString() & ")"
            lvalue = Me.ExecuteNonQuery(lsSQL, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
        Return lvalue
    End Function
    ''' <summary>
    ''' A narrower update that changes only the processing flags, the three companion file names,
    ''' the operation and comprobante IDs, and Error. FileName, Fecha, the folio, ErrorMessage, the
    ''' totals, IsSaved and IsSend keep their stored values.
    ''' </summary>
    Public Function UpdateStatusProcessed(ByVal FileInfo As CLS_FileInfo) As Integer
        Dim lvalue As Integer
        Try
            Dim lsSQL As String
            lsSQL = "update dbFilesProcessed "
            lsSQL = lsSQL & "set isProcessed=" & IIf(FileInfo.IsProcessed, 1, 0) & ","
            lsSQL = lsSQL & "IsGenerated=" & IIf(FileInfo.IsGenerated, 1, 0) & ","
            lsSQL = lsSQL & "FileNameEnc='" & sqlEscape(FileInfo.FileEncabezado) & "',"
            lsSQL = lsSQL & "FileNameDet='" & sqlEscape(FileInfo.FileDetalle) & "',"
            lsSQL = lsSQL & "FileNameCCE='" & sqlEscape(FileInfo.FileCCE) & "',"
            lsSQL = lsSQL & "ID_OPERATION=" & FileInfo.OperationID.ToString() & ","
            lsSQL = lsSQL & "ID_COMPROBANTE=" & FileInfo.ComprobanteID.ToString() & ","
            lsSQL = lsSQL & "Error=" & IIf(FileInfo.IsError, 1, 0) & " "
            lsSQL = lsSQL & "where ID=" & FileInfo.ID & ";"
            lvalue = Me.ExecuteNonQuery(lsSQL, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
        Return lvalue
    End Function
    ''' <summary>
    ''' TOP 1 with ORDER BY ID desc returns the latest record for this file name. The table has no
    ''' rows when the name was never recorded.
    ''' </summary>
    Public Function GetFileInfoByName(ByVal FileInfo As CLS_FileInfo) As DataTable
        Dim dtTable As New DataTable
        Try
            Dim lsSQL As String = String.Format("SELECT top 1 * FROM dbFilesProcessed WHERE FileName='{0}' ORDER BY ID desc;", sqlEscape(FileInfo.FileName))
            dtTable = ExecuteDatatable(lsSQL, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
        Return dtTable
    End Function
    Public Function GetFilesToProcesses() As DataTable
        Dim dtTable As New DataTable
        Try
            ' Selects unprocessed rows that are error-free with status other than 'A'. It also
            ' selects unprocessed rows whose message starts with the file-in-use text, in English
            ' or Spanish, so those files are retried even when Error is 1. Under SQL comparison
            ' rules, a NULL status or Error makes the first branch false.
            Dim lsSQL As String = String.Format("select * from dbFilesProcessed where (IsProcessed=0 and Error<>1 and status<>'A') or (IsProcessed=0 and ErrorMessage like 'The process cannot access%') or (IsProcessed=0 and ErrorMessage like 'El proceso no puede obtener acceso%');")
            dtTable = ExecuteDatatable(lsSQL, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
        Return dtTable
    End Function
    Public Function GetFilesToProcessesFromPath(ByVal path As String) As DataTable
        Dim dtTable As New DataTable
        Try
            ' The ID<0 filter is used to get a DataTable with dbFilesProcessed's columns, so the
            ' rows added below fit its schema.
            Dim lsSQL As String = String.Format("select * from dbFilesProcessed where (ID<0)")
            dtTable = ExecuteDatatable(lsSQL, Nothing, Nothing)
            If Not dtTable Is Nothing Then
                Dim drRow As DataRow
                Dim longname As String
                Dim filename As String
                For Each longname In IO.Directory.GetFiles(path, "*.dig")
                    ' Mid is 1-based and LastIndexOf is 0-based, so adding 2 starts just past the
                    ' last backslash. For "C:\in\A12.dig", LastIndexOf("\") is 5, Mid starts at 7
                    ' and gives "A12.dig". Next, LastIndexOf(".") is 3, and Mid(…,1,3) gives
                    ' "A12".
                    filename = Mid(longname, longname.LastIndexOf("\") + 2)
                    filename = Mid(filename, 1, filename.LastIndexOf("."))
                    drRow = dtTable.NewRow()
                    drRow.Item("ID") = 0
                    drRow.Item("fileName") = filename
                    ' The header file is the .dig itself, and the detail and CCE files are
                    ' expected beside it with .cpo and .com extensions. Columns not set here, such
                    ' as Fecha and status, stay DBNull.
                    drRow.Item("fileNameEnc") = longname
                    drRow.Item("fileNameDet") = IO.Path.ChangeExtension(longname, ".cpo")
                    drRow.Item("fileNameCCE") = IO.Path.ChangeExtension(longname, ".com")
                    drRow.Item("isProcessed") = 0
                    drRow.Item("isGenerated") = 0
                    drRow.Item("ID_Operation") = 0
                    drRow.Item("ID_Comprobante") = 0
                    drRow.Item("error") = 0
                    drRow.Item("FolioSerie") = ""
                    drRow.Item("FolioNumber") = 0
                    dtTable.Rows.Add(drRow)
                Next
            End If
            Return dtTable
        Catch ex As Exception
            Throw ex
        End Try
        Return dtTable
    End Function
    Public Function GetRecordsFromInterfazTable(ByVal FechaIncial As Date, ByVal FechaFinal As Date) As DataTable
        Dim datable As New DataTable
        Try
            ' DATEADD(dd,0,DATEDIFF(dd,0,x)) truncates a datetime to midnight, so both bounds
            ' compare whole days. A row stamped 18:30 on FechaFinal's day still qualifies.
            Dim strSQL As String = String.Format("select ID, NoDeControl, NoDeOrden, NoDeRemision, RFC, Serie, Fecha, ReceptorRFC, ReceptorRazonSocial, FacturakError, FacturakErrorMessage from FacturaEncabezado where DATEADD(dd,0,DATEDIFF(dd,0,Fecha)) >=  DATEADD(dd,0,DATEDIFF(dd,0,'{0}')) and DATEADD(dd,0,DATEDIFF(dd,0,Fecha)) <=  DATEADD(dd,0,DATEDIFF(dd,0,'{1}'))", FechaIncial.ToString("yyyy-MM-dd"), FechaFinal.ToString("yyyy-MM-dd"))
            datable = ExecuteDatatable(strSQL, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
        Return datable
    End Function

    Public Function GetRecordsFromInterfazPagoTable(ByVal FechaIncial As Date, ByVal FechaFinal As Date) As DataTable
        Dim datable As New DataTable

        Try
            Dim oCiaDAO As New CLS_CompaniaDAO
            Dim oCiaInfo As CLS_CompaniaInfo = oCiaDAO.GetCompaniaInfo()

            ' Payment columns are aliased to the invoice query's column names, with Num_Doc as ID,
            ' a fixed Serie of 'PAG', and empty NoDeOrden and NoDeRemision. Callers can therefore
            ' handle both result tables the same way.
            Dim strSQL As String = String.Format("select Num_Doc as ID, NoDeControl, '' as NoDeOrden, '' as NoDeRemision, EmisorRFC as RFC, 'PAG' as Serie, FechaPago as Fecha, RFC as ReceptorRFC, RazonSocial as ReceptorRazonSocial, FacturakError, FacturakErrorMessage from PagoEncabezado where DATEADD(dd,0,DATEDIFF(dd,0,FechaPago)) >=  DATEADD(dd,0,DATEDIFF(dd,0,'{0}')) and DATEADD(dd,0,DATEDIFF(dd,0,FechaPago)) <=  DATEADD(dd,0,DATEDIFF(dd,0,'{1}'))", FechaIncial.ToString("yyyy-MM-dd"), FechaFinal.ToString("yyyy-MM-dd"))
            datable = ExecuteDatatable(strSQL, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
        Return datable
    End Function
End Class
