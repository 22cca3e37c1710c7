' Moves imported CFD XML files around the file system and builds the original string of a CFD by
' XSLT. After processing, a file goes to a per-direction folder under ProcessedDirectory, to an
' Error or Eliminados subfolder, or to an explicit target path and name. GetOriginalString reads
' the document's version attribute and asks GetXSLTFileName for a stylesheet cached in TempPath,
' taken from embedded resources or downloaded for 4.0. It then runs the transform into a temporary
' text file and returns the escaped text. Other members send data to a configured feedback system,
' pass values and ids to SaveValInterna and SaveListanegra, pick an unused folio and load the
' processing month and year. ConnectionString, ProcessedDirectory, TempPath and CFDDirection must
' be set before these members are called.
Imports System.IO
Imports System.Text
Imports System.Net
Imports Procnasa
Imports CFDLib
Imports CFDLib.Bussines
Imports System.Xml
Imports System.Xml.Xsl
Imports System.Xml.XPath
Imports System.Security.Cryptography.X509Certificates
Imports Cryptography
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports System.Security.Cryptography

Namespace BusinessLayer.Interfaces

    Partial Public Class CLS_ImportCFDBAL

        ''' <summary>
        ''' Reloads the general configuration into gGeneralConfig on every call. Only the
        ''' MsDynamicsGp setting does anything: it hands the operation and voucher to
        ''' Guardar_MsDynamicsGP_PRO. Errors come back as a plain Exception whose message is
        ''' prefixed with the method name, so the original exception type is lost.
        ''' </summary>
        Protected Sub ExecuteFeedBackProcess(ByVal GenericSQLOperation As CLS_OperacionInfo, ByVal Comprobante As CLS_ComprobanteInfo)
            Try
                gGeneralConfig = (New CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}).LoadGeneralConfiguracion

                Select Case gGeneralConfig.FeedBackProcess
                    Case CLS_GeneralConfigInfo.eFeedBackProcessValNet.MsDynamicsGp
                        Dim BalFeedBackProcess As New CLS_InterfazMsDynamicsGPBAL
                        BalFeedBackProcess.Guardar_MsDynamicsGP_PRO(GenericSQLOperation, Comprobante)
                End Select
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_ImportCFDBAL.ExecuteFeedBackProcess: {0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' Only received invoices are handled: the value is saved against the eFact_ReceivedCFD
        ''' table. Every other direction does nothing, and the result is always 0 whatever happens.
        ''' </summary>
        Public Function ValInterna(ByVal Valor As String, ByVal Id As Long) As Integer
            Dim Bal As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Framework.CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}
            Select Case CFDDirection
                Case CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                    Bal.SaveValInterna(Valor, Id, "eFact_ReceivedCFD")
            End Select
            Return 0
        End Function
        ''' <summary>
        ''' Same shape as ValInterna, but it calls SaveListanegra. It also returns 0 in every case.
        ''' </summary>
        Public Function UpdInLista(ByVal Valor As String, ByVal Id As Long) As Integer
            Dim Bal As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Framework.CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}
            Select Case CFDDirection
                Case CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                    Bal.SaveListanegra(Valor, Id, "eFact_ReceivedCFD")

            End Select
            Return 0
        End Function
        ''' <summary>
        ''' Throws if a voucher with this UUID and date is already stored. Otherwise it tries the
        ''' folio as given, then Folio-1, Folio-2 and so on, until no voucher in Serie uses the
        ''' candidate. Example: if A100 and A100-1 are taken, pass 0 tests A100, pass 1 tests A100-1
        ''' and pass 2 returns A100-2. Each suffix replaces the previous one because FolioPart never
        ''' changes.
        ''' </summary>
        Private Function GetFolioPlusSufixForCFDI(ByVal UUID As String, ByVal InvoiceDate As Date, ByVal Serie As String, ByVal Folio As String) As String
            Dim BalComprobante As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Framework.CLS_ComprobanteBAL With {.ConnectionString = ConnectionString}
            Dim Comprobante As CLS_ComprobanteInfo = BalComprobante.GetComprobanteByUuidFecha(UUID, InvoiceDate)
            If Comprobante Is Nothing Then
                ' True while the current candidate is already taken. Starting at True makes the
                ' loop run at least once.
                Dim FoundGoodFolio As Boolean = True
                Dim SufixIteration As String = ""
                Dim MaxCounter As Integer = 0
                Dim FolioPart As String = Folio
                Dim FolioFinal As String = Folio
                While FoundGoodFolio
                    If MaxCounter > 0 Then
                        ' Skipped on the first pass, so the unchanged folio is tried first.
                        SufixIteration = String.Format("-{0}", MaxCounter)
                    End If
                    FolioFinal = String.Format("{0}{1}", FolioPart, SufixIteration)
                    FoundGoodFolio = BalComprobante.GetComprobanteBySerieFolio(Serie, FolioFinal) IsNot Nothing
                    MaxCounter += 1
                End While
                Return FolioFinal
            End If

            Throw New Exception("El comprobante ya se ha guardado previamente en la base de datos.")
        End Function

        ''' <summary>
        ''' Loads MesProceso and AnioProceso from the Polizas/Polizas project variables. If a
        ''' variable is missing, the field keeps its previous value. CInt rounds any fractional
        ''' NumeroValue.
        ''' </summary>
        Private Sub cargaVariableGlobalesUsedForCFDExt2FE()
            Try
                Dim pVaribleGlobalBal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL
                Dim lProjectVar As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProjectVariableInfo = pVaribleGlobalBal.GetProjectVariable("Polizas", "Polizas", "MesProceso")
                If lProjectVar IsNot Nothing Then
                    MesProceso = CInt(lProjectVar.NumeroValue)
                End If
                lProjectVar = pVaribleGlobalBal.GetProjectVariable("Polizas", "Polizas", "AnioProceso")
                If lProjectVar IsNot Nothing Then
                    AnioProceso = CInt(lProjectVar.NumeroValue)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub


        ''' <summary>
        ''' The target is ProcessedDirectory\&lt;direction&gt;\&lt;RFC&gt;\&lt;current yyyyMM&gt;.
        ''' The RFC segment is used only for received invoices and is empty for every other
        ''' direction. An empty ProcessedDirectory skips the move and still returns True.
        ''' </summary>
        Private Function MoveToProcessedFolder(ByVal XMLPath As String, ByVal SupplierRFC As String) As Boolean
            Try
                If String.IsNullOrEmpty(ProcessedDirectory) = False Then
                    Dim ProcessedPath = Path.Combine(ProcessedDirectory, String.Format("{0}\{1}\{2}", CFDDirection.ToString, IIf(CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, SupplierRFC, ""), Format(Now, "yyyyMM")))
                    If Not Directory.Exists(ProcessedPath) Then
                        Directory.CreateDirectory(ProcessedPath)
                    End If
                    CLS_FileAccess.MoveToDirectory(XMLPath, ProcessedPath)
                End If
                Return True
            Catch ex As Exception
                Dim aMessage As String = String.Format("CLS_ImportCFDBAL.MoveToProcessedFolder: {0}", ex.Message)
                Console.WriteLine(aMessage)
                Throw New Exception(aMessage)
            End Try
        End Function

        ''' <summary>
        ''' Returns the full destination path, or an empty string when the source file does not
        ''' exist. Any file or directory already at the destination is removed first, so the move
        ''' cannot collide with it.
        ''' </summary>
        Private Function MoveToProcessedFolderEx(ByVal FullSourceFileName As String, ByVal TargetFileName As String, ByVal TargetPath As String) As String

            MoveToProcessedFolderEx = String.Empty
            Dim Bit As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora

            Try


                If File.Exists(FullSourceFileName) = False Then Exit Function
                If Not Directory.Exists(TargetPath) Then Directory.CreateDirectory(TargetPath)


                ' Replaces separators and other characters that are invalid in file names with
                ' underscores. For example, A/B:1.xml becomes A_B_1.xml.
                TargetFileName = String.Join("_", TargetFileName.Split(New Char() {"\"c, "/"c, ":"c, "?"c, "<"c, ">"c, "|"c}))
                ' The destination is the result of mod_path_ on TargetPath joined directly to the
                ' cleaned name. The method's return value is this same string.
                MoveToProcessedFolderEx = String.Format("{0}{1}", LORVAVEX.PROCNASA.Funciones.mod_path_(TargetPath), TargetFileName)
                If File.Exists(MoveToProcessedFolderEx) Then File.Delete(MoveToProcessedFolderEx)
                If System.IO.Directory.Exists(MoveToProcessedFolderEx) Then System.IO.Directory.Delete(MoveToProcessedFolderEx, True)

                Bit.PushBitacora(99, 6, "MoveToProcessedFolderEx: Orig: " & FullSourceFileName)
                Bit.PushBitacora(99, 6, "MoveToProcessedFolderEx: Dest: " & TargetPath)
                Bit.PushBitacora(99, 6, "MoveToProcessedFolderEx: NameDest: " & TargetFileName)

                CLS_FileAccess.MoveToDirectory(FullSourceFileName, TargetPath, TargetFileName)

                Bit.PushBitacora(99, 6, "MoveToProcessedFolderEx: OKK TERMINA")


            Catch ex As Exception
                Throw New Exception(String.Format("CLS_ImportCFDBAL.MoveToProcessedFolder: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Moves the file to &lt;direction&gt;\Error\ unless it already sits in that folder. The
        ''' comparison is case-insensitive and adds a trailing backslash to the file's folder, so
        ''' re-processing the error folder never moves a file onto itself.
        ''' </summary>
        Private Function MoveToErrorFolder(ByVal XMLPath As String) As Boolean
            Try
                If String.IsNullOrEmpty(ProcessedDirectory) = False Then
                    Dim ProcessedPath As String = Path.Combine(ProcessedDirectory, String.Format("{0}\Error\", CFDDirection.ToString))
                    If String.Format("{0}\", Path.GetDirectoryName(XMLPath)).ToLower <> ProcessedPath.ToLower Then
                        If Not Directory.Exists(ProcessedPath) Then
                            Directory.CreateDirectory(ProcessedPath)
                        End If
                        CLS_FileAccess.MoveToDirectory(XMLPath, ProcessedPath)
                    End If
                End If
                Return True
            Catch ex As Exception
                Dim aMessage As String = String.Format("CLS_ImportCFDBAL.MoveToErrorFolder: {0}", ex.Message)
                Console.WriteLine(aMessage)
                Throw New Exception(aMessage)
            End Try
        End Function
        ''' <summary>
        ''' Variant where anio is appended straight after Error in the folder name. Every step is
        ''' logged to the bitacora. Unlike MoveToErrorFolder, a failure is logged and returns False
        ''' instead of throwing.
        ''' </summary>
        Private Function MoveToErrorFolder2(ByVal XMLPath As String, ByVal anio As String) As Boolean
            Dim bitacora As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
            Try
                bitacora.PushBitacora(99, 6, "MoveToErrorFolder2:")
                If String.IsNullOrEmpty(ProcessedDirectory) = False Then
                    Dim ProcessedPath = Path.Combine(ProcessedDirectory, String.Format("{0}\Error" & anio & "\", CFDDirection.ToString))
                    If Not Directory.Exists(ProcessedPath) Then
                        Directory.CreateDirectory(ProcessedPath)
                    End If

                    bitacora.PushBitacora(99, 6, "MoveToErrorFolder2:" & XMLPath)
                    bitacora.PushBitacora(99, 6, "MoveToErrorFolder2:" & ProcessedPath)

                    CLS_FileAccess.MoveToDirectory(XMLPath, ProcessedPath)

                    bitacora.PushBitacora(99, 6, "MoveToErrorFolder2: Termina")

                End If
                Return True
            Catch ex As Exception
                Dim aMessage As String = String.Format("CLS_ImportCFDBAL.MoveToErrorFolder2: {0}", ex.Message)
                Console.WriteLine(aMessage)
                bitacora.PushBitacora(99, 6, aMessage)
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Moves the file to &lt;direction&gt;\Eliminados\ under ProcessedDirectory. An empty
        ''' ProcessedDirectory makes this a no-op that returns True.
        ''' </summary>
        Public Function MoveToDeleteFolder(ByVal XMLPath As String) As Boolean
            Try
                If String.IsNullOrEmpty(ProcessedDirectory) = False Then
                    Dim ProcessedPath = Path.Combine(ProcessedDirectory, String.Format("{0}\Eliminados\", CFDDirection.ToString))
                    CLS_FileAccess.MoveToDirectory(XMLPath, ProcessedPath)
                End If
                Return True
            Catch ex As Exception
                Dim aMessage As String = String.Format("CLS_ImportCFDBAL.MoveToDeleteFolder: {0}", ex.Message)
                Console.WriteLine(aMessage)
                Throw New Exception(aMessage)
            End Try
        End Function
        ''' <summary>
        ''' FileSufix keeps the cached stylesheet and the output text file separate for each caller
        ''' that shares TempPath.
        ''' </summary>
        Public Function GetOriginalString(ByVal XMLPath As String, ByVal FileSufix As String) As String
            Try
                Dim xmlComprobate As New XmlDocument
                xmlComprobate.Load(XMLPath)
                Dim Handler As New FacturaHandler
                ' The version attribute decides which stylesheet GetXSLTFileName provides.
                Dim Version As String = Handler.GetDocumentAttribute(xmlComprobate, "version")

                Dim TempOriginalChainFile As String = Path.Combine(TempPath, String.Format("cadoriginal{0}.txt", FileSufix))

                Dim xdoc As New XPathDocument(XMLPath)

                Dim aTransformador As New XslCompiledTransform

                Dim SourceMessage As Exception = Nothing
                Dim RunSuccess As Integer = 0
                Dim XSLTFileName = ""
                ' Up to three attempts, one second apart. Success sets RunSuccess to 13, which
                ' lies outside the failure counts, so the loop ends and the check below can tell
                ' success from exhaustion. Example: fail, fail, success goes 1, 2, 13.
                While RunSuccess < 3
                    Try
                        XSLTFileName = GetXSLTFileName(Version, FileSufix)
                        aTransformador.Load(XSLTFileName)
                        RunSuccess = 13
                    Catch ex As Exception
                        RunSuccess += 1
                        System.Threading.Thread.Sleep(1000) 'se da un segundo su no se pudo bajar el archivo se dara otro intento.
                        SourceMessage = ex
                    End Try
                End While

                ' Reached only after three failures. It reports the last error, the attempt count,
                ' the stylesheet path and whether that file exists.
                If RunSuccess >= 3 AndAlso RunSuccess < 13 AndAlso Not SourceMessage Is Nothing Then
                    Dim existe As Boolean = File.Exists(XSLTFileName)
                    Throw New XSLTException(String.Format("Error al Cargar XSLT: {0} Intentos: {1} Archivo: {2} Archivo Existe? {3}", SourceMessage.Message, RunSuccess, XSLTFileName, existe))
                End If

                ' The transform writes UTF-8 output to the temporary file instead of returning it
                ' directly.
                Using w As XmlTextWriter = New XmlTextWriter(TempOriginalChainFile, Encoding.UTF8)
                    aTransformador.Transform(xdoc, Nothing, w)
                    w.Close()
                End Using
                ' Reads the output back, passes it through CadenaEscape and rewrites the file, so
                ' the file holds exactly the string that is returned.
                Dim OriginalChain As String = CadenaEscape(ReadTextFile(TempOriginalChainFile, Nothing))
                CLS_FileAccess.WriteFile(TempOriginalChainFile, New UTF8Encoding().GetBytes(OriginalChain))
                Return OriginalChain
            Catch ex As XSLTException
                Throw ex
            Catch ex As Exception
                Console.WriteLine(String.Format("CLS_ComprobanteBAL.GetOriginalString: {0}", ex.Message))
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Caches the stylesheet as cadena&lt;FileSufix&gt;.xslt in TempPath. Once that file exists
        ''' it is reused whatever Version is passed, so two versions that share a suffix both get
        ''' the first stylesheet written.
        ''' </summary>
        Public Function GetXSLTFileName(ByVal Version As String, ByVal FileSufix As String) As String
            GetXSLTFileName = ""
            Try
                If Not Directory.Exists(TempPath) Then Directory.CreateDirectory(TempPath)
                Dim XSLTFileName As String = ""
                XSLTFileName = String.Format("cadena{0}.xslt", FileSufix)
                Dim aXSLTFilePath As String = Path.Combine(TempPath, XSLTFileName)
                If Not File.Exists(aXSLTFilePath) Then
                    Select Case Version
                        Case "2.0"
                            CLS_FileAccess.WriteTextFile(aXSLTFilePath, My.Resources.cadenaoriginal_2_0)
                        Case "2.2"
                            CLS_FileAccess.WriteTextFile(aXSLTFilePath, My.Resources.cadenaoriginal_2_2)
                        Case "3.0"
                            CLS_FileAccess.WriteTextFile(aXSLTFilePath, My.Resources.cadenaoriginal_3_0)
                        Case "3.2"
                            CLS_FileAccess.WriteTextFile(aXSLTFilePath, My.Resources.cadenaoriginal_3_2)
                        Case "3.3"
                            CLS_FileAccess.WriteTextFile(aXSLTFilePath, My.Resources.cadenaoriginal_3_3)
                        Case "4.0"

                            Try
                                ' Enables TLS 1.1 and 1.2 for the whole process before
                                ' downloading. Any download failure falls back to the embedded 4.0
                                ' copy.
                                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
                                Dim ruta As String = "https://www.sat.gob.mx/sitio_internet/cfd/4/cadenaoriginal_4_0/cadenaoriginal_4_0.xslt"
                                Using webClient As New Net.WebClient
                                    webClient.DownloadFile(ruta, aXSLTFilePath)
                                End Using
                            Catch ex As Exception
                                CLS_FileAccess.WriteTextFile(aXSLTFilePath, My.Resources.cadenaoriginal_4_0)
                            End Try


                    End Select
                End If
                ' Also covers unrecognised versions: nothing is written for them, so the exception
                ' below is raised and then wrapped again by the catch.
                If File.Exists(aXSLTFilePath) Then
                    Return aXSLTFilePath
                End If

                Throw New Exception("El archivo xslt para poder obtener la cadena no existe.")
            Catch ex As Exception
                Throw New Exception(String.Format("Error en GetXSLTFileName: {0}", ex.Message))
            End Try

        End Function
        ''' <summary>
        ''' Strips newlines, then rewrites the text as lines of 64 characters, each ending in a
        ''' newline. Mid is 1-based, so i takes the values 1, 65, 129 and so on. For example, 130
        ''' characters become lines of 64, 64 and 2. Empty input returns an empty string.
        ''' </summary>
        Private Function Lines64(ByVal SourceString As String) As String
            SourceString = Replace(SourceString, vbNewLine, "")
            Dim sb As New StringBuilder
            For i As Integer = 1 To SourceString.Length Step 64
                sb.AppendLine(Mid(SourceString, i, 64))
            Next
            Return sb.ToString
        End Function

    End Class


End Namespace
