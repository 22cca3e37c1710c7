' Imports XML files from the configured input directory and provides document-number and product
' lookups for the "XMLHotelQuariLinCfg" book. Each import method loads every top-level .xml file
' into a DataSet. A failure on one file is reported and the loop goes on to the next file, while a
' missing configuration or directory ends the run with an exception. Physical table names are
' resolved through CLS_MAESTRA using this instance's ConnectionString, but the queries themselves
' run on [GLOBAL].CONFIG.SystemConnectionString. GetProductTable is meant to be called once, and
' its result is then passed to GetProductRow for each code lookup.
Imports LORVAVEX.MINETRA.EFACTURAS.NET
Imports LORVAVEX.MINETRA.CoreFoundation
Imports System.IO
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Facturak.Models
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer.Interfaces
    ''' <summary>
    ''' XMLHotelQuariLin
    ''' </summary>
    Public Class CLS_XMLHotelQuariLinDAO
        Inherits CLS_GenericSQLInterfaseDAO
        ''' <summary>
        ''' Book key that GetDocumentId passes to CLS_MAESTRA.GetHeaderTableName to find the
        ''' physical header table.
        ''' </summary>
        Public Const BookName As String = "XMLHotelQuariLinCfg"
        Sub New()
            MyBase.New
        End Sub
        Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub
        ''' <summary>
        ''' Needs gSystemConfig and its InputDirectory to be set, otherwise it throws. Every file
        ''' error is handled inside the loop, so only configuration or directory errors reach the
        ''' caller.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                If gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        Dim archivo As String = ""
                        ' Directory.GetFiles lists only the directory's own files, not subfolders.
                        ' If the directory does not exist it throws, and the outer handler
                        ' rethrows that with the method prefix.
                        Dim FileList As String() = System.IO.Directory.GetFiles(gSystemConfig.InputDirectory)
                        If FileList IsNot Nothing AndAlso FileList.Length > 0 Then
                            For Each rutaArchivo As String In FileList
                                Dim FileInfo1 As New System.IO.FileInfo(rutaArchivo)
                                Try
                                    ' The match ignores case, so "A.XML" is read. "a.xml.bak" has
                                    ' the extension ".bak" and is skipped.
                                    If String.Compare(FileInfo1.Extension, ".xml", True) = 0 Then
                                        Dim ds As New DataSet
                                        ' ReadXml infers a schema, turning each repeated element
                                        ' into its own DataTable. Malformed XML throws into the
                                        ' per-file handler below.
                                        ds.ReadXml(rutaArchivo)
                                        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then

                                        End If
                                    End If
                                Catch ex1 As Exception
                                    ' Builds a message such as "ErrorImportacion:a.xml:<reason>".
                                    ' It then hands the file name to the error-move routine, sends
                                    ' an error mail and records the message, and the loop
                                    ' continues with the next file.
                                    Dim newerror As String = "ErrorImportacion:" & FileInfo1.Name & ":" & ex1.Message
                                    ex1 = New CoreException(ex1.Message, newerror)
                                    CoreException.CoreException_MoverArchivosImportacion_AError(FileInfo1.Name, archivo)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & FileInfo1.Name, "")
                                    SetNewMensaje(newerror)
                                End Try
                            Next
                        End If
                    Else
                        ' This and the configuration error below are caught by the outer handler,
                        ' which prefixes the method name.
                        Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                    End If
                Else
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If
            Catch ex As Exception
                ' Only the message is carried into the new exception, so the caller loses the
                ' original exception type and stack trace.
                Dim newException As New Exception(String.Format("CLS_XMLHotelQuariLinDAO.ImportDocuments: {0}", ex.Message))
                Console.WriteLine(newException.Message)
                Throw newException
            End Try
        End Sub
        ''' <summary>
        ''' Runs the same scan, read and per-file error handling as ImportDocuments, including that
        ''' method's name in its error prefix.
        ''' </summary>
        Public Sub ImportXML()
            Try
                If gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        Dim archivo As String = ""
                        Dim FileList As String() = System.IO.Directory.GetFiles(gSystemConfig.InputDirectory)
                        If FileList IsNot Nothing AndAlso FileList.Length > 0 Then
                            For Each rutaArchivo As String In FileList
                                Dim FileInfo1 As New System.IO.FileInfo(rutaArchivo)
                                Try
                                    If String.Compare(FileInfo1.Extension, ".xml", True) = 0 Then
                                        Dim ds As New DataSet
                                        ds.ReadXml(rutaArchivo)
                                        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then

                                        End If
                                    End If
                                Catch ex1 As Exception
                                    Dim newerror As String = "ErrorImportacion:" & FileInfo1.Name & ":" & ex1.Message
                                    ex1 = New CoreException(ex1.Message, newerror)
                                    CoreException.CoreException_MoverArchivosImportacion_AError(FileInfo1.Name, archivo)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & FileInfo1.Name, "")
                                    SetNewMensaje(newerror)
                                End Try
                            Next
                        End If
                    Else
                        Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                    End If
                Else
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If
            Catch ex As Exception
                Dim newException As New Exception(String.Format("CLS_XMLHotelQuariLinDAO.ImportDocuments: {0}", ex.Message))
                Console.WriteLine(newException.Message)
                Throw newException
            End Try
        End Sub
        ''' <summary>
        ''' Resolves the book's header table, then returns a num_doc greater than zero from it, or 0
        ''' when the table has no such row.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Try
                Dim BookManager As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim HeaderTable As String = BookManager.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(HeaderTable) Then
                    Dim sbSql As New System.Text.StringBuilder
                    ' "top 1" without "order by" returns whichever qualifying row the server finds
                    ' first, not necessarily the largest. If num_doc values 0, 7 and 12 exist,
                    ' either 7 or 12 may come back.
                    sbSql.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", HeaderTable))
                    sbSql.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", HeaderTable))
                    sbSql.AppendLine("else")
                    sbSql.AppendLine("select 0;")

                    ' CInt converts the scalar to an Integer, which fails if num_doc holds a value
                    ' outside the Integer range.
                    Return CInt(SqlHelper.ExecuteScalar(sbSql.ToString, [GLOBAL].CONFIG.SystemConnectionString))
                Else
                    ' An empty table name means the book is not registered, and this is reported
                    ' instead of running a query against a blank table.
                    Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
                End If
            Catch ex As Exception
                Dim newException As New Exception(String.Format("CLS_XMLHotelQuariLinDAO.GetDocumentId: {0}", ex.Message))
                Console.WriteLine(newException.Message)
                Throw newException
            End Try
        End Function

        ''' <summary>
        ''' Loads every row with num_doc &gt; 0 from the table registered as "eProduct", for
        ''' repeated in-memory lookups by GetProductRow.
        ''' </summary>
        Public Function GetProductTable() As DataTable
            Try
                Dim objMaestraDAO As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim ProductTableName As String = objMaestraDAO.GetHeaderTableName("eProduct")
                Dim sqlCount As String = String.Format("select * from {0} where num_doc > 0", ProductTableName)
                Return SqlHelper.ExecuteDatatable(sqlCount, [GLOBAL].CONFIG.SystemConnectionString)
            Catch ex As Exception
                Dim newException As New Exception(String.Format("CLS_XMLHotelQuariLinDAO.GetProductTable: {0}", ex.Message))
                Console.WriteLine(newException.Message)
                Throw newException
            End Try
        End Function
        ''' <summary>
        ''' Searches the preloaded table in memory rather than querying the database. It returns
        ''' Nothing when the table is Nothing, the code is empty, or no row has that Clave.
        ''' </summary>
        Public Function GetProductRow(ByVal ProductTable As DataTable, ByVal DesiredCode As String) As DataRow
            Dim ProductRow As DataRow = Nothing
            Try
                If ProductTable IsNot Nothing AndAlso Not String.IsNullOrEmpty(DesiredCode) Then
                    ' Single quotes are doubled for the filter syntax, so the code O'Neil becomes
                    ' Clave = 'O''Neil'. CurrentRows leaves out deleted rows. If several rows
                    ' match, only the first is returned.
                    Dim RowArray As DataRow() = ProductTable.Select(String.Format("Clave = '{0}'", DesiredCode.Replace("'", "''")), "", DataViewRowState.CurrentRows)
                    If RowArray IsNot Nothing AndAlso RowArray.Length > 0 Then
                        ProductRow = RowArray(0)
                    End If
                End If
            Catch ex As Exception
                Dim newException As New Exception(String.Format("CLS_XMLHotelQuariLinDAO.GetProductRow: {0}", ex.Message))
                Console.WriteLine(newException.Message)
                Throw newException
            End Try
            Return ProductRow
        End Function

    End Class
End Namespace
