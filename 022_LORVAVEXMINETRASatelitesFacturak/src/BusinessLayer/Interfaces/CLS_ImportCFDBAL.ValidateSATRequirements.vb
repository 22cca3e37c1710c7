' Runs a fixed sequence of checks over each imported CFD/CFDI row and records a pass or fail per
' step on that row. It also keeps a shared progress value current. Each row's XML is either taken
' from its "CFDXMLString" column (and written to TempPath so path-based loaders can read it) or
' read from the file named in "CfdFileName". The steps are: structure and SAT status, original
' string, certificate, folios, digital seal, content and blacklists, stamp date and payments, and
' complement. Each runs in its own Try, so one failing step never stops the later ones. The
' per-row temp files share one name suffix and are deleted at the end. A final step 777 summarises
' the row.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Text

Imports CFDLib.Bussines
Imports CFDLib.Bussines.DAO

Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Report
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Auxiliar
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.mx.com.facturak.www

Namespace BusinessLayer.Interfaces

    ''' <summary>Parte 2 del archivo CLS_ImportCFDBAL.vb</summary>
    Partial Public Class CLS_ImportCFDBAL

        ''' <summary>
        ''' Returns True once every row has been processed, and also when the table is empty,
        ''' missing or lacks "CfdFileName". Per-row problems are written to the row through
        ''' SetVerificationStatus and never make it return False; only an unexpected error outside
        ''' the per-step Try blocks is rethrown.
        ''' </summary>
        Public Function ValidateSATRequirements() As Boolean
            ' Declared outside the row loop, so it keeps its value from one row to the next until
            ' the structure step parses the next row's "fecha"; the first row starts at
            ' DateTime.MinValue.
            Dim fechaComprobante As DateTime
            Try
                If ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDXMLTable.Rows.Count > 0 AndAlso ImportCFDXMLTable.Columns.Contains("CfdFileName") Then
                    Dim progressValue As Integer = 0
                    ' ProgressTable must already hold at least one row; both Minimum and Value
                    ' start at 0 before any row is checked.
                    ProgressTable.Rows(0)("Minimum") = progressValue
                    ProgressTable.Rows(0)("Value") = progressValue

                    For Each row As DataRow In ImportCFDXMLTable.Rows
                        Dim fileName As String = String.Empty
                        Dim xmlPath As String
                        ' When the XML text is already in the row, it is written to TempPath under
                        ' the row's FileName so that LoadComprobante and GetOriginalString, which
                        ' take a path, can read it; the cleanup step deletes that copy again.
                        If row.Table.Columns.Contains("CFDXMLString") AndAlso Not String.IsNullOrEmpty(row("CFDXMLString").ToString()) Then
                            fileName = String.Format("{0}", row("FileName"))
                            If Not Directory.Exists(TempPath) Then Directory.CreateDirectory(TempPath)
                            LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteTextFile(Path.Combine(TempPath, fileName), EliminaCaracteresEspeciales(row("CFDXMLString").ToString()))
                            xmlPath = Path.Combine(TempPath, fileName)
                        Else
                            xmlPath = CStr(row("CfdfileName"))
                        End If

                        Dim hasErrors As Boolean = False
                        Dim sealAlgorithm As String = ""
                        Dim xmlDoc As New System.Xml.XmlDocument()
                        Dim facturaHandler As New CFDLib.Bussines.FacturaHandler()
                        Dim version As String = ""
                        Dim certificate As String = ""
                        Dim sello As String = ""
                        Dim certificateNumber As String = ""
                        Dim rfcEmisor As String = ""
                        Dim rfcReceptor As String = ""
                        Dim noAprobacion As String = ""
                        Dim anoAprobacion As String = ""
                        Dim serie As String = ""
                        Dim folio As String = ""
                        Dim validatedInSAT As Boolean = False
                        Dim metodoPago As String = ""
                        ' The suffix is a 14-digit timestamp followed by a random number from 1 to
                        ' 9998, so temp files from rows handled in the same second rarely collide.
                        Dim randomGenerator As New Random()
                        Dim randomNumber As Integer = randomGenerator.Next(1, 9999)
                        Dim fileSuffix As String = String.Format("{0}{1}", Format(Now, "yyyyMMddHHmmss"), randomNumber)
                        ' The certificate path is built before the emitter RFC is prefixed to
                        ' fileSuffix, so only the original-string and XSLT files carry the RFC in
                        ' their names.
                        Dim certificatePath As String = Path.Combine(TempPath, String.Format("cert{0}.txt", fileSuffix))

                        ' Step 0 is marked as passed for every row before any check runs.
                        SetVerificationStatus(row, 0, True, "")

                        Dim xmlWithoutAddenda As String = String.Empty
                        Dim errorMessage As String = String.Empty
                        Dim xsltError As Boolean

                        'Estructura
                        Try
                            ' The text is loaded from disk only when the column is blank and the
                            ' file exists; a read error reported through errorMessage fails the
                            ' structure step.
                            If String.IsNullOrEmpty(row("CFDXMLString").ToString().Trim()) AndAlso File.Exists(xmlPath) Then
                                row("CFDXMLString") = LORVAVEX.PROCNASA.BusinessLayer.CLS_Xml.GetXMLString(xmlPath, errorMessage)
                                If Not String.IsNullOrEmpty(errorMessage) Then Throw New Exception(errorMessage)
                            End If

                            ' Reading row("CFDXMLString") requires that column to exist; without
                            ' it this step throws and the structure step fails.
                            xmlDoc.LoadXml(row("CFDXMLString").ToString())

                            If xmlDoc IsNot Nothing Then
                                version = facturaHandler.GetDocumentAttribute(xmlDoc, "version")
                                row("Version") = version
                                certificate = facturaHandler.GetDocumentAttribute(xmlDoc, "certificado")
                                certificateNumber = facturaHandler.GetDocumentAttribute(xmlDoc, "nocertificado")
                                ' CDate throws on a missing or unparsable "fecha", which fails the
                                ' structure step and leaves fechaComprobante with its earlier
                                ' value.
                                fechaComprobante = CDate(facturaHandler.GetDocumentAttribute(xmlDoc, "fecha"))
                                sello = facturaHandler.GetDocumentAttribute(xmlDoc, "sello")
                                serie = facturaHandler.GetDocumentAttribute(xmlDoc, "serie")
                                folio = facturaHandler.GetDocumentAttribute(xmlDoc, "folio")
                                noAprobacion = facturaHandler.GetDocumentAttribute(xmlDoc, "noAprobacion")
                                anoAprobacion = facturaHandler.GetDocumentAttribute(xmlDoc, "anoAprobacion")
                                ' Versions 2.0 and 2.2 use unprefixed node names, while later
                                ' versions are looked up with the "cfdi:" prefix.
                                rfcEmisor = facturaHandler.GetAttributeFromNode(xmlDoc, IIf(version = "2.0" OrElse version = "2.2", "Emisor", "cfdi:Emisor"), "rfc")
                                rfcReceptor = facturaHandler.GetAttributeFromNode(xmlDoc, IIf(version = "2.0" OrElse version = "2.2", "Receptor", "cfdi:Receptor"), "rfc")
                                ' Only the emitter RFC has an unprefixed fallback lookup; an empty
                                ' receptor RFC is passed to the SAT status query as it is.
                                If String.IsNullOrEmpty(rfcEmisor) Then rfcEmisor = facturaHandler.GetAttributeFromNode(xmlDoc, "Emisor", "rfc")
                                ' Adding the emitter RFC to the suffix here means the name passed
                                ' to GetOriginalString and the one read back in the seal step must
                                ' both use this updated value.
                                fileSuffix = rfcEmisor & fileSuffix
                                metodoPago = facturaHandler.GetDocumentAttribute(xmlDoc, "metodoPago")

                                Dim comprobanteBAL As New CLS_ComprobanteBAL()
                                Dim validationMessage As String = ""

                                Try
                                    Dim startIndex, endIndex As String
                                    ' Removes the first "<Addenda" element through the last
                                    ' closing or self-closing tag. The numbers added are the tag
                                    ' lengths: "/Addenda>" is 9 characters, "Addenda />" 10 and
                                    ' "Addenda/>" 9. For example, with "<Addenda" at 100 and
                                    ' "/Addenda>" at 150, endIndex is 159 and characters 100 to
                                    ' 158 are removed.
                                    If row("CFDXMLString").ToString().Contains("<Addenda") AndAlso (row("CFDXMLString").ToString().Contains("/Addenda>") OrElse row("CFDXMLString").ToString().Contains("Addenda />")) Then
                                        startIndex = row("CFDXMLString").ToString().IndexOf("<Addenda")
                                        If row("CFDXMLString").ToString().Contains("/Addenda>") Then
                                            endIndex = row("CFDXMLString").ToString().LastIndexOf("/Addenda>") + 9
                                        Else
                                            endIndex = IIf(row("CFDXMLString").ToString().LastIndexOf("Addenda />") > 0, row("CFDXMLString").ToString().LastIndexOf("Addenda />") + 10, row("CFDXMLString").ToString().LastIndexOf("Addenda/>") + 9)
                                        End If
                                        xmlWithoutAddenda = row("CFDXMLString").ToString().Remove(startIndex, endIndex - startIndex)
                                    ElseIf row("CFDXMLString").ToString().Contains("<cfdi:Addenda") Then
                                        startIndex = row("CFDXMLString").ToString().IndexOf("<cfdi:Addenda")
                                        If row("CFDXMLString").ToString().Contains("/cfdi:Addenda>") Then
                                            endIndex = row("CFDXMLString").ToString().LastIndexOf("/cfdi:Addenda>") + 14
                                        Else
                                            endIndex = IIf(row("CFDXMLString").ToString().LastIndexOf("Addenda />") > 0, row("CFDXMLString").ToString().LastIndexOf("Addenda />") + 10, row("CFDXMLString").ToString().LastIndexOf("Addenda/>") + 9)
                                        End If
                                        xmlWithoutAddenda = row("CFDXMLString").ToString().Remove(startIndex, endIndex - startIndex)
                                    End If
                                Catch ex As Exception
                                    xmlWithoutAddenda = ""
                                End Try

                                ' An empty result, whether there was no addenda or the removal
                                ' failed, falls back to the full XML, so later content checks
                                ' always get some XML.
                                xmlWithoutAddenda = IIf(xmlWithoutAddenda = "", row("CFDXMLString").ToString(), xmlWithoutAddenda)

                                If Not String.IsNullOrEmpty(validationMessage) AndAlso Not (InStr(validationMessage, "'http://www.sat.gob.mx/TimbreFiscalDigital:TimbreFiscalDigital") > 0) Then Throw New Exception(validationMessage)

                                ' Only CFDI versions 3.0, 3.2, 3.3 and 4.0 (compared without
                                ' regard to case) are checked for a UUID and queried for SAT
                                ' status; 2.x documents go straight to the local checks.
                                If String.Compare(version, "3.0", True) = 0 OrElse String.Compare(version, "3.2", True) = 0 OrElse String.Compare(version, "3.3", True) = 0 OrElse String.Compare(version, "4.0", True) = 0 Then
                                    Try
                                        ' A failure to load the comprobante is only logged to a
                                        ' timestamped file in TempPath, so the UUID checks below
                                        ' read whatever UUID the row already holds.
                                        ReadBasicContent(row, LoadComprobante(xmlPath, version))
                                    Catch ex As Exception
                                        LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteTextFile(Path.Combine(TempPath, String.Format("File{0}.txt", Now.ToString("yyyyMMddHHmmss"))), ex.Message & vbCrLf & ex.StackTrace)
                                    End Try

                                    If String.IsNullOrEmpty(row("UUID").ToString().Trim()) Then Throw New Exception("El CFDI indicado no cuenta con UUID asignado o no esta timbrado correctamente.")
                                    ' The UUID must be in the 8-4-4-4-12 hexadecimal form after
                                    ' trimming; anything else fails the structure step.
                                    If Not Regex.IsMatch(row("UUID").ToString().Trim(), "^[0-9a-fA-F]{8}-[0-9a-fA-F]{4}-[0-9a-fA-F]{4}-[0-9a-fA-F]{4}-[0-9a-fA-F]{12}$") Then Throw New Exception("El CFDI indicado no cuenta con UUID valido.")

                                    Try
                                        ' The total is rounded to six decimals before the query,
                                        ' for example 10.1234567 becomes 10.123457; formatting and
                                        ' parsing both use the current culture.
                                        Dim satStatus As String = comprobanteBAL.EstatusAnteSAT(rfcEmisor, rfcReceptor, CDbl(Convert.ToDecimal(row("TotalAmount")).ToString("F6")), row("UUID").ToString().Trim())
                                        ' The flag is set before the status is examined, so only
                                        ' the unrecognised-status branch clears it again; any
                                        ' exception in this block still sets hasErrors.
                                        validatedInSAT = True
                                        ' IsActiveSAT is created on demand as an integer column: 1
                                        ' for a valid document, 0 for one that is cancelled or not
                                        ' found.
                                        If Not row.Table.Columns.Contains("IsActiveSAT") Then row.Table.Columns.Add("IsActiveSAT", GetType(Integer))
                                        row("IsActiveSAT") = 1
                                        Select Case satStatus.ToUpper()
                                            Case "CANCELADO"
                                                ' Status markers are appended to the row's existing
                                                ' ResultMessage, so earlier text is kept. A
                                                ' cancelled document does not throw here and is not
                                                ' counted as an error.
                                                row("ResultMessage") = row("ResultMessage") & "*COMPROBANTE CANCELADO EN SAT*"
                                                row("IsActiveSAT") = 0
                                            Case "NO ENCONTRADO"
                                                row("ResultMessage") = row("ResultMessage") & "*COMPROBANTE NO ENCONTRADO EN SAT*"
                                                row("IsActiveSAT") = 0
                                                Throw New Exception()
                                            Case "VIGENTE"
                                                row("ResultMessage") = row("ResultMessage") & "*COMPROBANTE VIGENTE EN SAT*"
                                            Case Else
                                                row("ResultMessage") = row("ResultMessage") & "*NO VALIDADO EN SAT*"
                                                validatedInSAT = False
                                                Throw New Exception()
                                        End Select
                                    Catch ex As Exception
                                        LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteTextFile(Path.Combine(TempPath, String.Format("File{0}.txt", Now.ToString("yyyyMMddHHmmss"))), ex.Message & vbCrLf & ex.StackTrace)
                                        row("ResultMessage") = row("ResultMessage")
                                        hasErrors = True
                                    End Try
                                End If

                                ' When ValidarSoloEnSAT is off, a successful SAT query never lets
                                ' the local original-string, certificate, folio, seal and
                                ' content-reload checks be skipped.
                                If Not ValidarSoloEnSAT Then validatedInSAT = False

                                ' Step 1 passes even when the SAT status block set hasErrors; that
                                ' failure only shows up in step 777.
                                SetVerificationStatus(row, 1, True, "")
                            Else
                                Throw New Exception("El archivo especificado no existe.")
                            End If
                        Catch ex As Exception
                            hasErrors = True
                            SetVerificationStatus(row, 1, False, String.Format("Estructura: {0}", ex.Message))
                        End Try

                        'Cadena Original
                        xsltError = False
                        Try
                            ' An XSLTException leaves step 2 marked as passed but sets xsltError,
                            ' which later makes the seal step pass without checking the seal.
                            If Not validatedInSAT Then GetOriginalString(xmlPath, fileSuffix)
                            SetVerificationStatus(row, 2, True, "")
                        Catch ex As XSLTException
                            SetVerificationStatus(row, 2, True, "")
                            xsltError = True
                        Catch ex As Exception
                            hasErrors = True
                            SetVerificationStatus(row, 2, False, String.Format("Cadena Original: No se pudo obtener Cadena Original"))
                        End Try

                        'Certificado
                        Try
                            If Not validatedInSAT Then
                                ' When the XML carries no embedded certificate, it is fetched by
                                ' its number; an empty result from that fetch fails step 3.
                                If String.IsNullOrEmpty(certificate) Then certificate = GetBase64CertificateFromSAT(certificateNumber)
                                If Not String.IsNullOrEmpty(certificate) Then
                                    ' The base64 text is wrapped in PEM BEGIN/END markers so that
                                    ' ValidateCertificate and ValidateData can read it from
                                    ' certificatePath.
                                    LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteTextFile(certificatePath, String.Format("-----BEGIN CERTIFICATE-----{0}{1}-----END CERTIFICATE-----", vbCrLf, Lines64(certificate)))
                                    ' If the embedded certificate does not validate, it is
                                    ' replaced by the one fetched by number and the file is
                                    ' rewritten; the replacement is not validated again here.
                                    If Not facturaHandler.ValidateCertificate(certificatePath) Then
                                        certificate = GetBase64CertificateFromSAT(certificateNumber)
                                        LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteTextFile(certificatePath, String.Format("-----BEGIN CERTIFICATE-----{0}{1}-----END CERTIFICATE-----", vbCrLf, Lines64(certificate)))
                                        If File.Exists(Path.Combine(TempPath, String.Format("{0}.cer", certificateNumber))) Then File.Delete(Path.Combine(TempPath, String.Format("{0}.cer", certificateNumber)))
                                    End If
                                Else
                                    Throw New Exception("El CFD especificado no contiene un certificado codificado.")
                                End If
                            End If
                            SetVerificationStatus(row, 3, True, "")
                        Catch ex As Exception
                            hasErrors = True
                            SetVerificationStatus(row, 3, False, String.Format("Certificado: Certificado no Valido"))
                        End Try

                        'Folios
                        Try
                            If Not validatedInSAT Then
                                ' Folio and approval checks apply only to versions 2.0 and 2.2.
                                ' CInt throws on an empty or non-numeric folio, and that
                                ' exception's message becomes the step 4 failure text.
                                If String.Compare(version, "2.0", True) = 0 OrElse String.Compare(version, "2.2", True) = 0 Then
                                    Dim serieBAL As New CLS_SerieBAL()
                                    Dim foliosMessage As String = serieBAL.FoliosAreValidForSAT(rfcEmisor, noAprobacion, anoAprobacion, serie, CInt(folio))
                                    If Not String.IsNullOrEmpty(foliosMessage) Then Throw New Exception(foliosMessage)
                                End If
                            End If
                            SetVerificationStatus(row, 4, True, "")
                        Catch ex As Exception
                            hasErrors = True
                            SetVerificationStatus(row, 4, False, String.Format("Folios: {0}", ex.Message))
                        End Try

                        'Sello Digital
                        Try
                            If Not validatedInSAT Then
                                If xsltError Then
                                    SetVerificationStatus(row, 5, True, "")
                                    ' Exit Try skips the rest of the seal check but still runs the
                                    ' step 5 pass below the If, so the step is reported twice as
                                    ' passed.
                                    Exit Try
                                End If
                                If Not String.IsNullOrEmpty(sello) Then
                                    ' Reads the original string that GetOriginalString produced
                                    ' under the same suffix, using ISO-8859-1 encoding.
                                    Dim originalString As Object = ReadTextFile(Path.Combine(TempPath, String.Format("cadoriginal{0}.txt", fileSuffix)), Encoding.GetEncoding("iso-8859-1"))
                                    ' Up to three variants of the original string are tried in
                                    ' turn: as read, then through ReplaceSpecialCharacters, then
                                    ' ReplaceSpecialCharacters2. The first non-empty algorithm
                                    ' name returned is kept, and appending to an empty string is
                                    ' the same as assigning it.
                                    sealAlgorithm = facturaHandler.ValidateData(certificatePath, CStr(originalString), Lines64(sello))
                                    If String.IsNullOrEmpty(sealAlgorithm) Then sealAlgorithm &= facturaHandler.ValidateData(certificatePath, ReplaceSpecialCharacters(CStr(originalString)), Lines64(sello))
                                    If String.IsNullOrEmpty(sealAlgorithm) Then sealAlgorithm &= facturaHandler.ValidateData(certificatePath, ReplaceSpecialCharacters2(CStr(originalString)), Lines64(sello))
                                    If String.IsNullOrEmpty(sealAlgorithm) Then Throw New Exception("El sello digital no es válido.")
                                    ' For these listed emitter RFCs, once the seal has verified, the
                                    ' algorithm is set from the version alone.
                                    Dim exceptionRfcs As String() = New String() {"AAA010101AA1", "BBB020202BB2", "CCC030303CC3", "DDD040404DD4", "EEEE050505EE5"}
                                    If exceptionRfcs.Contains(rfcEmisor) Then sealAlgorithm = If(version = "3.3" OrElse version = "4.0", "SHA256", "SHA1")
                                    ' Versions 3.3 and 4.0 after their cutoff date must report
                                    ' SHA256, and other versions after theirs must report SHA1.
                                    ' The name is trimmed and compared without regard to case.
                                    If version = "3.3" OrElse version = "4.0" Then
                                        If fechaComprobante > New DateTime(2017, 12, 1) AndAlso String.Compare(sealAlgorithm.Trim(), "SHA256", True) <> 0 Then Throw New Exception("El algoritmo de sellado para facturas a partir de 2017 debe ser SHA256.")
                                    Else
                                        If fechaComprobante > New DateTime(2011, 1, 1) AndAlso String.Compare(sealAlgorithm.Trim(), "SHA1", True) <> 0 Then Throw New Exception("El algoritmo de sellado para facturas a partir de 2011 debe ser SHA1.")
                                    End If
                                Else
                                    Throw New Exception("El CFD especificado no tiene el atributo sello.")
                                End If
                            Else
                                ' When the local seal check is skipped, the algorithm reported in
                                ' step 777 is set from the version.
                                sealAlgorithm = If(version = "3.3" OrElse version = "4.0", "SHA256", "SHA1")
                            End If
                            ' The algorithm name chosen here becomes the message of step 777 when
                            ' the row has no errors.
                            SetVerificationStatus(row, 5, True, "")
                        Catch ex As Exception
                            hasErrors = True
                            SetVerificationStatus(row, 5, False, String.Format("Sello Digital: {0}", ex.Message))
                        End Try

                        'Contenido
                        Try
                            ' These version and date rules run even when validatedInSAT is set;
                            ' only the reload of the addenda-stripped content is skipped in that
                            ' case.
                            If fechaComprobante >= New DateTime(2012, 7, 1) AndAlso (version = "3.0" Or version = "2.0") Then Throw New Exception("Después del 01/07/2012 no puede utilizar versiones 2.0 o 3.0")
                            If fechaComprobante >= New DateTime(2022, 5, 1) AndAlso version <> "4.0" Then Throw New Exception("Después del 01/05/2022 no puede utilizar versiones menores al 4.0")
                            If Not validatedInSAT Then ReadBasicContent(row, LoadComprobante2(xmlWithoutAddenda, version))

                            Dim lista69 As String = ""
                            Dim lista69B As String = ""
                            Dim response69 As New Articulo69response()
                            Dim service As New FacturakService()
                            Dim response69B As New Articulo69Bresponse()
                            Dim blackListType As String = ""

                            ' Each list query adds its prefix on its first hit, for example "Lista
                            ' 69: " followed by the Tipo. When both lists match, the 69B Tipo
                            ' overwrites the 69 Tipo in blackListType.
                            response69 = service.ValidateArticulo69Ex(rfcEmisor)
                            If response69 IsNot Nothing AndAlso response69.IsArticulo69 Then
                                lista69 += IIf(lista69.Length = 0, "Lista 69: ", ",")
                                lista69 &= response69.Tipo
                                blackListType = response69.Tipo
                            End If

                            response69B = service.ValidateArticulo69BEx(rfcEmisor)
                            If response69B IsNot Nothing AndAlso response69B.IsArticulo69 Then
                                lista69B += IIf(lista69B.Length = 0, "Lista 69B: ", ",")
                                lista69B &= response69B.Tipo
                                blackListType = response69B.Tipo
                            End If

                            ' BlackListSAT and TypeBackList are created on demand and reset for
                            ' every row, so a row that is not listed gets 0 and an empty type.
                            If Not row.Table.Columns.Contains("BlackListSAT") Then row.Table.Columns.Add("BlackListSAT", GetType(Integer))
                            If Not row.Table.Columns.Contains("TypeBackList") Then row.Table.Columns.Add("TypeBackList", GetType(String))
                            row("TypeBackList") = blackListType
                            row("BlackListSAT") = 0

                            If Not String.IsNullOrEmpty(lista69) OrElse Not String.IsNullOrEmpty(lista69B) Then
                                row("BlackListSAT") = 1
                                Throw New Exception("El RFC: " & rfcEmisor & " se encuentra en la(s) lista(s) del SAT: " & lista69 & "; " & lista69B)
                            End If

                            SetVerificationStatus(row, 6, True, "")
                        Catch ex As Exception
                            ' A blacklist hit is recognised by the "El RFC:" prefix of its
                            ' message. It is reported with a pass flag and its message and does
                            ' not set hasErrors, so changing that prefix would turn it into a
                            ' failure.
                            If ex.Message.StartsWith("El RFC:") Then
                                SetVerificationStatus(row, 6, True, String.Format("Contenido: {0}", ex.Message))
                            Else
                                hasErrors = True
                                SetVerificationStatus(row, 6, False, String.Format("Contenido: {0}", ex.Message))
                            End If
                        End Try

                        'Fecha de Timbrado y pagos
                        Try
                            ' For 3.3 and 4.0 payment documents (type P), TotalAmount is replaced
                            ' by the payment amount. This happens after the SAT status query has
                            ' already used the original total.
                            If version = "3.3" Then
                                Dim fechaTimbrado As String
                                If CType(LoadComprobante2(xmlWithoutAddenda, version), LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante).TipoDeComprobante = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.c_TipoDeComprobante.P Then
                                    Dim pago As CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago = facturaHandler.GetPago(row("CFDXMLString").ToString().Trim())
                                    row("TotalAmount") = pago.Monto
                                End If
                                ' Both versions require a non-empty FechaTimbrado on the
                                ' tfd:TimbreFiscalDigital node; other versions skip this step.
                                fechaTimbrado = facturaHandler.GetAttributeFromNode(xmlDoc, "tfd:TimbreFiscalDigital", "FechaTimbrado")
                                If String.IsNullOrEmpty(fechaTimbrado) Then Throw New Exception("La Fecha de Timbrado está vacía.")
                            ElseIf version = "4.0" Then
                                Dim fechaTimbrado As String
                                If CType(LoadComprobante2(xmlWithoutAddenda, version), CFDlibSerializer.Entities.Cfd40.Comprobante).TipoDeComprobante = CFDlibSerializer.Entities.Cfd40.c_TipoDeComprobante.P Then
                                    Dim pago As CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago = facturaHandler.GetPago20(row("CFDXMLString").ToString().Trim())
                                    row("TotalAmount") = pago.Monto
                                End If
                                fechaTimbrado = facturaHandler.GetAttributeFromNode(xmlDoc, "tfd:TimbreFiscalDigital", "FechaTimbrado")
                                If String.IsNullOrEmpty(fechaTimbrado) Then Throw New Exception("La Fecha de Timbrado está vacía.")
                            End If
                        Catch ex As Exception
                            ' A failure here overwrites step 6 as failed and sets hasErrors, so
                            ' step 777 reports the failure.
                            hasErrors = True
                            SetVerificationStatus(row, 6, False, String.Format("Contenido: {0}", ex.Message))
                        End Try

                        ' PaymentMethod is created on demand and always set, even to an empty
                        ' string when the attribute is absent.
                        If Not row.Table.Columns.Contains("PaymentMethod") Then row.Table.Columns.Add("PaymentMethod", GetType(String))
                        row("PaymentMethod") = metodoPago

                        'Complemento
                        Try
                            If version = "3.3" OrElse version = "4.0" Then
                                ' If the complement is present but neither CartaPorte10 nor
                                ' CartaPorte20 is set, Complemento keeps its current value and
                                ' step 9 reports that value.
                                Dim cartaPorteInfo As CFDLib.Entities.Complementos.CLS_CartaPorte_Info = (New CFDLib.Bussines.Complementos.CLS_CartaPorte()).GetCartaPorte(row("CFDXMLString").ToString().Trim())
                                If cartaPorteInfo Is Nothing Then
                                    row("Complemento") = String.Empty
                                ElseIf cartaPorteInfo.CartaPorte10 IsNot Nothing OrElse cartaPorteInfo.CartaPorte20 IsNot Nothing Then
                                    row("Complemento") = String.Format("CCP_v{0}", cartaPorteInfo.Version)
                                End If
                                SetVerificationStatus(row, 9, True, row("Complemento").ToString())
                            End If
                        Catch ex As Exception
                            SetVerificationStatus(row, 9, False, String.Format("Complemento: {0}", ex.Message))
                        End Try

                        'Limpieza de archivos temporales
                        Try
                            If File.Exists(certificatePath) Then File.Delete(certificatePath)
                            If File.Exists(Path.Combine(TempPath, String.Format("cadena{0}.xslt", fileSuffix))) Then File.Delete(Path.Combine(TempPath, String.Format("cadena{0}.xslt", fileSuffix)))
                            If File.Exists(Path.Combine(TempPath, String.Format("{0}", row("FileName")))) Then File.Delete(Path.Combine(TempPath, String.Format("{0}", row("FileName"))))
                            If File.Exists(Path.Combine(TempPath, String.Format("cadoriginal{0}.txt", fileSuffix))) Then File.Delete(Path.Combine(TempPath, String.Format("cadoriginal{0}.txt", fileSuffix)))
                        Catch ex As Exception
                        End Try

                        ' Step 777 passes only if no earlier step set hasErrors; blacklist hits
                        ' and complement failures do not count.
                        If Not hasErrors Then
                            SetVerificationStatus(row, 777, True, String.Format("{0}", sealAlgorithm))
                        Else
                            SetVerificationStatus(row, 777, False, "")
                        End If

                        ' Integer percentage of rows done: with 4 rows, finishing the row at index
                        ' 2 gives (2 + 1) * 100 \ 4 = 75.
                        progressValue = (ImportCFDXMLTable.Rows.IndexOf(row) + 1) * 100 \ ImportCFDXMLTable.Rows.Count
                        ProgressTable(0)("Value") = progressValue
                    Next
                End If

                Return True
            Catch ex As Exception
                ' Only the message, prefixed with the class and method name, is passed on; the
                ' original exception is not attached as an inner exception.
                Dim message As String = String.Format("CLS_ImportCFDBAL.ValidateSATRequirements: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function

        ''' <summary>
        ''' Replaces each occurrence of "C" followed by the character with code 17 by "Ñ"; null or
        ''' empty input is returned unchanged.
        ''' </summary>
        Public Function EliminaCaracteresEspeciales(ByVal XMLString As String) As String
            Dim result As String = XMLString
            If Not String.IsNullOrEmpty(XMLString) Then result = result.Replace("C" & ChrW(17), "Ñ")
            Return result
        End Function

        ''' <summary>
        ''' LicenseServiceActive is called on a new proxy before ListasRFC, and the list from
        ''' ListasRFC is returned as it is.
        ''' </summary>
        Public Function ListasRFC(ByVal RFC As String) As List(Of String)
            Dim proxy As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
            proxy.LicenseServiceActive()
            Return proxy.ListasRFC(RFC)
        End Function

    End Class

End Namespace
