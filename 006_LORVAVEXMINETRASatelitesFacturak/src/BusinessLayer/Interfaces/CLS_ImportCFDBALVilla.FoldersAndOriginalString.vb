' Handles the file and text steps of importing electronic invoice XML documents. It can pass a
' stored document to an external feedback interface chosen by the general configuration, and it
' can save a value or a list flag on received documents. It builds a free folio for a received
' invoice by adding numeric suffixes. It moves source files into processed, error or deleted
' folders under ProcessedDirectory, grouped by CFDDirection. It also produces the escaped original
' string by running an XSLT stylesheet that GetXSLTFileName writes or downloads into TempPath. The
' methods share ConnectionString, CFDDirection, ProcessedDirectory, TempPath, gGeneralConfig,
' MesProceso and AnioProceso.
Imports System.Security
Imports DevExpress.Utils.FormatInfo
Imports LORVAVEX.CFDLib
Imports LORVAVEX.CFDLib.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eFact.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eFact.BusinessInterfaces
Imports LORVAVEX.MINETRA.Library.ImportCore
Imports System.IO
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports System.Text
Imports System.Xml
Imports System.Xml.Xsl
Imports LORVAVEX.MINETRA.CoreFoundation.eFact.BusinessLayer
Imports CFDLib.EntityObjects
Imports CFDLib.Serializer
Imports System.Web.SessionState
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eFact.EntityObjects.RetencionesPagos
Imports LORVAVEX.MINETRA.CoreFoundation.eFact.BusinessLayer.RetencionesPagos
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.Cryptography
Imports System.ServiceModel.Description
Imports LORVAVEX.PROCNASA

Namespace BusinessLayer.Interfaces
Partial Public Class CLS_ImportCFDBALVilla

    ''' <summary>
    ''' Reloads the general configuration on every call and stores it in the shared gGeneralConfig
    ''' field. It forwards the operation and the document only when FeedBackProcess matches the
    ''' single mode checked here. A null configuration or any other mode does nothing. Any failure
    ''' is rethrown with only the message, prefixed by the method name.
    ''' </summary>
    Protected Sub ExecuteFeedBackProcess(ByVal GenericSQLOperation As CLS_OperacionInfo, Comprobante As CLS_ComprobanteInfo)
        Try
            gGeneralConfig = New CLS_GeneralConfigBAL() With {
                            .ConnectionString = ConnectionString
                        }.LoadGeneralConfiguracion()
            If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.FeedBackProcess = CLS_GeneralConfigInfo.eFeedBackProcessValNet.MicrosoftDynamicGP Then
                Dim diFeedProDynamics As New CLS_InterfazMsDynamicsGPBAL
                diFeedProDynamics.Guardar_MsDynamicsGP_PRO(GenericSQLOperation, Comprobante)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_ImportCFDBALVilla.ExecuteFeedBackProcess: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Writes the value against Id in the eFact_ReceivedCFD table only when CFDDirection is
    ''' FacturasRecibidas. Other directions do nothing. The result is always 0, so callers cannot
    ''' tell from it whether anything was saved.
    ''' </summary>
    Public Function ValInterna(ByVal Valor As String, ByVal Id As Long) As Integer
        Dim lcCFD As New CLS_ComprobanteBAL() With {.ConnectionString = ConnectionString}
        Select Case CFDDirection
            Case CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                lcCFD.SaveValInterna(Valor, Id, "eFact_ReceivedCFD")
        End Select

        Return 0
    End Function
    ''' <summary>
    ''' Follows the same pattern as ValInterna but calls SaveListanegra. It acts only on received
    ''' invoices and always returns 0.
    ''' </summary>
    Public Function UpdInLista(ByVal Valor As String, ByVal Id As Long) As Integer
        Dim lcCFD As New CLS_ComprobanteBAL() With {.ConnectionString = ConnectionString}
        Select Case CFDDirection
            Case CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                lcCFD.SaveListanegra(Valor, Id, "eFact_ReceivedCFD")
        End Select

        Return 0
    End Function

    ''' <summary>
    ''' Función que va a construir el consecutivo que se envia a haccienda como folio para facturas electronicas
    ''' </summary>
    ''' <param name="UUID">Clave del Comprobante a buscar si ya existe un documento con este identificador, si existe se manda una exception</param>
    ''' <param name="InvoiceDate">Fecha de la Factura</param>
    ''' <param name="Serie">Serie de la Factura, eFacturasDB.eFact_ReceivedCFD.Serie</param>
    ''' <param name="Folio">Folio de la factura, eFacturasDB.eFact_ReceivedCFD.Folio</param>
    ''' <returns>Cadena Consecutivo para folio de la factura de proveedos</returns>
    ''' <remarks>Esta regla debe de ser revizada siempre despues de expedir una nueva resolución. Resolución 16</remarks>
    Private Function GetFolioPlusSufixForCFDI(UUID As String, InvoiceDate As DateTime, Serie As String, Folio As String) As String
        ' The UUID and date lookup comes first. A document already stored for that pair throws, so
        ' the folio search runs only for new documents.
        Dim lcdCFDBAL As New CLS_ComprobanteBAL() With {.ConnectionString = ConnectionString}
        Dim eCFD = lcdCFDBAL.GetComprobanteByUuidFecha(UUID, InvoiceDate)
        Dim ResultadoFolio As String
        If eCFD Is Nothing Then
            Dim existeFolio = True
            Dim rango As String = ""
            Dim i As Integer = 0
            Dim basefolio = Folio
            Dim newfolio = Folio
            ' Tries the bare folio first, then adds "-1", "-2" and so on until no stored document
            ' has that series and folio. Example: if "123" and "123-1" exist, the loop checks
            ' "123", "123-1" and "123-2", and returns "123-2". An empty Folio is tried as "" and
            ' then "-1".
            While (existeFolio)
                If i > 0 Then
                    rango = String.Format("-{0}", i)
                End If
                newfolio = String.Format("{0}{1}", basefolio, rango)
                Dim eFact_ReceivedCFD = lcdCFDBAL.GetComprobanteBySerieFolio(Serie, newfolio)
                ' The loop ends only when the lookup returns Nothing. newfolio keeps the last
                ' candidate tried, which is the free one.
                existeFolio = If(eFact_ReceivedCFD Is Nothing, False, True)
                i += 1
            End While
            ResultadoFolio = newfolio
        Else
            Throw New Exception("El comprobante ya se ha guardado previamente en la base de datos.")
        End If

        Return ResultadoFolio
    End Function

    ''' <summary>
    ''' Fills MesProceso and AnioProceso from the Polizas project variables. If a variable is
    ''' missing, the field keeps its previous value instead of being reset.
    ''' </summary>
    Private Sub cargaVariableGlobalesUsedForCFDExt2FE()
        Try
            Dim PVBal As New CLS_ProjectVariableBAL
            Dim ePv As CLS_ProjectVariableInfo

            ePv = PVBal.GetProjectVariable("Polizas", "Polizas", "MesProceso")
            If ePv IsNot Nothing Then
                MesProceso = CInt(ePv.NumeroValue)
            End If
            ePv = PVBal.GetProjectVariable("Polizas", "Polizas", "AnioProceso")
            If ePv IsNot Nothing Then
                AnioProceso = CInt(ePv.NumeroValue)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Builds the target folder as ProcessedDirectory\&lt;direction&gt;\&lt;supplier
    ''' RFC&gt;\&lt;yyyyMM of the current time&gt;. The RFC segment is used only for received
    ''' invoices; for other directions it is empty. An empty ProcessedDirectory skips the move but
    ''' still returns True. Any failure is logged to the console and thrown.
    ''' </summary>
    Private Function MoveToProcessedFolder(ByVal XMLPath As String, ByVal SupplierRFC As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(ProcessedDirectory) Then
                Dim ProcFolder = IO.Path.Combine(ProcessedDirectory, String.Format("{0}\{1}\{2}", CFDDirection.ToString, IIf(CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, SupplierRFC, ""), Strings.Format(Now, "yyyyMM")))

                If Not IO.Directory.Exists(ProcFolder) Then IO.Directory.CreateDirectory(ProcFolder)
                CLS_FileAccess.MoveToDirectory(XMLPath, ProcFolder)
            End If

            Return True
        Catch ex As Exception
            Dim ErorMsg = String.Format("CLS_ImportCFDBALVilla.MoveToProcessedFolder: {0}", ex.Message)
            Console.WriteLine(ErorMsg)
            Throw New Exception(ErorMsg)
        End Try
    End Function

    ''' <summary>
    ''' Returns the full destination path. It returns an empty string when the source file does not
    ''' exist, and in that case nothing is moved or logged.
    ''' </summary>
    Private Function MoveToProcessedFolderEx(ByVal FullSourceFileName As String, ByVal TargetFileName As String, ByVal TargetPath As String) As String
        Dim ProcFilePathTMP As String = String.Empty
        Dim bitacora As New CLS_Bitacora
        Try
            If System.IO.File.Exists(FullSourceFileName) Then
                If Not IO.Directory.Exists(TargetPath) Then IO.Directory.CreateDirectory(TargetPath)
                'calcular el destino y hay que cuidar que parte del remitente, 
                'que el origen se quede, ya que otro proceso adicional realizara la normalización
                'del proceso
                TargetFileName = String.Join("_", TargetFileName.Split(New Char() {"\"c, "/"c, ":"c, "?"c, "<"c, ">"c, "|"c}))
                ' Any of \ / : ? < > | in the target name becomes "_", so the name cannot add
                ' folders or hold invalid characters. Example: "A/B:C.xml" becomes "A_B_C.xml".
                ProcFilePathTMP = String.Format("{0}{1}", mod_path_(TargetPath), TargetFileName)

                'si el destino existe, lo tenemos que quitar
                If System.IO.File.Exists(ProcFilePathTMP) Then
                    ' Clears whatever holds the destination name so the move does not collide. A
                    ' folder with that name is deleted together with all its contents.
                    System.IO.File.Delete(ProcFilePathTMP)
                End If
                If System.IO.Directory.Exists(ProcFilePathTMP) Then
                    System.IO.Directory.Delete(ProcFilePathTMP, True)
                End If

                ' Logs the source, the destination folder and the final name before the move, so a
                ' failed move can be traced from the log.
                bitacora.PushBitacora(99, CLS_BitacoraInfo.eType.Zilla, "MoveToProcessedFolderEx: Orig: " & FullSourceFileName)
                bitacora.PushBitacora(99, CLS_BitacoraInfo.eType.Zilla, "MoveToProcessedFolderEx: Dest: " & TargetPath)
                bitacora.PushBitacora(99, CLS_BitacoraInfo.eType.Zilla, "MoveToProcessedFolderEx: NameDest: " & TargetFileName)
                CLS_FileAccess.MoveToDirectory(FullSourceFileName, TargetPath, TargetFileName)

                bitacora.PushBitacora(99, CLS_BitacoraInfo.eType.Zilla, "MoveToProcessedFolderEx: OKK TERMINA")

            End If


            Return ProcFilePathTMP
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_ImportCFDBALVilla.MoveToProcessedFolder: {0}", ex.Message))
        End Try
    End Function

    Private Function MoveToErrorFolder(ByVal XMLPath As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(ProcessedDirectory) Then
                ' The folder string ends with a backslash. The directory of XMLPath also gets one
                ' appended, so the two can be compared case-insensitively. A file that is already
                ' in the Error folder is left where it is instead of being moved onto itself.
                Dim ErrorFolder = IO.Path.Combine(ProcessedDirectory, String.Format("{0}\Error\", CFDDirection.ToString))

                ' Verifica que la ruta de Error no sea la misma que la del archivo
                If String.Format("{0}\", IO.Path.GetDirectoryName(XMLPath)).ToLower() <> ErrorFolder.ToLower() Then
                    If Not IO.Directory.Exists(ErrorFolder) Then IO.Directory.CreateDirectory(ErrorFolder)
                    CLS_FileAccess.MoveToDirectory(XMLPath, ErrorFolder)
                End If
            End If

            Return True
        Catch ex As Exception
            Dim ErorMsg = String.Format("CLS_ImportCFDBALVilla.MoveToErrorFolder: {0}", ex.Message)
            Console.WriteLine(ErorMsg)
            Throw New Exception(ErorMsg)
        End Try
    End Function
    ''' <summary>
    ''' anio is appended directly after "Error", so each value gets its own folder. Unlike the other
    ''' move methods, a failure here is logged and returns False instead of being thrown, so callers
    ''' must check the result.
    ''' </summary>
    Private Function MoveToErrorFolder2(ByVal XMLPath As String, ByVal anio As String) As Boolean
        Dim bitacora As New CLS_Bitacora
        Try
            bitacora.PushBitacora(99, CLS_BitacoraInfo.eType.Zilla, "MoveToErrorFolder2:")
            If Not String.IsNullOrEmpty(ProcessedDirectory) Then
                Dim ErrorFolder = IO.Path.Combine(ProcessedDirectory, String.Format("{0}\Error" + anio + "\", CFDDirection.ToString))

                If Not IO.Directory.Exists(ErrorFolder) Then IO.Directory.CreateDirectory(ErrorFolder)

                bitacora.PushBitacora(99, CLS_BitacoraInfo.eType.Zilla, "MoveToErrorFolder2:" & XMLPath)
                bitacora.PushBitacora(99, CLS_BitacoraInfo.eType.Zilla, "MoveToErrorFolder2:" & ErrorFolder)

                CLS_FileAccess.MoveToDirectory(XMLPath, ErrorFolder)

                bitacora.PushBitacora(99, CLS_BitacoraInfo.eType.Zilla, "MoveToErrorFolder2: Termina")
            End If

            Return True
        Catch ex As Exception
            Dim ErorMsg = String.Format("CLS_ImportCFDBALVilla.MoveToErrorFolder2: {0}", ex.Message)
            Console.WriteLine(ErorMsg)
            bitacora.PushBitacora(99, CLS_BitacoraInfo.eType.Zilla, ErorMsg)
            Return False
        End Try
    End Function

    Public Function MoveToDeleteFolder(ByVal XMLPath As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(ProcessedDirectory) Then
                ' The target is ProcessedDirectory\<direction>\Eliminados\. As with the other
                ' moves, nothing happens when ProcessedDirectory is empty, and the method still
                ' returns True.
                Dim DeleteFolder = IO.Path.Combine(ProcessedDirectory, String.Format("{0}\Eliminados\", CFDDirection.ToString))

                CLS_FileAccess.MoveToDirectory(XMLPath, DeleteFolder)
            End If

            Return True
        Catch ex As Exception
            Dim ErorMsg = String.Format("CLS_ImportCFDBALVilla.MoveToDeleteFolder: {0}", ex.Message)
            Console.WriteLine(ErorMsg)
            Throw New Exception(ErorMsg)
        End Try
    End Function

    Public Function GetOriginalString(ByVal XMLPath As String, ByVal FileSufix As String) As String
        Try

            Dim xmlObj As New XmlDocument()
            xmlObj.Load(XMLPath)
            Dim docfactura As New CFDLib.Bussines.FacturaHandler()
            ' The version attribute decides which stylesheet GetXSLTFileName provides, and
            ' FileSufix names both the cached stylesheet and the temporary output file.
            Dim versionCFD = docfactura.GetDocumentAttribute(xmlObj, "version")
            'Generamos nombre del archivo temporal para almacenar la cadena original.
            Dim TempTxtPath As String = IO.Path.Combine(TempPath, String.Format("cadoriginal{0}.txt", FileSufix))

            Dim xe = New XPath.XPathDocument(XMLPath)
            Dim xsl = New XslCompiledTransform()
            Dim lastEx As Exception = Nothing
            Dim iTry As Integer = 0
            Dim xsltfile As Object = ""
            ' Makes up to three attempts to get and load the stylesheet, waiting one second after
            ' each failure. On success iTry is set to 13. This ends the loop and marks success for
            ' the check below.
            While iTry < 3
                Try
                    xsltfile = GetXSLTFileName(versionCFD, FileSufix)
                    xsl.Load(xsltfile)
                    iTry = 13
                Catch ex As Exception
                    iTry += 1
                    System.Threading.Thread.Sleep(1000)
                    lastEx = ex
                End Try
            End While

            ' This is true only when all three attempts failed. The exception then reports the
            ' last error, the attempt count, the stylesheet path and whether that file exists.
            If iTry >= 3 AndAlso iTry < 13 AndAlso lastEx IsNot Nothing Then
                Dim xsltExists As Boolean = IO.File.Exists(xsltfile)
                Throw New XSLTException(String.Format("Error al Cargar XSLT: {0} Intentos: {1} Archivo: {2} Archivo Existe? {3}", lastEx.Message, iTry, xsltfile, xsltExists))
            End If

            'Generamos el archivo temporal de la cadena original
            'Requerimos escribir el archivo porque de forma directa no se obtiene el original.
            Using xmlWriter = New XmlTextWriter(TempTxtPath, Encoding.UTF8)

                ' The transform writes its output to the temporary file. That file is then read
                ' back as the original string.
                xsl.Transform(xe, Nothing, xmlWriter)
                xmlWriter.Close()
            End Using
            'Leemos la cadena original desde el archivo temporal.
            'pudiendo escaparse que la propia regla para el archivo puede generar problemas.
            Dim originalstring = CadenaEscape(ReadTextFile(TempTxtPath, Nothing))
            ' Overwrites the temporary file with the escaped text as UTF-8, so the file on disk
            ' matches the returned value.
            CLS_FileAccess.WriteFile(TempTxtPath, New System.Text.UTF8Encoding().GetBytes(originalstring))
            Return originalstring
        Catch ex As XSLTException
            Throw ex
        Catch ex As Exception
            Console.WriteLine(String.Format("CLS_ComprobanteBAL.GetOriginalString: {0}", ex.Message))
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Caches the stylesheet in TempPath as cadena&lt;FileSufix&gt;.xslt. If that file already
    ''' exists it is reused whatever Version is, so two calls with the same suffix share one
    ''' stylesheet. A version not listed writes nothing and ends in the "file does not exist"
    ''' exception.
    ''' </summary>
    Public Function GetXSLTFileName(ByVal Version As String, ByVal FileSufix As String) As String
        Dim FinalPath As String = ""
        Try
            If Not Directory.Exists(TempPath) Then Directory.CreateDirectory(TempPath)
            Dim filename As String = ""
            filename = String.Format("cadena{0}.xslt", FileSufix)
            Dim filepath = IO.Path.Combine(TempPath, filename)
            If Not IO.File.Exists(filepath) Then
                Select Case Version
                    Case "2.0"
                        CLS_FileAccess.WriteTextFile(filepath, My.Resources.cadenaoriginal_2_0)
                    Case "2.2"
                        CLS_FileAccess.WriteTextFile(filepath, My.Resources.cadenaoriginal_2_2)
                    Case "3.0"
                        CLS_FileAccess.WriteTextFile(filepath, My.Resources.cadenaoriginal_3_0)
                    Case "3.2"
                        CLS_FileAccess.WriteTextFile(filepath, My.Resources.cadenaoriginal_3_2)
                    Case "3.3"
                        CLS_FileAccess.WriteTextFile(filepath, My.Resources.cadenaoriginal_3_3)
                    ' For version 4.0 the stylesheet is first downloaded from a fixed web address.
                    ' Any download failure falls back to the embedded resource.
                    Case "4.0"

                        Try
                            ' Forzar el uso de TLS 1.2
                            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12
                            ' Create a new WebClient instance.
                            Using myWebClient As New System.Net.WebClient()
                                myWebClient.DownloadFile("https://www.sat.gob.mx/sitio_internet/cfd/4/cadenaoriginal_4_0/cadenaoriginal_4_0.xslt", filepath)
                            End Using
                        Catch ex As Exception
                            CLS_FileAccess.WriteTextFile(filepath, My.Resources.cadenaoriginal_4_0)
                        End Try
                End Select
            End If
            If File.Exists(filepath) Then
                FinalPath = filepath
            Else
                Throw New Exception("El archivo xslt para poder obtener la cadena no existe.")
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error en GetXSLTFileName: {0}", ex.Message))
        End Try
        Return FinalPath
    End Function

    ''' <summary>
    ''' Removes CRLF pairs, then splits the text into 64-character lines, each ending with a
    ''' newline. Mid is 1-based, so i walks 1, 65, 129 and so on. Example: 130 characters give lines
    ''' of 64, 64 and 2. An empty string returns an empty string.
    ''' </summary>
    Private Function Lines64(ByVal SourceString As String) As String
        SourceString = Replace(SourceString, vbCrLf, "")
        Dim newstring As New StringBuilder
        For i As Integer = 1 To SourceString.Length Step 64
            newstring.AppendLine(Mid(SourceString, i, 64))
        Next
        Return newstring.ToString
    End Function

End Class
End Namespace
