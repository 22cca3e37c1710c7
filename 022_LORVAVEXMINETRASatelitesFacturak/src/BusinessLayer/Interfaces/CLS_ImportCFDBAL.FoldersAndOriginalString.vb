' Handles the steps around importing CFD XML files: post-import hooks, storing per-record flags,
' picking a unique folio, moving files into folders and building the original string of a CFDI.
' Every database call builds a helper with this instance's ConnectionString. The move methods all
' place files under ProcessedDirectory, in a subfolder named after the current CFDDirection.
' GetOriginalString calls GetXSLTFileName to write a version-specific XSLT into TempPath, then
' transforms the XML with it. Shared state read or set here includes gGeneralConfig, MesProceso,
' AnioProceso, CFDDirection, ProcessedDirectory and TempPath.
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObjects.Bancos
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.Systems
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.Transactional
Imports LORVAVEX.MINETRA.CoreFoundation.GlobalTools
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Tools
Imports LORVAVEX.MINETRA.CoreFoundation.GlobalTools.NumbersTools
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObjects.Catalogs
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObjects.General
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eCFDiParty.BusinessLayer.Transactional
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports CFDiNet80.Serialization
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CFDi.DigitalSeal
Imports LORVAVEX.MINETRA.CFDi.MultiSigner
Imports LORVAVEX.MINETRA.CFDi.ExternalDependencies
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessLayer.General
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObjects.General.CLS_ModeloCorreoInfo
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObjects.Systems
Imports Microsoft.VisualBasic.Interaction
Imports MinetraLogic
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.Interfaces

Namespace BusinessLayer.Interfaces
Partial Public Class CLS_ImportCFDBAL

#Region "Variables"
#End Region


#Region "Metodos"

    ''' <summary>
    ''' Reloads the general configuration on every call and passes the operation and invoice to the
    ''' feedback target that the configuration names.
    ''' </summary>
    Protected Sub ExecuteFeedBackProcess(ByVal GenericSQLOperation As CLS_OperacionInfo, Comprobante As CLS_ComprobanteInfo)

        Try
            Dim ConfigBAL As New CLS_GeneralConfigBAL With {.ConnectionString = Me.ConnectionString}
            ' Overwrites the shared gGeneralConfig, so any other code that reads it afterwards
            ' sees this fresh copy.
            gGeneralConfig = ConfigBAL.LoadGeneralConfiguracion
            Select Case gGeneralConfig.FeedBackProcess
                Case CLS_GeneralConfigInfo.eFeedBackProcessValNet.MsDynamicsGP
                    Dim MicrosoftBAL As New CLS_InterfazMsDynamicsGPBAL
                    MicrosoftBAL.Guardar_MsDynamicsGP_PRO(GenericSQLOperation, Comprobante)
                ' Any other feedback setting is accepted silently and nothing is sent.
                Case Else
            End Select

        Catch ex As Exception
            ' The rethrown exception keeps only the message, prefixed with the method name; the
            ' original exception type is not passed on.
            Dim Msg = String.Format("CLS_ImportCFDBAL.ExecuteFeedBackProcess: {0}", ex.Message)
            Throw New Exception(Msg)
        End Try
    End Sub

    ''' <summary>
    ''' Writes only for received invoices, against the "eFact_ReceivedCFD" table name; for any other
    ''' direction nothing is stored. The result is 0 in every case, so callers cannot use it to tell
    ''' whether anything was saved.
    ''' </summary>
    Public Function ValInterna(ByVal Valor As String, ByVal Id As Long) As Integer

        Dim ComprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}

        Select Case Me.CFDDirection
            Case CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                ComprobanteBAL.SaveValInterna(Valor, Id, "eFact_ReceivedCFD")
            Case Else
        End Select
        ValInterna = 0
    End Function

    ''' <summary>
    ''' Same pattern as ValInterna but calls SaveListanegra: it acts only for FacturasRecibidas and
    ''' always returns 0.
    ''' </summary>
    Public Function UpdInLista(ByVal Valor As String, ByVal Id As Long) As Integer

        Dim ComprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}

        Select Case Me.CFDDirection
            Case CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                ComprobanteBAL.SaveListanegra(Valor, Id, "eFact_ReceivedCFD")
            Case Else
        End Select
        UpdInLista = 0
    End Function

    ''' <summary>
    ''' First rejects an invoice whose UUID and date are already stored. It then tries Folio,
    ''' Folio-1, Folio-2 and so on until no stored invoice has that Serie and folio. For example,
    ''' with "100" and "100-1" taken, it returns "100-2".
    ''' </summary>
    Private Function GetFolioPlusSufixForCFDI(ByVal UUID As String, ByVal InvoiceDate As Date, ByVal Serie As String, ByVal Folio As String) As String

        Dim ComprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}
        Dim ComprobanteBorratio As CLS_ComprobanteInfo = ComprobanteBAL.GetComprobanteByUuidFecha(UUID, InvoiceDate)
        If ComprobanteBorratio Is Nothing Then

            ' Despite its name, the flag is True while a matching invoice exists; it starts True
            ' so the loop body runs at least once.
            Dim UniqueSerieFolio As Boolean = True, NewSufix As String = "", ind As Integer = 0
            Dim NewFolio As String = Folio
            While UniqueSerieFolio

                ' On the first pass ind is 0, so the plain folio is tried. Each later suffix is
                ' built from the original Folio, so suffixes never pile up.
                If ind > 0 Then
                    NewSufix = String.Format("-{0}", ind)
                End If
                NewFolio = String.Format("{0}{1}", Folio, NewSufix)
                Dim ComprobanteBySerieFolio As CLS_ComprobanteInfo = ComprobanteBAL.GetComprobanteBySerieFolio(Serie, NewFolio)
                UniqueSerieFolio = ComprobanteBySerieFolio IsNot Nothing
                ind += 1
            End While
            Return NewFolio
        Else
            ' A duplicate UUID and date stops the import with an exception instead of returning a
            ' folio.
            Throw New Exception("El comprobante ya se ha guardado previamente en la base de datos.")
        End If
    End Function

    ''' <summary>
    ''' Loads the processing month and year from the "Polizas" project variables. If a variable is
    ''' not found, the matching field keeps whatever value it had before.
    ''' </summary>
    Private Sub cargaVariableGlobalesUsedForCFDExt2FE()

        Try
            Dim ProjectVariableBAL As New CLS_ProjectVariableBAL
            Dim MesProcesoTemp As CLS_ProjectVariableInfo = ProjectVariableBAL.GetProjectVariable("Polizas", "Polizas", "MesProceso")
            If MesProcesoTemp IsNot Nothing Then
                MesProceso = CInt(MesProcesoTemp.NumeroValue)
            End If
            MesProcesoTemp = ProjectVariableBAL.GetProjectVariable("Polizas", "Polizas", "AnioProceso")
            If MesProcesoTemp IsNot Nothing Then
                AnioProceso = CInt(MesProcesoTemp.NumeroValue)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The target is ProcessedDirectory\&lt;direction&gt;\&lt;supplier RFC&gt;\&lt;yyyyMM&gt;, and
    ''' the folder is created if it is missing. If ProcessedDirectory is empty, no move happens but
    ''' the method still returns True; errors are thrown, so False is never returned.
    ''' </summary>
    Private Function MoveToProcessedFolder(ByVal XMLPath As String, ByVal SupplierRFC As String) As Boolean

        Try
            If Not String.IsNullOrEmpty(Me.ProcessedDirectory) Then

                ' The RFC segment is used only for received invoices. The yyyyMM part comes from
                ' Now, the moment of the move, not from the invoice date. For example, supplier
                ' "ABC" gives FacturasRecibidas\ABC\ followed by the six-digit year-month.
                Dim TargetDirectory As Object = Path.Combine(Me.ProcessedDirectory, String.Format("{0}\{1}\{2}", Me.CFDDirection.ToString, IIf(Me.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, SupplierRFC, ""), Format(Now, "yyyyMM")))
                If Not Directory.Exists(CStr(TargetDirectory)) Then
                    Directory.CreateDirectory(CStr(TargetDirectory))
                End If
                CLS_FileAccess.MoveToDirectory(XMLPath, CStr(TargetDirectory))
            End If
            Return True
        Catch ex As Exception
            Dim Msg = String.Format("CLS_ImportCFDBAL.MoveToProcessedFolder: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try

    End Function

    ''' <summary>
    ''' Moves the file only when the source exists, and returns the full target name. If the source
    ''' is missing, it returns an empty string and does nothing else. Steps are logged through
    ''' PushBitacora.
    ''' </summary>
    Private Function MoveToProcessedFolderEx(ByVal FullSourceFileName As String, ByVal TargetFileName As String, ByVal TargetPath As String) As String

        Dim TargetFullFileName As String = String.Empty
        Dim _Estuder As New CLS_Bitacora

        Try


            If File.Exists(FullSourceFileName) Then

                If Not Directory.Exists(TargetPath) Then
                    Directory.CreateDirectory(TargetPath)
                End If

                ' This name is used only for the checks below and for the return value. The move
                ' itself passes TargetPath and TargetFileName separately.
                TargetFullFileName = String.Format("{0}{1}", mod_path_(TargetPath), TargetFileName)

                ' Clears any file or directory already using the target name, so the move does not
                ' collide with it. A directory is removed recursively along with its contents.
                If File.Exists(TargetFullFileName) Then

                    File.Delete(TargetFullFileName)

                End If

                If Directory.Exists(TargetFullFileName) Then

                    Directory.Delete(TargetFullFileName, True)

                End If

                _Estuder.PushBitacora(99, 6, "MoveToProcessedFolderEx: Orig: " & FullSourceFileName)
                _Estuder.PushBitacora(99, 6, "MoveToProcessedFolderEx: Dest: " & TargetPath)
                _Estuder.PushBitacora(99, 6, "MoveToProcessedFolderEx: NameDest: " & TargetFileName)

                CLS_FileAccess.MoveToDirectory(FullSourceFileName, TargetPath, TargetFileName)


                _Estuder.PushBitacora(99, 6, "MoveToProcessedFolderEx: OKK TERMINA")


            End If

            Return TargetFullFileName
        Catch ex As Exception
            Dim Msg = String.Format("CLS_ImportCFDBAL.MoveToProcessedFolder: {0}", ex.Message)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' Moves the XML into ProcessedDirectory\&lt;direction&gt;\Error\ and creates that folder when
    ''' needed.
    ''' </summary>
    Private Function MoveToErrorFolder(ByVal XMLPath As String) As Boolean

        Try

            If Not String.IsNullOrEmpty(Me.ProcessedDirectory) Then
                Dim TargetDirectory As String = Path.Combine(Me.ProcessedDirectory, String.Format("{0}\Error\", Me.CFDDirection.ToString))
                ' Skips the move when the file already sits in the error folder. The comparison
                ' ignores case and appends a trailing backslash so both sides are formatted alike.
                If String.Format("{0}\", Path.GetDirectoryName(XMLPath)).ToLower <> TargetDirectory.ToLower Then
                    If Not Directory.Exists(TargetDirectory) Then
                        Directory.CreateDirectory(TargetDirectory)
                    End If
                    CLS_FileAccess.MoveToDirectory(XMLPath, TargetDirectory)
                End If
            End If

            Return True

        Catch ex As Exception
            Dim Msg = String.Format("CLS_ImportCFDBAL.MoveToErrorFolder: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try

    End Function

    ''' <summary>
    ''' Like MoveToErrorFolder, but the folder name has anio appended (anio "X" gives Error X
    ''' without a space, as &lt;direction&gt;\ErrorX\). It does not check whether the file is
    ''' already there.
    ''' </summary>
    Private Function MoveToErrorFolder2(ByVal XMLPath As String, ByVal anio As String) As Boolean

        Dim _Estuder As New CLS_Bitacora

        Try
            _Estuder.PushBitacora(99, 6, "MoveToErrorFolder2:")

            If Not String.IsNullOrEmpty(Me.ProcessedDirectory) Then
                Dim TargetDirectory As Object = Path.Combine(Me.ProcessedDirectory, String.Format("{0}\Error" & anio & "\", Me.CFDDirection.ToString))

                If Not Directory.Exists(CStr(TargetDirectory)) Then
                    Directory.CreateDirectory(CStr(TargetDirectory))
                End If

                _Estuder.PushBitacora(99, 6, "MoveToErrorFolder2:" & XMLPath)
                _Estuder.PushBitacora(99, 6, "MoveToErrorFolder2:" & TargetDirectory)

                CLS_FileAccess.MoveToDirectory(XMLPath, CStr(TargetDirectory))

                _Estuder.PushBitacora(99, 6, "MoveToErrorFolder2: Termina")
            End If

            Return True

        Catch ex As Exception
            Dim Msg = String.Format("CLS_ImportCFDBAL.MoveToErrorFolder2: {0}", ex.Message)
            Console.WriteLine(Msg)
            _Estuder.PushBitacora(99, 6, Msg)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Targets &lt;direction&gt;\Eliminados\ under ProcessedDirectory. Unlike the other moves, it
    ''' does not create that folder first.
    ''' </summary>
    Public Function MoveToDeleteFolder(ByVal XMLPath As String) As Boolean

        Try

            If Not String.IsNullOrEmpty(Me.ProcessedDirectory) Then
                Dim TargetDirectory As Object = Path.Combine(Me.ProcessedDirectory, String.Format("{0}\Eliminados\", Me.CFDDirection.ToString))
                CLS_FileAccess.MoveToDirectory(XMLPath, CStr(TargetDirectory))
            End If

            Return True

        Catch ex As Exception
            Dim Msg = String.Format("CLS_ImportCFDBAL.MoveToDeleteFolder: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try

    End Function

    'Methodo que obtiene la cadena original del XML
    Public Function GetOriginalString(ByVal XMLPath As String, ByVal FileSufix As String) As String

        ' Reads the CFDI version attribute from the XML and gets the matching XSLT from
        ' GetXSLTFileName. It transforms the XML into cadoriginal<FileSufix>.txt in TempPath, then
        ' reads that file back and passes the text through CadenaEscape. The escaped text is
        ' written back over the file and returned.
        Try
            Dim XMLFile As New Xml.XmlDocument
            XMLFile.Load(XMLPath)
            Dim FacturaHandler As New CFDLib.Bussines.FacturaHandler
            Dim CfdiVersion As String = FacturaHandler.GetDocumentAttribute(XMLFile, "version")

            ' The same FileSufix names both the XSLT and this output file, so calls with different
            ' suffixes use separate temp files.
            Dim CadenaOriginalPath As String = Path.Combine(Me.TempPath, String.Format("cadoriginal{0}.txt", FileSufix))
            Dim xmlPlantilla As New XPath.XPathDocument(XMLPath)
            Dim xslt As New System.Xml.Xsl.XslCompiledTransform
            Dim XsltLoadException As Exception = Nothing
            Dim Intento As Integer = 0
            Dim XsltNewFileName As Object = ""
            ' Loading the XSLT is tried up to three times, one second apart. On success Intento is
            ' set to 13, which ends the loop and marks the load as done. For example, fail, fail,
            ' success runs 0, 1, 2, then 13.
            While Intento < 3
                Try
                    XsltNewFileName = Me.GetXSLTFileName(CfdiVersion, FileSufix)
                    xslt.Load(XsltNewFileName)
                    Intento = 13
                Catch ex As Exception
                    Intento += 1
                    Threading.Thread.Sleep(1000)
                    XsltLoadException = ex
                End Try
            End While

            ' Only three failed attempts leave Intento at exactly 3. In that case an XSLTException
            ' is raised with the last error, the attempt count, the file name and whether the file
            ' exists.
            If Intento >= 3 AndAlso Intento < 13 Then
                If XsltLoadException IsNot Nothing Then
                    Throw New XSLTException(String.Format("Error al Cargar XSLT: {0} Intentos: {1} Archivo: {2} Archivo Existe? {3}", XsltLoadException.Message, Intento, XsltNewFileName, File.Exists(XsltNewFileName)))
                End If
            End If

            Using writer As New XmlTextWriter(CadenaOriginalPath, System.Text.Encoding.UTF8)
                xslt.Transform(xmlPlantilla, Nothing, writer)
                writer.Close()
            End Using

            Dim CadenaOriginal As String = CadenaEscape(ReadTextFile(CadenaOriginalPath, Nothing))
            CLS_FileAccess.WriteFile(CadenaOriginalPath, New System.Text.UTF8Encoding().GetBytes(CadenaOriginal))
            Return CadenaOriginal
        Catch ex As XSLTException
            Throw ex
        Catch ex As Exception
            Dim Msg = String.Format("CLS_ComprobanteBAL.GetOriginalString: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(ex.Message)
        End Try

    End Function

    'Methodo que regresa el nombre del archivo xslt en base a la version del CFDI
    Public Function GetXSLTFileName(ByVal Version As String, ByVal FileSufix As String) As String

        ' Makes sure TempPath exists, then writes the embedded XSLT for versions 2.0 to 4.0 as
        ' cadena<FileSufix>.xslt, but only when that file is missing. An existing file is reused
        ' whatever version it was written for. An unknown version writes nothing, and the method
        ' throws unless a file is already there.
        Dim XSLTFileName As String = ""
        Try
            If Not Directory.Exists(Me.TempPath) Then
                Directory.CreateDirectory(Me.TempPath)
            End If
            Dim CadenaFileName As String = ""
            CadenaFileName = String.Format("cadena{0}.xslt", FileSufix)
            Dim CadenaPath As String = Path.Combine(Me.TempPath, CadenaFileName)
            If Not File.Exists(CadenaPath) Then
                Select Case Version
                    Case "2.0"
                        CLS_FileAccess.WriteTextFile(CadenaPath, My.Resources.cadenaoriginal_2_0)
                    Case "2.2"
                        CLS_FileAccess.WriteTextFile(CadenaPath, My.Resources.cadenaoriginal_2_2)
                    Case "3.0"
                        CLS_FileAccess.WriteTextFile(CadenaPath, My.Resources.cadenaoriginal_3_0)
                    Case "3.2"
                        CLS_FileAccess.WriteTextFile(CadenaPath, My.Resources.cadenaoriginal_3_2)
                    Case "3.3"
                        CLS_FileAccess.WriteTextFile(CadenaPath, My.Resources.cadenaoriginal_3_3)
                    Case "4.0"
                        CLS_FileAccess.WriteTextFile(CadenaPath, My.Resources.cadenaoriginal_4_0)
                End Select
            End If
            If File.Exists(CadenaPath) Then
                XSLTFileName = CadenaPath
            Else
                Throw New Exception("El archivo xslt para poder obtener la cadena no existe.")
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error en GetXSLTFileName: {0}", ex.Message))
        End Try

        Return XSLTFileName

    End Function

    ''' <summary>
    ''' Removes CRLF pairs and splits what is left into lines of 64 characters, each ending with a
    ''' newline. Mid is 1-based, so i steps 1, 65, 129 and so on. For example, 130 characters give
    ''' lines of 64, 64 and 2; an empty string gives an empty result.
    ''' </summary>
    Private Function Lines64(ByVal SourceString As String) As String

        SourceString = Replace(SourceString, vbCrLf, "")

        Dim NewString As New System.Text.StringBuilder
        For i As Integer = 1 To SourceString.Length Step 64
            NewString.AppendLine(Mid(SourceString, i, 64))
        Next

        Return NewString.ToString
    End Function

#End Region

End Class
End Namespace
