' Checks each imported CFD/CFDI row of ImportCFDXMLTable against SAT requirements, records the
' outcome of every step in the row through SetVerificationStatus, and advances the percentage in
' ProgressTable as rows finish. Each row's XML comes from its CFDXMLString column, which is
' written to a temp file under TempPath, or from the CfdFileName path. That XML is parsed and put
' through a fixed sequence of steps: structure and SAT status, original string, certificate, folio
' range, seal, version and blacklist content, payment data and Carta Porte complement. A per-row
' ValidadoSAT flag, kept only when ValidarSoloEnSAT is on, lets the SAT status answer replace the
' local certificate, folio and seal checks. Temp files share a per-row rndHashBase suffix so the
' cleanup at the end of each row can find them, and step 777 holds the overall result.
Imports ClosedXML.Excel
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Math
Imports System.Xml.Serialization
Imports System.IO
Imports System.Xml.Xsl
Imports CFDLib.Bussines
Imports System.Xml
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports CFDLib.Entities.Complementos.RecepcionPagos
Imports MinetraCore.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.Data
Imports System.Windows.Forms
Imports CFDLib.Common
Imports MinetraCore
Imports System.Web.UI.WebControls
Imports CFDLib.Entities
Imports System.Web.UI
Imports System.Xml.Serialization.XmlSerializer
Namespace BusinessLayer.Interfaces
    Partial Public Class CLS_ImportCFDBAL
        ''' <summary>
        ''' Returns True whenever the loop ends, including when the table is empty or has no
        ''' CfdFileName column. Per-row failures are not thrown; they are stored in the row through
        ''' SetVerificationStatus. Only errors outside the per-step handlers reach the outer catch.
        ''' </summary>
        Function ValidateSATRequirements() As Boolean
            Try
                'Validar que la Tabla Bindeada este llena para hacer la Iteración
                If Me.ImportCFDXMLTable IsNot Nothing AndAlso Me.ImportCFDXMLTable.Rows.Count > 0 AndAlso Me.ImportCFDXMLTable.Columns.Contains("CfdFileName") Then
                    Dim total As Integer = 0

                    ' Progress is a 0-100 percentage kept in the first row of ProgressTable;
                    ' Minimum and Value both start at zero before any row is processed.
                    ProgressTable.Rows(0)("Minimum") = total
                    ProgressTable.Rows(0)("Value") = total

                    ' Each step below has its own Try/Catch, so one bad document records its
                    ' failures and the loop moves on to the next row.
                    For Each row As DataRow In ImportCFDXMLTable.Rows
                        Dim Fileinfo = String.Empty
                        Dim CfdFileName = ""

                        ' When the row already holds XML text, that text is cleaned by
                        ' EliminaCaracteresEspeciales and written to TempPath under the row's
                        ' FileName. That temp path becomes CfdFileName for this pass, and the copy
                        ' is deleted in the cleanup block at the end of the row.
                        If row.Table.Columns.Contains("CFDXMLString") AndAlso Not String.IsNullOrEmpty(row("CFDXMLString").ToString) Then
                            Fileinfo = String.Format("{0}", row("FileName"))
                            If Not IO.Directory.Exists(TempPath) Then IO.Directory.CreateDirectory(TempPath)
                            CLS_FileAccess.WriteTextFile(Path.Combine(TempPath, Fileinfo), EliminaCaracteresEspeciales(row("CFDXMLString").ToString))
                            CfdFileName = Path.Combine(TempPath, Fileinfo)
                        Else
                            ' The stored path is used as is; the lookup spelled CfdfileName finds
                            ' the CfdFileName column because DataRow name lookup falls back to a
                            ' case-insensitive match.
                            CfdFileName = row("CfdfileName")
                        End If

                        'Variables necesarias para realizar las validaciones, se inicializan
                        Dim HasError As Boolean = False
                        Dim ErrorMessage As String = ""
                        Dim xmlCFDI As New XmlDocument
                        Dim objCfdLib As New FacturaHandler
                        Dim currentVersion As String = ""
                        Dim certificado As String = ""
                        Dim noCertificado As String = ""
                        Dim dateCreated As Date
                        Dim sello As String = ""
                        Dim algoritmo As String = ""
                        Dim folio As String = ""
                        Dim serie As String = ""
                        Dim rfcEmisor As String = ""
                        Dim rfcReceptor As String = ""
                        Dim noAprobacion As String = ""
                        Dim anoAprobacion As String = ""
                        ' ValidadoSAT means the SAT status answer replaces the local certificate,
                        ' folio and seal checks; it starts False for every row.
                        Dim ValidadoSAT As Boolean = False
                        Dim CertErrorMessage As String = ""
                        Dim MetodoPago As String = ""
                        ' RamCert and a yyyyMMddHHmmss timestamp form rndHashBase, the suffix that
                        ' separates this row's temp files from those of other rows.
                        Dim RamCert As Integer = (New Random).Next(1, 9999)
                        Dim Result As String = ""
                        Dim Result2 As String = ""
                        Dim NMFactNoSAT As String = ""

                        'Se asigna el path del certificado temporal para su validación
                        Dim rndHashBase As String = String.Format("{0}{1}", Format(Now, "yyyyMMddHHmmss"), RamCert)
                        ' CertPath is built before the issuer RFC is put in front of rndHashBase,
                        ' so the certificate file name has no RFC while the original-string and
                        ' XSLT names built later do.
                        Dim CertPath As String = IO.Path.Combine(TempPath, String.Format("cert{0}.txt", rndHashBase))
                        'Iniciar el estatus del proceso de verificación del CFD 1:Estructura DOM,2.-Cadena Original
                        SetVerificationStatus(row, 0, True, "")

                        'Get Xml Content
                        Dim resultValidationEsquema As String = String.Empty
                        Dim ErrorActualizaCFDIRelacionadosCFDI As String = String.Empty
                        Dim CartaPorteErr As String = String.Empty

                        Try
                            ' When the row holds no XML text, the file at CfdFileName is read into
                            ' CFDXMLString so every later check works on the same text. Any error
                            ' message from GetXMLString is thrown so that step 1 fails.
                            If String.IsNullOrEmpty(row("CFDXMLString").ToString.Trim) AndAlso IO.File.Exists(CfdFileName) Then
                                row("CFDXMLString") = CLS_Xml.GetXMLString(CfdFileName, ErrorActualizaCFDIRelacionadosCFDI)
                                If Not String.IsNullOrEmpty(ErrorActualizaCFDIRelacionadosCFDI) Then Throw New Exception(ErrorActualizaCFDIRelacionadosCFDI)
                            End If

                            ' LoadXml throws on empty or malformed text. The structure catch then
                            ' marks step 1 failed, and every value below keeps its empty default;
                            ' dateCreated keeps Date.MinValue.
                            xmlCFDI.LoadXml(row("CFDXMLString").ToString)

                            If xmlCFDI IsNot Nothing Then
                                'Obtener los valores del documento
                                currentVersion = objCfdLib.GetDocumentAttribute(xmlCFDI, "version")
                                ' Version is written to the row at once, so it is kept even when a
                                ' later read in this block throws.
                                row("Version") = currentVersion
                                certificado = objCfdLib.GetDocumentAttribute(xmlCFDI, "certificado")
                                noCertificado = objCfdLib.GetDocumentAttribute(xmlCFDI, "nocertificado")
                                ' CDate throws when the fecha attribute is missing or cannot be
                                ' parsed, which ends this block and fails step 1.
                                dateCreated = CDate(objCfdLib.GetDocumentAttribute(xmlCFDI, "fecha"))
                                sello = objCfdLib.GetDocumentAttribute(xmlCFDI, "sello")
                                serie = objCfdLib.GetDocumentAttribute(xmlCFDI, "serie")
                                folio = objCfdLib.GetDocumentAttribute(xmlCFDI, "folio")
                                noAprobacion = objCfdLib.GetDocumentAttribute(xmlCFDI, "noAprobacion")
                                anoAprobacion = objCfdLib.GetDocumentAttribute(xmlCFDI, "anoAprobacion")
                                ' Versions 2.0 and 2.2 use the unprefixed Emisor/Receptor nodes
                                ' and all other versions use the cfdi: prefix; the issuer RFC
                                ' falls back to the unprefixed node when the first read is empty.
                                rfcEmisor = objCfdLib.GetAttributeFromNode(xmlCFDI, IIf(currentVersion = "2.0" OrElse currentVersion = "2.2", "Emisor", "cfdi:Emisor"), "rfc")
                                rfcReceptor = objCfdLib.GetAttributeFromNode(xmlCFDI, IIf(currentVersion = "2.0" OrElse currentVersion = "2.2", "Receptor", "cfdi:Receptor"), "rfc")
                                If String.IsNullOrEmpty(rfcEmisor) Then rfcEmisor = objCfdLib.GetAttributeFromNode(xmlCFDI, "Emisor", "rfc")

                                ' From here on rndHashBase starts with the issuer RFC, and the
                                ' original-string and XSLT temp file names are built from it.
                                rndHashBase = String.Concat(rfcEmisor, rndHashBase)
                                MetodoPago = objCfdLib.GetDocumentAttribute(xmlCFDI, "metodoPago")

                                Dim args As New CLS_ComprobanteBAL
                                Dim reply As String = ""
                                Dim ImpuestosLocales As Boolean = False
                                Try
                                    ' Result receives the XML with the Addenda cut out by string
                                    ' position, from the first opening tag to the end of the last
                                    ' closing tag. For example, with "<Addenda" at 500 and the
                                    ' last "/Addenda>" at 700, the end is 709 (700 + 9, the length
                                    ' of "/Addenda>"), so 209 characters are removed.
                                    If row("CFDXMLString").ToString.Contains("<Addenda") Then
                                        ' An unprefixed Addenda is cut only when a closing or
                                        ' self-closing tag is present; after that cut, the jump
                                        ' skips the cfdi-prefixed handling.
                                        If row("CFDXMLString").ToString.Contains("/Addenda>") OrElse row("CFDXMLString").ToString.Contains("Addenda />") Then

                                            Dim IndexComplemento1 As String = row("CFDXMLString").ToString.IndexOf("<Addenda")
                                            Dim indexComplemento2 As String = ""
                                            If row("CFDXMLString").ToString.Contains("/Addenda>") Then
                                                indexComplemento2 = row("CFDXMLString").ToString.LastIndexOf("/Addenda>") + 9
                                            Else
                                                ' For a self-closing tag the offset is 10 for
                                                ' "Addenda />" or 9 for "Addenda/>", the length of
                                                ' each matched text.
                                                indexComplemento2 = IIf(row("CFDXMLString").ToString.LastIndexOf("Addenda />") > 0, row("CFDXMLString").ToString.LastIndexOf("Addenda />") + 10, row("CFDXMLString").ToString.LastIndexOf("Addenda/>") + 9)
                                            End If
                                            Result = row("CFDXMLString").ToString.Remove(IndexComplemento1, indexComplemento2 - IndexComplemento1)
                                            GoTo siguiente
                                        End If
                                    End If

                                    ' This is the cfdi-prefixed form, where "/cfdi:Addenda>" is 14
                                    ' characters long, hence the +14. If no closing form is found,
                                    ' LastIndexOf gives -1, the computed end falls before the
                                    ' start, Remove throws, and the catch leaves Result empty.
                                    If row("CFDXMLString").ToString.Contains("<cfdi:Addenda") Then
                                        Dim IndexComplemento1 As String = row("CFDXMLString").ToString.IndexOf("<cfdi:Addenda")
                                        Dim indexComplemento2 As String = ""
                                        If row("CFDXMLString").ToString.Contains("/cfdi:Addenda>") Then
                                            indexComplemento2 = row("CFDXMLString").ToString.LastIndexOf("/cfdi:Addenda>") + 14
                                        Else
                                            indexComplemento2 = IIf(row("CFDXMLString").ToString.LastIndexOf("Addenda />") > 0, row("CFDXMLString").ToString.LastIndexOf("Addenda />") + 10, row("CFDXMLString").ToString.LastIndexOf("Addenda/>") + 9)
                                        End If
                                        Result = row("CFDXMLString").ToString.Remove(IndexComplemento1, indexComplemento2 - IndexComplemento1)
                                    End If
siguiente:
                                Catch ex As Exception
                                    Result = ""
                                End Try

                                ' Past this point Result is never empty: it holds either the XML
                                ' without Addenda or the untouched XML.
                                Result = IIf(Result = "", row("CFDXMLString").ToString, Result)


                                If Not String.IsNullOrEmpty(reply) Then
                                    If (Not InStr(reply, "'http://www.sat.gob.mx/TimbreFiscalDigital:TimbreFiscalDigital") > 0) Then Throw New Exception(reply)
                                End If

                                ' The SAT status query runs only for versions 3.0, 3.2, 3.3 and
                                ' 4.0, compared case-insensitively. Version 2.x documents skip it,
                                ' so ValidadoSAT stays False for them and every local check runs.
                                If String.Compare(currentVersion, "3.0", True) = 0 OrElse
                                   String.Compare(currentVersion, "3.2", True) = 0 OrElse
                                   String.Compare(currentVersion, "3.3", True) = 0 OrElse
                                   String.Compare(currentVersion, "4.0", True) = 0 Then
                                    'CFDi
                                    Try
                                        ' Errors from loading or reading the comprobante are
                                        ' written to a timestamped File*.txt under TempPath and
                                        ' otherwise ignored, so processing goes on to the UUID
                                        ' check.
                                        ReadBasicContent(row, LoadComprobante(CfdFileName, currentVersion))
                                    Catch ex As Exception
                                        CLS_FileAccess.WriteTextFile(Path.Combine(TempPath, String.Format("File{0}.txt", DateTime.Now.ToString("yyyyMMddHHmmss"))), ex.Message & vbNewLine & ex.StackTrace)
                                    End Try

                                    ' The UUID must be non-empty and follow the 8-4-4-4-12
                                    ' hexadecimal layout. For example,
                                    ' 6F9619FF-8B86-D011-B42D-00C04FC964FF passes, while the same
                                    ' digits without hyphens fail; either failure throws to the
                                    ' structure catch.
                                    If String.IsNullOrEmpty(row("UUID").ToString.Trim) Then
                                        Throw New Exception("El CFDI indicado no cuenta con UUID asignado o no esta timbrado correctamente.")
                                    ElseIf Not Regex.IsMatch(row("UUID").ToString.Trim, "^[0-9a-fA-F]{8}-[0-9a-fA-F]{4}-[0-9a-fA-F]{4}-[0-9a-fA-F]{4}-[0-9a-fA-F]{12}$") Then
                                        Throw New Exception("El CFDI indicado no cuenta con UUID valido.")
                                    End If

                                    Try
                                        ' MessageEstatus starts as ERRORWSSAT so that, if every
                                        ' attempt fails, the Select below reports that SAT did not
                                        ' answer.
                                        Dim MessageEstatus As String = "ERRORWSSAT"
                                        Dim RetrySAT As Int16 = 1
                                        ' At most three attempts are made, with RetrySAT at 1, 2
                                        ' and 3; a success sets it to 5, which ends the loop.
                                        ' After each failure it grows by one and the thread sleeps
                                        ' 100 ms times the new value, giving waits of 200, 300 and
                                        ' 400 ms.
                                        While (RetrySAT < 4)
                                            Try
                                                ' The total is formatted with six decimals in the
                                                ' current culture, e.g. 1160 becomes 1160.000000. A
                                                ' TotalAmount that cannot be converted to Decimal
                                                ' counts as a failed, logged attempt.
                                                MessageEstatus = args.EstatusAnteSAT(rfcEmisor, rfcReceptor, Convert.ToDecimal(row("TotalAmount")).ToString("F6"), row("UUID").ToString.Trim)
                                                RetrySAT = 5
                                            Catch ex As Exception
                                                CLS_FileAccess.WriteTextFile(Path.Combine(TempPath, String.Format("File{0}.txt", DateTime.Now.ToString("yyyyMMddHHmmss"))), ex.Message & vbNewLine & ex.StackTrace)
                                                RetrySAT += 1 : Threading.Thread.Sleep(100 * RetrySAT)
                                            End Try
                                        End While

                                        ValidadoSAT = True
                                        ' IsActiveSAT is added on first use and starts at 1; the
                                        ' cancelled, not-found and no-answer statuses set it to 0.
                                        If Not row.Table.Columns.Contains("IsActiveSAT") Then row.Table.Columns.Add("IsActiveSAT", GetType(Integer))
                                        row("IsActiveSAT") = 1
                                        ' CANCELADO and VIGENTE leave this block without error,
                                        ' while NO ENCONTRADO, ERRORWSSAT and any other reply
                                        ' throw and set HasError. Only an unrecognised reply
                                        ' clears ValidadoSAT, so a cancelled, missing or
                                        ' unanswered document still skips the local checks when
                                        ' ValidarSoloEnSAT is on.
                                        Select Case MessageEstatus.ToUpper
                                            Case "CANCELADO" : row("ResultMessage") &= "*COMPROBANTE CANCELADO EN SAT*" : row("IsActiveSAT") = 0 : GoTo siguiente2
                                            Case "NO ENCONTRADO" : row("ResultMessage") &= "*COMPROBANTE NO ENCONTRADO EN SAT*" : row("IsActiveSAT") = 0 : Throw New Exception
                                            Case "VIGENTE" : row("ResultMessage") &= "*COMPROBANTE VIGENTE EN SAT*" : GoTo siguiente2
                                            Case "ERRORWSSAT" : row("ResultMessage") &= "*EL SAT NO RESPONDIÓ EL ESTATUS*" : row("IsActiveSAT") = 0 : Throw New Exception
                                            Case Else : row("ResultMessage") &= "*NO VALIDADO EN SAT*" : ValidadoSAT = False : Throw New Exception
                                        End Select
siguiente2:
                                    Catch ex As Exception
                                        row("ResultMessage") = row("ResultMessage")
                                        ' A status failure marks the row as errored but does not
                                        ' fail step 1, which is still recorded OK after this
                                        ' block.
                                        HasError = True
                                    End Try
                                End If

                                ' ValidadoSAT survives only when ValidarSoloEnSAT is on; otherwise
                                ' every later step runs its full local check.
                                If Not ValidarSoloEnSAT Then
                                    ValidadoSAT = False
                                End If


                                'Set the current step as OK
                                SetVerificationStatus(row, 1, True, "")
                            Else
                                Throw New Exception("El archivo especificado no existe.")
                            End If

                        Catch ex As Exception
                            HasError = True
                            ' Any exception from reading or parsing the XML, including the UUID
                            ' checks, records step 1 as failed with its message after
                            ' "Estructura:".
                            SetVerificationStatus(row, 1, False, String.Format("Estructura: {0}", ex.Message))
                        End Try

                        'Validar la cadena original
                        Dim CFDI32 As Boolean = False
                        Try
                            ' GetOriginalString receives rndHashBase, the suffix the seal step
                            ' uses to read cadoriginal<rndHashBase>.txt and the cleanup uses to
                            ' delete it. An XSLT failure is not an error here: step 2 is marked OK
                            ' and CFDI32 is set, which later skips seal validation.
                            If Not ValidadoSAT Then GetOriginalString(CfdFileName, rndHashBase)
                            SetVerificationStatus(row, 2, True, "")
                        Catch xe As XSLTException
                            SetVerificationStatus(row, 2, True, "")
                            CFDI32 = True
                        Catch ex As Exception
                            HasError = True
                            SetVerificationStatus(row, 2, False, String.Format("Cadena Original: No se pudo obtener Cadena Original"))
                        End Try

                        Try
                            'Validar el certificado Base64
                            If Not ValidadoSAT Then
                                ' When the document has no embedded certificate, it is fetched
                                ' from SAT by its number; if that also gives nothing, step 3
                                ' fails.
                                If String.IsNullOrEmpty(certificado) Then
                                    certificado = GetBase64CertificateFromSAT(noCertificado)
                                End If

                                If Not String.IsNullOrEmpty(certificado) Then
                                    ' The Base64 text, broken into lines by Lines64 and wrapped in
                                    ' PEM header and footer lines, is written to CertPath, the
                                    ' file the seal check verifies against.
                                    CLS_FileAccess.WriteTextFile(CertPath, String.Format("-----BEGIN CERTIFICATE-----{0}{1}-----END CERTIFICATE-----", vbNewLine, Lines64(certificado)))

                                    ' If the embedded certificate fails ValidateCertificate, the
                                    ' certificate downloaded for noCertificado replaces it in
                                    ' CertPath, and any <noCertificado>.cer file in TempPath is
                                    ' deleted.
                                    If Not objCfdLib.ValidateCertificate(CertPath) Then
                                        certificado = GetBase64CertificateFromSAT(noCertificado)
                                        CLS_FileAccess.WriteTextFile(CertPath, String.Format("-----BEGIN CERTIFICATE-----{0}{1}-----END CERTIFICATE-----", vbNewLine, Lines64(certificado)))
                                        If File.Exists(Path.Combine(TempPath, String.Format("{0}.cer", noCertificado))) Then File.Delete(Path.Combine(TempPath, String.Format("{0}.cer", noCertificado)))
                                    End If
                                Else
                                    Throw New Exception("El CFD especificado no contiene un certificado codificado.")
                                End If
                            End If
                            ' Step 3 is marked OK both after a passing check and when ValidadoSAT
                            ' skips the check.
                            SetVerificationStatus(row, 3, True, "")
                        Catch ex As Exception
                            HasError = True
                            SetVerificationStatus(row, 3, False, String.Format("Certificado: Certificado no Valido"))
                        End Try

                        'Validar el rango de los folios
                        Try
                            ' Folio ranges are checked only for 2.0 and 2.2 documents without SAT
                            ' validation. CInt throws on an empty or non-numeric folio, which
                            ' fails step 4 with the conversion message.
                            If Not ValidadoSAT AndAlso (String.Compare(currentVersion, "2.0", True) = 0 OrElse String.Compare(currentVersion, "2.2", True) = 0) Then
                                Dim ErrorMessage8 As String = New CLS_SerieBAL().FoliosAreValidForSAT(rfcEmisor, noAprobacion, anoAprobacion, serie, CInt(folio))
                                If Not String.IsNullOrEmpty(ErrorMessage8) Then Throw New Exception(ErrorMessage8)
                            End If
                            SetVerificationStatus(row, 4, True, "")
                        Catch ex As Exception
                            HasError = True
                            SetVerificationStatus(row, 4, False, String.Format("Folios: {0}", ex.Message))
                        End Try

                        'Validar el sello si tiene sello
                        Try
                            ' The seal is checked only when SAT validation was not kept and the
                            ' original string was built without an XSLT error. When CFDI32 is set,
                            ' the step is recorded OK and algoritmo stays empty.
                            If Not ValidadoSAT Then
                                If Not CFDI32 Then
                                    If Not String.IsNullOrEmpty(sello) Then
                                        ' The original string is read as ISO-8859-1 text from the
                                        ' file named with rndHashBase.
                                        Dim cadOtiginal As Object = ReadTextFile(IO.Path.Combine(TempPath, String.Format("cadoriginal{0}.txt", rndHashBase)), System.Text.Encoding.GetEncoding("iso-8859-1"))
                                        ' ValidateData is tried on the original string as read,
                                        ' then after ReplaceSpecialCharacters, then after
                                        ' ReplaceSpecialCharacters2. The first non-empty algorithm
                                        ' name is kept; an empty result after all three means the
                                        ' seal does not match.
                                        algoritmo = objCfdLib.ValidateData(CertPath, cadOtiginal, Lines64(sello))

                                        If String.IsNullOrEmpty(algoritmo) Then
                                            algoritmo &= objCfdLib.ValidateData(CertPath, ReplaceSpecialCharacters(cadOtiginal), Lines64(sello))
                                        End If

                                        If String.IsNullOrEmpty(algoritmo) Then
                                            algoritmo &= objCfdLib.ValidateData(CertPath, ReplaceSpecialCharacters2(cadOtiginal), Lines64(sello))
                                        End If

                                        If String.IsNullOrEmpty(algoritmo) Then
                                            Throw New Exception("El sello digital no es válido.")
                                        End If

                                        ' For the five listed RFCs the algorithm is not checked
                                        ' against the date; instead it is set from the version,
                                        ' SHA256 for 3.3 and 4.0 and SHA1 otherwise.
                                        If {"AAA010101AA1", "BBB010101BB2", "CCC010101CC3", "DDD010101DD4", "EEEE010101EE5"}.Contains(rfcEmisor) Then
                                            algoritmo = If(currentVersion = "3.3" OrElse currentVersion = "4.0", "SHA256", "SHA1")
                                        Else
                                            If String.IsNullOrEmpty(algoritmo) Then
                                                Throw New Exception("El sello digital no es válido.")
                                            Else
                                                ' Documents of version 3.3 or 4.0 dated after
                                                ' 2017-12-01 must report SHA256, and other versions
                                                ' dated after 2011-01-01 must report SHA1. For
                                                ' example, a 3.3 invoice dated 2018-03-15 whose seal
                                                ' verifies as SHA1 fails, while one dated 2017-11-30
                                                ' is not checked.
                                                If currentVersion = "3.3" OrElse currentVersion = "4.0" Then
                                                    If dateCreated > CDate("2017-12-01") Then
                                                        If String.Compare(algoritmo.Trim, "SHA256", True) <> 0 Then
                                                            Throw New Exception("El algoritmo de sellado para facturas a partir de 2017 debe ser SHA256.")
                                                        End If
                                                    End If
                                                Else
                                                    If dateCreated > CDate("2011-01-01") Then
                                                        If String.Compare(algoritmo.Trim, "SHA1", True) <> 0 Then
                                                            Throw New Exception("El algoritmo de sellado para facturas a partir de 2011 debe ser SHA1.")
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Else
                                        Throw New Exception("El CFD especificado no tiene el atributo sello.")
                                    End If
                                End If
                            Else
                                ' When SAT validation replaces the seal check, algoritmo is set
                                ' from the version so the final status still names an algorithm.
                                algoritmo = If(currentVersion = "3.3" OrElse currentVersion = "4.0", "SHA256", "SHA1")
                            End If

                            SetVerificationStatus(row, 5, True, "")
                        Catch ex As Exception
                            HasError = True
                            SetVerificationStatus(row, 5, False, String.Format("Sello Digital: {0}", ex.Message))
                        End Try

                        Try
                            'Validar la versión del CFD
                            If dateCreated >= CDate("2012-07-01") AndAlso (currentVersion = "3.0" Or currentVersion = "2.0") Then
                                Throw New Exception("Después del 01/07/2012 no puede utilizar versiones 2.0 o 3.0")
                            ElseIf dateCreated >= CDate("2023-04-01") AndAlso currentVersion <> "4.0" Then
                                Throw New Exception("Después del 31/03/2023 no puede utilizar versiones menores al 4.0")
                            End If

                            ' Without SAT validation, the row's basic content is read again from
                            ' Result, the XML without Addenda, through LoadComprobante2.
                            If Not ValidadoSAT Then ReadBasicContent(row, LoadComprobante2(Result, currentVersion))

                            Dim ImpuestosSAT As String = ""
                            Dim ImpuestosSAT69b As String = ""

                            Dim list69 As New LORVAVEX.MINETRA.Satelites.Facturak.mx.com.facturak.www.Articulo69response
                            Dim objlist69 As New LORVAVEX.MINETRA.Satelites.Facturak.mx.com.facturak.www.FacturakService
                            Dim list69b As New LORVAVEX.MINETRA.Satelites.Facturak.mx.com.facturak.www.Articulo69Bresponse
                            Dim TypeBackList As String = ""

                            ' The Articulo 69 and 69-B lookups both go to the web service with the
                            ' issuer RFC; a service error falls to the catch below and fails step
                            ' 6.
                            list69 = objlist69.ValidateArticulo69Ex(rfcEmisor)


                            If list69 IsNot Nothing AndAlso list69.IsArticulo69 Then
                                ImpuestosSAT += IIf(ImpuestosSAT.Length = 0, "Lista 69: ", ",")
                                ImpuestosSAT &= list69.Tipo
                                ' TypeBackList keeps the type of the last matching list, so a 69-B
                                ' hit overwrites a 69 hit.
                                TypeBackList = list69.Tipo
                            End If

                            list69b = objlist69.ValidateArticulo69BEx(rfcEmisor)

                            If list69b IsNot Nothing AndAlso list69b.IsArticulo69 Then
                                ImpuestosSAT69b += IIf(ImpuestosSAT69b.Length = 0, "Lista 69B: ", ",")
                                ImpuestosSAT69b &= list69b.Tipo
                                TypeBackList = list69b.Tipo
                            End If


                            ' The BlackListSAT and TypeBackList columns are created on demand;
                            ' BlackListSAT is reset to 0 for every row and set to 1 only on a hit.
                            If Not row.Table.Columns.Contains("BlackListSAT") Then row.Table.Columns.Add("BlackListSAT", GetType(Integer))
                            If Not row.Table.Columns.Contains("TypeBackList") Then row.Table.Columns.Add("TypeBackList", GetType(String))
                            row("TypeBackList") = TypeBackList
                            row("BlackListSAT") = 0
                            If Not String.IsNullOrEmpty(ImpuestosSAT) OrElse Not String.IsNullOrEmpty(ImpuestosSAT69b) Then
                                row("BlackListSAT") = 1
                                ' A hit throws a message that starts with "El RFC:". The catch
                                ' uses that prefix to attach the blacklist as a note to a passing
                                ' step 6, without setting HasError.
                                Throw New Exception("El RFC: " & rfcEmisor & " se encuentra en la(s) lista(s) del SAT: " & ImpuestosSAT & "; " & ImpuestosSAT69b)
                            End If
                            SetVerificationStatus(row, 6, True, "")
                        Catch ex As Exception
                            If ex.Message.StartsWith("El RFC:") Then
                                SetVerificationStatus(row, 6, True, String.Format("Contenido: {0}", ex.Message))
                            Else
                                HasError = True
                                SetVerificationStatus(row, 6, False, String.Format("Contenido: {0}", ex.Message))
                            End If
                        End Try

                        'When Complement enabled
                        Try
                            ' For 3.3 and 4.0 documents, a payment (type P) document takes
                            ' TotalAmount from the payment amount given by GetPago or GetPago20,
                            ' and FechaTimbrado must be present. A failed cast, payment read or
                            ' stamp check rewrites step 6 as failed, even if the content step had
                            ' passed.
                            If currentVersion = "3.3" Then
                                If DirectCast(LoadComprobante2(Result, currentVersion), LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante).TipoDeComprobante = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.c_TipoDeComprobante.P Then
                                    Dim Pago As CLS_Pago = objCfdLib.GetPago(row("CFDXMLString").ToString.Trim)
                                    row("TotalAmount") = Pago.Monto
                                End If
                                Dim FechaTimbrado = objCfdLib.GetAttributeFromNode(xmlCFDI, "tfd:TimbreFiscalDigital", "FechaTimbrado")
                                If String.IsNullOrEmpty(FechaTimbrado) Then
                                    Throw New Exception("La Fecha de Timbrado está vacía.")
                                End If
                            ElseIf currentVersion = "4.0" Then
                                If DirectCast(LoadComprobante2(Result, currentVersion), CFDlibSerializer.Entities.Cfd40.Comprobante).TipoDeComprobante = CFDlibSerializer.Entities.Cfd40.c_TipoDeComprobante.P Then
                                    Dim Pago As CLS_Pago = objCfdLib.GetPago20(row("CFDXMLString").ToString.Trim)
                                    row("TotalAmount") = Pago.Monto
                                End If
                                Dim FechaTimbrado = objCfdLib.GetAttributeFromNode(xmlCFDI, "tfd:TimbreFiscalDigital", "FechaTimbrado")
                                If String.IsNullOrEmpty(FechaTimbrado) Then
                                    Throw New Exception("La Fecha de Timbrado está vacía.")
                                End If

                            End If
                        Catch ex As Exception
                            HasError = True
                            SetVerificationStatus(row, 6, False, String.Format("Contenido: {0}", ex.Message))
                        End Try

                        ' PaymentMethod is filled for every row; it is an empty string when
                        ' metodoPago was not read.
                        If Not row.Table.Columns.Contains("PaymentMethod") Then row.Table.Columns.Add("PaymentMethod", GetType(String))
                        row("PaymentMethod") = MetodoPago

                        Try
                            ' Carta Porte detection applies only to 3.3 and 4.0. Complemento
                            ' becomes empty when GetCartaPorte finds nothing, or CCP_v followed by
                            ' the version when a 1.0 or 2.0 payload is present, and step 9 carries
                            ' that text. A failure here fails step 9 without setting HasError.
                            If currentVersion = "3.3" OrElse currentVersion = "4.0" Then
                                Dim bal As New CFDLib.Bussines.Complementos.CLS_CartaPorte

                                Dim CartaPorteInf As CFDLib.Entities.Complementos.CLS_CartaPorte_Info = bal.GetCartaPorte(row("CFDXMLString").ToString.Trim)
                                'Cuando no trae el complemento CartaPorte
                                If CartaPorteInf Is Nothing Then
                                    row("Complemento") = String.Empty
                                ElseIf CartaPorteInf.CartaPorte10 IsNot Nothing OrElse CartaPorteInf.CartaPorte20 IsNot Nothing Then
                                    row("Complemento") = String.Format("CCP_v{0}", CartaPorteInf.Version)
                                End If
                                SetVerificationStatus(row, 9, True, row("Complemento").ToString)

                            End If
                        Catch ex As Exception
                            SetVerificationStatus(row, 9, False, String.Format("Complemento: {0}", ex.Message))

                        End Try
                        ' The row's temp files are removed: the certificate, the XSLT and
                        ' original-string files named with rndHashBase, and any TempPath file with
                        ' the row's FileName. Deletion errors are ignored.
                        Try
                            'Borrar archivos
                            If File.Exists(CertPath) Then File.Delete(CertPath)
                            If File.Exists(Path.Combine(TempPath, String.Format("cadena{0}.xslt", rndHashBase))) Then File.Delete(Path.Combine(TempPath, String.Format("cadena{0}.xslt", rndHashBase)))
                            If File.Exists(Path.Combine(TempPath, String.Format("{0}", row("FileName")))) Then File.Delete(Path.Combine(TempPath, String.Format("{0}", row("FileName"))))
                            If File.Exists(Path.Combine(TempPath, String.Format("cadoriginal{0}.txt", rndHashBase))) Then File.Delete(Path.Combine(TempPath, String.Format("cadoriginal{0}.txt", rndHashBase)))
                        Catch ex As Exception

                        End Try

                        ' Step 777 is the overall result. On success its text is the seal
                        ' algorithm name, which is empty when CFDI32 skipped the seal check.
                        If Not HasError Then
                            'Marcar el resultado final de la validacion
                            SetVerificationStatus(row, 777, True, String.Format("{0}", algoritmo))
                        Else
                            SetVerificationStatus(row, 777, False, "")
                        End If
                        'Al final de cada ciclo aumentar el progress
                        total = (ImportCFDXMLTable.Rows.IndexOf(row) + 1) * 100 \ ImportCFDXMLTable.Rows.Count
                        ' Value is the share of rows done, computed with integer division; with 3
                        ' rows it becomes 33, 66 and then 100.
                        ProgressTable.Rows(0)("Value") = total
                    Next
                End If

                Return True

            Catch ex As Exception
                ' The outer catch handles what the step handlers do not, such as a missing
                ' FileName column when XML text is present, or a ProgressTable with no rows. It
                ' writes the message to the console and throws a new Exception that carries only
                ' the prefixed message.
                Dim Message As String = String.Format("CLS_ImportCFDBAL.ValidateSATRequirements: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function
    End Class
End Namespace
