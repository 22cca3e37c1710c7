' Reads and writes the interface files queue table dbFilesProcessed and reads the invoice and
' payment header tables. Insert adds a queue row and returns its new ID; Update and
' UpdateStatusProcessed rewrite a row by ID; GetFileInfoByName and GetFilesToProcesses read rows
' back. GetFilesToProcessesFromPath builds unsaved rows from .dig files on disk using the table's
' own column layout. Every query is built as text, with strings passed through sqlEscape, booleans
' written as 1 or 0 and dates formatted as text. The two date-range readers alias their columns to
' the same names, so both return one result shape.
Imports LORVAVEX.MINETRA.Core.Configuration

Public Class CLS_InterfaseDAO
    Inherits MINETRA.Data.CLS_BaseDataObject
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Creates the interface files queue (dbFilesProcessed) from the resource script when it is missing.
    ''' </summary>
    Public Shared Function CreateFilesProcessedTable() As Boolean
        ' Any failure is rethrown as a new Exception whose message is prefixed with the class and
        ' method name.
        Try
            ' The method is Shared, so it has no base data object and runs through the shared
            ' SqlHelper on the system connection string.
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(My.Resources.CreateFilesProcessedTable, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_InterfaseDAO.CreateFilesProcessedTable: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Nothing strings become empty text, booleans become 1 or 0 and Fecha is written as MM/dd/yyyy
    ''' text; ErrorMessage is not set here. For example, IsProcessed True and IsGenerated False
    ''' write 1 and 0 into those columns.
    ''' </summary>
    Public Function Insert(ByVal FileInfo As CLS_FileInfo) As Integer
        Try

            Dim Qry As String = "insert into dbFilesProcessed(fileName,fileNameEnc,fileNameDet,fileNameCCE,isProcessed,IsGenerated,ID_Operation,ID_Comprobante,Error,fecha, FolioSerie, FolioNumber,status)"
            Qry &= "values('" & PROCNASA.Funciones.sqlEscape(If(FileInfo.FileName, "")) & "','" & PROCNASA.Funciones.sqlEscape(If(FileInfo.FileEncabezado, "")) & "','" & PROCNASA.Funciones.sqlEscape(If(FileInfo.FileDetalle, "")) & "','" & PROCNASA.Funciones.sqlEscape(If(FileInfo.FileCCE, "")) & "'," & IIf(FileInfo.IsProcessed, 1, 0) & "," & IIf(FileInfo.IsGenerated, 1, 0) & "," & FileInfo.OperationID.ToString & "," & FileInfo.ComprobanteID.ToString & "," & IIf(FileInfo.IsError, 1, 0) & ",'" & Format(FileInfo.Fecha, "MM/dd/yyyy") & "','" & PROCNASA.Funciones.sqlEscape(If(FileInfo.FolioSerie, "")) & "'," & FileInfo.FolioNumber.ToString & ",'" & PROCNASA.Funciones.sqlEscape(If(FileInfo.Estatus, "")) & "')"
            ' The SELECT runs in the same batch as the INSERT, so ExecuteScalar's single value is
            ' the identity just created, which CInt turns into the returned ID.
            Qry &= " select @@IDENTITY"
            Return CInt(ExecuteScalar(Qry, Nothing, Nothing))
        Catch ex As System.Exception
            Throw (ex)
        End Try
    End Function

    ''' <summary>
    ''' Rewrites every listed column of the row whose ID matches and returns the result of
    ''' ExecuteNonQuery.
    ''' </summary>
    Public Function Update(ByVal FileInfo As CLS_FileInfo) As Integer
        Try
            Dim Qry As String = "update dbFilesProcessed "
            Qry &= "set FileName='" & PROCNASA.Funciones.sqlEscape(FileInfo.FileName) & "',"
            Qry &= "FileNameEnc='" & PROCNASA.Funciones.sqlEscape(FileInfo.FileEncabezado) & "',"
            Qry &= "FileNameDet='" & PROCNASA.Funciones.sqlEscape(FileInfo.FileDetalle) & "',"
            Qry &= "FileNameCCE='" & PROCNASA.Funciones.sqlEscape(FileInfo.FileCCE) & "',"
            Qry &= "IsProcessed=" & IIf(FileInfo.IsProcessed, 1, 0) & ","
            Qry &= "ID_OPERATION=" & FileInfo.OperationID.ToString & ","
            Qry &= "ID_COMPROBANTE=" & FileInfo.ComprobanteID.ToString & ","
            Qry &= "Error=" & IIf(FileInfo.IsError, 1, 0) & ","
            ' In Visual Basic, Nothing compares equal to String.Empty, so a Nothing ErrorMessage
            ' takes the empty branch and writes ''.
            Qry &= "ErrorMessage='" & IIf(FileInfo.ErrorMessage <> String.Empty, PROCNASA.Funciones.sqlEscape(FileInfo.ErrorMessage), "") & "',"
            Qry &= "Fecha='" & Format(FileInfo.Fecha, "MM/dd/yyyy") & "',"
            Qry &= "FolioSerie='" & PROCNASA.Funciones.sqlEscape(If(FileInfo.FolioSerie, "")) & "',"
            Qry &= "FolioNumber=" & FileInfo.FolioNumber.ToString & ","
            ' IsSaved and IsSend are set to 0 on every call, whatever FileInfo holds, so each
            ' rewrite clears those flags on the row.
            Qry &= "IsSaved=0,"
            Qry &= "IsGenerated=" & IIf(FileInfo.IsGenerated, 1, 0) & ","
            Qry &= "IsSend=0,"
            Qry &= "iva=" & FileInfo.TotalIva.ToString & ","
            ' The trailing space before WHERE is required; without it the total value and the
            ' keyword would run together.
            Qry &= "total=" & FileInfo.Total.ToString & " "
            Qry &= "where (ID=" & FileInfo.ID.ToString & ")"
            Return ExecuteNonQuery(Qry, Nothing, Nothing)
        Catch ex As System.Exception
            Throw (ex)
        End Try
    End Function

    ''' <summary>
    ''' A narrower update than Update. It changes only the processing flags, the three derived file
    ''' names, the operation and comprobante IDs and the error flag. FileName, Fecha, folio, totals,
    ''' ErrorMessage, IsSaved and IsSend keep their stored values.
    ''' </summary>
    Public Function UpdateStatusProcessed(ByVal FileInfo As CLS_FileInfo) As Integer
        Try
            Dim Qry As String = "update dbFilesProcessed "
            Qry &= "set isProcessed=" & IIf(FileInfo.IsProcessed, 1, 0) & ","
            Qry &= "IsGenerated=" & IIf(FileInfo.IsGenerated, 1, 0) & ","
            Qry &= "FileNameEnc='" & PROCNASA.Funciones.sqlEscape(If(FileInfo.FileEncabezado, "")) & "',"
            Qry &= "FileNameDet='" & PROCNASA.Funciones.sqlEscape(If(FileInfo.FileDetalle, "")) & "',"
            Qry &= "FileNameCCE='" & PROCNASA.Funciones.sqlEscape(If(FileInfo.FileCCE, "")) & "',"
            Qry &= "ID_OPERATION=" & FileInfo.OperationID.ToString & ","
            Qry &= "ID_COMPROBANTE=" & FileInfo.ComprobanteID.ToString & ","
            Qry &= "Error=" & IIf(FileInfo.IsError, 1, 0) & " "
            Qry &= "where ID=" & FileInfo.ID & ";"
            Return ExecuteNonQuery(Qry, Nothing, Nothing)
        Catch ex As System.Exception
            Throw (ex)
        End Try
    End Function

    ''' <summary>
    ''' Only FileInfo.FileName is used. TOP 1 with ORDER BY ID DESC picks the newest row when the
    ''' same name was queued more than once.
    ''' </summary>
    Public Function GetFileInfoByName(ByVal FileInfo As CLS_FileInfo) As DataTable
        Dim Tabla As New DataTable
        Dim Consulta As String
        Try
            Consulta = String.Format("SELECT top 1 * FROM dbFilesProcessed WHERE FileName='{0}' ORDER BY ID desc;", PROCNASA.Funciones.sqlEscape(If(FileInfo.FileName, "")))
            Tabla = ExecuteDatatable(Consulta, Nothing, Nothing)
            Return Tabla
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    Public Function GetFilesToProcesses() As DataTable
        Dim Tabla As New DataTable
        Try
            ' A row is pending when it is unprocessed, not flagged as an error and not in status
            ' 'A'. Unprocessed rows whose error message begins with the English or Spanish
            ' file-in-use text are also returned, even when Error is 1. For example,
            ' IsProcessed=0, Error=1 and ErrorMessage 'The process cannot access the file...'
            ' match the second clause.
            Dim Consulta As String = String.Format("select * from dbFilesProcessed where (IsProcessed=0 and Error<>1 and status<>'A') or (IsProcessed=0 and ErrorMessage like 'The process cannot access%') or (IsProcessed=0 and ErrorMessage like 'El proceso no puede obtener acceso%');")
            Tabla = ExecuteDatatable(Consulta, Nothing, Nothing)
            Return Tabla
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    Public Function GetFilesToProcessesFromPath(ByVal path As String) As DataTable
        Dim Tabla As New DataTable
        Try
            ' This query is used for the dbFilesProcessed column layout; the loop below then fills
            ' the table from disk rather than from stored rows.
            Dim Consulta As String = String.Format("select * from dbFilesProcessed where (ID<0)")
            Tabla = ExecuteDatatable(Consulta, Nothing, Nothing)
            If Tabla IsNot Nothing Then
                ' Only .dig files directly inside path are listed. A missing directory makes
                ' GetFiles throw, and the Catch rethrows it.
                Dim archivos() As String = IO.Directory.GetFiles(path, "*.dig")
                Dim row As DataRow
                Dim FileName As String

                For Each archivo As String In archivos
                    ' Mid is 1-based while LastIndexOf is 0-based, so +2 starts just after the
                    ' last backslash. For "C:\in\F001.dig" the backslash is at index 5, and Mid
                    ' from position 7 gives "F001.dig".
                    FileName = Mid(archivo, archivo.LastIndexOf("\") + 2)
                    ' LastIndexOf(".") in "F001.dig" is 4, and Mid(…,1,4) keeps "F001". The .dig
                    ' file's full path goes into fileNameEnc below.
                    FileName = Mid(FileName, 1, FileName.LastIndexOf("."))
                    row = Tabla.NewRow
                    ' Rows built here have ID 0 and zero or empty defaults. Nothing is written to
                    ' the database by this method.
                    row("ID") = 0
                    row("fileName") = FileName
                    row("fileNameEnc") = archivo
                    ' The detail and CCE paths are derived by swapping the file's extension for
                    ' ".cpo" and ".com".
                    row("fileNameDet") = IO.Path.ChangeExtension(archivo, ".cpo")
                    row("fileNameCCE") = IO.Path.ChangeExtension(archivo, ".com")
                    row("isProcessed") = 0
                    row("isGenerated") = 0
                    row("ID_Operation") = 0
                    row("ID_Comprobante") = 0
                    row("error") = 0
                    row("FolioSerie") = ""
                    row("FolioNumber") = 0
                    Tabla.Rows.Add(row)
                Next
            End If
            Return Tabla
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' DATEADD(dd,0,DATEDIFF(dd,0,x)) drops the time of day, so both bounds compare whole days and
    ''' the range includes both end days. A record at any hour of FechaFinal's day is returned.
    ''' </summary>
    Public Function GetRecordsFromInterfazTable(ByVal FechaIncial As Date, ByVal FechaFinal As Date) As DataTable
        Dim Tabla As New DataTable
        Try
            Dim Consulta As String = String.Format("select ID, NoDeControl, NoDeOrden, NoDeRemision, RFC, Serie, Fecha, ReceptorRFC, ReceptorRazonSocial, FacturakError, FacturakErrorMessage from FacturaEncabezado where DATEADD(dd,0,DATEDIFF(dd,0,Fecha)) >=  DATEADD(dd,0,DATEDIFF(dd,0,'{0}')) and DATEADD(dd,0,DATEDIFF(dd,0,Fecha)) <=  DATEADD(dd,0,DATEDIFF(dd,0,'{1}'))", FechaIncial.ToString("yyyy-MM-dd"), FechaFinal.ToString("yyyy-MM-dd"))
            Tabla = ExecuteDatatable(Consulta, Nothing, Nothing)
            Return Tabla
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Payment headers are shaped like the invoice query: Num_Doc becomes ID, order and remision
    ''' are empty text, Serie is the constant 'PAG', and FechaPago serves both as Fecha and as the
    ''' filtered date.
    ''' </summary>
    Public Function GetRecordsFromInterfazPagoTable(ByVal FechaIncial As Date, ByVal FechaFinal As Date) As DataTable
        Dim Tabla As New DataTable
        Try
            Dim oDAOCompania As New CLS_CompaniaDAO
            Dim Compania As CLS_CompaniaInfo = oDAOCompania.GetCompaniaInfo()

            Dim Consulta As String = String.Format("select Num_Doc as ID, NoDeControl, '' as NoDeOrden, '' as NoDeRemision, EmisorRFC as RFC, 'PAG' as Serie, FechaPago as Fecha, RFC as ReceptorRFC, RazonSocial as ReceptorRazonSocial, FacturakError, FacturakErrorMessage from PagoEncabezado where DATEADD(dd,0,DATEDIFF(dd,0,FechaPago)) >=  DATEADD(dd,0,DATEDIFF(dd,0,'{0}')) and DATEADD(dd,0,DATEDIFF(dd,0,FechaPago)) <=  DATEADD(dd,0,DATEDIFF(dd,0,'{1}'))", FechaIncial.ToString("yyyy-MM-dd"), FechaFinal.ToString("yyyy-MM-dd"))
            Tabla = ExecuteDatatable(Consulta, Nothing, Nothing)
            Return Tabla
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

End Class
