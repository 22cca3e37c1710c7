' Ends a CFD import session. Each row of ImportCFDXMLTable has its XML file, its PDF and its
' "_ACUSE" PDF moved into a processed, error or deleted folder under ProcessedDirectory. The
' folder and the new file name come from gGeneralConfig, CFDDirection and the license serial, and
' the row's CFDFileName is set to where the XML ended up. Both SaveAndFinishSesion and
' DeleteInvalid edit rows of the loaded table and then write them back with a single
' ImportCFDXMLDAO.Update call, so the table must already be filled. The remaining members are
' helpers for file copying, series creation, DAO lookups and reading XML text.
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.PROCNASA.GLOBAL

Imports System.IO
Imports System.Text
Imports System.Xml


Namespace BusinessLayer.Interfaces
Partial Public Class CLS_ImportCFDBAL

    ''' <summary>
    ''' Returns False without touching anything when the table is missing or empty, and True once
    ''' every row has been handled and saved. Each row's file names, ComprobanteInfo and target
    ''' folder are rebuilt inside the loop, so values from the previous row are always overwritten
    ''' before use.
    ''' </summary>
    Function SaveAndFinishSesion() As Boolean
        Dim SortBy As String
        Dim CurFileName As String = String.Empty
        Dim CurPdfFileName As String = String.Empty
        Dim ProcessedPdfFileName As String = String.Empty
        Dim ProcessedFileName As String = String.Empty
        Dim FileNewName As String = String.Empty
        Dim NewPdfFileName As String = String.Empty
        Dim TargetDirectory As String = String.Empty
        Dim MovedFileName As String = String.Empty

        Dim dts As New DataSet("DataSource")
        Dim ComprobanteInfo As CLS_ComprobanteInfo
        Dim bitbal As New CLS_Bitacora
        If ImportCFDXMLTable Is Nothing OrElse ImportCFDXMLTable.Rows.Count <= 0 Then
            Return False

        End If

        For Each row As DataRow In ImportCFDXMLTable.Rows

            ' The Try is per row, so an exception such as a missing XML file or a failed lookup
            ' sends only that row to the error handling and the loop carries on.
            Try
                row("IsActive") = False
                If Not (row.Table.Columns.Contains("IsActiveSAT")) Then
                    ' IsActiveSAT is added on the first row that needs it, so later rows see it
                    ' through row.Table. Being Integer, it stores False as 0.
                    row.Table.Columns.Add("IsActiveSAT", GetType(Integer))
                End If

                row("IsActiveSAT") = False


                'obtener el nombre original del archivo xml
                CurFileName = row("CfdFileName").ToString().Trim().ToLower()
                'sacar el nombre del archivo pdf
                CurPdfFileName = CurFileName.Replace(".xml", ".pdf")

                ProcessedPdfFileName = row("FileName").ToString.ToLower()
                ProcessedPdfFileName.Replace(".xml", ".pdf")

                Dim bal As New CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}

                ComprobanteInfo = New CLS_ComprobanteInfo()
                ' ReadTextFile throws when the XML is missing, which routes the row to the Catch
                ' block.
                ComprobanteInfo.CFDXML = ReadTextFile(CurFileName)

                Dim addendaBAL As New CLS_AddendaBAL()

                addendaBAL.RemoveAddendaNode(ComprobanteInfo)
                RemoveComplementosNode(ComprobanteInfo)

                ' The name variables below are filled from the stored comprobante found by UUID in
                ' eFact_ReceivedCFD, not from the XML text read above.
                ComprobanteInfo = bal.GetComprobante(row("UUID").ToString(), "eFact_ReceivedCFD")
                dts = bal.GetComprobanteDataSource(ComprobanteInfo)
                ' A blank result from the configured name format selects the fallback names below.
                ' Either way ".xml" is appended.
                FileNewName = bal.ReplaceVariables(dts, gGeneralConfig.FormatOutputName)

                If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "ZXQW-1000-K000-0000" Or PROCNASA.GLOBAL.CONFIG.LicenseSerial = "OHX8-8051-9DW9-0003" Then
                    ' For the two listed serials the fallback is RFC-SerieFolio-first five UUID
                    ' characters. With RFC "ABC", Serie "F", Folio "12" and a UUID starting
                    ' "1a2b3" this gives "ABC-F12-1a2b3.xml". A UUID shorter than five characters
                    ' throws.
                    FileNewName = String.Format("{0}.xml", IIf(FileNewName <> String.Empty, FileNewName, $"{row("EmisorRFC").ToString()}-{row("Serie").ToString()}{row("Folio").ToString()}-{row("UUID").ToString().Substring(0, 5)}"))
                Else

                    ' The other fallback gives "ABC_F12.xml" for the same values.
                    FileNewName = String.Format("{0}.xml", IIf(FileNewName <> String.Empty, FileNewName, $"{row("EmisorRFC").ToString()}_{row("Serie").ToString()}{row("Folio").ToString()}"))
                End If

                If gGeneralConfig.ConservaNombreOriginal = True Then
                    ' Overrides every name built above with the row's FileName, lowercased.
                    FileNewName = ProcessedPdfFileName
                End If

                ' The PDF takes the same base name as the XML, so both land next to each other in
                ' the target folder.
                NewPdfFileName = FileNewName.Replace(".xml", ".pdf")
                SortBy = row("EmisorRFC").ToString().Trim()
                ' The year and month of the invoice date, such as "yyyy03" for a March invoice,
                ' name the month folder. The branches below may shorten it to the year alone.
                Dim YearMonth As String = Format(row("InvoiceDate"), "yyyyMM")

                ' SortBy picks the sender subfolder. It defaults to the RFC set just above when
                ' the config is Nothing or matches no branch, and it is empty for both no-sort
                ' options.
                If Not gGeneralConfig Is Nothing AndAlso gGeneralConfig.ImportProcessSortBy = CLS_GeneralConfigInfo.eImportProcessSortBy.RFC Then
                    SortBy = row("EmisorRFC").ToString().Trim()
                ElseIf Not gGeneralConfig Is Nothing AndAlso gGeneralConfig.ImportProcessSortBy = CLS_GeneralConfigInfo.eImportProcessSortBy.RazonSocial Then
                    SortBy = row("EmisorRazonSocial").ToString().Trim()
                ElseIf Not gGeneralConfig Is Nothing AndAlso gGeneralConfig.ImportProcessSortBy = CLS_GeneralConfigInfo.eImportProcessSortBy.NoSort Then
                    SortBy = String.Empty
                ElseIf Not gGeneralConfig Is Nothing AndAlso gGeneralConfig.ImportProcessSortBy = CLS_GeneralConfigInfo.eImportProcessSortBy.NoSortNoMonth Then
                    SortBy = String.Empty
                    YearMonth = Format(row("InvoiceDate"), "yyyy")


                End If

                ' Rows flagged Imported go to the processed tree. Those with Imported False or
                ' IsValid False take the ElseIf, and all other rows are left as they are.
                If Not IsDBNull(row("Imported")) AndAlso CBool(row("Imported")) Then
                    If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "ZXQW-1000-K000-0000" Or PROCNASA.GLOBAL.CONFIG.LicenseSerial = "OHX8-8051-9DW9-0003" Then
                        ' The two listed serials use one folder per year under the direction, with
                        ' no sender or month level.
                        TargetDirectory = Path.Combine(ProcessedDirectory, $"{CFDDirection.ToString()}\{Format(row("InvoiceDate"), "yyyy")}")
                    Else

                        TargetDirectory = Path.Combine(ProcessedDirectory, CFDDirection.ToString())
                        ' The sender level is only used for received invoices. Path.Combine with
                        ' an empty string returns the first path unchanged, so other directions go
                        ' straight to the month folder, as in
                        ' ProcessedDirectory\FacturasRecibidas\ABC\yyyyMM versus
                        ' ProcessedDirectory\<direction>\yyyyMM.
                        TargetDirectory = Path.Combine(TargetDirectory, IIf(CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, SortBy, ""))
                        TargetDirectory = Path.Combine(TargetDirectory, YearMonth)
                    End If

                    ' A PDF is generated only when none exists yet, so a supplied PDF is kept. The
                    ' FTP copy goes to an FTP\SortBy folder beside it.
                    If gGeneralConfig.GenericPDF AndAlso Not File.Exists(CurPdfFileName) Then
                        GenericPDF(ComprobanteInfo, CFDDirection, CurPdfFileName)
                        If ActivarFTP Then
                            ' Copiar al folder FTP 
                            Dim FTPFolder As String = Path.Combine(Path.GetDirectoryName(CurPdfFileName), "FTP", SortBy)
                            If (File.Exists(CurPdfFileName)) Then
                                CopyFileToDirectory(CurPdfFileName.ToUpper(), FTPFolder)

                            End If
                        End If
                    End If


                    '--- PDF
                    MovedFileName = MoveToProcessedFolderEx(CurPdfFileName, NewPdfFileName, TargetDirectory)
                    '--- ACUSE
                    MovedFileName = MoveToProcessedFolderEx(CurPdfFileName.Replace(".pdf", "_ACUSE.pdf"), NewPdfFileName.Replace(".pdf", "_ACUSE.pdf"), TargetDirectory)
                    '--- XML
                    MovedFileName = MoveToProcessedFolderEx(CurFileName, FileNewName, TargetDirectory)

                    row("CFDFileName") = MovedFileName

                    '---- Error en la importacion
                ElseIf Not IsDBNull(row("Imported")) AndAlso Not CBool(row("Imported")) _
                   OrElse Not IsDBNull(row("IsValid")) AndAlso Not CBool(row("IsValid")) Then


                    ' A row rejected only because it was already saved is still filed as processed
                    ' rather than as an error. It uses the same folder rules as the Imported
                    ' branch.
                    If row("ResultMessage").ToString().Contains("Importación: El comprobante ya se ha guardado previamente") Then


                        '--- Ya existe
                        If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "ZXQW-1000-K000-0000" Or PROCNASA.GLOBAL.CONFIG.LicenseSerial = "OHX8-8051-9DW9-0003" Then
                            TargetDirectory = Path.Combine(ProcessedDirectory, $"{CFDDirection.ToString()}\{Format(row("InvoiceDate"), "yyyy")}")
                        Else

                            ' Like the imported branch, the month level follows NoSortNoMonth.
                            ' An empty SortBy leaves a doubled backslash in the path.
                            TargetDirectory = Path.Combine(ProcessedDirectory, $"{CFDDirection.ToString()}\{IIf(CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, SortBy, "")}\{YearMonth}")

                        End If
                        Dim PasoPor As String = "Error: guardado previamente"

                        ' Each move is preceded by a log entry, so the log shows which of the
                        ' three files was being moved if one of them fails.
                        bitbal.PushBitacora(99, 6, $"Intenta File#1 {PasoPor}")
                        MovedFileName = MoveToProcessedFolderEx(CurPdfFileName, NewPdfFileName, TargetDirectory)
                        bitbal.PushBitacora(99, 6, $"Intenta File#2 {PasoPor}")
                        MovedFileName = MoveToProcessedFolderEx(CurPdfFileName.Replace(".pdf", "_ACUSE.pdf"), NewPdfFileName.Replace(".pdf", "_ACUSE.pdf"), TargetDirectory)
                        bitbal.PushBitacora(99, 6, $"Intenta File#3 {PasoPor}")
                        MovedFileName = MoveToProcessedFolderEx(CurFileName, FileNewName, TargetDirectory)
                        row("CFDFileName") = MovedFileName


                    Else

                        '--- Error
                        If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "ZXQW-1000-K000-0000" Or PROCNASA.GLOBAL.CONFIG.LicenseSerial = "OHX8-8051-9DW9-0003" Then
                            bitbal.PushBitacora(99, 6, $"Cliente A: MoveToErrorFolder2")
                            ' For the two listed serials the error folder is split by invoice
                            ' year, and a DBNull date passes "0" in place of the date.
                            MoveToErrorFolder2(CurFileName, Format(IIf(IsDBNull(row("InvoiceDate")), "0", row("InvoiceDate")), "yyyy"))
                            MoveToErrorFolder2(CurPdfFileName, Format(IIf(IsDBNull(row("InvoiceDate")), "0", row("InvoiceDate")), "yyyy"))
                            MoveToErrorFolder2(CurPdfFileName.Replace(".pdf", "_ACUSE.pdf"), Format(IIf(IsDBNull(row("InvoiceDate")), "0", row("InvoiceDate")), "yyyy"))
                        Else

                            MoveToErrorFolder(CurFileName)
                            MoveToErrorFolder(CurPdfFileName)
                            MoveToErrorFolder(CurPdfFileName.Replace(".pdf", "_ACUSE.pdf"))
                        End If

                        ProcessedFileName = Path.Combine(ProcessedDirectory, $"{CFDDirection.ToString()}\Error\{CurFileName}")
                        ' CFDFileName stores the error folder plus the bare file name, even though
                        ' CurFileName is the full source path.
                        row("CFDFileName") = Path.Combine(ProcessedDirectory, $"{CFDDirection.ToString()}\Error\{Path.GetFileName(CurFileName)}")

                    End If

                End If


            Catch ex As Exception

                ' An exception for an already-saved row under the first listed serial is only
                ' logged, and its files stay where they are.
                If row("ResultMessage").ToString.Contains("Importación: El comprobante ya se ha guardado previamente") AndAlso PROCNASA.GLOBAL.CONFIG.LicenseSerial = "ZXQW-1000-K000-0000" Then
                    bitbal.PushBitacora(99, 6, $"no hacer nada nada")
                Else
                    '--- Error
                    If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "ZXQW-1000-K000-0000" Or PROCNASA.GLOBAL.CONFIG.LicenseSerial = "OHX8-8051-9DW9-0003" Then
                        bitbal.PushBitacora(99, 6, $"Cliente A: Catch: MoveToErrorFolder2")
                        MoveToErrorFolder2(CurFileName, Format(IIf(IsDBNull(row("InvoiceDate")), "0", row("InvoiceDate")), "yyyy"))
                        MoveToErrorFolder2(CurPdfFileName, Format(IIf(IsDBNull(row("InvoiceDate")), "0", row("InvoiceDate")), "yyyy"))
                        MoveToErrorFolder2(CurPdfFileName.Replace(".pdf", "_ACUSE.pdf"), Format(IIf(IsDBNull(row("InvoiceDate")), "0", row("InvoiceDate")), "yyyy"))
                    ElseIf Not String.IsNullOrWhiteSpace(row("IsActive").ToString) AndAlso CBool(row("IsActive")) = True Then
                    Else
                        ' An exception thrown by these moves inside the Catch is not handled, so
                        ' it leaves the method and the Update below does not run.
                        MoveToErrorFolder(CurFileName)
                        MoveToErrorFolder(CurPdfFileName)
                        MoveToErrorFolder(CurPdfFileName.Replace(".pdf", "_ACUSE.pdf"))
                    End If

                    row("CFDFileName") = Path.Combine(ProcessedDirectory, CFDDirection.ToString(), "Error", Path.GetFileName(CurFileName))
                    If Not String.IsNullOrWhiteSpace(row("IsActive").ToString) AndAlso CBool(row("IsActive")) = True Then
                        row("CFDFileName") = CurFileName
                    End If
                End If


            End Try


        Next

        ' All row changes made in the loop, including CFDFileName, IsActive and IsActiveSAT, are
        ' saved in this one call.
        ImportCFDXMLDAO.Update()


        Return True
    End Function
    ''' <summary>
    ''' Marks every row that failed import or any of the validation flags as deleted. Each such file
    ''' is moved to the delete folder, and the row records its path under the direction's Eliminados
    ''' folder.
    ''' </summary>
    Public Function DeleteInvalid() As Boolean

        If ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDXMLTable.Rows.Count > 0 Then

            ' Select returns an array, so rows can be edited while looping. Setting Imported to
            ' True does not remove a row from later matches while another flag stays False.
            For Each Row As DataRow In ImportCFDXMLTable.Select("Imported = False or CFDStruct = False or OriginalString = False or Certificate = False or Folios = False or DigitalSeal = False or BasicContent = False", "", DataViewRowState.CurrentRows)
                Row("Imported") = True
                ' NUM_DOC is made negative to mark the row deleted, so 15 becomes -15. A row with
                ' another False flag still matches on a later call, and its value stays
                ' negative. A DBNull NUM_DOC throws.
                Row("NUM_DOC") = -Math.Abs(Convert.ToInt32(Row("NUM_DOC")))
                MoveToDeleteFolder(Row("CFDFileName").ToString.Trim())
                Dim ProcdFileName As String = Path.Combine(ProcessedDirectory, $"{CFDDirection.ToString()}\Eliminados\{Row("FileName").ToString()}")
                Row("CFDFileName") = Path.Combine(ProcessedDirectory, $"{CFDDirection.ToString()}\Eliminados\{Row("FileName").ToString()}")
            Next
            ' Update runs only when the table has rows, after all matched rows have been changed.
            ImportCFDXMLDAO.Update()
        End If


    End Function
    Public Function InportComprobanteCBB(ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        Return Nothing
    End Function


    ''' <summary>
    ''' Passes the lookup for rows matching the UUID to the instance's DAO.
    ''' </summary>
    Public Function GetImportCFDtable(UUID As String) As DataTable
        Return ImportCFDXMLDAO.GetImportCFDtable(UUID)

    End Function

    ''' <summary>
    ''' Copia el archivo especificado a un directorio
    ''' </summary>
    ''' <param name="FileName"></param>
    ''' <param name="TargetDirectory"></param>
    ''' <remarks></remarks>
    Sub CopyFileToDirectory(ByVal FileName As String, TargetDirectory As String)
        ' Does nothing when there is no target folder or no source file, and creates the target
        ' folder when it is missing.
        Try
            If String.IsNullOrEmpty(TargetDirectory) = True OrElse File.Exists(FileName) = False Then Return
            Dim SourceFile As New FileInfo(FileName)
            If Directory.Exists(TargetDirectory) = False Then
                Directory.CreateDirectory(TargetDirectory)
            End If
            Dim NewFileName As String = Path.Combine(TargetDirectory, SourceFile.Name)

            ' The comparison ignores case, so a copy onto itself is skipped. Otherwise an existing
            ' file of the same name is deleted first, because File.Copy without overwrite throws
            ' on an existing target.
            If String.Compare(FileName, NewFileName, True) <> 0 Then
                If System.IO.File.Exists(NewFileName) Then
                    File.Delete(NewFileName)
                End If
                File.Copy(FileName, NewFileName)
            End If

        Catch ex As Exception
            Dim ErrorString As String = $"CLS_ImportCFDBAL.CopyFileToDirectory: {ex.Message}"
            Console.WriteLine(ErrorString)
            ' Rethrows as a plain Exception carrying only the message, so callers cannot catch by
            ' the original exception type.
            Throw New Exception(ErrorString)
        End Try
    End Sub

    ''' <summary>
    ''' Crea una serie con serie, comprobante 1=facturas con esa serie
    ''' </summary>
    ''' <param name="Serie"></param>
    ''' <param name="OmitirFactura"></param>
    ''' <remarks></remarks>
    Sub CreateNewSerieForCFDExt(Serie As String, OmitirFactura As Boolean, TimbraFactura As Boolean)

        ' Builds an active series of invoice type whose folios start at 1, with approval month and
        ' year taken from the current date. The series name is uppercased and TimbraFactura is
        ' stored as "S" or "N". The company RFC comes from the stored company record.
        Try


            Dim TipoComprobanteBal As New CLS_TipoComprobanteBAL
            Dim TipoComprobanteInfo As New CLS_TipoComprobanteInfo
            Dim SerieBal As New CLS_SerieBAL
            TipoComprobanteInfo = TipoComprobanteBal.GetTipoComprobante(TipoCFD.fac_FACTURAS)
            Dim newserie As New CLS_SerieInfo With {.Active = True,
                                                    .ApprovalNumber = Now.Month,
                                                    .ApprovalYear = Now.Year,
                                                    .FirstFolio = 1,
                                                    .IsRetencion = TipoComprobanteInfo.IsRetencion,
                                                    .NextFolio = 1,
                                                    .OmitirFactura = OmitirFactura,
                                                    .OperationType = TipoComprobanteInfo.Id,
                                                    .Rfc = New CLS_CompaniaBAL().GetCompaniaInfo.Rfc,
                                                    .SerialKey = "",
                                                    .Serie = UCase(Serie),
                                                    .TimbraFactura = IIf(TimbraFactura, "S", "N"),
                                                    .XmlFolios = ""}

            ' Only a save returning a positive value triggers the follow-up update. CFDVersion 4
            ' runs ActualizarBooksCFDI33 and 5 runs MigrateToCFDI40, each given a new, unshown
            ' Form, and other versions run neither.
            If SerieBal.Save(newserie) > 0 Then
                Dim GeneralConfig As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
                If GeneralConfig.CFDVersion = 4 Then
                    Dim CFDI As New Business.CLS_CFDIMaster()
                    CFDI.ActualizarBooksCFDI33(New System.Windows.Forms.Form)
                End If
                If GeneralConfig.CFDVersion = 5 Then
                    Dim CFDI40 As New Business.CLS_CFDIMaster40()
                    CFDI40.MigrateToCFDI40(New System.Windows.Forms.Form)
                End If

                ' The result is reported through a message box, so this method needs a UI thread.
                System.Windows.Forms.MessageBox.Show("La serie ha sido generada.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            Else
                System.Windows.Forms.MessageBox.Show("No Se ha generado la serie.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            Dim ErrorString As String = $"{Me.GetType().ToString()}.CreateNewSerieForREP: {ex.Message}"
            Console.WriteLine(ErrorString)
            Throw New Exception(ErrorString)
        End Try

    End Sub

    ''' <summary>
    ''' Both shared helpers pass straight through to the shared DAO methods of the same name.
    ''' </summary>
    Public Shared Function CreateImportCFDXMLTable() As Boolean
        Return CLS_ImportCFDXMLDAO.CreateImportCFDXMLTable()
    End Function

    Public Shared Function GetImportCFDXMLTableByUUID(uuid As String) As DataTable
        Return CLS_ImportCFDXMLDAO.GetImportCFDXMLTableByUUID(uuid)

    End Function

    ''' <summary>
    ''' Complemento is late bound and must expose a Complemento string property. A blank value
    ''' returns Nothing, and text that is not well-formed XML makes LoadXml throw to the caller.
    ''' </summary>
    Public Function BuildComplement(Complemento As Object)
        Dim Response = Nothing
        Dim Writer As StringWriter
        Dim XMLTextWriter As XmlTextWriter
        Dim TmpString As String = Complemento.ToString
        Try

            If (Complemento.Complemento).Trim() <> String.Empty Then
                Dim doc As New XmlDocument()
                doc.LoadXml((Complemento.Complemento).Trim())
                Dim root As XmlNode = doc.DocumentElement

                Dim fragment As XmlDocumentFragment = doc.CreateDocumentFragment()
                fragment.InnerXml = (Complemento.Complemento).Trim()
                ' The root is replaced by the same content parsed as a fragment, so the content
                ' appears once.
                doc.ReplaceChild(fragment, root)
                ' The document is written to a string rather than to a file, and that string is
                ' returned.
                Writer = New StringWriter()
                XMLTextWriter = New XmlTextWriter(Writer)
                doc.WriteTo(XMLTextWriter)
                Response = Writer.ToString()
            End If


        Catch ex As Exception

            Throw ex
        End Try

        Return Response
    End Function

    Public Shared Function ReadTextFile(FileName As String, Optional Encoding As System.Text.Encoding = Nothing) As String
        Try
            Dim Content As String
            Dim Position As Integer
            ' The file is read as UTF-8, code page 65001, whatever Encoding is passed.
            Using Reader As New StreamReader(FileName, System.Text.Encoding.GetEncoding(65001))
                Content = Reader.ReadToEnd()
            End Using

            ' Repeats until no double space remains, so any run of spaces, like five, shrinks to
            ' one.
            While Content.Contains("  ")
                Content = Content.Replace("  ", " ")
            End While

            Position = 0
            ' Position is set one character past the start of each NumeroPedimento value, 17
            ' characters after the match. Spaces then go at +2, +6 and +12, which are shifted by
            ' the earlier inserts, so a value 123456789012345 becomes 123 456 78901 2345. The next
            ' search starts from Position, so each occurrence is handled once and the loop ends.
            While Content.IndexOf("NumeroPedimento=""", Position) <> -1
                Position = Content.IndexOf("NumeroPedimento=""", Position) + 18
                Content = Content.Insert(Position + 2, " ")
                Content = Content.Insert(Position + 6, " ")
                Content = Content.Insert(Position + 12, " ")
            End While

            Return Content
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_FileAccess.ReadTextFile: {0}", ex.Message))
        End Try
    End Function

    Public Function GetXMLString(XMLPath As String) As String
        Try
            ' Returns the text of an existing file, and throws a wrapped exception for an empty
            ' path or a missing file.
            If Not String.IsNullOrEmpty(XMLPath) AndAlso File.Exists(XMLPath) Then
                Dim XMLString As String = ""
                If Not String.IsNullOrEmpty(XMLPath) AndAlso File.Exists(XMLPath) Then
                    Using Reader As New StreamReader(XMLPath)
                        XMLString = Reader.ReadToEnd()
                    End Using
                End If
                ' Each left-hand sequence is how the UTF-8 bytes of the right-hand character read
                ' when taken one byte per character. The first removes the byte-order mark read
                ' that way, so text that was wrongly decoded is put back.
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
            End If
            Throw New Exception("No se ha recibido una ruta correcta de archivo XML.")
        Catch ex As Exception
            Dim ErrorString As String = String.Format("CLS_Xml.GetXMLString: {0}", ex.Message)
            Console.WriteLine(ErrorString)
            Throw New Exception(ErrorString)
        End Try
    End Function
End Class
End Namespace
