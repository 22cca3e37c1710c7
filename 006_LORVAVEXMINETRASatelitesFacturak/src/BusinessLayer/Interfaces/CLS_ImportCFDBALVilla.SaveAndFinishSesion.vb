' Files each imported invoice row into the processed or error folders and saves the row changes.
' It also deletes invalid rows, copies files, creates a new invoice series, and reads and
' normalizes XML text. SaveAndFinishSesion walks ImportCFDXMLTable. For each row it reloads the
' voucher by UUID, builds an output name and a target folder, then moves the XML, PDF and _ACUSE
' PDF and writes the final XML path back to CFDFileName. Both SaveAndFinishSesion and
' DeleteInvalid need ImportCFDXMLTable to be filled first and end with a single
' ImportCFDXMLDAO.Update call that saves every row change. Folder layout and naming depend on
' gGeneralConfig and on whether the license serial matches either of two hard-coded values.
Imports CLS_GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer.Interfaces

    Partial Public Class CLS_ImportCFDBALVilla

#Region " Propiedades de CLS_ImportCFDBAL "

#End Region

#Region " Implementación del Patrón de Diseño Factory "

        ''' <summary>
        ''' Passes straight through to the shared DAO method and returns its result unchanged.
        ''' </summary>
        Public Shared Function CreateImportCFDXMLTable() As Boolean

            Return CLS_ImportCFDXMLDAO.CreateImportCFDXMLTable()

        End Function

        ''' <summary>
        ''' Returns the DAO's table for the given UUID with no filtering of its own.
        ''' </summary>
        Public Shared Function GetImportCFDXMLTableByUUID(ByVal uuid As String) As DataTable

            Return CLS_ImportCFDXMLDAO.GetImportCFDXMLTableByUUID(uuid)

        End Function

#End Region

#Region "Implementación del Patrón de Diseño Facade"

        ''' <summary>
        ''' Returns True only when the table has rows. If ImportCFDXMLTable is Nothing or empty, the
        ''' function falls through and returns the default False without calling Update.
        ''' </summary>
        Public Function SaveAndFinishSesion() As Boolean

            Dim XMLFile As String = String.Empty
            Dim PDFFile As String = String.Empty
            Dim PDFFileDB As String = String.Empty

            Dim RFC As String

            Dim TargetDirectory As String = String.Empty
            Dim NewFileName As String = String.Empty

            Dim NewFileNamePDF As String = String.Empty

            Dim MoveSuccess As String = String.Empty

            Dim ds As New DataSet("DataSource")
            Dim ComprobanteInfo As CLS_ComprobanteInfo
            Dim BitacoraBAL As New CLS_Bitacora

            ' Each row is handled inside its own Try, so a failure on one row sends that row's
            ' files to the error path and the loop moves on to the next row.
            If Not Me.ImportCFDXMLTable Is Nothing AndAlso Me.ImportCFDXMLTable.Rows.Count > 0 Then

                For Each Row As DataRow In Me.ImportCFDXMLTable.Rows

                    Try

                        ' Both flags are cleared before any file work. The Catch block later reads
                        ' IsActive to decide whether a row's files stay where they are.
                        Row("IsActive") = False

                        ' The column is added to the shared table only once, on the first row that
                        ' lacks it, and every later row then finds it already there.
                        If Not Row.Table.Columns.Contains("IsActiveSAT") Then
                            Row.Table.Columns.Add("IsActiveSAT", GetType(System.Int32))
                        End If

                        Row("IsActiveSAT") = False

                        ' The path is trimmed and lowercased, and the PDF and _ACUSE paths are
                        ' derived from it by text replacement. This only works when the XML path
                        ' contains ".xml".
                        XMLFile = Row("CfdFileName").ToString.Trim.ToLower
                        PDFFile = XMLFile.Replace(".xml", ".pdf")

                        ' FileName is lowercased but not trimmed. It is used as the output name
                        ' when ConservaNombreOriginal is set.
                        PDFFileDB = Row("FileName").ToString.ToLower


                        '===============================================================
                        'Aqui soluciona el XML para la posible corrección de prefijos
                        Dim ComprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}
                        ComprobanteInfo = New CLS_ComprobanteInfo
                        ComprobanteInfo.CFDXML = ReadTextFile(XMLFile)
                        Dim addendaBAL As New CLS_AddendaBAL
                        addendaBAL.RemoveAddendaNode(ComprobanteInfo)
                        RemoveComplementosNode(ComprobanteInfo)

                        ' This reload by UUID from eFact_ReceivedCFD replaces the object built
                        ' from the file above. The dataset and generic PDF below use the stored
                        ' voucher.
                        ComprobanteInfo = ComprobanteBAL.GetComprobante(Row("UUID").ToString, "eFact_ReceivedCFD")

                        ds = ComprobanteBAL.GetComprobanteDataSource(ComprobanteInfo)

                        'END
                        '===============================================================

                        NewFileName = ComprobanteBAL.ReplaceVariables(ds, gGeneralConfig.FormatOutputName)

                        ' IIf evaluates all of its arguments. Because of that, Substring(0, 5)
                        ' always runs, and a UUID shorter than five characters throws into the
                        ' Catch even when a formatted name exists.
                        If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "VILL-ACER-O000-0000" Or
                            PROCNASA.GLOBAL.CONFIG.LicenseSerial = "OHX8-8051-9DW9-0003" Then
                            ' With EmisorRFC "ABC", Serie "A", Folio "15" and a UUID starting
                            ' "1a2b3c", the fallback is "ABC-A15-1a2b3.xml". The other branch
                            ' below would give "ABC_A15.xml".
                            NewFileName = String.Format("{0}.xml", IIf(NewFileName <> String.Empty, NewFileName, String.Format("{0}-{1}{2}-{3}", Row("EmisorRFC").ToString, Row("Serie").ToString, Row("Folio").ToString, Row("UUID").ToString.Substring(0, 5))))
                        Else
                            NewFileName = String.Format("{0}.xml", IIf(NewFileName <> String.Empty, NewFileName, String.Format("{0}_{1}{2}", Row("EmisorRFC").ToString, Row("Serie").ToString, Row("Folio").ToString)))
                        End If

                        ' This overrides every name built above, including the ".xml" suffix. The
                        ' PDF name is then derived from the original file name.
                        If gGeneralConfig.ConservaNombreOriginal Then
                            NewFileName = PDFFileDB
                        End If

                        NewFileNamePDF = NewFileName.Replace(".xml", ".pdf")

                        ' RFC defaults to the issuer RFC and becomes the per-issuer subfolder
                        ' name. The sort setting below may replace it or blank it out.
                        RFC = Row("EmisorRFC").ToString.Trim

                        Dim YearMonth As String = Format(Row("InvoiceDate"), "yyyyMM")

                        If Not gGeneralConfig Is Nothing Then

                            ' The RazonSocial option uses the issuer's business name as the
                            ' folder. Both NoFiltrarPorCarpetas options blank the folder, and the
                            ' year-only option also shortens YearMonth to "yyyy".
                            If gGeneralConfig.ImportProcessSortBy = CLS_GeneralConfigInfo.eImportProcessSortBy.RFC Then

                                RFC = Row("EmisorRFC").ToString.Trim

                            ElseIf gGeneralConfig.ImportProcessSortBy = CLS_GeneralConfigInfo.eImportProcessSortBy.RazonSocial Then

                                RFC = Row("EmisorRazonSocial").ToString.Trim

                            ElseIf gGeneralConfig.ImportProcessSortBy = CLS_GeneralConfigInfo.eImportProcessSortBy.NoFiltrarPorCarpetas Then

                                RFC = String.Empty

                            ElseIf gGeneralConfig.ImportProcessSortBy = CLS_GeneralConfigInfo.eImportProcessSortBy.NoFiltrarPorCarpetasSoloPorAño Then

                                RFC = String.Empty
                                YearMonth = Format(Row("InvoiceDate"), "yyyy")

                            End If

                        End If

                        ' Only a non-null, true Imported value counts as a successful import. A
                        ' row with a null Imported and a null or true IsValid matches neither
                        ' branch, so its files are left in place.
                        If Not IsDBNull(Row("Imported")) AndAlso CType(Row("Imported"), Boolean) Then

                            If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "VILL-ACER-O000-0000" Or
                                PROCNASA.GLOBAL.CONFIG.LicenseSerial = "OHX8-8051-9DW9-0003" Then
                                ' For the two serials, the layout is
                                ' ProcessedDirectory\<direction>\<year>, and the RFC and sort
                                ' settings are ignored.
                                TargetDirectory = Path.Combine(Me.ProcessedDirectory, String.Format("{0}\{1}", Me.CFDDirection.ToString, Format(Row("InvoiceDate"), "yyyy")))
                            Else
                                TargetDirectory = Path.Combine(Me.ProcessedDirectory, Me.CFDDirection.ToString)
                                ' Path.Combine with an empty string leaves the path unchanged.
                                ' Issued invoices therefore skip the RFC level, giving for example
                                ' ProcessedDirectory\FacturasRecibidas\ABC\<yyyyMM> for received
                                ' invoices and ProcessedDirectory\<direction>\<yyyyMM> for issued
                                ' ones.
                                TargetDirectory = Path.Combine(TargetDirectory, IIf(Me.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, RFC, ""))
                                TargetDirectory = Path.Combine(TargetDirectory, YearMonth)
                            End If

                            ' A PDF is generated only when none exists, and only then is it
                            ' considered for the FTP copy.
                            If gGeneralConfig.GenericPDF Then
                                If Not File.Exists(PDFFile) Then
                                    Call Me.GenericPDF(ComprobanteInfo, Me.CFDDirection, PDFFile)

                                    ' The copy goes to an FTP\<RFC> subfolder next to the PDF. The
                                    ' file is copied, not moved, so the later move still finds the
                                    ' original.
                                    If ActivarFTP Then
                                        Dim directoryFTP = Path.Combine(Path.GetDirectoryName(PDFFile), "FTP", RFC)
                                        If File.Exists(PDFFile) Then
                                            CopyFileToDirectory(PDFFile.ToUpper(), directoryFTP)
                                        End If
                                    End If
                                End If
                            End If
                            ' The PDF moves run before the XML move, and each result overwrites
                            ' MoveSuccess, so only the XML move's result is stored in CFDFileName.
                            MoveSuccess = MoveToProcessedFolderEx(PDFFile, NewFileNamePDF, TargetDirectory)
                            MoveSuccess = MoveToProcessedFolderEx(PDFFile.Replace(".pdf", "_ACUSE.pdf"), NewFileNamePDF.Replace(".pdf", "_ACUSE.pdf"), TargetDirectory)
                            MoveSuccess = MoveToProcessedFolderEx(XMLFile, NewFileName, TargetDirectory)
                            Row("CFDFileName") = MoveSuccess

                        ElseIf (Not IsDBNull(Row("Imported")) AndAlso Not Row("Imported")) OrElse
                            (Not IsDBNull(Row("IsValid")) AndAlso Not Row("IsValid")) Then

                            ' A row rejected only because it was saved before is still filed into
                            ' the processed folders rather than the error folder, with each move
                            ' step logged.
                            If Row("ResultMessage").ToString.Contains("Importación: El comprobante ya se ha guardado previamente") Then

                                If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "VILL-ACER-O000-0000" Or
                                PROCNASA.GLOBAL.CONFIG.LicenseSerial = "OHX8-8051-9DW9-0003" Then
                                    TargetDirectory = Path.Combine(Me.ProcessedDirectory, String.Format("{0}\{1}", Me.CFDDirection.ToString, Format(Row("InvoiceDate"), "yyyy")))
                                Else
                                    TargetDirectory = Path.Combine(Me.ProcessedDirectory, String.Format("{0}\{1}\{2}", Me.CFDDirection.ToString, IIf(Me.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, RFC, ""), YearMonth))
                                End If

                                Dim strEstadoCF As String = "Error: guardado previamente"

                                BitacoraBAL.PushBitacora(99, CLS_BitacoraInfo.eType.Info, "Intenta File#1 " & strEstadoCF)
                                MoveSuccess = MoveToProcessedFolderEx(PDFFile, NewFileNamePDF, TargetDirectory)
                                BitacoraBAL.PushBitacora(99, CLS_BitacoraInfo.eType.Info, "Intenta File#2 " & strEstadoCF)

                                MoveSuccess = MoveToProcessedFolderEx(PDFFile.Replace(".pdf", "_ACUSE.pdf"), NewFileNamePDF.Replace(".pdf", "_ACUSE.pdf"), TargetDirectory)
                                BitacoraBAL.PushBitacora(99, CLS_BitacoraInfo.eType.Info, "Intenta File#3 " & strEstadoCF)

                                MoveSuccess = MoveToProcessedFolderEx(XMLFile, NewFileName, TargetDirectory)
                                Row("CFDFileName") = MoveSuccess

                            Else
                                ' The two serials file errors by invoice year through
                                ' MoveToErrorFolder2. If the invoice date is null, "0" is passed
                                ' in its place.
                                If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "VILL-ACER-O000-0000" Or
                                PROCNASA.GLOBAL.CONFIG.LicenseSerial = "OHX8-8051-9DW9-0003" Then
                                    BitacoraBAL.PushBitacora(99, CLS_BitacoraInfo.eType.Info, "VILLA: MoveToErrorFolder2")
                                    MoveToErrorFolder2(XMLFile, Format(IIf(IsDBNull(Row("InvoiceDate")), "0", Row("InvoiceDate")), "yyyy"))
                                    MoveToErrorFolder2(PDFFile, Format(IIf(IsDBNull(Row("InvoiceDate")), "0", Row("InvoiceDate")), "yyyy"))
                                    MoveToErrorFolder2(PDFFile.Replace(".pdf", "_ACUSE.pdf"), Format(IIf(IsDBNull(Row("InvoiceDate")), "0", Row("InvoiceDate")), "yyyy"))
                                Else
                                    MoveToErrorFolder(XMLFile)
                                    MoveToErrorFolder(PDFFile)
                                    MoveToErrorFolder(PDFFile.Replace(".pdf", "_ACUSE.pdf"))
                                End If

                                ' CFDFileName always records the path under <direction>\Error,
                                ' whichever error-move routine ran above.
                                Row("CFDFileName") = Path.Combine(Me.ProcessedDirectory, String.Format("{0}\Error\{1}", Me.CFDDirection.ToString, Path.GetFileName(XMLFile)))

                            End If

                        End If

                    Catch ex As Exception

                        ' When the duplicate message and the first serial coincide, the exception
                        ' is only logged. Files and CFDFileName are left as they were.
                        If Row("ResultMessage").ToString.Contains("Importación: El comprobante ya se ha guardado previamente") AndAlso
                            PROCNASA.GLOBAL.CONFIG.LicenseSerial = "VILL-ACER-O000-0000" Then
                            BitacoraBAL.PushBitacora(99, CLS_BitacoraInfo.eType.Info, "no hacer nada nada")
                        Else
                            If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "VILL-ACER-O000-0000" Or
                                PROCNASA.GLOBAL.CONFIG.LicenseSerial = "OHX8-8051-9DW9-0003" Then
                                BitacoraBAL.PushBitacora(99, CLS_BitacoraInfo.eType.Info, "VILLA: Catch: MoveToErrorFolder2")
                                MoveToErrorFolder2(XMLFile, Format(IIf(IsDBNull(Row("InvoiceDate")), "0", Row("InvoiceDate")), "yyyy"))
                                MoveToErrorFolder2(PDFFile, Format(IIf(IsDBNull(Row("InvoiceDate")), "0", Row("InvoiceDate")), "yyyy"))
                                MoveToErrorFolder2(PDFFile.Replace(".pdf", "_ACUSE.pdf"), Format(IIf(IsDBNull(Row("InvoiceDate")), "0", Row("InvoiceDate")), "yyyy"))
                            Else
                                ' A row whose IsActive is set and true keeps its files where they
                                ' are instead of going to the error folder.
                                If Not String.IsNullOrWhiteSpace(Row("IsActive").ToString) AndAlso CType(Row("IsActive"), Boolean) Then
                                    'En caso de estar duplicadoy tener el folio, no se mueve a carpeta de errores....
                                Else
                                    MoveToErrorFolder(XMLFile)
                                    MoveToErrorFolder(PDFFile)
                                    MoveToErrorFolder(PDFFile.Replace(".pdf", "_ACUSE.pdf"))
                                End If
                            End If
                            ' Same target as the non-exception error path. It is overwritten below
                            ' with the original XML path when IsActive is true, so the record
                            ' points at the file that was not moved.
                            Row("CFDFileName") = Path.Combine(Me.ProcessedDirectory, CFDDirection.ToString, "Error", Path.GetFileName(XMLFile))
                            If Not String.IsNullOrWhiteSpace(Row("IsActive").ToString) AndAlso CType(Row("IsActive"), Boolean) Then
                                Row("CFDFileName") = XMLFile
                            End If

                        End If

                    End Try

                Next

                ' One Update call saves every row change made in the loop, including rows that
                ' failed and rows given the added IsActiveSAT column.
                Me.ImportCFDXMLDAO.Update()

                Return True

            End If

        End Function

        ''' <summary>
        ''' The function never assigns a return value, so callers always receive False. It does
        ''' nothing when the table is Nothing or empty.
        ''' </summary>
        Public Function DeleteInvalid() As Boolean

            If Not Me.ImportCFDXMLTable Is Nothing AndAlso Me.ImportCFDXMLTable.Rows.Count > 0 Then

                ' This matches rows that failed any check. A row still failing another check is
                ' matched again on a later call, and its NUM_DOC stays negative.
                For Each Row As DataRow In Me.ImportCFDXMLTable.Select("Imported = False or CFDStruct = False or OriginalString = False or Certificate = False or Folios = False or DigitalSeal = False or BasicContent = False", "", DataViewRowState.CurrentRows)

                    ' Setting Imported to True keeps the row's Imported condition from matching
                    ' again, although its other failed checks can still match it.
                    Row("Imported") = True
                    ' Negating the absolute value makes the number non-positive no matter what
                    ' sign it had, for example 42 and -42 both become -42.
                    Row("NUM_DOC") = -Math.Abs(Convert.ToInt32(Row("NUM_DOC")))

                    ' The file named in CFDFileName is moved first, and then CFDFileName is
                    ' rewritten to ProcessedDirectory\<direction>\Eliminados\<FileName>.
                    Call MoveToDeleteFolder(Row("CFDFileName").ToString.Trim)

                    Row("CFDFileName") = Path.Combine(Me.ProcessedDirectory, String.Format("{0}\Eliminados\{1}", Me.CFDDirection.ToString, Row("FileName").ToString))

                Next

                Me.ImportCFDXMLDAO.Update()

            End If

        End Function

        Public Function InportComprobanteCBB(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        End Function

        ''' <summary>
        ''' Delegates to the instance DAO, unlike the shared factory methods above.
        ''' </summary>
        Public Function GetImportCFDtable(ByVal UUID As String) As DataTable

            Return Me.ImportCFDXMLDAO.GetImportCFDtable(UUID)

        End Function

        ''' <summary>
        ''' Copies, and never moves, the file into TargetDirectory under the same name, creating the
        ''' directory when needed.
        ''' </summary>
        Public Sub CopyFileToDirectory(ByVal FileName As String, ByVal TargetDirectory As String)

            Try
                ' An empty target or a missing source makes the call a silent no-op, so callers
                ' get no signal that nothing was copied.
                If Not String.IsNullOrEmpty(TargetDirectory) AndAlso File.Exists(FileName) Then

                    Dim SourceFile As New FileInfo(FileName)
                    Dim TargetFile As String

                    If Not Directory.Exists(TargetDirectory) Then
                        Directory.CreateDirectory(TargetDirectory)
                    End If

                    TargetFile = Path.Combine(TargetDirectory, SourceFile.Name)

                    ' The case-insensitive comparison skips the copy when source and target are
                    ' the same path. Without it, the delete below would remove the source itself.
                    If String.Compare(FileName, TargetFile, True) <> 0 Then

                        ' An existing target is deleted first because File.Copy without the
                        ' overwrite flag throws when the target exists.
                        If File.Exists(TargetFile) Then
                            File.Delete(TargetFile)
                        End If
                        File.Copy(FileName, TargetFile)

                    End If

                End If
            Catch ex As Exception
                ' Any failure is written to the console and rethrown as a new Exception carrying
                ' only the prefixed message text.
                Dim message As String = String.Format("CLS_ImportCFDBALVilla.CopyFileToDirectory: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try

        End Sub

        ''' <summary>
        ''' Builds, saves and announces a new series on the company RFC. After a successful save it
        ''' runs the book update or migration for the configured CFDI version.
        ''' </summary>
        Public Sub CreateNewSerieForCFDExt(ByVal Serie As String, ByVal OmitirFactura As Boolean, ByVal TimbraFactura As Boolean)
            Try

                Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo
                Dim SerieBAL As New CLS_SerieBAL
                Dim SerieInfo As CLS_SerieInfo
                Dim result As Integer

                ' The series takes its operation type and retention flag from comprobante type 1.
                TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(1)
                SerieInfo = New CLS_SerieInfo
                With SerieInfo
                    .Active = True
                    ' The approval number and year come from the current clock, and both folio
                    ' counters start at 1.
                    .ApprovalNumber = Now.Month
                    .ApprovalYear = Now.Year
                    .FirstFolio = 1
                    .IsRetencion = TipoComprobanteInfo.IsRetencion
                    .NextFolio = 1
                    .OmitirFactura = OmitirFactura
                    .OperationType = TipoComprobanteInfo.Id
                    .Rfc = New CLS_CompaniaBAL().GetCompaniaInfo.Rfc
                    .SerialKey = ""
                    .Serie = UCase(Serie)
                    ' The Boolean is stored as the text flag "S" or "N".
                    .TimbraFactura = If(TimbraFactura, "S", "N")
                    .XmlFolios = ""
                End With

                ' Only a result greater than zero counts as success. Zero or a negative result
                ' shows the failure message and skips the version-specific update.
                result = SerieBAL.Save(SerieInfo)

                If result > 0 Then

                    Dim GeneralConfigurationBAL As New CLS_GeneralConfigBAL
                    Dim GeneralConfigurationInfo As CLS_GeneralConfigInfo = GeneralConfigurationBAL.LoadGeneralConfiguracion()

                    ' The two version checks are independent, but a configuration holds one
                    ' version, so at most one of them runs. Each one receives a new, unshown Form.
                    If GeneralConfigurationInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        Dim ComprobanteBAL As New CLS_CFDIMaster
                        Call ComprobanteBAL.ActualizarBooksCFDI33(New System.Windows.Forms.Form)
                    End If

                    If GeneralConfigurationInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        Dim ComprobanteBAL As New CLS_CFDIMaster40
                        Call ComprobanteBAL.MigrateToCFDI40(New System.Windows.Forms.Form)
                    End If

                    MessageBox.Show("La serie ha sido generada.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Else
                    MessageBox.Show("No Se ha generado la serie.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                Dim message As String = String.Format("CLS_ImportCFDBALVilla.CreateNewSerieForREP: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Sub

#End Region 'Implementación del Patrón de Diseño Facade

        ''' <summary>
        ''' The argument is late-bound and must expose a string Complemento. An empty value returns
        ''' Nothing. The root is replaced by the same XML parsed as a fragment, so the content
        ''' appears once.
        ''' </summary>
        Public Function BuildComplement(ByVal Complemento) As Object

            Dim nueComplemento As Object = Nothing
            Dim strCadenaOriginal As String = Complemento.ToString
            Try
                If Complemento.Complemento.Trim <> String.Empty Then

                    Dim doc As New XmlDocument()
                    doc.LoadXml(Complemento.Complemento.Trim)

                    ' Obtenemos el nodo raíz de nuestro documento
                    Dim root As XmlNode = doc.DocumentElement
                    ' The fragment is parsed from the same trimmed text that was loaded as the
                    ' document, so the fragment holds a copy of the root.
                    Dim xfrag As XmlDocumentFragment = doc.CreateDocumentFragment()

                    xfrag.InnerXml = Complemento.Complemento.Trim
                    ' Swapping the root for the fragment re-inserts the same content in its place.
                    doc.ReplaceChild(xfrag, root)
                    Dim xmlTW As XmlTextWriter
                    Dim sw As New System.IO.StringWriter()
                    xmlTW = New XmlTextWriter(sw)
                    ' WriteTo serializes the whole document through the XmlTextWriter into the
                    ' StringWriter, and that text becomes the result.
                    doc.WriteTo(xmlTW)
                    nueComplemento = sw.ToString

                End If
            Catch ex As Exception
                Throw ex
            End Try

            Return nueComplemento

        End Function

        ''' <summary>
        ''' Returns the file text after two rewrites: runs of spaces are collapsed, and spaces are
        ''' inserted into each NumeroPedimento value. Read or rewrite errors are rethrown with the
        ''' "CLS_FileAccess.ReadTextFile:" prefix.
        ''' </summary>
        Public Shared Function ReadTextFile(ByVal FileName As String, Optional ByVal Encoding As System.Text.Encoding = Nothing) As String

            Try
                Dim Content As String
                Dim Index As Integer

                ' Always decodes with code page 65001 from Encoding.GetEncoding. The optional
                ' Encoding argument is not used.
                Using Reader As New StreamReader(FileName, System.Text.Encoding.GetEncoding(65001))
                    Content = Reader.ReadToEnd()
                End Using

                ' The replacement repeats until no double space remains, so a run of any length,
                ' such as four spaces, ends as one.
                Do While Content.Contains("  ")
                    Content = Content.Replace("  ", " ")
                Loop

                Index = 0
                ' Each search restarts from Index, which already points inside the last matched
                ' value, so the same attribute is never matched twice.
                Do While Content.IndexOf("NumeroPedimento=""", Index) <> -1
                    Index = Content.IndexOf("NumeroPedimento=""", Index) + 18
                    ' The insert positions are counted after each earlier insert has shifted the
                    ' text. With Index one past the value's first character, a value
                    ' "123456789012345" becomes "123 456 78901 2345".
                    Content = Content.Insert(Index + 2, " ")
                    Content = Content.Insert(Index + 6, " ")
                    Content = Content.Insert(Index + 12, " ")
                Loop

                Return Content

            Catch ex As Exception
                Throw New Exception(String.Format("CLS_FileAccess.ReadTextFile: {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Reads the file with the reader's default decoding, then applies the fixed replacements
        ''' below. A missing or empty path raises an error.
        ''' </summary>
        Public Function GetXMLString(ByVal XMLPath As String) As String

            Try
                If Not String.IsNullOrEmpty(XMLPath) AndAlso File.Exists(XMLPath) Then

                    Dim XMLString As String = ""

                    If Not String.IsNullOrEmpty(XMLPath) AndAlso File.Exists(XMLPath) Then
                        Using Reader As New StreamReader(XMLPath)
                            XMLString = Reader.ReadToEnd()
                        End Using
                    End If

                    ' These replacements run in sequence on the whole text. Each swaps one fixed
                    ' multi-character sequence for the single character written beside it, or
                    ' removes it.
                    XMLString = XMLString.Replace("ï»¿", "")
                    XMLString = XMLString.Replace("Â" & ChrW(&H81), "")
                    XMLString = XMLString.Replace("Ã±", "ñ")
                    XMLString = XMLString.Replace("Âº", "º")
                    XMLString = XMLString.Replace("Ã" & ChrW(&H81), "Á")
                    XMLString = XMLString.Replace("Ã" & ChrW(&H89), "É")
                    XMLString = XMLString.Replace("Ã" & ChrW(&H8D), "Í")
                    XMLString = XMLString.Replace("Ã" & ChrW(&H93), "Ó")
                    XMLString = XMLString.Replace("Ã" & ChrW(&H94), "Ô")
                    XMLString = XMLString.Replace("Ã" & ChrW(&H9A), "Ú")
                    XMLString = XMLString.Replace("Ã¡", "á")
                    XMLString = XMLString.Replace("Ã©", "é")
                    XMLString = XMLString.Replace("Ã¨", "è")
                    XMLString = XMLString.Replace("Ã" & ChrW(&HAD), "í")
                    XMLString = XMLString.Replace("Ã³", "ó")
                    XMLString = XMLString.Replace("Ãº", "ú")
                    XMLString = XMLString.Replace("Ã" & ChrW(&H91), "Ñ")
                    XMLString = XMLString.Replace("Ã" & ChrW(&H9C), "Ü")
                    XMLString = XMLString.Replace("Ã¼", "ü")
                    XMLString = XMLString.Replace("â?º", "›")

                    Return XMLString

                Else
                    ' This exception is raised inside the Try, so the Catch below wraps it again
                    ' with the "CLS_Xml.GetXMLString:" prefix.
                    Throw New Exception("No se ha recibido una ruta correcta de archivo XML.")
                End If

            Catch ex As Exception
                ' Any failure is written to the console and rethrown as a new Exception that
                ' carries only this prefixed message.
                Dim message As String = String.Format("CLS_Xml.GetXMLString: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try

        End Function

    End Class

End Namespace
