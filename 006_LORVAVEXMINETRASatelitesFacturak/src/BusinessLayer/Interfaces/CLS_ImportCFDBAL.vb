' Collects CFD XML files from a directory and its numbered AGRUPACION_ subfolders into a DataTable
' owned by a data-access object, then imports the rows of that table that are marked valid. A
' caller builds the class with a direction and a processed directory, which also creates the
' data-access object, then calls LoadFilesFromDirectory to add one row per new file with its path,
' XML text, an optional sender email and an optional group id. LoadFilesFromDirectory does not set
' IsValid, so that column must be true before ImportCFDs or ImportCFDs_MultiRFC are called. Those
' methods rewrite missing files from the stored XML, validate and import each row, record its
' status and may send it to Zalrevik. ConnectionString, ImportCFDXMLTable and ProgressTable only
' pass through to the data-access object, so they share its state.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Catalogs.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.MCP.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.General.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.EBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.EBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.EBOOK.BusinessLayer.InternalBooks
Imports System.Xml
Imports System.IO
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace BusinessLayer.Interfaces
    Partial Public Class CLS_ImportCFDBAL

        ''' <summary>
        ''' Holds the table, connection string and progress table. Every constructor creates it, so
        ''' the pass-through properties below can rely on it.
        ''' </summary>
        Private ImportCFDXMLDAO As DataLayer.Interfaces.CLS_ImportCFDXMLDAO
        ''' <summary>
        ''' Month and year are taken once, when the instance is created, not when a method runs.
        ''' </summary>
        Private MesProceso As Integer = Now.Month
        Private AnioProceso As Integer = Now.Year
        Private NordavelLicencia As Boolean = False


        Public Property ConnectionString() As String
            Set(ByVal value As String)
                ImportCFDXMLDAO.ConnectionString = value
            End Set
            Get
                Return ImportCFDXMLDAO.ConnectionString
            End Get
        End Property
        ''' <summary>
        ''' The table lives in the data-access object. LoadFilesFromDirectory adds rows to it and
        ''' both import methods read it, so setting this replaces what both sides see.
        ''' </summary>
        Public Property ImportCFDXMLTable() As DataTable
            Set(ByVal value As DataTable)
                ImportCFDXMLDAO.ImportCFDXMLTable = value
            End Set
            Get
                Return ImportCFDXMLDAO.ImportCFDXMLTable
            End Get
        End Property

        Public Property ProgressTable As PROCNASA.Data.GeneralTables.ProgressTableDataTable
            Set(value As PROCNASA.Data.GeneralTables.ProgressTableDataTable)
                ImportCFDXMLDAO.ProgressTable = value
            End Set
            Get
                Return ImportCFDXMLDAO.ProgressTable
            End Get
        End Property

        Private m_ProcessedDirectory As String
        Public Property ProcessedDirectory() As String
            Set(ByVal value As String)
                m_ProcessedDirectory = value
            End Set
            Get
                Return m_ProcessedDirectory
            End Get
        End Property

        Private m_CFDDirection As CLS_ComprobanteInfo.eCFDDirection

        Public Property CFDDirection() As CLS_ComprobanteInfo.eCFDDirection
            Set(value As CLS_ComprobanteInfo.eCFDDirection)
                m_CFDDirection = value
            End Set
            Get
                Return m_CFDDirection
            End Get
        End Property

        ''' <summary>
        ''' Resolved from the current directory when the instance is created. A later change of
        ''' current directory does not move it.
        ''' </summary>
        Private m_TempPath As String = System.IO.Path.Combine(Environment.CurrentDirectory, "eFactTMP\")
        Public Property TempPath() As String
            Get
                Return m_TempPath
            End Get
            Set(value As String)
                m_TempPath = value
            End Set
        End Property

        ''' <summary>
        ''' Among the constructors, only the one taking SoloSat sets this; otherwise it stays False.
        ''' </summary>
        Private m_ValidarSoloEnSAT As Boolean
        Public Property ValidarSoloEnSAT() As Boolean
            Get
                Return m_ValidarSoloEnSAT
            End Get
            Set(value As Boolean)
                m_ValidarSoloEnSAT = value
            End Set
        End Property

        Private _ActivarFTP As Boolean
        Public Property ActivarFTP() As Boolean
            Get
                Return _ActivarFTP
            End Get
            Set(value As Boolean)
                _ActivarFTP = value
            End Set
        End Property

        Public Sub New(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal sProcessedDirectory As String)
            ProcessedDirectory = sProcessedDirectory
            CFDDirection = eCFDDirection
            ImportCFDXMLDAO = New DataLayer.Interfaces.CLS_ImportCFDXMLDAO(CFDDirection)
        End Sub

        ''' <summary>
        ''' Fixes the direction to received invoices and passes True as the second argument to the
        ''' data-access object.
        ''' </summary>
        Public Sub New(ByVal sProcessedDirectory As String)
            ProcessedDirectory = sProcessedDirectory
            CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
            ImportCFDXMLDAO = New DataLayer.Interfaces.CLS_ImportCFDXMLDAO(CFDDirection, True)
        End Sub

        Public Sub New(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD)
            ProcessedDirectory = sProcessedDirectory
            CFDDirection = eCFDDirection
            ImportCFDXMLDAO = New DataLayer.Interfaces.CLS_ImportCFDXMLDAO(CFDDirection, ImportStatusCFD)
        End Sub

        Public Sub New(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal ConnString As String)
            ProcessedDirectory = sProcessedDirectory
            CFDDirection = eCFDDirection
            ImportCFDXMLDAO = New DataLayer.Interfaces.CLS_ImportCFDXMLDAO(CFDDirection, ImportStatusCFD, ConnString)
        End Sub
        ''' <summary>
        ''' Sets ValidarSoloEnSAT, then creates the data-access object with the same arguments as
        ''' the constructor without SoloSat.
        ''' </summary>
        Public Sub New(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal SoloSat As Boolean)
            ProcessedDirectory = sProcessedDirectory
            CFDDirection = eCFDDirection
            ValidarSoloEnSAT = SoloSat
            ImportCFDXMLDAO = New DataLayer.Interfaces.CLS_ImportCFDXMLDAO(CFDDirection, ImportStatusCFD)
        End Sub

        ''' <summary>
        ''' ProcessedDirectory and CFDDirection keep their default values here.
        ''' </summary>
        Public Sub New()
            ImportCFDXMLDAO = New DataLayer.Interfaces.CLS_ImportCFDXMLDAO
        End Sub

        ''' <summary>
        ''' Sets the calling thread's culture to es-MX, then sleeps in five-second steps with no
        ''' exit condition, so the call keeps its thread busy. Any exception is shown in a message
        ''' box.
        ''' </summary>
        Public Sub ProcessFacturas()
            Try
                System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-MX")
                While True
                    System.Threading.Thread.Sleep(5000)
                End While
            Catch ex As Exception

                MessageBox.Show(ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Returns True when the listing finishes. Any failure, including an empty or missing
        ''' directory, is rethrown with the method name as a prefix, so the caller never gets False.
        ''' </summary>
        Public Function LoadFilesFromDirectory(ByVal InputDirectory As String) As Boolean
            Try
                If Not String.IsNullOrEmpty(InputDirectory) AndAlso System.IO.Directory.Exists(InputDirectory) Then
                    Dim aFiles() As String

                    ' GetFiles does not search subfolders here. Grouped files come only through
                    ' GetGroupFiles, one level deep.
                    aFiles = System.IO.Directory.GetFiles(InputDirectory, "*.xml")
                    Dim LstFiles As New Generic.List(Of String)
                    LstFiles.AddRange(aFiles)
                    ' Grouped files come after the top-level files, so top-level rows are added
                    ' first.
                    LstFiles.AddRange(GetGroupFiles(InputDirectory))
                    aFiles = LstFiles.ToArray


                    If Not aFiles Is Nothing AndAlso aFiles.Length > 0 Then
                        For Each strFile As String In aFiles

                            ' Paths longer than 250 characters are cut to their first 150
                            ' characters, or to their folder and the name's first character when
                            ' the folder is longer, plus the last 4, which keeps the extension. A
                            ' 300-character path becomes 154 characters. The file is renamed only
                            ' if that shorter name is free; otherwise the long path is kept as it
                            ' is.
                            If strFile.Length > 250 Then
                                Dim NomArchivo As Object = strFile.Substring(0, Math.Max(150, Path.GetDirectoryName(strFile).Length + 2)) & strFile.Substring(strFile.Length - 4, 4)
                                Dim fArchivo As New FileInfo(CStr(NomArchivo))

                                If fArchivo.Exists = False Then
                                    File.Move(strFile, CStr(NomArchivo))
                                    strFile = CStr(NomArchivo)
                                End If
                            End If


                            ' Apostrophes are stripped so the path cannot end the quoted literal
                            ' early in the Select expression.
                            Dim strFiles As String = String.Format("{0}='{1}'", "CfdFileName", strFile.Replace("'", ""))
                            Dim aExistFiles() As DataRow = ImportCFDXMLTable.Select(strFiles)

                            ' Files already listed are skipped, so calling this again on the same
                            ' folder adds only new files.
                            If Not aExistFiles Is Nothing AndAlso aExistFiles.Length = 0 Then
                                Dim cFile As New FileInfo(strFile)

                                ' Checked again because the file may have been moved or deleted
                                ' since the listing.
                                If cFile.Exists Then
                                    Dim dRow As DataRow = ImportCFDXMLTable.NewRow

                                    dRow("CfdFileName") = strFile
                                    ' FileName is optional in the table's schema. CfdFileName and
                                    ' CFDXMLString are written without a check.
                                    If ImportCFDXMLTable.Columns.Contains("FileName") Then
                                        dRow("FileName") = cFile.Name
                                    End If
                                    dRow("CFDXMLString") = ReadTextFile(cFile.FullName, Nothing)

                                    Dim FI As String = cFile.Name
                                    If FI.IndexOf("@") >= 0 And FI.IndexOf("(") >= 0 And FI.IndexOf(")") >= 0 Then

                                        Dim EM As String = FI.Substring(FI.IndexOf("(") + 1)
                                        EM = EM.Substring(EM.IndexOf("(") + 1)
                                        If EM.IndexOf(")") >= 0 Then
                                            EM = EM.Substring(0, EM.IndexOf(")"))

                                            dRow("EmisorEmail") = EM
                                        End If
                                    End If

                                    ' Must run before Rows.Add, because it may first add the
                                    ' AgrupacionId column to the table.
                                    SetDirectoryGroupId(cFile, dRow)

                                    ImportCFDXMLTable.Rows.Add(dRow)

                                End If
                            End If
                        Next
                    End If
                Else
                    Throw New Exception("El directorio especificado es inválido.")
                End If
                Return True
            Catch ex As Exception
                ' The message is written to the console, and a new exception with the prefixed
                ' text is thrown in place of the original.
                Dim sMsg As String = String.Format("CLS_ImportCFDBAL.LoadFilesFromDirectory: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' Parses the number after the first underscore of a folder name, matching the prefix
        ''' case-insensitively. "AGRUPACION_12" gives 12 and "agrupacion_5_x" gives 5. Zero,
        ''' negative or non-numeric parts, and missing folders, give 0.
        ''' </summary>
        Private Function GetDirectoryGroupId(ByVal Dir As String) As Integer
            Const DIR_GROUP_PREFIX As String = "AGRUPACION_"
            Try
                Dim dInfo As New DirectoryInfo(Dir)
                ' Substring throws for names shorter than the prefix. The empty Catch turns that
                ' into a result of 0.
                If dInfo.Exists AndAlso dInfo.Name.ToUpper.Substring(0, DIR_GROUP_PREFIX.Length) = DIR_GROUP_PREFIX Then
                    Dim DirSplit As String() = dInfo.Name.Split("_"c)
                    If DirSplit.Length >= 2 Then
                        Return If(CInt(DirSplit(1).Trim) > 0, CInt(DirSplit(1).Trim), 0)

                    End If
                End If
            Catch
            End Try
            Return 0
        End Function

        ''' <summary>
        ''' Only AGRUPACION_ subfolders with a positive group id contribute their *.xml files. If an
        ''' error occurs, the files gathered so far are still returned.
        ''' </summary>
        Private Function GetGroupFiles(ByVal InputDirectory As String) As List(Of String)
            Dim list As New List(Of String)
            Try
                Dim GroupDirs() As String = Directory.GetDirectories(InputDirectory, "AGRUPACION_*")
                For Each sDir As String In GroupDirs
                    If GetDirectoryGroupId(sDir) > 0 Then
                        Dim _files() As String = Directory.GetFiles(sDir, "*.xml")
                        If _files IsNot Nothing AndAlso _files.Length > 0 Then
                            list.AddRange(_files)
                        End If
                    End If
                Next
            Catch
            End Try
            Return list
        End Function

        ''' <summary>
        ''' Marks the row with the group id of the file's folder. Files in the top-level folder get
        ''' 0 from GetDirectoryGroupId and are left unmarked. Errors are ignored.
        ''' </summary>
        Private Sub SetDirectoryGroupId(ByVal fInfo As IO.FileInfo, ByVal nRow As DataRow)
            Try
                If nRow IsNot Nothing Then
                    Dim AgrupacionId As Integer = GetDirectoryGroupId(fInfo.DirectoryName)
                    If AgrupacionId > 0 Then
                        ' The column is added to the row's table on first need. Rows added earlier
                        ' keep DBNull in it.
                        If Not nRow.Table.Columns.Contains("AgrupacionId") Then nRow.Table.Columns.Add("AgrupacionId", GetType(Integer))
                        nRow("AgrupacionId") = AgrupacionId
                    End If
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Returns how many rows ImportCFD accepted. If an error escapes the per-row handling, the
        ''' empty outer Catch lets the function end without Return, so Integer's default of 0 is
        ''' returned.
        ''' </summary>
        Public Function ImportCFDs() As Integer
            Try
                Dim CFDxImportados As Integer = 0
                If ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDXMLTable.Rows.Count > 0 Then

                    LoadSupplierInfo()

                    Dim conf As CLS_GeneralConfigInfo = (New CLS_GeneralConfigBAL()).LoadGeneralConfiguracion()
                    Dim project As CLS_ProjectInfo = Nothing
                    ' A license or project lookup failure is swallowed. Project stays Nothing and
                    ' ConstringEbook stays empty, and the import still goes ahead.
                    Try
                        Dim License As New CLS_LicenseServiceProxy

                        License.LicenseServiceActive()

                        If conf.IdZalrevikProject > 0 Then
                            project = License.GetProject(conf.IdZalrevikProject)
                        End If


                    Catch ex As Exception

                    End Try
                    Dim ConstringEbook As String = String.Empty

                    If project IsNot Nothing Then
                        ConstringEbook = SqlHelper.BuildSQLConnectionString(project.EbookServer, project.EbookUser, project.EbookPassword, project.EbookDatabase)
                    End If

                    ' Only current rows whose IsValid is true are processed; deleted rows are
                    ' excluded.
                    Dim aRows() As DataRow = ImportCFDXMLTable.Select("IsValid = true", "", DataViewRowState.CurrentRows)

                    If aRows IsNot Nothing AndAlso aRows.Length > 0 Then

                        For Each dRow As DataRow In aRows

                            Try
                                ' If the file is gone, it is rewritten from the stored XML as
                                ' UTF-8, because LoadComprobante and ImportCFD read it from disk.
                                If Not File.Exists(dRow("CFDFileName").ToString.Trim) Then
                                    PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(dRow("CFDFileName").ToString.Trim, (New System.Text.UTF8Encoding).GetBytes(dRow("CFDXMLString").ToString.Trim))
                                End If

                                Dim NumDoc As Integer = 0
                                ' If validation fails, nothing further is done for the row, and
                                ' its status is not changed here.
                                If IsValidForImport(LoadComprobante(dRow("CFDFileName").ToString.Trim, dRow("Version").ToString.Trim), dRow, NumDoc, False, False, Nothing) Then
                                    If ImportCFD(dRow("CFDFileName").ToString.Trim, dRow("Version").ToString.Trim, dRow, "1", False, Nothing) Then
                                        SetVerificationStatus(dRow, eImportStatusCFD.Importado, True, "")

                                        ' Sends to Zalrevik only when the project id and automatic
                                        ' sending are configured. An empty result counts as
                                        ' success and flags the receipt by UUID. An exception here
                                        ' reaches the row's Catch, which records the row as not
                                        ' imported and skips the counter.
                                        If conf IsNot Nothing AndAlso conf.IdZalrevikProject > 0 AndAlso conf.IsAutomaticSending2Zalrevik Then
                                            Dim strResult As String = (New Facturak.Business.Zalrevik.CLS_ImportationBAL(ConstringEbook)).Start(dRow("CFDFileName").ToString.Trim)
                                            If String.IsNullOrEmpty(strResult) Then
                                                SetReceiptImportedToZalrevikByUUID(dRow("UUID"))
                                            End If
                                        End If
                                        CFDxImportados += 1

                                    End If

                                    ' This step and the ones below run for every row that passed
                                    ' validation, whether or not ImportCFD returned True. Each has
                                    ' its own Try, so one failure does not stop the next.
                                    Try
                                        If Not (gGeneralConfig.ValInterna Is Nothing) Then
                                            ' "0", "-1" and an empty value turn this check off.
                                            ' Any other value is a 1-based index into the
                                            ' ValInterna procedure list, so "2" calls "usp_" plus
                                            ' the name of item 1. A DBNull in the @VAL output is
                                            ' passed on as "0".
                                            If gGeneralConfig.ValInterna <> "0" AndAlso gGeneralConfig.ValInterna <> "-1" AndAlso gGeneralConfig.ValInterna <> "" Then
                                                Dim ValIntConsultas As New List(Of CLS_ProceduresDbInfo)
                                                ValIntConsultas = (New CLS_ProceduresDbBAL).GetEntityLists("ValInterna")
                                                Dim hsValIntPar As New Hashtable
                                                Dim hsValIntResp As New Hashtable

                                                hsValIntPar.Add("@NUMDOC", dRow("NUM_DOC"))

                                                hsValIntResp.Add("@VAL", 0)
                                                SqlHelper.ExecuteStoredProcedure("usp_" & ValIntConsultas.Item(Convert.ToInt32(gGeneralConfig.ValInterna) - 1).Name, hsValIntPar, hsValIntResp, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString, 0)

                                                ValInterna(If(IsDBNull(hsValIntResp.Item("@VAL")) = True, "0", hsValIntResp.Item("@VAL")), dRow("NUM_DOC"))

                                            End If
                                        End If

                                    Catch ex As Exception
                                    End Try
                                    Try
                                        ValInternaNH(dRow)
                                    Catch ex As Exception

                                    End Try
                                    Try

                                        ' The result is late-bound, so Count and the loop are
                                        ' resolved at run time. Items {3, 7} are joined to "3,7"
                                        ' and stored against the row's NUM_DOC.
                                        Dim LisConsultas As Object = ListasRFC(dRow("EmisorRFC"))
                                        If Not (LisConsultas Is Nothing) Then
                                            If LisConsultas.Count > 0 Then
                                                Dim IStr As String = ""
                                                For Each itm As Integer In LisConsultas

                                                    IStr += IIf(IStr.Length = 0, "", ",") + itm.ToString
                                                Next
                                                Try
                                                    UpdInLista(IStr, dRow("NUM_DOC"))
                                                Catch ex As Exception

                                                End Try
                                            End If
                                        End If

                                    Catch ex As Exception

                                    End Try

                                    Try
                                        ValidarContraElSATSinMsj(dRow("NUM_DOC"))
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        Dim b As New CLS_ComprobanteBAL
                                        b.SetEstatusIni(Convert.ToInt32(dRow("NUM_DOC")))
                                    Catch ex As Exception
                                    End Try

                                End If

                            Catch ex As Exception
                                ' An empty or whitespace message is recorded as Nothing rather
                                ' than as a bare "Importación: " prefix.
                                SetVerificationStatus(dRow, eImportStatusCFD.Importado, False, If(String.IsNullOrWhiteSpace(ex.Message), Nothing, String.Format("Importación: {0}", ex.Message)))
                            End Try
                        Next
                    End If
                End If

                Return CFDxImportados

            Catch ex As Exception

            End Try
        End Function

        ''' <summary>
        ''' Reads the receipt by UUID from eFact_ReceivedCFD, sets IsInZalrevik and saves it. If no
        ''' receipt is found, nothing changes. Errors are rethrown with the method name as a prefix.
        ''' </summary>
        Private Sub SetReceiptImportedToZalrevikByUUID(ByVal uuid As String)
            Try
                Dim bal As New CLS_ComprobanteBAL
                Dim receipt As CLS_ComprobanteInfo = bal.GetComprobante(uuid, "eFact_ReceivedCFD")

                If receipt IsNot Nothing Then
                    receipt.IsInZalrevik = True
                    bal.Save(receipt, "eFact_ReceivedCFD")
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("SetReceiptImportedToZalrevikByUUID: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Follows the same steps as ImportCFDs, with three differences: the license and project
        ''' lookup is not guarded, the Zalrevik result is ignored without flagging the receipt, and
        ''' none of the post-import checks run. Any error outside the row loop is rethrown with a
        ''' prefix instead of returning 0.
        ''' </summary>
        Public Function ImportCFDs_MultiRFC() As Integer
            Try
                Dim CFDxImportados As Integer = 0

                If ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDXMLTable.Rows.Count > 0 Then

                    LoadSupplierInfo()
                    Dim conf As CLS_GeneralConfigInfo = (New CLS_GeneralConfigBAL()).LoadGeneralConfiguracion()
                    Dim License As New CLS_LicenseServiceProxy
                    License.LicenseServiceActive()
                    Dim project As CLS_ProjectInfo = Nothing
                    ' conf is read here before the IsNot Nothing test that comes later in the
                    ' loop.
                    If conf.IdZalrevikProject > 0 Then
                        project = License.GetProject(conf.IdZalrevikProject)
                    End If
                    Dim ConstringEbook As String = String.Empty
                    If project IsNot Nothing Then
                        ConstringEbook = SqlHelper.BuildSQLConnectionString(project.EbookServer, project.EbookUser, project.EbookPassword, project.EbookDatabase)
                    End If

                    Dim aRows() As DataRow = ImportCFDXMLTable.Select("IsValid = true", "", DataViewRowState.CurrentRows)

                    If aRows IsNot Nothing AndAlso aRows.Length > 0 Then

                        For Each dRow As DataRow In aRows

                            Try
                                If Not File.Exists(dRow("CFDFileName").ToString.Trim) Then
                                    PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(dRow("CFDFileName").ToString.Trim, (New System.Text.UTF8Encoding).GetBytes(dRow("CFDXMLString").ToString.Trim))
                                End If

                                Dim NumDoc As Integer = 0
                                If IsValidForImport_MultiRFC(LoadComprobante(dRow("CFDFileName").ToString.Trim, dRow("Version").ToString.Trim), dRow, NumDoc) Then

                                    If ImportCFD_MultiRFC(dRow("CFDFileName").ToString.Trim, dRow("Version").ToString.Trim, dRow) Then
                                        SetVerificationStatus(dRow, eImportStatusCFD.Importado, True, "")

                                        If conf IsNot Nothing AndAlso conf.IdZalrevikProject > 0 AndAlso conf.IsAutomaticSending2Zalrevik Then
                                            ' The return value of Start is discarded, so
                                            ' IsInZalrevik is never set on this path.
                                            Dim zalrevikDAO As New Facturak.Business.Zalrevik.CLS_ImportationBAL(ConstringEbook)

                                            zalrevikDAO.Start(dRow("CFDFileName").ToString.Trim)
                                        End If
                                        CFDxImportados += 1
                                    End If
                                End If

                            Catch ex As Exception
                                ' Unlike ImportCFDs, the prefix is recorded even when the
                                ' exception message is empty.
                                SetVerificationStatus(dRow, eImportStatusCFD.Importado, False, String.Format("Importación: {0}", ex.Message))
                            End Try
                        Next
                    End If
                End If

                Return CFDxImportados

            Catch ex As Exception
                ' The prefix names CLS_ComprobanteBAL.ImportCFDs, so log searches for this method
                ' must use that text.
                Dim sMsg As String = String.Format("CLS_ComprobanteBAL.ImportCFDs: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

    End Class
End Namespace
