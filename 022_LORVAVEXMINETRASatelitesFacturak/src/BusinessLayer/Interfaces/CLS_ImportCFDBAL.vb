' Builds a table of CFD XML receipts from an input folder and from its AGRUPACION_ subfolders,
' then imports the rows that are marked valid. Every property that touches data forwards to a
' data-access object. Each constructor creates that object, so it exists before any property is
' read. LoadFilesFromDirectory fills ImportCFDXMLTable, and other code must set the IsValid column
' before ImportCFDs or ImportCFDs_MultiRFC runs. Only those rows are validated again, imported and
' given a status, and some are optionally sent on through the Zalrevik importation service.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Namespace BusinessLayer.Interfaces
    Partial Public Class CLS_ImportCFDBAL
        ''' <summary>
        ''' Holds the table, the connection string and the progress table; the matching public
        ''' properties read and write its members directly.
        ''' </summary>
        Private ImportCFDXMLDAO As LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.CLS_ImportCFDXMLDAO
        ''' <summary>
        ''' Month and year are read once, when the instance is created, so an instance kept past a
        ''' month or year change still holds the starting values.
        ''' </summary>
        Private MesProceso As Integer = Now.Month
        Private AnioProceso As Integer = Now.Year
        Private NordavelLicencia As Boolean = False

        ''' <summary>
        ''' Has no storage of its own; reading or writing goes straight to the data-access object,
        ''' which each constructor creates first.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return ImportCFDXMLDAO.ConnectionString
            End Get
            Set(ByVal value As String)
                ImportCFDXMLDAO.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' The working set of receipts; LoadFilesFromDirectory adds rows to it and both import
        ''' methods select from it by the IsValid column.
        ''' </summary>
        Public Property ImportCFDXMLTable() As DataTable
            Get
                Return (ImportCFDXMLDAO.ImportCFDXMLTable)
            End Get
            Set(ByVal value As DataTable)
                ImportCFDXMLDAO.ImportCFDXMLTable = value
            End Set
        End Property

        ''' <summary>
        ''' Forwards to the data-access object's progress table; nothing in this class writes
        ''' progress rows.
        ''' </summary>
        Public Property ProgressTable() As LORVAVEX.PROCNASA.Data.GeneralTables.ProgressTableDataTable
            Get
                Return ImportCFDXMLDAO.ProgressTable
            End Get
            Set(ByVal Value As LORVAVEX.PROCNASA.Data.GeneralTables.ProgressTableDataTable)
                ImportCFDXMLDAO.ProgressTable = value
            End Set
        End Property


        Private m_ProcessedDirectory As String
        Public Property ProcessedDirectory() As String
            Get
                Return m_ProcessedDirectory
            End Get
            Set(ByVal Value As String)
                m_ProcessedDirectory = Value
            End Set
        End Property
        ''' <summary>
        ''' Set by the constructors and passed to the data-access object when it is created, so
        ''' changing it later does not reach that object.
        ''' </summary>
        Private m_CFDDirection As CLS_ComprobanteInfo.eCFDDirection
        Public Property CFDDirection() As CLS_ComprobanteInfo.eCFDDirection
            Get
                Return m_CFDDirection
            End Get
            Set(ByVal Value As CLS_ComprobanteInfo.eCFDDirection)
                m_CFDDirection = Value
            End Set
        End Property

        ''' <summary>
        ''' Evaluated when the instance is created, from the process working directory, and it ends
        ''' in a backslash so a file name can be appended directly.
        ''' </summary>
        Private m_TempPath As String = IO.Path.Combine(System.Environment.CurrentDirectory, "eFactTMP\")
        Public Property TempPath() As String
            Get
                Return m_TempPath
            End Get
            Set(ByVal Value As String)
                m_TempPath = Value
            End Set
        End Property


        ''' <summary>
        ''' Of the constructors, only the one that takes SoloSat sets this; the others leave it
        ''' False.
        ''' </summary>
        Private m_ValidarSoloEnSAT As Boolean
        Public Property ValidarSoloEnSAT() As Boolean
            Get
                Return m_ValidarSoloEnSAT
            End Get
            Set(ByVal Value As Boolean)
                m_ValidarSoloEnSAT = Value
            End Set
        End Property

        Public Property ActivarFTP As Boolean

#Region "Constructors"
        ''' <summary>
        ''' Each constructor builds a new data-access object, and the overloads differ only in which
        ''' of its constructors they call.
        ''' </summary>
        Public Sub New(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal sProcessedDirectory As String)
            ProcessedDirectory = sProcessedDirectory
            CFDDirection = eCFDDirection
            ImportCFDXMLDAO = New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.CLS_ImportCFDXMLDAO(CFDDirection)
        End Sub

        ''' <summary>
        ''' Defaults the direction to FacturasRecibidas and passes True as the extra argument to the
        ''' data-access object.
        ''' </summary>
        Public Sub New(sProcessedDirectory As String)
            ProcessedDirectory = sProcessedDirectory
            CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
            ImportCFDXMLDAO = New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.CLS_ImportCFDXMLDAO(CFDDirection, True)
        End Sub

        Public Sub New(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal sProcessedDirectory As String, ImportStatusCFD As eImportStatusCFD)
            ProcessedDirectory = sProcessedDirectory
            CFDDirection = eCFDDirection
            ImportCFDXMLDAO = New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.CLS_ImportCFDXMLDAO(CFDDirection, ImportStatusCFD)
        End Sub

        Public Sub New(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal sProcessedDirectory As String, ImportStatusCFD As eImportStatusCFD, ConnString As String)
            ProcessedDirectory = sProcessedDirectory
            CFDDirection = eCFDDirection
            ImportCFDXMLDAO = New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.CLS_ImportCFDXMLDAO(CFDDirection, ImportStatusCFD, ConnString)
        End Sub

        ''' <summary>
        ''' Same as the three-argument overload, but it also stores the SoloSat flag; the
        ''' data-access object does not receive the flag.
        ''' </summary>
        Public Sub New(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal sProcessedDirectory As String, ImportStatusCFD As eImportStatusCFD, SoloSat As Boolean)
            ProcessedDirectory = sProcessedDirectory
            CFDDirection = eCFDDirection
            ValidarSoloEnSAT = SoloSat
            ImportCFDXMLDAO = New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.CLS_ImportCFDXMLDAO(CFDDirection, ImportStatusCFD)
        End Sub

        ''' <summary>
        ''' Leaves ProcessedDirectory as Nothing and CFDDirection at the enum's default value.
        ''' </summary>
        Public Sub New()
            ImportCFDXMLDAO = New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.CLS_ImportCFDXMLDAO()
        End Sub
#End Region

        ''' <summary>
        ''' Never returns normally: it loops without end, pausing five seconds per pass, so it must
        ''' run on a thread of its own.
        ''' </summary>
        Public Sub ProcessFacturas()
            Try
                ' Sets Mexican Spanish formatting on the calling thread, which affects number and
                ' date parsing for the rest of that thread's life.
                System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-MX")
                ' An exception in the loop body is reported through SetNewMensaje and the loop
                ' goes on, so one failure does not stop the polling.
                While True
                    Try
                    Catch ex As Exception
                        SetNewMensaje(String.Format("Error en importación: {0}", ex.Message))
                    End Try
                    System.Threading.Thread.Sleep(5000)
                End While
            Catch ex As Exception
                ' Reached only if the culture cannot be set or the sleep fails; it shows a message
                ' box, which needs a desktop session.
                MessageBox.Show(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Adds one row per new XML file and returns True on success; any failure, including an
        ''' invalid directory, is rethrown with the method name prefixed.
        ''' </summary>
        Public Function LoadFilesFromDirectory(ByVal InputDirectory As String) As Boolean
            Try
                ' An empty or missing directory is an error, not an empty result, so callers get
                ' an exception rather than False.
                If Not String.IsNullOrEmpty(InputDirectory) AndAlso Directory.Exists(InputDirectory) Then
                    ' Top-level files come first in the list, followed by the files from the
                    ' numbered group subfolders, so their order in the table follows this order.
                    Dim files() As String = Directory.GetFiles(InputDirectory, "*.xml")
                    Dim lista As New List(Of String)
                    lista.AddRange(files)
                    lista.AddRange(GetGroupFiles(InputDirectory))
                    files = lista.ToArray


                    If Not files Is Nothing AndAlso files.Length > 0 Then
                        For Each xmlFile As String In files

                            '+Valida el archivo si el path es mayor a 250
                            If (xmlFile.Length > 250) Then
                                ' Paths over 250 characters are shortened to their first 150
                                ' characters, or to their folder and the name's first character when
                                ' the folder is longer, plus the last four, which keeps the ".xml"
                                ' extension. A 300-character path becomes 154 characters. If a file
                                ' with the shorter name already exists, the file is not moved and
                                ' the long path is used.
                                Dim nombre_nuevo = xmlFile.Substring(0, Math.Max(150, Path.GetDirectoryName(xmlFile).Length + 2)) & xmlFile.Substring(xmlFile.Length - 4, 4)
                                ' The new name is checked first, so a shorter name that is already
                                ' taken is never overwritten.
                                Dim oRenFile = New FileInfo(nombre_nuevo)
                                If Not oRenFile.Exists Then
                                    File.Move(xmlFile, nombre_nuevo)
                                    xmlFile = nombre_nuevo
                                End If
                            End If


                            ' Quotes in the path are doubled for the DataTable filter, so a file
                            ' named a'b.xml gives CfdFileName='...a''b.xml'.
                            Dim sqlCriteria As String = String.Format("{0}='{1}'", "CfdFileName", xmlFile.Replace("'", "''"))

                            Dim rowArray() As DataRow = ImportCFDXMLTable.Select(sqlCriteria)

                            ' Files whose path is already in the table are skipped, so loading the
                            ' same directory twice adds no duplicate rows.
                            If rowArray IsNot Nothing AndAlso rowArray.Length = 0 Then
                                Dim fiCFDFile As New FileInfo(xmlFile)
                                ' Rechecked because a file can vanish between the listing and this
                                ' point; a missing file is skipped without error.
                                If fiCFDFile.Exists Then
                                    Dim nRow As DataRow = ImportCFDXMLTable.NewRow

                                    nRow.Item("CfdFileName") = xmlFile
                                    ' FileName is optional in the table's schema, while
                                    ' CfdFileName and CFDXMLString must exist or the assignment
                                    ' throws.
                                    If ImportCFDXMLTable.Columns.Contains("FileName") Then
                                        nRow.Item("FileName") = fiCFDFile.Name
                                    End If
                                    nRow.Item("CFDXMLString") = ReadTextFile(fiCFDFile.FullName, Nothing)
                                    Dim _Filename As String = fiCFDFile.Name


                                    ' The sender email is read from the file name when it has an
                                    ' at sign and parentheses, and the text between a parenthesis
                                    ' and the next closing one is kept.
                                    If _Filename.IndexOf("@") >= 0 And _Filename.IndexOf("(") >= 0 And _Filename.IndexOf(")") >= 0 Then
                                        Dim Email As String = _Filename.Substring(_Filename.IndexOf("(") + 1)
                                        ' A second opening parenthesis moves the start past it, so
                                        ' F1(x@y)(z@w).xml yields z@w; with only one, IndexOf
                                        ' gives -1, the start stays at 0 and F1(x@y).xml yields
                                        ' x@y.
                                        Email = Email.Substring(Email.IndexOf("(") + 1)
                                        If Email.IndexOf(")") >= 0 Then
                                            Email = Email.Substring(0, Email.IndexOf(")"))
                                            nRow.Item("EmisorEmail") = Email
                                        End If
                                    End If


                                    ' Rows get an AgrupacionId only when their folder is a valid
                                    ' group folder; top-level files leave that column empty.
                                    SetDirectoryGroupId(fiCFDFile, nRow)

                                    ImportCFDXMLTable.Rows.Add(nRow)
                                End If
                            End If

                        Next
                    End If
                Else
                    Throw New Exception("El directorio especificado es inválido.")
                End If
                Return True
            Catch ex As Exception
                ' The message is written to the console and wrapped in a new exception, so the
                ' original stack trace and exception type are not carried forward.
                Dim msg As String = String.Format("CLS_ImportCFDBAL.LoadFilesFromDirectory: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


        ''' <summary>
        ''' Returns the positive number after the underscore in a folder named AGRUPACION_n, and 0
        ''' for any other folder or for any error.
        ''' </summary>
        Private Function GetDirectoryGroupId(ByVal Dir As String) As Integer
            Try
                Dim di As New DirectoryInfo(Dir)
                If di.Exists Then
                    ' Folder names shorter than the prefix make Substring throw, which the empty
                    ' Catch turns into 0; the comparison ignores case.
                    If di.Name.ToUpper.Substring(0, "AGRUPACION_".Length) = "AGRUPACION_" Then
                        Dim items() As String = di.Name.Split("_"c)
                        If Not items.Length < 2 Then
                            ' AGRUPACION_12 splits into AGRUPACION and 12 and returns 12, while
                            ' AGRUPACION_0, a negative number or non-numeric text gives 0, the
                            ' last through the conversion error.
                            Return If(CInt(items(1).Trim) > 0, CInt(items(1).Trim), 0)
                        End If
                    End If
                End If
            Catch
            End Try
            Return 0
        End Function

        ''' <summary>
        ''' Collects XML files from the immediate subfolders that have a positive group number;
        ''' failures leave whatever was already collected.
        ''' </summary>
        Private Function GetGroupFiles(ByVal InputDirectory As String) As List(Of String)
            Dim result As New List(Of String)
            Try
                ' The pattern matches only direct children of the input folder, so nested group
                ' folders are not searched.
                Dim directories() As String = Directory.GetDirectories(InputDirectory, "AGRUPACION_*")
                For Each d As String In directories
                    ' Filters out folders such as AGRUPACION_ or AGRUPACION_x, which match the
                    ' pattern but have no positive number.
                    If GetDirectoryGroupId(d) > 0 Then
                        Dim files() As String = Directory.GetFiles(d, "*.xml")
                        If Not files Is Nothing AndAlso files.Length > 0 Then
                            result.AddRange(files)
                        End If
                    End If
                Next
            Catch
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Writes the folder's group number into the row, and any error is ignored so that loading
        ''' can go on.
        ''' </summary>
        Private Sub SetDirectoryGroupId(ByVal fInfo As FileInfo, ByVal nRow As DataRow)
            Try
                If Not nRow Is Nothing Then
                    Dim Id As Integer = GetDirectoryGroupId(fInfo.DirectoryName)
                    If Id > 0 Then
                        ' The AgrupacionId column is added to the shared table the first time a
                        ' grouped file appears, so the table's schema can grow at run time.
                        If Not nRow.Table.Columns.Contains("AgrupacionId") Then
                            nRow.Table.Columns.Add("AgrupacionId", GetType(Integer))
                        End If
                        nRow("AgrupacionId") = Id
                    End If
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Returns how many rows passed validation and were imported; each row runs inside its own
        ''' Try, so one bad receipt does not stop the rest.
        ''' </summary>
        Public Function ImportCFDs() As Integer
            Try
                Dim iNumCFDsImportados As Integer = 0
                If Not ImportCFDXMLTable Is Nothing AndAlso ImportCFDXMLTable.Rows.Count > 0 Then
                    ' Supplier data is loaded once, before the loop, and the per-row validation
                    ' and import run after it.
                    LoadSupplierInfo()

                    Dim gConfBal As New CLS_GeneralConfigBAL
                    Dim GeneralConfig As CLS_GeneralConfigInfo = gConfBal.LoadGeneralConfiguracion

                    Dim project As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = Nothing
                    ' License or project lookup failures are ignored, which leaves project as
                    ' Nothing and the eBook connection string empty.
                    Try
                        Dim licenseService As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                        licenseService.LicenseServiceActive()
                        If GeneralConfig.IdZalrevikProject > 0 Then
                            project = licenseService.GetProject(GeneralConfig.IdZalrevikProject)
                        End If
                    Catch ex As Exception

                    End Try

                    Dim connenctionStringEbook As String = String.Empty

                    If Not project Is Nothing Then
                        connenctionStringEbook = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(project.EbookServer, project.EbookUser, project.EbookPassword, project.EbookDatabase)

                    End If

                    ' Only current rows with IsValid true are processed, and deleted rows are
                    ' excluded by the row state filter.
                    Dim rowArray() As DataRow = ImportCFDXMLTable.Select("IsValid = true", "", DataViewRowState.CurrentRows)
                    If Not rowArray Is Nothing AndAlso rowArray.Length > 0 Then
                        For Each nRow As DataRow In rowArray
                            Try
                                ' The file is rewritten from the stored XML text when it is no
                                ' longer on disk, because LoadComprobante and ImportCFD both work
                                ' from the file path.
                                If Not File.Exists(nRow.Item("CFDFileName").ToString.Trim) Then
                                    LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(nRow.Item("CFDFileName").ToString.Trim, New UTF8Encoding().GetBytes(nRow.Item("CFDXMLString").ToString.Trim))
                                End If
                                Dim iNumError As Integer = 0
                                ' The remaining steps run only when validation passes; from the
                                ' ValInterna block onward they run even when ImportCFD returns
                                ' False.
                                If IsValidForImport(LoadComprobante(nRow.Item("CFDFileName").ToString.Trim, nRow.Item("Version").ToString.Trim), nRow, iNumError, False, False, Nothing) Then
                                    If ImportCFD(nRow.Item("CFDFileName").ToString.Trim, nRow.Item("Version").ToString.Trim, nRow, "1", False, Nothing) Then
                                        SetVerificationStatus(nRow, eImportStatusCFD.IMPORTADO, True, "")

                                        ' Sending to Zalrevik also requires a positive project id
                                        ' and the automatic-sending flag in the general
                                        ' configuration.
                                        If GeneralConfig IsNot Nothing Then
                                            If GeneralConfig.IdZalrevikProject > 0 AndAlso GeneralConfig.IsAutomaticSending2Zalrevik Then
                                                Dim importationBAL = New Business.Zalrevik.CLS_ImportationBAL(connenctionStringEbook)
                                                Dim _uuid = importationBAL.Start(nRow.Item("CFDFileName").ToString.Trim)
                                                ' The receipt is flagged IsInZalrevik only when
                                                ' Start returns an empty or null string.
                                                If String.IsNullOrEmpty(_uuid) Then
                                                    SetReceiptImportedToZalrevikByUUID(nRow("UUID"))
                                                End If
                                            End If
                                        End If

                                        iNumCFDsImportados += 1
                                    End If

                                    '[EFAC-256]{Val Interna}{INICIO}
                                    Try
                                        ' Uses the shared gGeneralConfig rather than the local
                                        ' GeneralConfig; "0", "-1" and empty text switch this step
                                        ' off.
                                        If Not gGeneralConfig.ValInterna Is Nothing Then
                                            ' The value is a one-based position in the ValInterna
                                            ' procedure list, so "2" picks entityList(1) and runs
                                            ' usp_ followed by that entry's name.
                                            If gGeneralConfig.ValInterna <> "0" AndAlso gGeneralConfig.ValInterna <> "-1" AndAlso gGeneralConfig.ValInterna <> "" Then

                                                Dim entityList As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo) = New List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo)
                                                Dim CoreDaoFact As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL()
                                                entityList = CoreDaoFact.GetEntityLists("ValInterna")

                                                Dim hashP As Hashtable = New Hashtable
                                                Dim hashO As Hashtable = New Hashtable

                                                hashP.Add("@NUMDOC", nRow("NUM_DOC"))
                                                hashO.Add("@VAL", 0)

                                                ' @VAL is passed as an output parameter that starts
                                                ' at 0; the procedure fills it for the receipt's
                                                ' NUM_DOC.
                                                PROCNASA.DataAccess.SqlHelper.ExecuteStoredProcedure("usp_" & entityList(Convert.ToInt32(gGeneralConfig.ValInterna) - 1).Name, hashP, hashO, LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString, 0)
                                                ' A database null from the procedure is passed on as
                                                ' "0".
                                                ValInterna(If(IsDBNull(hashO("@VAL")), "0", hashO("@VAL")), nRow("NUM_DOC"))
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    '[EFAC-256]{Val Interna}{FIN}
                                    Try
                                        ' It and each later step sit in their own Try with an
                                        ' empty Catch, so a failure here neither stops the next
                                        ' step nor changes the row's status.
                                        ValInternaNH(nRow)
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        ' The list ids for the issuer RFC are joined with commas,
                                        ' so ids 3 and 7 become "3,7" before the update.
                                        Dim ListData = ListasRFC(nRow("EmisorRFC"))
                                        If ListData IsNot Nothing AndAlso ListData.Count > 0 Then
                                            Dim strValuesList As String = ""
                                            For Each Vitem As Integer In ListData
                                                strValuesList += IIf(strValuesList.Length = 0, "", ",") + Vitem.ToString
                                            Next
                                            Try
                                                UpdInLista(strValuesList, nRow("NUM_DOC"))
                                            Catch ex As Exception

                                            End Try
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        ' Runs the tax authority check for the stored receipt
                                        ' number without showing any message.
                                        ValidarContraElSATSinMsj(nRow("NUM_DOC"))
                                    Catch ex As Exception

                                    End Try
                                    'Mantis 6110
                                    Try
                                        Dim BalCo = New CLS_ComprobanteBAL()
                                        ' Sets the initial status for the stored receipt number.
                                        BalCo.SetEstatusIni(Convert.ToInt32(nRow("NUM_DOC")))
                                    Catch ex As Exception

                                    End Try

                                End If
                            Catch ex As Exception
                                ' A failure anywhere in the row records IMPORTADO with False; a
                                ' blank exception message is stored as Nothing, not as empty text.
                                SetVerificationStatus(nRow, eImportStatusCFD.IMPORTADO, False, If(String.IsNullOrWhiteSpace(ex.Message), Nothing, String.Format("Importación: {0}", ex.Message)))
                            End Try
                        Next
                    End If
                End If
                ' An exception outside the per-row handling is caught with an empty handler, and
                ' the function then returns 0.
                Return iNumCFDsImportados
            Catch ex As Exception

            End Try
        End Function

        ''' <summary>
        ''' Loads the received receipt by UUID, sets IsInZalrevik and saves it back to the same
        ''' table; a missing receipt leaves the data unchanged.
        ''' </summary>
        Private Sub SetReceiptImportedToZalrevikByUUID(uuid As String)
            Try
                Dim comprobanteBal As New CLS_ComprobanteBAL
                Dim info = comprobanteBal.GetComprobante(uuid, "eFact_ReceivedCFD")
                If info IsNot Nothing Then
                    info.IsInZalrevik = True
                    comprobanteBal.Save(info, "eFact_ReceivedCFD")
                End If
            Catch ex As Exception
                ' The rethrown error reaches the per-row handler in ImportCFDs, which records the
                ' row again with IMPORTADO and False.
                Throw New Exception(String.Format("SetReceiptImportedToZalrevikByUUID: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' This is the multi-RFC variant. It validates and imports with the _MultiRFC methods and
        ''' forwards to the archive. It does not set IsInZalrevik and does not run the internal,
        ''' list, tax authority or initial status steps.
        ''' </summary>
        Public Function ImportCFDs_MultiRFC() As Integer
            Try
                Dim iNumCFDsImportados As Integer = 0
                If Not ImportCFDXMLTable Is Nothing AndAlso ImportCFDXMLTable.Rows.Count > 0 Then
                    LoadSupplierInfo()

                    Dim gConfBal As New CLS_GeneralConfigBAL
                    Dim GeneralConfig As CLS_GeneralConfigInfo = gConfBal.LoadGeneralConfiguracion

                    ' Unlike ImportCFDs, license or project errors here are not caught per step,
                    ' so they end the run through the outer handler.
                    Dim liceBal As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                    liceBal.LicenseServiceActive()
                    Dim project As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = Nothing
                    If GeneralConfig.IdZalrevikProject > 0 Then
                        project = liceBal.GetProject(GeneralConfig.IdZalrevikProject)
                    End If

                    Dim connenctionStringEbook As String = String.Empty

                    If Not project Is Nothing Then
                        connenctionStringEbook = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(project.EbookServer, project.EbookUser, project.EbookPassword, project.EbookDatabase)

                    End If

                    Dim rowArray() As DataRow = ImportCFDXMLTable.Select("IsValid = true", "", DataViewRowState.CurrentRows)
                    If Not rowArray Is Nothing AndAlso rowArray.Length > 0 Then
                        For Each nRow As DataRow In rowArray
                            Try
                                If Not File.Exists(nRow.Item("CFDFileName").ToString.Trim) Then
                                    LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(nRow.Item("CFDFileName").ToString.Trim, New UTF8Encoding().GetBytes(nRow.Item("CFDXMLString").ToString.Trim))
                                End If
                                Dim iNumError As Integer = 0
                                If IsValidForImport_MultiRFC(LoadComprobante(nRow.Item("CFDFileName").ToString.Trim, nRow.Item("Version").ToString.Trim), nRow, iNumError) Then
                                    If ImportCFD_MultiRFC(nRow.Item("CFDFileName").ToString.Trim, nRow.Item("Version").ToString.Trim, nRow) Then
                                        ' The status is passed as the number 7 and not as an
                                        ' eImportStatusCFD member.
                                        SetVerificationStatus(nRow, 7, True, "")
                                        If GeneralConfig IsNot Nothing Then
                                            If GeneralConfig.IdZalrevikProject > 0 AndAlso GeneralConfig.IsAutomaticSending2Zalrevik Then
                                                Dim importationBAL = New Business.Zalrevik.CLS_ImportationBAL(connenctionStringEbook)
                                                ' The UUID returned by Start is discarded, so this
                                                ' path never calls
                                                ' SetReceiptImportedToZalrevikByUUID.
                                                importationBAL.Start(nRow.Item("CFDFileName").ToString.Trim)
                                            End If
                                        End If

                                        iNumCFDsImportados += 1
                                    End If
                                End If
                            Catch ex As Exception
                                ' The message is always formatted, even when it is blank, unlike
                                ' the handler in ImportCFDs.
                                SetVerificationStatus(nRow, 7, False, String.Format("Importación: {0}", ex.Message))
                            End Try
                        Next
                    End If
                End If
                Return iNumCFDsImportados
            Catch ex As Exception
                ' The prefix names CLS_ComprobanteBAL.ImportCFDs, not this method, so log searches
                ' for this method's name will not find these errors.
                Dim msg As String = String.Format("CLS_ComprobanteBAL.ImportCFDs: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
    End Class
End Namespace
