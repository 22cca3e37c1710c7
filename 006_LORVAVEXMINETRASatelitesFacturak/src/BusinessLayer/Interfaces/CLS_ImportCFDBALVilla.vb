' Collects CFD XML files from an input folder and its AGRUPACION_ subfolders into a DataTable held
' by a CLS_ImportCFDXMLDAO, then imports the rows from that table. LoadFilesFromDirectory fills
' the table: it shortens overlong paths, skips paths already listed, and stores each file's XML
' text, an e-mail taken from the file name and, for grouped folders, the numeric group id.
' ImportCFDs and ImportCFDs_MultiRFC then take only rows whose IsValid column is true. For each
' one they load, check and import it, record its status in the row, and can send it on to the
' Zalrevik project. The connection string, the table and the progress table all live in the DAO,
' so every constructor creates it first.
#Region " Assemblies "

Imports System.IO
Imports System.IO.Directory
Imports System.Globalization
Imports System.Collections
Imports System.Threading
Imports System.Windows.Forms

Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.PROCNASA.BusinessLayer

Imports Lorvavex.MINETRA.Satelites.FacturaK.BusinessLayer
Imports LORVAVEX.PROCNASA.Data.GeneralTables

#End Region

Namespace BusinessLayer.Interfaces
    Partial Public Class CLS_ImportCFDBALVilla
        ''' <summary>
        ''' Month and year are read from the clock once, when the instance is created, and nothing
        ''' in this file changes them afterwards.
        ''' </summary>
        Private MesProceso As Integer = Now.Month
        Private AnioProceso As Integer = Now.Year
        Private NordavelLicencia As Boolean = False
        ''' <summary>
        ''' Backing store for ConnectionString, ImportCFDXMLTable and ProgressTable, which read and
        ''' write straight through to it. Every constructor creates it, so those properties work
        ''' right after construction.
        ''' </summary>
        Private ImportCFDXMLDAO As CLS_ImportCFDXMLDAO

        Public Property ConnectionString() As String
            Get
                Return Me.ImportCFDXMLDAO.ConnectionString
            End Get
            Set(ByVal value As String)
                Me.ImportCFDXMLDAO.ConnectionString = value
            End Set
        End Property

        Public Property ImportCFDXMLTable() As DataTable
            Get
                Return Me.ImportCFDXMLDAO.ImportCFDXMLTable
            End Get
            Set(ByVal value As DataTable)
                Me.ImportCFDXMLDAO.ImportCFDXMLTable = value
            End Set
        End Property

        Public Property ProgressTable() As ProgressTableDataTable
            Get
                Return Me.ImportCFDXMLDAO.ProgressTable
            End Get
            Set(ByVal value As ProgressTableDataTable)
                Me.ImportCFDXMLDAO.ProgressTable = value
            End Set
        End Property

        Private m_ProcessedDirectory As String
        ''' <summary>
        ''' Directorio donde se moveran los archivos importados
        ''' </summary>
        Public Property ProcessedDirectory() As String
            Get
                Return Me.m_ProcessedDirectory
            End Get
            Set(ByVal value As String)
                Me.m_ProcessedDirectory = value
            End Set
        End Property

        Private m_CFDDirection As CLS_ComprobanteInfo.eCFDDirection
        Public Property CFDDirection() As CLS_ComprobanteInfo.eCFDDirection
            Get
                Return Me.m_CFDDirection
            End Get
            Set(ByVal value As CLS_ComprobanteInfo.eCFDDirection)
                Me.m_CFDDirection = value
            End Set
        End Property

        ''' <summary>
        ''' The default is taken from the working directory at the moment the instance is created,
        ''' and ends with a separator. A later change of Environment.CurrentDirectory does not move
        ''' it.
        ''' </summary>
        Private m_TempPath As String = IO.Path.Combine(Environment.CurrentDirectory, "eFactTMP\")
        Public Property TempPath() As String
            Get
                Return Me.m_TempPath
            End Get
            Set(ByVal value As String)
                Me.m_TempPath = value
            End Set
        End Property

        Private m_ValidarSoloEnSAT As Boolean
        Public Property ValidarSoloEnSAT() As Boolean
            Get
                Return Me.m_ValidarSoloEnSAT
            End Get
            Set(ByVal value As Boolean)
                Me.m_ValidarSoloEnSAT = value
            End Set
        End Property

        Private _ActivarFTP As Boolean
        Public Property ActivarFTP() As Boolean
            Get
                Return Me._ActivarFTP
            End Get
            Set(ByVal value As Boolean)
                Me._ActivarFTP = value
            End Set
        End Property

#Region " Constructores "

        Public Sub New(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal sProcessedDirectory As String)
            Me.ProcessedDirectory = sProcessedDirectory
            Me.CFDDirection = eCFDDirection
            ImportCFDXMLDAO = New CLS_ImportCFDXMLDAO(Me.CFDDirection)
        End Sub
        ''' <summary>
        ''' With only a processed directory, the direction is fixed to FacturasRecibidas and the DAO
        ''' is built with its extra True flag.
        ''' </summary>
        Public Sub New(ByVal sProcessedDirectory As String)
            Me.ProcessedDirectory = sProcessedDirectory
            Me.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
            ImportCFDXMLDAO = New CLS_ImportCFDXMLDAO(Me.CFDDirection, True)
        End Sub

        Public Sub New(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal sProcessedDirectory As String, _
                       ByVal ImportStatusCFD As eImportStatusCFD)
            Me.ProcessedDirectory = sProcessedDirectory
            Me.CFDDirection = eCFDDirection
            ImportCFDXMLDAO = New CLS_ImportCFDXMLDAO(Me.CFDDirection, ImportStatusCFD)
        End Sub


        Public Sub New(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal sProcessedDirectory As String, _
                       ByVal ImportStatusCFD As eImportStatusCFD, ByVal ConnString As String)
            Me.ProcessedDirectory = sProcessedDirectory
            Me.CFDDirection = eCFDDirection
            ImportCFDXMLDAO = New CLS_ImportCFDXMLDAO(Me.CFDDirection, ImportStatusCFD, ConnString)
        End Sub


        ''' <summary>
        ''' Same as the three-argument constructor, except that it also stores SoloSat in
        ''' ValidarSoloEnSAT.
        ''' </summary>
        Public Sub New(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal sProcessedDirectory As String, _
                       ByVal ImportStatusCFD As eImportStatusCFD, ByVal SoloSat As Boolean)
            Me.ProcessedDirectory = sProcessedDirectory
            Me.CFDDirection = eCFDDirection
            Me.ValidarSoloEnSAT = SoloSat
            ImportCFDXMLDAO = New CLS_ImportCFDXMLDAO(Me.CFDDirection, ImportStatusCFD)
        End Sub

        ''' <summary>
        ''' ProcessedDirectory stays Nothing and CFDDirection keeps the enum's default value, so
        ''' callers must set them before they rely on them.
        ''' </summary>
        Public Sub New()
            ImportCFDXMLDAO = New CLS_ImportCFDXMLDAO()
        End Sub

#End Region

#Region " Methods "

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
        ''' Adds one row per XML file found directly in InputDirectory and in its valid AGRUPACION_
        ''' subfolders. It returns True or throws, never False, and ImportCFDs must run afterwards
        ''' on the filled table.
        ''' </summary>
        Public Function LoadFilesFromDirectory(ByVal InputDirectory As String) As Boolean
            Try
                If Not String.IsNullOrEmpty(InputDirectory) AndAlso Directory.Exists(InputDirectory) Then
                    Dim files() As String = Directory.GetFiles(InputDirectory, "*.xml")
                    Dim FilesList As New List(Of String)
                    FilesList.AddRange(files)
                    ' Top-level files come first, followed by files from grouped subfolders. Only
                    ' one folder level is searched.
                    FilesList.AddRange(GetGroupFiles(InputDirectory))
                    files = FilesList.ToArray()
                    If files IsNot Nothing AndAlso files.Length > 0 Then
                        For Each File As String In files
                            ' Paths longer than 250 characters are renamed to their first 150
                            ' characters, or to their folder and the name's first character when
                            ' the folder is longer, plus the last 4, which is the extension. A
                            ' 300-character path becomes 154 characters. If that shorter name
                            ' already exists, the file keeps its long path.
                            If File.Length > 250 Then
                                Dim Nvofile = File.Substring(0, Math.Max(150, Path.GetDirectoryName(File).Length + 2)) & File.Substring(File.Length - 4, 4)
                                Dim Info As New FileInfo(Nvofile)
                                If Info.Exists = False Then
                                    IO.File.Move(File, Nvofile)
                                    File = Nvofile
                                End If
                            End If
                            ' Single quotes are removed so the path can sit inside the filter's
                            ' quoted literal. A path already in the table is skipped, so calling
                            ' this again on the same folder adds only the new files.
                            Dim Criteria As String = String.Format("{0}='{1}'", "CfdFileName", File.Replace("'", ""))
                            Dim rows() As DataRow = Me.ImportCFDXMLTable.Select(Criteria)
                            If rows IsNot Nothing AndAlso rows.Length = 0 Then
                                Dim fInfo As New FileInfo(File)
                                ' The existence check also covers a file that moved or vanished
                                ' between the directory listing and this point; such a file is
                                ' simply not added.
                                If fInfo.Exists Then
                                    Dim dr As DataRow = Me.ImportCFDXMLTable.NewRow
                                    dr("CfdFileName") = File
                                    If Me.ImportCFDXMLTable.Columns.Contains("FileName") Then
                                        dr("FileName") = fInfo.Name
                                    End If
                                    ' The XML text is kept in the row so that ImportCFDs can write
                                    ' the file back if the path no longer exists.
                                    dr("CFDXMLString") = ReadTextFile(fInfo.FullName, Nothing)
                                    Dim FileNomb As String = fInfo.Name
                                    If FileNomb.IndexOf("@") >= 0 And FileNomb.IndexOf("(") >= 0 And FileNomb.IndexOf(")") >= 0 Then
                                        Dim Indice = FileNomb.Substring(FileNomb.IndexOf("(") + 1)
                                        Indice = Indice.Substring(Indice.IndexOf("(") + 1)
                                        If Indice.IndexOf(")") >= 0 Then
                                            Indice = Indice.Substring(0, Indice.IndexOf(")"))
                                            dr("EmisorEmail") = Indice
                                        End If
                                    End If
                                    SetDirectoryGroupId(fInfo, dr)
                                    Me.ImportCFDXMLTable.Rows.Add(dr)
                                End If
                            End If
                        Next
                    End If
                Else
                    ' This covers both an empty path and a missing folder. The handler below
                    ' rethrows it with the method's prefix.
                    Throw New Exception("El directorio especificado es inválido.")
                End If
                Return True
            Catch ex As Exception
                ' Every failure, including one from a single file, aborts the whole load. It is
                ' written to the console and rethrown as a new exception carrying only the
                ' prefixed message.
                Dim ErrorMessage As String = String.Format("CLS_ImportCFDBALVilla.LoadFilesFromDirectory: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
        End Function

        ''' <summary>
        ''' Retorna el id para la agrupacion en base a la terminación del nombre del directorio.
        ''' Ejem. "AGRUPACION_123456" regresaria el valor 123456 
        ''' </summary>
        ''' <param name="Dir">Ruta del Directorio a extraer el id de la agrupación</param>
        ''' <returns>Se retorna el Id de la agrupación, sino existe se retorna 0</returns>
        Private Function GetDirectoryGroupId(ByVal Dir As String) As Integer
            ' Any failure returns 0. That includes a name shorter than the 11-character prefix,
            ' which makes Substring throw, and a non-numeric suffix, which makes CInt throw. So
            ' "AGRUPACION_ABC" gives 0.
            Try
                Dim dirInfo As New System.IO.DirectoryInfo(Dir)
                ' The prefix test ignores case because the name is upper-cased before it is
                ' compared.
                If dirInfo.Exists AndAlso dirInfo.Name.ToUpper.Substring(0, "AGRUPACION_".Length) = "AGRUPACION_" Then
                    Dim ArrName As String() = dirInfo.Name.Split("_"c)
                    If ArrName.Length >= 2 Then
                        ' Only the text between the first and second underscore counts:
                        ' "AGRUPACION_12_X" gives 12. Zero and negative numbers give 0, which
                        ' callers treat as "no group".
                        Return If(CInt(ArrName(1).Trim) > 0, CInt(ArrName(1).Trim), 0)
                    End If
                End If
            Catch ex As Exception
            End Try
            Return 0
        End Function

        ''' <summary>
        ''' Lists XML files only from subfolders whose group id is above 0. On any error it returns
        ''' the files it had gathered so far, not an exception.
        ''' </summary>
        Private Function GetGroupFiles(ByVal InputDirectory As String) As List(Of String)
            Dim FilesList As New List(Of String)
            Try
                Dim Dirs() As String = Directory.GetDirectories(InputDirectory, "AGRUPACION_*")
                For Each D As String In Dirs
                    If GetDirectoryGroupId(D) > 0 Then
                        Dim F() As String = Directory.GetFiles(D, "*.xml")
                        If F IsNot Nothing AndAlso F.Length > 0 Then
                            FilesList.AddRange(F)
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
            Return FilesList
        End Function

        ''' <summary>
        ''' Works on the new row before it is added to the table. The AgrupacionId column is created
        ''' the first time a grouped file appears, so rows from the top-level folder keep DBNull in
        ''' it.
        ''' </summary>
        Private Sub SetDirectoryGroupId(ByVal fInfo As FileInfo, ByVal nRow As DataRow)
            Try
                If nRow IsNot Nothing Then
                    Dim GId As Integer = GetDirectoryGroupId(fInfo.DirectoryName)
                    If GId > 0 Then
                        If Not nRow.Table.Columns.Contains("AgrupacionId") Then
                            nRow.Table.Columns.Add("AgrupacionId", GetType(Integer))
                        End If
                        nRow("AgrupacionId") = GId
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Imports every row marked valid and returns how many were imported. Rows that fail are
        ''' recorded in the row through SetVerificationStatus and do not stop the loop.
        ''' </summary>
        Public Function ImportCFDs() As Integer
            Try
                Dim RN As Integer = 0
                If Me.ImportCFDXMLTable IsNot Nothing AndAlso Me.ImportCFDXMLTable.Rows.Count > 0 Then
                    LoadSupplierInfo()
                    ' The general configuration is loaded once for the whole batch and drives the
                    ' Zalrevik sending below.
                    Dim ConfigGen As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
                    Dim Proyect As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = Nothing
                    ' A failing license service or project lookup is ignored here. Proyect then
                    ' stays Nothing and ConnString stays empty, and the local import still runs.
                    Try
                        Dim FProxy As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                        FProxy.LicenseServiceActive()
                        If ConfigGen.IdZalrevikProject > 0 Then
                            Proyect = FProxy.GetProject(ConfigGen.IdZalrevikProject)
                        End If
                    Catch ex As Exception

                    End Try

                    Dim ConnString As String = String.Empty
                    If Proyect IsNot Nothing Then
                        ConnString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(Proyect.EbookServer, Proyect.EbookUser, Proyect.EbookPassword, Proyect.EbookDatabase)
                    End If

                    ' Only rows whose IsValid column is true are processed. LoadFilesFromDirectory
                    ' does not set that column, so validation has to run between loading and
                    ' importing.
                    Dim rows() As DataRow = Me.ImportCFDXMLTable.Select("IsValid = true", "", DataViewRowState.CurrentRows)
                    If rows IsNot Nothing AndAlso rows.Length > 0 Then
                        For Each r As DataRow In rows
                            Try
                                ' LoadComprobante and ImportCFD take a path, so a file that is
                                ' missing on disk is recreated from the stored XML as UTF-8 first.
                                If Not File.Exists(r("CFDFileName").ToString.Trim) Then
                                    CLS_FileAccess.WriteFile(r("CFDFileName").ToString.Trim, New Text.UTF8Encoding().GetBytes(r("CFDXMLString").ToString.Trim))
                                End If
                                Dim msgValidacion As Integer = 0
                                Dim comprobante As Object = LoadComprobante(r("CFDFileName").ToString.Trim, r("Version").ToString.Trim)
                                ' The follow-up steps further down run whenever this check passes,
                                ' even if ImportCFD then returns False. RN counts only the rows
                                ' that ImportCFD reports as imported.
                                If IsValidForImport(comprobante, r, msgValidacion, False, False, Nothing) Then
                                    If ImportCFD(r("CFDFileName").ToString.Trim, r("Version").ToString.Trim, r, "1", False, Nothing) Then
                                        SetVerificationStatus(r, eImportStatusCFD.Importado, True, "")
                                        If ConfigGen IsNot Nothing Then
                                            ' Sending happens only when a project id is set and
                                            ' automatic sending is on. An empty response counts as
                                            ' success and marks the stored receipt by its UUID.
                                            If ConfigGen.IdZalrevikProject > 0 AndAlso ConfigGen.IsAutomaticSending2Zalrevik Then
                                                Dim ImpComprobante = New Business.Zalrevik.CLS_ImportationBAL(ConnString)
                                                Dim response As String = ImpComprobante.Start(r("CFDFileName").ToString.Trim)
                                                If String.IsNullOrEmpty(response) Then
                                                    ' An exception thrown here reaches the row handler
                                                    ' below. That handler then records the row with a
                                                    ' failure message even though the local import
                                                    ' already succeeded.
                                                    SetReceiptImportedToZalrevikByUUID(r("UUID"))
                                                End If
                                            End If
                                        End If
                                        RN += 1
                                    End If

                                    ' Each follow-up step has its own empty handler, so a failure
                                    ' in one neither skips the others nor changes the row's
                                    ' recorded status.
                                    Try
                                        If MOD_General.gGeneralConfig.ValInterna IsNot Nothing Then
                                            ' The values "0", "-1" and "" switch this step off.
                                            ' Any other value is a 1-based position in the
                                            ' "ValInterna" procedure list: "2" runs "usp_" plus
                                            ' the name of SPList(1).
                                            If MOD_General.gGeneralConfig.ValInterna <> "0" AndAlso MOD_General.gGeneralConfig.ValInterna <> "-1" AndAlso MOD_General.gGeneralConfig.ValInterna <> "" Then
                                                Dim SPList As New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo)
                                                Dim _ProceduresDbBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL
                                                SPList = _ProceduresDbBAL.GetEntityLists("ValInterna")

                                                Dim paramsHT As New Hashtable
                                                Dim resultHT As New Hashtable
                                                paramsHT.Add("@NUMDOC", r("NUM_DOC"))
                                                resultHT.Add("@VAL", 0)
                                                PROCNASA.DataAccess.SqlHelper.ExecuteStoredProcedure("usp_" & SPList((Convert.ToInt32(MOD_General.gGeneralConfig.ValInterna)) - 1).Name, paramsHT, resultHT, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 0)
                                                ' A DBNull output parameter is replaced by "0"
                                                ' before the result is passed on together with the
                                                ' document number.
                                                ValInterna(If(IsDBNull(resultHT("@VAL")) = True, "0", resultHT("@VAL")), r("NUM_DOC"))
                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        ValInternaNH(r)
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        Dim Lst = ListasRFC(r("EmisorRFC"))

                                        If Lst IsNot Nothing AndAlso Lst.Count > 0 Then
                                            Dim sEstabs As String = ""
                                            For Each o As Integer In Lst
                                                ' The integer list is joined with commas and no
                                                ' trailing separator, so {3, 7} becomes "3,7".
                                                sEstabs += IIf(sEstabs.Length = 0, "", ",") + o.ToString
                                            Next

                                            Try
                                                UpdInLista(sEstabs, r("NUM_DOC"))
                                            Catch ex As Exception

                                            End Try
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        ValidarContraElSATSinMsj(r("NUM_DOC"))
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        Dim _ComprobanteBAL As New CLS_ComprobanteBAL
                                        _ComprobanteBAL.SetEstatusIni(Convert.ToInt32(r("NUM_DOC")))
                                    Catch ex As Exception

                                    End Try

                                End If
                            Catch ex As Exception
                                ' A blank exception message is stored as Nothing rather than as a
                                ' bare "Importación: " prefix.
                                SetVerificationStatus(r, eImportStatusCFD.Importado, False, If(String.IsNullOrWhiteSpace(ex.Message), Nothing, String.Format("Importación: {0}", ex.Message)))
                            End Try
                        Next
                    End If
                End If
                Return RN
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' Looks up the receipt by UUID in eFact_ReceivedCFD, sets IsInZalrevik and saves it back
        ''' to the same table. If nothing is found, nothing is saved.
        ''' </summary>
        Private Sub SetReceiptImportedToZalrevikByUUID(ByVal uuid As String)
            Try
                Dim _Bal As New CLS_ComprobanteBAL
                Dim Value As CLS_ComprobanteInfo = _Bal.GetComprobante(uuid, "eFact_ReceivedCFD")
                If Value IsNot Nothing Then
                    Value.IsInZalrevik = True
                    _Bal.Save(Value, "eFact_ReceivedCFD")
                End If
            Catch ex As Exception
                ' The error is rethrown with the method name as a prefix, so the caller's row
                ' handler stores that text.
                Throw New Exception(String.Format("SetReceiptImportedToZalrevikByUUID: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Follows the same path as ImportCFDs but uses the MultiRFC check and import. It skips the
        ''' follow-up steps after import, ignores the Zalrevik response, and does not mark the
        ''' receipt as sent.
        ''' </summary>
        Public Function ImportCFDs_MultiRFC() As Integer
            Try
                Dim RN As Integer = 0
                If Me.ImportCFDXMLTable IsNot Nothing AndAlso Me.ImportCFDXMLTable.Rows.Count > 0 Then
                    LoadSupplierInfo()
                    Dim ConfigGen As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
                    ' Unlike ImportCFDs, there is no local handler here. A license service or
                    ' project lookup failure aborts the whole batch through the outer handler,
                    ' before any row is touched.
                    Dim FProxy As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                    FProxy.LicenseServiceActive()
                    Dim Proyect As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = Nothing
                    If ConfigGen.IdZalrevikProject > 0 Then
                        Proyect = FProxy.GetProject(ConfigGen.IdZalrevikProject)
                    End If

                    Dim ConnString As String = String.Empty
                    If Proyect IsNot Nothing Then
                        ConnString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(Proyect.EbookServer, Proyect.EbookUser, Proyect.EbookPassword, Proyect.EbookDatabase)
                    End If

                    Dim rows() As DataRow = Me.ImportCFDXMLTable.Select("IsValid = true", "", DataViewRowState.CurrentRows)
                    If rows IsNot Nothing AndAlso rows.Length > 0 Then
                        For Each r As DataRow In rows
                            Try
                                If Not File.Exists(r("CFDFileName").ToString.Trim) Then
                                    CLS_FileAccess.WriteFile(r("CFDFileName").ToString.Trim, New Text.UTF8Encoding().GetBytes(r("CFDXMLString").ToString.Trim))
                                End If
                                Dim msgValidacion As Integer = 0
                                Dim comprobante As Object = LoadComprobante(r("CFDFileName").ToString.Trim, r("Version").ToString.Trim)
                                If IsValidForImport_MultiRFC(comprobante, r, msgValidacion) Then
                                    If ImportCFD_MultiRFC(r("CFDFileName").ToString.Trim, r("Version").ToString.Trim, r) Then
                                        SetVerificationStatus(r, eImportStatusCFD.Importado, True, "")
                                        If ConfigGen IsNot Nothing Then
                                            If ConfigGen.IdZalrevikProject > 0 AndAlso ConfigGen.IsAutomaticSending2Zalrevik Then
                                                Dim ImpComprobante = New Business.Zalrevik.CLS_ImportationBAL(ConnString)
                                                ImpComprobante.Start(r("CFDFileName").ToString.Trim)
                                            End If
                                        End If
                                        RN += 1
                                    End If
                                End If
                            Catch ex As Exception
                                ' The message is always formatted, so a blank exception message
                                ' still stores the "Importación: " prefix.
                                SetVerificationStatus(r, eImportStatusCFD.Importado, False, String.Format("Importación: {0}", ex.Message))
                            End Try
                        Next
                    End If
                End If
                Return RN
            Catch ex As Exception
                ' Errors outside the row loop are written to the console and rethrown as a new
                ' exception, with the prefix "CLS_ComprobanteBAL.ImportCFDs" rather than this
                ' class's name.
                Dim ErrorMessage As String = String.Format("CLS_ComprobanteBAL.ImportCFDs: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
        End Function

#End Region

    End Class
End Namespace
