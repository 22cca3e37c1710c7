' Scans the configured input folder for XML files and loads each one into a DataSet. It also reads
' a document number and product rows from SQL tables whose names are looked up by book name.
' ImportDocuments and ImportXML run the same loop: a failure on one file is reported and the loop
' goes on, while a configuration or folder error stops the whole run. GetProductTable loads the
' product rows once, so GetProductRow can then search them in memory by Clave. Queries run on
' CONFIG.SystemConnectionString, while the table-name lookups use this object's ConnectionString.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Text
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CFD.NASACFDLib
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace DataLayer.Interfaces
Public Class CLS_XMLHotelQuariLinDAO
    Inherits CLS_GenericSQLInterfaseDAO
    ''' <summary>
    ''' Book key passed to CLS_MAESTRA.GetHeaderTableName to find the header table that
    ''' GetDocumentId queries.
    ''' </summary>
    Public Const BookName As String = "XMLHotelQuariLinCfg"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal SQLConnString As String)
        MyBase.New(SQLConnString)
    End Sub

    Public Sub ImportDocuments()
        Try
            ' Both configuration checks run before the folder is touched, so a missing
            ' configuration object or an empty input directory throws at once and reaches the
            ' outer catch.
            If gSystemConfig Is Nothing Then Throw New Exception("Debe completar la configuración de la interface.")
            If String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then Throw New Exception("Debe indicar el directorio de entrada de la interface.")
            Dim ArchivosImportacion_Duplicados_Dir As String = ""
            ' GetFiles lists only the top level of the folder, not its subfolders.
            Dim ArchivosEnEntrada() As String = IO.Directory.GetFiles(gSystemConfig.InputDirectory)
            If ArchivosEnEntrada Is Nothing OrElse ArchivosEnEntrada.Length <= 0 Then Return
            For Each ArchivoEnEntrada As String In ArchivosEnEntrada
                Dim FInfoActual As New FileInfo(ArchivoEnEntrada)
                Try
                    ' The extension match ignores case, so "DATA.XML" passes, while "data.xml.bak"
                    ' has the extension ".bak" and is skipped without being moved.
                    If String.Compare(FInfoActual.Extension, ".xml", True) <> 0 Then Continue For
                    Dim ImportDataSet As New DataSet
                    ' ReadXml infers the tables from the document itself; a malformed file throws
                    ' here and is handled by the per-file catch.
                    ImportDataSet.ReadXml(ArchivoEnEntrada)
                    If ImportDataSet Is Nothing Then Continue For
                    ' Once a file has yielded at least one table, nothing more is done with the
                    ' DataSet in this loop.
                    If ImportDataSet.Tables.Count <= 0 Then Continue For

                Catch ex As Exception
                    ' For a file a.xml failing with "Root element is missing." the text is
                    ' "ErrorImportacion:a.xml:Root element is missing.".
                    Dim ErrorImportacion_Msg As String = "ErrorImportacion:" & FInfoActual.Name & ":" & ex.Message
                    Dim ErrorImportacion_Exception As New CoreException(ex.Message, ErrorImportacion_Msg)
                    'Lo movemos al error
                    Call CoreException.CoreException_MoverArchivosImportacion_AError(FInfoActual.Name, ArchivosImportacion_Duplicados_Dir)
                    Call CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & FInfoActual.Name, "")
                    ' Per-file errors are not rethrown, so the remaining files are still
                    ' processed.
                    Call SetNewMensaje(ErrorImportacion_Msg)

                End Try

            Next

        Catch ex As Exception
            Dim MyErrMsg = String.Format("CLS_XMLHotelQuariLinDAO.ImportDocuments: {0}", ex.Message)
            Console.WriteLine(MyErrMsg)
            ' The new exception carries only the message text; the original exception and its
            ' stack trace are not attached.
            Throw New Exception(MyErrMsg)
        End Try
    End Sub



    ''' <summary>
    ''' Runs the same checks, loop and error handling as ImportDocuments, step for step.
    ''' </summary>
    Public Sub ImportXML()

        Try

            If gSystemConfig Is Nothing Then Throw New Exception("Debe completar la configuración de la interface.")
            If String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then Throw New Exception("Debe indicar el directorio de entrada de la interface.")
            Dim ArchivosImportacion_Duplicados_Dir As String = ""
            Dim ArchivosEnEntrada() As String = IO.Directory.GetFiles(gSystemConfig.InputDirectory)
            If ArchivosEnEntrada Is Nothing OrElse ArchivosEnEntrada.Length <= 0 Then Return
            For Each ArchivoEnEntrada As String In ArchivosEnEntrada
                Dim FInfoActual As New FileInfo(ArchivoEnEntrada)
                Try
                    If String.Compare(FInfoActual.Extension, ".xml", True) <> 0 Then Continue For
                    Dim ImportDataSet As New DataSet
                    ImportDataSet.ReadXml(ArchivoEnEntrada)
                    If ImportDataSet Is Nothing Then Continue For
                    If ImportDataSet.Tables.Count <= 0 Then Continue For

                Catch ex As Exception
                    Dim ErrorImportacion_Msg As String = "ErrorImportacion:" & FInfoActual.Name & ":" & ex.Message
                    Dim ErrorImportacion_Exception As New CoreException(ex.Message, ErrorImportacion_Msg)
                    'Lo movemos al error
                    Call CoreException.CoreException_MoverArchivosImportacion_AError(FInfoActual.Name, ArchivosImportacion_Duplicados_Dir)
                    Call CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & FInfoActual.Name, "")
                    Call SetNewMensaje(ErrorImportacion_Msg)

                End Try

            Next

        Catch ex As Exception
            Dim MyErrMsg = String.Format("CLS_XMLHotelQuariLinDAO.ImportDocuments: {0}", ex.Message)
            Console.WriteLine(MyErrMsg)
            Throw New Exception(MyErrMsg)
        End Try


    End Sub

    Public Function GetDocumentId() As Integer
        Try
            Dim MyDAO As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim HeaderTableName As String = MyDAO.GetHeaderTableName(BookName)
            If String.IsNullOrEmpty(HeaderTableName) Then Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
            Dim StrBuilder As New StringBuilder
            ' The batch returns a num_doc greater than zero if any row has one, otherwise 0. With
            ' rows 0 and 7 it returns 7; with an empty table it returns 0. TOP 1 has no ORDER BY,
            ' so when several rows qualify, the order SQL Server reads them decides which one is
            ' returned.
            StrBuilder.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", HeaderTableName))
            StrBuilder.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", HeaderTableName))
            StrBuilder.AppendLine("else")
            StrBuilder.AppendLine("select 0;")
            ' The header table name comes from ConnectionString, but the query runs on the system
            ' connection string.
            Dim NewDocumentId As Integer = CInt(SqlHelper.ExecuteScalar(StrBuilder.ToString, CONFIG.SystemConnectionString))
            Return NewDocumentId
        Catch ex As Exception
            Dim MyErrMsg = String.Format("CLS_XMLHotelQuariLinDAO.GetDocumentId: {0}", ex.Message)
            Console.WriteLine(MyErrMsg)
            Throw New Exception(MyErrMsg)
        End Try
    End Function

    Public Function GetProductTable() As DataTable
        Try
            Dim MyDAO As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim HeaderTableName As String = MyDAO.GetHeaderTableName("eProduct")
            ' No check is made for an empty table name here, unlike GetDocumentId, so a failed
            ' lookup only shows up as an SQL error.
            Dim SQLQuery As String = String.Format("select * from {0} where num_doc > 0", HeaderTableName)
            Dim ProductDethTable As DataTable = SqlHelper.ExecuteDatatable(SQLQuery, CONFIG.SystemConnectionString)
            Return ProductDethTable
        Catch ex As Exception
            Dim MyErrMsg = String.Format("CLS_XMLHotelQuariLinDAO.GetProductTable: {0}", ex.Message)
            Console.WriteLine(MyErrMsg)
            Throw New Exception(MyErrMsg)
        End Try
    End Function

    Public Function GetProductRow(ByVal ProductTable As DataTable, ByVal DesiredCode As String) As DataRow
        Dim ProductRow As DataRow = Nothing
        Try
            ' A missing table or an empty code yields Nothing rather than an error.
            If ProductTable Is Nothing OrElse String.IsNullOrEmpty(DesiredCode) Then Return ProductRow
            ' Single quotes are doubled for the filter syntax, so the code O'Brien becomes Clave =
            ' 'O''Brien'. Rows that have been deleted or are otherwise not current are excluded.
            Dim TmpRows() As DataRow = ProductTable.Select(String.Format("Clave = '{0}'", DesiredCode.Replace("'", "''")), "", DataViewRowState.CurrentRows)
            If TmpRows Is Nothing OrElse TmpRows.Length <= 0 Then Return ProductRow
            ' When several rows share the same Clave, the first one returned by Select with an
            ' empty sort is used.
            ProductRow = TmpRows(0)
        Catch ex As Exception
            Dim MyErrMsg = String.Format("CLS_XMLHotelQuariLinDAO.GetProductRow: {0}", ex.Message)
            Console.WriteLine(MyErrMsg)
            Throw New Exception(MyErrMsg)
        End Try
        Return ProductRow
    End Function

End Class
End Namespace
