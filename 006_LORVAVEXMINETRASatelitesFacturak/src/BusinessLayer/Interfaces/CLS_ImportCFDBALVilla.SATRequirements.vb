' Validates each imported invoice row against the SAT requirements and records the outcome of each
' stage on the row itself. Each row goes through the same fixed sequence: load and parse the XML,
' check the UUID and optionally query SAT status, build the original string, check the
' certificate, folios, seal, content and blacklists, and finally the transport complement. Stages
' share per-row local state (version, issuer RFC, seal, FileUID, the failure flag and the
' SAT-status flag), so their order matters. Temporary files are written to TempPath under a
' per-row FileUID and deleted at the end of each row. ProgressTable's first row is advanced as
' rows finish.
Imports System.IO
Imports System.Web
Imports System.Xml
Imports System.Xml.XPath
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.BusinessLayer.Objects
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.EVRERA.Data.Operations
Imports LORVAVEX.EVRERA.Data.GeneralTables
Imports CFDLib.Bussines
Imports CFDlibSerializer.Entities
Imports System.Text.RegularExpressions

Namespace BusinessLayer.Interfaces
Partial Public Class CLS_ImportCFDBALVilla

    ''' <summary>
    ''' Valida cada comprobante importado contra los requisitos del SAT
    ''' </summary>
    Public Function ValidateSATRequirements() As Boolean
        ' Per-row failures are caught inside the loop and recorded with SetVerificationStatus, so
        ' only errors outside those inner blocks reach the outer handler. Examples are creating
        ' TempPath, writing the temp copy or touching ProgressTable.
        Try

            ' An empty table, or a table without a CfdFileName column, skips all work and still
            ' returns True.
            If ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDXMLTable.Rows.Count > 0 AndAlso ImportCFDXMLTable.Columns.Contains("CfdFileName") Then

                Dim pos As Integer = 0
                ' Each row adds an equal share of 100 percent. For example, 3 rows give 33.33
                ' each, so the progress value goes 33, 67, 100 after rounding the running sum.
                Dim incrementos As Double = 100 / ImportCFDXMLTable.Rows.Count
                Dim acumulado As Double = 0
                ProgressTable.Rows(0)("Minimum") = pos
                ProgressTable.Rows(0)("Value") = pos

                For Each dr As DataRow In ImportCFDXMLTable.Rows
                    Dim FileName As String = String.Empty
                    Dim fileInfoCfd As String

                    ' When the row carries XML text, a copy cleaned by EliminaCaracteresEspeciales
                    ' is written to TempPath and that path is used. Otherwise the path comes from
                    ' the CfdfileName column.
                    If dr.Table.Columns.Contains("CFDXMLString") AndAlso Not String.IsNullOrEmpty(dr("CFDXMLString").ToString) Then

                        '// Chequear si existe la carpeta temporal
                        FileName = String.Format("{0}", dr("FileName"))
                        If Not Directory.Exists(TempPath) Then
                            '// Si no existe el path, se crea
                            Directory.CreateDirectory(TempPath)
                        End If

                        '// Crear archivo
                        'eliminando caracteres especiales
                        CLS_FileAccess.WriteTextFile(Path.Combine(TempPath, FileName), EliminaCaracteresEspeciales(dr("CFDXMLString").ToString))
                        fileInfoCfd = Path.Combine(TempPath, FileName)
                    Else
                        fileInfoCfd = CStr(dr("CfdfileName"))
                    End If

                    ' Set by any failing stage except the blacklist warning and the complement
                    ' stage; it decides the final 777 status.
                    Dim archivoError As Boolean = False


                    'Cargar informacion a validar Objeto CFD
                    Dim doc As New XmlDocument
                    ' One FacturaHandler serves attribute reads, certificate checks, seal checks
                    ' and payment reads for this row.
                    Dim fh As New FacturaHandler
                    Dim version As String = ""
                    Dim certificado As String = ""
                    Dim noCertificado As String = ""
                    ' If parsing fails before fecha is assigned, it keeps the default Date value,
                    ' which is earlier than every cutoff compared below.
                    Dim fecha As Date
                    Dim sello As String = ""
                    Dim rfcEmisor As String = ""
                    Dim rfcReceptor As String = ""
                    Dim algoritmoUsadoEnSello As String = ""
                    Dim serie As String = ""
                    Dim folio As String = ""
                    Dim noAprobacion As String = ""
                    Dim anoAprobacion As String = ""
                    Dim metodoPago As String = ""

                    'Validar El Status cuando ya está en SAT
                    Dim ValidadoXStatusEnSAT As Boolean = False

                    'Agrego variable random para que cada archivo de certificado del SAT y de la cadena original sea único, evitando así alguna anomalía con el proceso multi hilo
                    Dim randomNumber As Integer = New Random().Next(1, 9999)

                    ' Gives a 14-digit timestamp followed by a number from 1 to 9998. After the
                    ' issuer RFC is prepended further down, it names this row's original-string
                    ' and XSLT temp files.
                    Dim FileUID As String = String.Format("{0}{1}", Format(Now(), "yyyyMMddHHmmss"), randomNumber)

                    'Crear archivo temporal de certificado USANDO ECLUSIVAMENTE EL CFDDATA
                    Dim filename_cert As String = Path.Combine(TempPath, String.Format("cert{0}.txt", FileUID))
                    ' Stages are numbered: 0 start, 1 structure, 2 original string, 3 certificate,
                    ' 4 folios, 5 seal, 6 content, 9 complement, 777 final result.
                    SetVerificationStatus(dr, 0, True, "")

                    Dim xmlComplementoTimbre As String = String.Empty
                    Dim xmlAddenda As String = String.Empty

                    'cargar documento
                    Dim xmlCargadoError As String = String.Empty
                    ' Every exception in this block, including the UUID and SAT status failures,
                    ' ends as a stage 1 (Estructura) failure with the exception message.
                    Try
                        'Si el XML no tiene contenido (porque está en la carpeta inbox) se carga con el FileName
                        If String.IsNullOrEmpty(dr("CFDXMLString").ToString.Trim()) AndAlso File.Exists(fileInfoCfd) Then
                            ' Rows without XML text are filled from the file. GetXMLString reports
                            ' problems through its second argument, which is turned into an
                            ' exception here.
                            dr("CFDXMLString") = CLS_Xml.GetXMLString(fileInfoCfd, xmlCargadoError)
                            If Not String.IsNullOrEmpty(xmlCargadoError) Then Throw New Exception(xmlCargadoError)
                        End If

                        '// Cargar archivo en Objeto XmlDocument
                        doc.LoadXml(dr("CFDXMLString").ToString)

                        If doc IsNot Nothing Then

                            '// Cargar información a validar en Objeto CFD
                            version = fh.GetDocumentAttribute(doc, "version")
                            ' The version is written back to the row immediately, so it is kept
                            ' even if later parsing fails.
                            dr("Version") = version
                            certificado = fh.GetDocumentAttribute(doc, "certificado")
                            noCertificado = fh.GetDocumentAttribute(doc, "nocertificado")
                            ' A missing or unparsable fecha attribute throws here and fails the
                            ' structure stage.
                            fecha = CType(fh.GetDocumentAttribute(doc, "fecha"), Date)
                            sello = fh.GetDocumentAttribute(doc, "sello")

                            serie = fh.GetDocumentAttribute(doc, "serie")
                            folio = fh.GetDocumentAttribute(doc, "folio")
                            noAprobacion = fh.GetDocumentAttribute(doc, "noAprobacion")
                            anoAprobacion = fh.GetDocumentAttribute(doc, "anoAprobacion")

                            'Advertencia al usuario si falta el tag de emisor o receptor dentro del comprobante
                            rfcEmisor = fh.GetAttributeFromNode(doc, CType(IIf(version = "2.0" OrElse version = "2.2", "Emisor", "cfdi:Emisor"), String), "rfc")
                            rfcReceptor = fh.GetAttributeFromNode(doc, CType(IIf(version = "2.0" OrElse version = "2.2", "Receptor", "cfdi:Receptor"), String), "rfc")
                            If String.IsNullOrEmpty(rfcEmisor) Then
                                rfcEmisor = fh.GetAttributeFromNode(doc, "Emisor", "rfc")
                            End If

                            ' The certificate file name was built before this line, so it keeps
                            ' the unprefixed id. The original-string and XSLT files use this
                            ' prefixed FileUID.
                            FileUID = String.Concat(rfcEmisor, FileUID)

                            'El Metodo de pago se recupera de los datos generales, ya que el resto esta dentro del servicio
                            metodoPago = fh.GetDocumentAttribute(doc, "metodoPago")

                            Dim soapResult As New CLS_ComprobanteBAL

                            Dim SoapError As String = ""
                            Try


                                Dim positionIni As String
                                Dim positionFin As String

                                ' Despite its name, xmlAddenda ends up holding the XML with the
                                ' Addenda element cut out. The unprefixed form is tried first, and
                                ' the cfdi: form only when the unprefixed form is absent or
                                ' unclosed.
                                If dr("CFDXMLString").ToString.Contains("<Addenda") Then

                                    If dr("CFDXMLString").ToString.Contains("/Addenda>") OrElse dr("CFDXMLString").ToString.Contains("Addenda />") Then

                                        ' Positions are kept as strings and converted back to
                                        ' integers when Remove uses them.
                                        positionIni = CStr(dr("CFDXMLString").ToString.IndexOf("<Addenda"))

                                        If dr("CFDXMLString").ToString.Contains("/Addenda>") Then
                                            ' Adding 9, the length of "/Addenda>", puts the end
                                            ' just past the closing bracket. For example, a match
                                            ' at 500 gives 509, so Remove cuts from "<Addenda"
                                            ' through ">".
                                            positionFin = CStr(dr("CFDXMLString").ToString.LastIndexOf("/Addenda>") + 9)
                                        Else
                                            ' A self-closing tag ends 10 characters after "Addenda
                                            ' />" starts, or 9 after "Addenda/>" when written
                                            ' without the space.
                                            positionFin = CStr(IIf(dr("CFDXMLString").ToString.LastIndexOf("Addenda />") > 0, dr("CFDXMLString").ToString.LastIndexOf("Addenda />") + 10, dr("CFDXMLString").ToString.LastIndexOf("Addenda/>") + 9))
                                        End If

                                        xmlAddenda = dr("CFDXMLString").ToString.Remove(positionIni, positionFin - positionIni)

                                        ' Jumps past the cfdi: branch so that an already-removed
                                        ' unprefixed Addenda is not searched for again.
                                        GoTo LabelSkipXMLAddendaNoOpenTag

                                    End If

                                End If

                                If dr("CFDXMLString").ToString.Contains("<cfdi:Addenda") Then

                                    positionIni = CStr(dr("CFDXMLString").ToString.IndexOf("<cfdi:Addenda"))
                                    If dr("CFDXMLString").ToString.Contains("/cfdi:Addenda>") Then
                                        ' Adding 14, the length of "/cfdi:Addenda>", gives the
                                        ' index just after the closing tag.
                                        positionFin = CStr(dr("CFDXMLString").ToString.LastIndexOf("/cfdi:Addenda>") + 14)
                                    Else
                                        positionFin = CStr(IIf(dr("CFDXMLString").ToString.LastIndexOf("Addenda />") > 0, dr("CFDXMLString").ToString.LastIndexOf("Addenda />") + 10, dr("CFDXMLString").ToString.LastIndexOf("Addenda/>") + 9))
                                    End If
                                    xmlAddenda = dr("CFDXMLString").ToString.Remove(positionIni, positionFin - positionIni)

                                End If

LabelSkipXMLAddendaNoOpenTag:

                            Catch ex As Exception
                                ' Any error while cutting the Addenda falls back to the full XML
                                ' on the next line.
                                xmlAddenda = ""
                            End Try
                            xmlAddenda = CStr(IIf(xmlAddenda = "", dr("CFDXMLString").ToString(), xmlAddenda))

                            If Not String.IsNullOrEmpty(SoapError) Then
                                If InStr(SoapError, "'http://www.sat.gob.mx/TimbreFiscalDigital:TimbreFiscalDigital") <= 0 Then
                                    Throw New Exception(SoapError)
                                End If
                            End If

                            ' Only CFDI versions 3.0, 3.2, 3.3 and 4.0 get the UUID check and the
                            ' SAT status query. The comparisons ignore case.
                            If String.Compare(version, "3.0", True) = 0 OrElse String.Compare(version, "3.2", True) = 0 OrElse String.Compare(version, "3.3", True) = 0 OrElse String.Compare(version, "4.0", True) = 0 Then

                                Try
                                    ' A failure while reading basic content is only logged to a
                                    ' timestamped file in TempPath. The empty-UUID check below
                                    ' then catches rows left unfilled.
                                    ReadBasicContent(dr, LoadComprobante(fileInfoCfd, version))
                                Catch ex As Exception
                                    CLS_FileAccess.WriteTextFile(Path.Combine(TempPath, String.Format("File{0}.txt", Date.Now.ToString("yyyyMMddHHmmss"))), String.Concat(ex.Message, vbNewLine, ex.StackTrace))
                                End Try

                                If String.IsNullOrEmpty(dr("UUID").ToString.Trim()) Then
                                    Throw New Exception("El CFDI indicado no cuenta con UUID asignado o no esta timbrado correctamente.")
                                End If

                                ' Requires the 8-4-4-4-12 hexadecimal group layout, for example
                                ' "0A1B2C3D-0000-0000-0000-0123456789AB".
                                If Not Regex.IsMatch(dr("UUID").ToString.Trim(), "^[0-9a-fA-F]{8}-[0-9a-fA-F]{4}-[0-9a-fA-F]{4}-[0-9a-fA-F]{4}-[0-9a-fA-F]{12}$") Then
                                    Throw New Exception("El CFDI indicado no cuenta con UUID valido.")
                                End If

                                Try
                                    Dim StatusAnteSAT As String = "ERRORWSSAT"
                                    ' Allows at most three calls. Success sets Attempt to 5 to
                                    ' leave the loop. Failures wait 200, 300 and 400 ms. If all
                                    ' three fail, the status stays "ERRORWSSAT".
                                    Dim Attempt As Short = 1
                                    While Attempt < 4
                                        Try
                                            ' The total is sent with six decimals, so 1160 becomes
                                            ' "1160.000000".
                                            StatusAnteSAT = soapResult.EstatusAnteSAT(rfcEmisor, rfcReceptor, Convert.ToDecimal(dr("TotalAmount")).ToString("F6"), dr("UUID").ToString.Trim())
                                            Attempt = 5
                                        Catch ex As Exception
                                            CLS_FileAccess.WriteTextFile(Path.Combine(TempPath, String.Format("File{0}.txt", Date.Now.ToString("yyyyMMddHHmmss"))), String.Concat(ex.Message, vbNewLine, ex.StackTrace))
                                            Attempt += 1
                                            'esperando un momento por si el internet tiene "retraso", este ciclo realmente no recupera de semejante tardanza
                                            System.Threading.Thread.Sleep(100 * Attempt)
                                        End Try
                                    End While

                                    ' The flag is set before the status is examined. Only the Case
                                    ' Else branch clears it, so cancelled, not-found and
                                    ' no-response results leave it True, and later local checks
                                    ' are then skipped when ValidarSoloEnSAT is set.
                                    ValidadoXStatusEnSAT = True
                                    If Not dr.Table.Columns.Contains("IsActiveSAT") Then
                                        dr.Table.Columns.Add("IsActiveSAT", GetType(Integer))
                                    End If
                                    dr("IsActiveSAT") = 1
                                    ' Each branch appends its own marker to ResultMessage. The
                                    ' throwing branches land in the catch below, which marks the
                                    ' row as failed but keeps the structure stage passing.
                                    Select Case StatusAnteSAT.ToUpper
                                        Case "CANCELADO"
                                            dr("ResultMessage") = dr("ResultMessage") & "*COMPROBANTE CANCELADO EN SAT*"
                                            dr("IsActiveSAT") = 0
                                        Case "NO ENCONTRADO"
                                            dr("ResultMessage") = dr("ResultMessage") & "*COMPROBANTE NO ENCONTRADO EN SAT*"
                                            dr("IsActiveSAT") = 0
                                            Throw New Exception()
                                        Case "VIGENTE"
                                            dr("ResultMessage") = dr("ResultMessage") & "*COMPROBANTE VIGENTE EN SAT*"
                                            Exit Select
                                        Case "ERRORWSSAT"
                                            dr("ResultMessage") = dr("ResultMessage") & "*EL SAT NO RESPONDIÓ EL ESTATUS*"
                                            dr("IsActiveSAT") = 0
                                            Throw New Exception()
                                        Case Else
                                            dr("ResultMessage") = dr("ResultMessage") & "*NO VALIDADO EN SAT*"
                                            ValidadoXStatusEnSAT = False
                                            Throw New Exception()
                                    End Select
                                Catch ex As Exception
                                    dr("ResultMessage") = dr("ResultMessage")
                                    archivoError = True
                                End Try

                            End If

                            ' The SAT-status shortcut applies only when ValidarSoloEnSAT is True.
                            ' Otherwise every local check below runs.
                            If Not ValidarSoloEnSAT Then ValidadoXStatusEnSAT = False

                            SetVerificationStatus(dr, 1, True, "")
                        Else
                            Throw New Exception("El archivo especificado no existe.")
                        End If

                    Catch ex As Exception
                        archivoError = True
                        SetVerificationStatus(dr, 1, False, String.Format("Estructura: {0}", ex.Message))
                    End Try

                    '// Guardar cadena original en archivo temporal

                    Dim OriginalStringSkipped As Boolean = False
                    Try

                        ' The original string is built only when the shortcut is off. The seal
                        ' stage later reads it from cadoriginal<FileUID>.txt in TempPath.
                        If Not ValidadoXStatusEnSAT Then GetOriginalString(fileInfoCfd, FileUID)

                        SetVerificationStatus(dr, 2, True, "")
                    Catch ex As XSLTException
                        SetVerificationStatus(dr, 2, True, "")
                        OriginalStringSkipped = True
                    Catch ex As Exception
                        archivoError = True
                        SetVerificationStatus(dr, 2, False, String.Format("Cadena Original: No se pudo obtener Cadena Original"))
                    End Try

                    Try
                        If Not ValidadoXStatusEnSAT Then
                            If String.IsNullOrEmpty(certificado) Then
                                ' When the document has no embedded certificate, it is fetched by
                                ' certificate number.
                                certificado = GetBase64CertificateFromSAT(noCertificado)
                            End If

                            '// Si se obtuvo el certificado, guardala en archivo
                            If Not String.IsNullOrEmpty(certificado) Then
                                CLS_FileAccess.WriteTextFile(filename_cert, String.Format("-----BEGIN CERTIFICATE-----{0}{1}-----END CERTIFICATE-----", vbNewLine, Lines64(certificado)))

                                ' If the stored certificate fails validation, a fresh copy is
                                ' downloaded over the same file, and any cached
                                ' "<noCertificado>.cer" in TempPath is deleted.
                                If Not fh.ValidateCertificate(filename_cert) Then
                                    '// Leyenda la descargar y sobre escribir el archivo de certificado ya que es diferente
                                    certificado = GetBase64CertificateFromSAT(noCertificado)
                                    CLS_FileAccess.WriteTextFile(filename_cert, String.Format("-----BEGIN CERTIFICATE-----{0}{1}-----END CERTIFICATE-----", vbNewLine, Lines64(certificado)))

                                    If File.Exists(Path.Combine(TempPath, String.Format("{0}.cer", noCertificado))) Then
                                        File.Delete(Path.Combine(TempPath, String.Format("{0}.cer", noCertificado)))
                                    End If
                                End If
                            Else
                                Throw New Exception("El CFD especificado no contiene un certificado codificado.")
                            End If

                        End If
                        SetVerificationStatus(dr, 3, True, "")
                    Catch ex As Exception
                        archivoError = True
                        SetVerificationStatus(dr, 3, False, String.Format("Certificado: Certificado no Valido"))
                    End Try

                    '' FOLIOS --- FOLIOS --- FOLIOS --- FOLIOS --- FOLIOS --- FOLIOS --- FOLIOS --- FOLIOS --- FOLIOS --- FOLIOS --- FOLIOS --- FOLIOS --- FOLIOS --- FOLIOS ---
                    Try
                        If Not ValidadoXStatusEnSAT Then
                            ' Folio ranges are checked only for versions 2.0 and 2.2. An empty or
                            ' non-numeric folio makes the Integer conversion throw, and a
                            ' non-empty result string is treated as the failure reason.
                            If String.Compare(version, "2.0", True) = 0 OrElse String.Compare(version, "2.2", True) = 0 Then
                                Dim serieBAL As New CLS_SerieBAL

                                Dim FolioResult As String = serieBAL.FoliosAreValidForSAT(rfcEmisor, noAprobacion, anoAprobacion, serie, CType(folio, Integer))
                                If Not String.IsNullOrEmpty(FolioResult) Then
                                    Throw New Exception(FolioResult)
                                End If
                            End If
                        End If


                        SetVerificationStatus(dr, 4, True, "")
                    Catch ex As Exception
                        archivoError = True
                        SetVerificationStatus(dr, 4, False, String.Format("Folios: {0}", ex.Message))
                    End Try

                    '' SELLOS --- SELLOS --- SELLOS --- SELLOS --- SELLOS --- SELLOS --- SELLOS --- SELLOS --- SELLOS --- SELLOS --- SELLOS --- SELLOS --- SELLOS --- SELLOS ---
                    Try

                        If Not ValidadoXStatusEnSAT Then
                            '// Si la cadena original fue superada se da por hecho que el sello es valido
                            If OriginalStringSkipped Then
                                SetVerificationStatus(dr, 5, True, "")
                                GoTo OriginalSkipped
                                '// De lo contrario continuar con la validación normal
                            End If


                            If Not String.IsNullOrEmpty(sello) Then

                                '// Validar sello digital

                                Dim origString = ReadTextFile(Path.Combine(TempPath, String.Format("cadoriginal{0}.txt", FileUID)), System.Text.Encoding.GetEncoding("iso-8859-1"))
                                'Aqui sirve si valida en app
                                algoritmoUsadoEnSello = fh.ValidateData(filename_cert, origString, Lines64(sello))
                                If String.IsNullOrEmpty(algoritmoUsadoEnSello) Then algoritmoUsadoEnSello &= fh.ValidateData(filename_cert, ReplaceSpecialCharacters(origString), Lines64(sello))
                                If String.IsNullOrEmpty(algoritmoUsadoEnSello) Then algoritmoUsadoEnSello &= fh.ValidateData(filename_cert, ReplaceSpecialCharacters2(origString), Lines64(sello))

                                'Se indica como excepciones a estos RFC que siguen usando SHA1
                                If Not String.IsNullOrEmpty(algoritmoUsadoEnSello) AndAlso {"WAY8711019F1", "REP061116TW8", "GCU100628LI8", "FCM9807154D2", "PEXA900101AA1"}.Contains(rfcEmisor) Then
                                    If version = "3.3" OrElse version = "4.0" Then
                                        algoritmoUsadoEnSello = "SHA256"
                                    Else
                                        algoritmoUsadoEnSello = "SHA1"
                                    End If
                                End If

                                If String.IsNullOrEmpty(algoritmoUsadoEnSello) Then
                                    Throw New Exception("El sello digital no es válido.")
                                Else
                                    ' Versions 3.3 and 4.0 dated after their cutoff must report
                                    ' SHA256. Other versions dated after their earlier cutoff must
                                    ' report SHA1.
                                    If version = "3.3" OrElse version = "4.0" Then
                                        If fecha > #12/01/2017# AndAlso String.Compare(algoritmoUsadoEnSello.Trim, "SHA256", True) <> 0 Then
                                            Throw New Exception("El algoritmo de sellado para facturas a partir de 2017 debe ser SHA256.")
                                        End If
                                    Else
                                        If fecha > #01/01/2011# AndAlso String.Compare(algoritmoUsadoEnSello.Trim, "SHA1", True) <> 0 Then
                                            Throw New Exception("El algoritmo de sellado para facturas a partir de 2011 debe ser SHA1.")
                                        End If
                                    End If
                                End If

                            Else
                                Throw New Exception("El CFD especificado no tiene el atributo sello.")
                            End If
                        Else
                            ' With the SAT-status shortcut, no seal is checked and the algorithm
                            ' is inferred from the version alone.
                            algoritmoUsadoEnSello = If(version = "3.3" OrElse version = "4.0", "SHA256", "SHA1")
                        End If

                        SetVerificationStatus(dr, 5, True, "")
                    Catch ex As Exception
                        archivoError = True
                        SetVerificationStatus(dr, 5, False, String.Format("Sello Digital: {0}", ex.Message))
                    End Try

OriginalSkipped:
                    Try
                        ' Either version cutoff throws into the catch below as a stage 6
                        ' (Contenido) failure.
                        If fecha >= #7/1/2012# AndAlso (version = "3.0" Or version = "2.0") Then
                            Throw New Exception("Después del 01/07/2012 no puede utilizar versiones 2.0 o 3.0")
                        End If

                        'Actualiza estatus legal. http://dof.gob.mx/nota_detalle.php?codigo=5642304&fecha=17/03/2022
                        If fecha >= #4/1/2023# AndAlso (version <> "4.0") Then
                            Throw New Exception("Después del 31/03/2023 no puede utilizar versiones menores al 4.0")
                        End If

                        ' Basic content is read again, this time from the Addenda-free XML.
                        If Not ValidadoXStatusEnSAT Then ReadBasicContent(dr, LoadComprobante2(xmlAddenda, version))

                        'Validar Lista 69 y 69b
                        Dim ResLista69 As String = ""
                        Dim ResLista69B As String = ""
                        Dim DataSetRespuesta As New LORVAVEX.MINETRA.Satelites.Facturak.mx.com.facturak.www.Articulo69response
                        Dim ws As New mx.com.facturak.www.FacturakService
                        Dim Articulo69Bresult As New mx.com.facturak.www.Articulo69Bresponse
                        Dim TipoEnlista As String = ""

                        ' Both list services are queried by issuer RFC. If both match, TipoEnlista
                        ' keeps the 69B type.
                        DataSetRespuesta = ws.ValidateArticulo69Ex(rfcEmisor)
                        If Not DataSetRespuesta Is Nothing Then
                            If DataSetRespuesta.IsArticulo69 = True Then
                                ResLista69 = ResLista69 + IIf(ResLista69.Length = 0, "Lista 69: ", ",")
                                ResLista69 = ResLista69 & DataSetRespuesta.Tipo
                                TipoEnlista = DataSetRespuesta.Tipo
                            End If
                        End If

                        Articulo69Bresult = ws.ValidateArticulo69BEx(rfcEmisor)
                        If Not Articulo69Bresult Is Nothing Then
                            If Articulo69Bresult.IsArticulo69 = True Then
                                ResLista69B = ResLista69B + IIf(ResLista69B.Length = 0, "Lista 69B: ", ",")
                                ResLista69B = ResLista69B & Articulo69Bresult.Tipo
                                TipoEnlista = Articulo69Bresult.Tipo
                            End If
                        End If

                        ' Columns are added to the whole table when missing, so rows not yet
                        ' processed hold DBNull until their turn.
                        If Not dr.Table.Columns.Contains("BlackListSAT") Then
                            dr.Table.Columns.Add("BlackListSAT", GetType(Integer))
                        End If
                        If Not dr.Table.Columns.Contains("TypeBackList") Then
                            dr.Table.Columns.Add("TypeBackList", GetType(String))
                        End If

                        dr("TypeBackList") = TipoEnlista
                        dr("BlackListSAT") = 0

                        If Not String.IsNullOrEmpty(ResLista69) OrElse Not String.IsNullOrEmpty(ResLista69B) Then
                            dr("BlackListSAT") = 1
                            ' For example, a Lista 69 match of type T alone gives "...lista(s) del
                            ' SAT: Lista 69: T; ".
                            Throw New Exception("El RFC: " & rfcEmisor & " se encuentra en la(s) lista(s) del SAT: " & ResLista69 & "; " & ResLista69B)
                        End If


                        SetVerificationStatus(dr, 6, True, "")
                    Catch ex As Exception
                        ' A message starting "El RFC:" comes only from the blacklist check. It is
                        ' recorded as a passing stage with the message and does not set
                        ' archivoError, so blacklisted issuers can still finish as valid.
                        If ex.Message.StartsWith("El RFC:") Then
                            SetVerificationStatus(dr, 6, True, String.Format("Contenido: {0}", ex.Message))
                        Else
                            archivoError = True
                            SetVerificationStatus(dr, 6, False, String.Format("Contenido: {0}", ex.Message))
                        End If
                    End Try

                    '//Verificar que la fecha del timbrado exista si la versión es 3.3
                    Try
                        ' For payment (type P) receipts, TotalAmount is replaced by the payment
                        ' Monto. This happens after the SAT status query has already used the
                        ' original total.
                        If version = "3.3" Then
                            'CFDIs de tipo P debe considerar el Monto del campo Complemento.Pago.Monto en lugar del campo Comprobante.Total
                            If CType(LoadComprobante2(xmlAddenda, version), LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante).TipoDeComprobante = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.c_TipoDeComprobante.P Then
                                Dim documentoPago As CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago = fh.GetPago(dr("CFDXMLString").ToString.Trim())
                                dr("TotalAmount") = documentoPago.Monto
                            End If
                            ' A missing stamp date is recorded against stage 6, the same stage as
                            ' the content checks.
                            If String.IsNullOrEmpty(fh.GetAttributeFromNode(doc, "tfd:TimbreFiscalDigital", "FechaTimbrado")) Then
                                Throw New Exception("La Fecha de Timbrado está vacía.")
                            End If
                        ElseIf version = "4.0" Then
                            'CFDIs de tipo P debe considerar el Monto del campo Complemento.Pago.Monto en lugar del campo Comprobante.Total
                            If CType(LoadComprobante2(xmlAddenda, version), CFDlibSerializer.Entities.Cfd40.Comprobante).TipoDeComprobante = CFDlibSerializer.Entities.Cfd40.c_TipoDeComprobante.P Then
                                ' Version 4.0 reads the payment through GetPago20 and casts to the
                                ' Cfd40 Comprobante type, unlike the 3.3 branch above.
                                Dim documentoPago As CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago = fh.GetPago20(dr("CFDXMLString").ToString.Trim())
                                dr("TotalAmount") = documentoPago.Monto
                            End If
                            If String.IsNullOrEmpty(fh.GetAttributeFromNode(doc, "tfd:TimbreFiscalDigital", "FechaTimbrado")) Then
                                Throw New Exception("La Fecha de Timbrado está vacía.")
                            End If
                        End If
                    Catch ex As Exception
                        archivoError = True
                        SetVerificationStatus(dr, 6, False, String.Format("Contenido: {0}", ex.Message))
                    End Try

                    ' Runs for every row, including rows whose parsing failed, in which case
                    ' metodoPago is empty.
                    If Not dr.Table.Columns.Contains("PaymentMethod") Then
                        dr.Table.Columns.Add("PaymentMethod", GetType(String))
                    End If
                    dr("PaymentMethod") = metodoPago

                    Try
                        If version = "3.3" OrElse version = "4.0" Then

                            Dim CartaPorte_Info As CFDLib.Entities.Complementos.CLS_CartaPorte_Info = (New CFDLib.Bussines.Complementos.CLS_CartaPorte).GetCartaPorte(dr("CFDXMLString").ToString.Trim())

                            ' No Carta Porte info clears Complemento. Info that has neither the
                            ' 1.0 nor the 2.0 part leaves Complemento as it was.
                            If CartaPorte_Info Is Nothing Then
                                dr("Complemento") = String.Empty
                            Else
                                If CartaPorte_Info.CartaPorte10 IsNot Nothing OrElse CartaPorte_Info.CartaPorte20 IsNot Nothing Then
                                    dr("Complemento") = String.Format("CCP_v{0}", CartaPorte_Info.Version)
                                End If
                            End If

                            ' The complement stage never sets archivoError, so its failure does
                            ' not affect the final result.
                            SetVerificationStatus(dr, 9, True, dr("Complemento").ToString())
                        End If
                    Catch ex As Exception
                        SetVerificationStatus(dr, 9, False, String.Format("Complemento: {0}", ex.Message))
                    End Try

                    '// ELiminar archivos temporales
                    Try
                        ' Cleanup errors are ignored. The file named by the FileName column is
                        ' removed from TempPath whichever source the row came from.
                        If File.Exists(filename_cert) Then
                            File.Delete(filename_cert)
                        End If
                        If File.Exists(Path.Combine(TempPath, String.Format("cadena{0}.xslt", FileUID))) Then
                            File.Delete(Path.Combine(TempPath, String.Format("cadena{0}.xslt", FileUID)))
                        End If
                        If File.Exists(Path.Combine(TempPath, String.Format("{0}", dr("FileName")))) Then
                            File.Delete(Path.Combine(TempPath, String.Format("{0}", dr("FileName"))))
                        End If
                        If File.Exists(Path.Combine(TempPath, String.Format("cadoriginal{0}.txt", FileUID))) Then
                            File.Delete(Path.Combine(TempPath, String.Format("cadoriginal{0}.txt", FileUID)))
                        End If
                    Catch ex As Exception

                    End Try

                    ' A valid row reports the seal algorithm name as its final status message.
                    If archivoError = False Then
                        SetVerificationStatus(dr, 777, True, String.Format("{0}", algoritmoUsadoEnSello))
                    Else
                        SetVerificationStatus(dr, 777, False, "")
                    End If

                    ' Rounding keeps the percentage whole. Because the increments sum to 100, the
                    ' last row lands on 100.
                    If pos <= 100 Then
                        acumulado = acumulado + incrementos
                        pos = CInt(Math.Round(acumulado))
                    End If
                    ProgressTable.Rows(0)("Value") = pos

                Next

            End If

            ' Returns True once the loop completes. Individual row failures show only in the row
            ' statuses.
            Return True
        Catch ex As Exception
            Dim mensaje As String = String.Format("CLS_ImportCFDBALVilla.ValidateSATRequirements: {0}", ex.Message)
            Console.WriteLine(mensaje)
            Throw New Exception(mensaje)
        End Try


    End Function

End Class
End Namespace
