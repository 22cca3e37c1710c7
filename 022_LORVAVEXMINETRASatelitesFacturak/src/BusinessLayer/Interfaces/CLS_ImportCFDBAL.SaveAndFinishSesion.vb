' Finishes an import session over the rows of ImportCFDXMLTable: each row's XML, PDF and
' acknowledgement ("_ACUSE") PDF are moved into a processed, error or deleted folder. The
' processed folder's layout depends on the license serial and the sort-by setting. The row's
' CFDFileName is rewritten to the new path, and one ImportCFDXMLDAO.Update persists every row
' change at the end. SaveAndFinishSesion and DeleteInvalid both build their paths from
' ProcessedDirectory and CFDDirection. The other members are helpers for file copying, series
' creation with a follow-up book migration, XML text reading and clean-up, and thin calls into
' CLS_ImportCFDXMLDAO.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports CFDLIb
Imports MinetraLogic.eFacturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Parameter
Imports LORVAVEX.PROCNASA.PDF
Imports System.Xml.XPath
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports System.Windows.Forms


Namespace BusinessLayer.Interfaces
Partial Public Class CLS_ImportCFDBAL
#Region "Properties"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns True after processing when the table has rows. Otherwise no Return is reached and
    ''' the Boolean result is the default False. Each row gets its own Try, so one failing row is
    ''' handled in the Catch and the loop goes on to the next.
    ''' </summary>
    Public Function SaveAndFinishSesion() As Boolean
        Dim _FileName As String
        Dim strSourceXMLFile As String = String.Empty
        Dim strSourcePDFFile As String = String.Empty
        Dim strFileName As String = String.Empty

        Dim strXMLFile As String = String.Empty
        Dim strPDFFile As String = String.Empty

        Dim strNewCFDFileName As String = String.Empty
        Dim strTargetDirectory As String = String.Empty
        Dim strNewFileName As String = String.Empty
        Dim strNewCFDFile As String = String.Empty

        Dim oDb As New DataSet("DataSource")
        Dim oComprobanteBAL As CLS_ComprobanteBAL
        Dim oComprobanteInfo As CLS_ComprobanteInfo
        Dim oAddadumBAL As CLS_AddendaBAL
        Dim oBitacora As New CLS_Bitacora
        If ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDXMLTable.Rows.Count > 0 Then


            For Each dr As DataRow In ImportCFDXMLTable.Rows
                Try
                    dr("IsActive") = False
                    ' The IsActiveSAT column is added to the shared table the first time it is
                    ' missing, so later rows find it and skip the Add.
                    If Not dr.Table.Columns.Contains("IsActiveSAT") Then
                        dr.Table.Columns.Add("IsActiveSAT", GetType(Integer))
                    End If

                    dr("IsActiveSAT") = False

                    ' The source path is lowercased before ".xml" is replaced, so an upper-case
                    ' ".XML" extension still yields the matching ".pdf" path.
                    strSourceXMLFile = dr("CfdFileName").ToString.Trim.ToLower
                    strSourcePDFFile = strSourceXMLFile.Replace(".xml", ".pdf")

                    strFileName = dr("FileName").ToString.ToLower
                    strXMLFile = strFileName
                    strPDFFile = strFileName.Replace(".xml", ".pdf")

                    oComprobanteBAL = New CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}
                    oComprobanteInfo = New CLS_ComprobanteInfo
                    oComprobanteInfo.CFDXML = ReadTextFile(strSourceXMLFile)
                    oAddadumBAL = New CLS_AddendaBAL
                    oAddadumBAL.RemoveAddendaNode(oComprobanteInfo)
                    RemoveComplementosNode(oComprobanteInfo)
                    ' The info object used afterwards for naming and PDF generation is the stored
                    ' record looked up by the row's UUID in "eFact_ReceivedCFD".
                    oComprobanteInfo = oComprobanteBAL.GetComprobante(dr("UUID").ToString, "eFact_ReceivedCFD")

                    oDb = oComprobanteBAL.GetComprobanteDataSource(oComprobanteInfo)

                    ' The configured output-name format is filled from the comprobante data set.
                    ' An empty result falls back to a name built from the row's columns.
                    strNewCFDFileName = oComprobanteBAL.ReplaceVariables(oDb, gGeneralConfig.FormatOutputName)
                    ' For these two license serials the fallback is RFC-SerieFolio-first five UUID
                    ' characters. For example, RFC "AAA010101AAA", Serie "A", Folio "12" and a
                    ' UUID starting "ABCDE" give "AAA010101AAA-A12-ABCDE.xml". IIf evaluates both
                    ' branches, so a UUID shorter than five characters throws here even when the
                    ' format produced a name.
                    If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "CLNT-0001-0000-0000" Or PROCNASA.GLOBAL.CONFIG.LicenseSerial = "CLNT-0002-0000-0000" Then
                        strNewCFDFileName = $"{IIf(strNewCFDFileName <> String.Empty, strNewCFDFileName, $"{dr("EmisorRFC").ToString}-{dr("Serie").ToString}{dr("Folio").ToString}-{dr("UUID").ToString.Substring(0, 5)}")}.xml"
                    Else
                        ' For other serials the fallback is RFC_SerieFolio, so the same data gives
                        ' "AAA010101AAA_A12.xml".
                        strNewCFDFileName = $"{IIf(strNewCFDFileName <> String.Empty, strNewCFDFileName, $"{dr("EmisorRFC").ToString}_{dr("Serie").ToString}{dr("Folio").ToString}")}.xml"
                    End If

                    ' Keeping the original name overrides both the format and the fallback. The
                    ' lowercased FileName column is used as-is.
                    If gGeneralConfig.ConservaNombreOriginal Then
                        strNewCFDFileName = strFileName
                    End If

                    ' The PDF target name is always derived from the XML target name, so both
                    ' files end up with the same base name.
                    strNewFileName = strNewCFDFileName.Replace(".xml", ".pdf")

                    _FileName = dr("EmisorRFC").ToString().Trim()

                    ' "yyyyMM" gives six digits, the year followed by the two-digit month. Sort
                    ' option 3 below cuts this to the four-digit year.
                    Dim _InvoiceDate As String = Format(dr("InvoiceDate"), "yyyyMM")


                    ' ImportProcessSortBy picks the sub-folder under the direction folder: 0 uses
                    ' the RFC, 1 uses the business name, and 2 and 3 use none. Any other value
                    ' keeps the RFC set just above.
                    If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.ImportProcessSortBy = 0 Then
                        _FileName = dr("EmisorRFC").ToString().Trim()
                    ElseIf gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.ImportProcessSortBy = 1 Then
                        _FileName = dr("EmisorRazonSocial").ToString().Trim()
                    ElseIf gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.ImportProcessSortBy = 2 Then
                        _FileName = String.Empty

                        ' Se agrega opción para ordenar los archivos por año  en FacturaE4 05/05/2023
                    ElseIf gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.ImportProcessSortBy = 3 Then
                        _FileName = String.Empty
                        _InvoiceDate = Format(dr("InvoiceDate"), "yyyy")

                    End If

                    If Not IsDBNull(dr("Imported")) AndAlso dr("Imported") Then
                        If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "CLNT-0001-0000-0000" Or PROCNASA.GLOBAL.CONFIG.LicenseSerial = "CLNT-0002-0000-0000" Then
                            ' These two serials file by direction and invoice year only, ignoring
                            ' the sort setting.
                            strTargetDirectory = Path.Combine(ProcessedDirectory, $"{CFDDirection.ToString}\{Format(dr("InvoiceDate"), "yyyy")}")
                        Else

                            strTargetDirectory = Path.Combine(ProcessedDirectory, CFDDirection.ToString)
                            ' Path.Combine with an empty second part returns the first path
                            ' unchanged, so only received invoices get the RFC or name level. For
                            ' example, received with sort 0 gives
                            ' ProcessedDirectory\FacturasRecibidas\<RFC>\<yyyyMM>.
                            strTargetDirectory = Path.Combine(strTargetDirectory, IIf(CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, _FileName, ""))
                            strTargetDirectory = Path.Combine(strTargetDirectory, _InvoiceDate)
                        End If

                        ' A generic PDF is generated only when no source PDF exists. The FTP copy
                        ' then goes to an "FTP\<_FileName>" folder beside the source PDF.
                        If gGeneralConfig.GenericPDF Then
                            If Not File.Exists(strSourcePDFFile) Then
                                GenericPDF(oComprobanteInfo, CFDDirection, strSourcePDFFile)
                                If ActivarFTP Then
                                    Dim targetPathFTP = Path.Combine(Path.GetDirectoryName(strSourcePDFFile), "FTP", _FileName)
                                    If File.Exists(strSourcePDFFile) Then
                                        CopyFileToDirectory(strSourcePDFFile.ToUpper, targetPathFTP)
                                    End If
                                End If
                            End If
                        End If

                        ' The PDF, the acknowledgement PDF and the XML are moved in that order.
                        ' Each call overwrites strNewCFDFile, so the value stored in CFDFileName
                        ' is the XML's new path only because the XML is moved last.
                        strNewCFDFile = MoveToProcessedFolderEx(strSourcePDFFile, strNewFileName, strTargetDirectory)
                        strNewCFDFile = MoveToProcessedFolderEx(strSourcePDFFile.Replace(".pdf", "_ACUSE.pdf"), strNewFileName.Replace(".pdf", "_ACUSE.pdf"), strTargetDirectory)
                        strNewCFDFile = MoveToProcessedFolderEx(strSourceXMLFile, strNewCFDFileName, strTargetDirectory)
                        dr("CFDFileName") = strNewCFDFile
                    Else
                        ' AndAlso binds tighter than OrElse, so this reads as "Imported is False"
                        ' or "IsValid is False". A row whose Imported is null and whose IsValid is
                        ' null or True matches neither branch, and its files stay where they are.
                        If Not IsDBNull(dr("Imported")) AndAlso Not dr("Imported") OrElse Not IsDBNull(dr("IsValid")) AndAlso Not dr("IsValid") Then
                            ' A duplicate is filed as processed, not as an error, in the same
                            ' year or year-month folder as an imported row.
                            If dr("ResultMessage").ToString.Contains("Importación: El comprobante ya se ha guardado previamente") Then

                                ' The folder is built the same way as for an imported row, so a
                                ' duplicate lands beside the copy that was saved earlier.
                                If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "CLNT-0001-0000-0000" Or PROCNASA.GLOBAL.CONFIG.LicenseSerial = "CLNT-0002-0000-0000" Then
                                    strTargetDirectory = Path.Combine(ProcessedDirectory, $"{CFDDirection.ToString}\{Format(dr("InvoiceDate"), "yyyy")}")
                                Else
                                    strTargetDirectory = Path.Combine(ProcessedDirectory, $"{CFDDirection.ToString}\{IIf(CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, _FileName, "")}\{_InvoiceDate}")
                                End If

                                ' A log entry is pushed before each of the three moves, so the log
                                ' shows how far the sequence got if a move throws.
                                Dim Msgerror As String = "Error: guardado previamente"
                                oBitacora.PushBitacora(G_SESSION.CLS_Bitacora.ePrograms.eImportador, CLS_BitacoraInfo.eType.eCommand, "Intenta File#1 " & Msgerror)
                                strNewCFDFile = MoveToProcessedFolderEx(strSourcePDFFile, strNewFileName, strTargetDirectory)
                                oBitacora.PushBitacora(G_SESSION.CLS_Bitacora.ePrograms.eImportador, CLS_BitacoraInfo.eType.eCommand, "Intenta File#2 " & Msgerror)
                                strNewCFDFile = MoveToProcessedFolderEx(strSourcePDFFile.Replace(".pdf", "_ACUSE.pdf"), strNewFileName.Replace(".pdf", "_ACUSE.pdf"), strTargetDirectory)
                                oBitacora.PushBitacora(G_SESSION.CLS_Bitacora.ePrograms.eImportador, CLS_BitacoraInfo.eType.eCommand, "Intenta File#3 " & Msgerror)
                                strNewCFDFile = MoveToProcessedFolderEx(strSourceXMLFile, strNewCFDFileName, strTargetDirectory)
                                dr("CFDFileName") = strNewCFDFile
                            Else
                                If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "CLNT-0001-0000-0000" Or PROCNASA.GLOBAL.CONFIG.LicenseSerial = "CLNT-0002-0000-0000" Then
                                    oBitacora.PushBitacora(G_SESSION.CLS_Bitacora.ePrograms.eImportador, CLS_BitacoraInfo.eType.eCommand, "CLIENTE: MoveToErrorFolder2")
                                    ' A null invoice date passes "0" to Format instead of a date.
                                    ' Each of the three files gets the same year argument.
                                    MoveToErrorFolder2(strSourceXMLFile, Format(IIf(IsDBNull(dr("InvoiceDate")), "0", dr("InvoiceDate")), "yyyy"))
                                    MoveToErrorFolder2(strSourcePDFFile, Format(IIf(IsDBNull(dr("InvoiceDate")), "0", dr("InvoiceDate")), "yyyy"))
                                    MoveToErrorFolder2(strSourcePDFFile.Replace(".pdf", "_ACUSE.pdf"), Format(IIf(IsDBNull(dr("InvoiceDate")), "0", dr("InvoiceDate")), "yyyy"))
                                Else
                                    MoveToErrorFolder(strSourceXMLFile)
                                    MoveToErrorFolder(strSourcePDFFile)
                                    MoveToErrorFolder(strSourcePDFFile.Replace(".pdf", "_ACUSE.pdf"))
                                End If

                                Dim errorFolder = Path.Combine(ProcessedDirectory, $"{CFDDirection.ToString}\Error\{strSourceXMLFile}")
                                ' Only the file name of the source is kept, placed under
                                ' ProcessedDirectory\<direction>\Error.
                                dr("CFDFileName") = Path.Combine(ProcessedDirectory, $"{CFDDirection.ToString}\Error\{Path.GetFileName(strSourceXMLFile)}")
                            End If
                        End If
                    End If

                Catch ex As Exception
                    ' Under the first serial only, a failure on a row already marked as previously
                    ' saved is logged, and its files and CFDFileName are left unchanged.
                    If dr("ResultMessage").ToString.Contains("Importación: El comprobante ya se ha guardado previamente") AndAlso PROCNASA.GLOBAL.CONFIG.LicenseSerial = "CLNT-0001-0000-0000" Then
                        oBitacora.PushBitacora(G_SESSION.CLS_Bitacora.ePrograms.eImportador, CLS_BitacoraInfo.eType.eCommand, "no hacer nada nada")
                    Else
                        If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "CLNT-0001-0000-0000" Or PROCNASA.GLOBAL.CONFIG.LicenseSerial = "CLNT-0002-0000-0000" Then
                            oBitacora.PushBitacora(G_SESSION.CLS_Bitacora.ePrograms.eImportador, CLS_BitacoraInfo.eType.eCommand, "CLIENTE: Catch: MoveToErrorFolder2")

                            MoveToErrorFolder2(strSourceXMLFile, Format(IIf(IsDBNull(dr("InvoiceDate")), "0", dr("InvoiceDate")), "yyyy"))
                            MoveToErrorFolder2(strSourcePDFFile, Format(IIf(IsDBNull(dr("InvoiceDate")), "0", dr("InvoiceDate")), "yyyy"))
                            MoveToErrorFolder2(strSourcePDFFile.Replace(".pdf", "_ACUSE.pdf"), Format(IIf(IsDBNull(dr("InvoiceDate")), "0", dr("InvoiceDate")), "yyyy"))
                        Else


                            ' Files move to the error folder unless IsActive is non-blank and
                            ' True. IsActive is set False at the top of the Try, so the move is
                            ' skipped only if that assignment did not take place.
                            If Not (Not String.IsNullOrWhiteSpace(dr("IsActive").ToString) AndAlso dr("IsActive")) Then
                                MoveToErrorFolder(strSourceXMLFile)
                                MoveToErrorFolder(strSourcePDFFile)
                                MoveToErrorFolder(strSourcePDFFile.Replace(".pdf", "_ACUSE.pdf"))
                            End If
                        End If
                        ' An active row keeps its source path in CFDFileName; every other failed
                        ' row points at the Error folder.
                        dr("CFDFileName") = Path.Combine(ProcessedDirectory, CFDDirection.ToString, "Error", Path.GetFileName(strSourceXMLFile))
                        If Not String.IsNullOrWhiteSpace(dr("IsActive").ToString) AndAlso dr("IsActive") Then
                            dr("CFDFileName") = strSourceXMLFile
                        End If
                    End If
                End Try
            Next
            ' Every row change in the loop, including the added IsActiveSAT column, is written in
            ' this single call after the loop.
            ImportCFDXMLDAO.Update()
            Return True
        End If
    End Function

    ''' <summary>
    ''' Marks every failed row as handled, moves its file to the deleted folder and persists all
    ''' rows in one Update.
    ''' </summary>
    Public Function DeleteInvalid() As Boolean
        Dim strFileName As String

        If ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDXMLTable.Rows.Count > 0 Then

            ' A row is selected when any check column is False. DataTable.Select does not match
            ' null values in a comparison, so a row whose check columns are all null or True is
            ' left alone.
            Dim drInvalid() As DataRow = ImportCFDXMLTable.Select("Imported = False or CFDStruct = False or OriginalString = False or Certificate = False or Folios = False or DigitalSeal = False or BasicContent = False", "", DataViewRowState.CurrentRows)
            For Each dr As DataRow In drInvalid
                dr("Imported") = True
                ' 125 becomes -125, and selecting the same row again keeps it negative.
                dr("NUM_DOC") = -Math.Abs(Convert.ToInt32(dr("NUM_DOC")))
                ' The file is moved using the stored CFDFileName path, but the recorded new path
                ' is built from the FileName column under "Eliminados".
                MoveToDeleteFolder(dr("CFDFileName").ToString().Trim())
                strFileName = Path.Combine(ProcessedDirectory, $"{CFDDirection.ToString}\Eliminados\{dr("FileName").ToString()}")
                dr("CFDFileName") = Path.Combine(ProcessedDirectory, $"{CFDDirection.ToString}\Eliminados\{dr("FileName").ToString()}")
            Next
            ImportCFDXMLDAO.Update()

        End If
    End Function

    Public Function InportComprobanteCBB(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try


        Catch ex As Exception
            Dim errMessage As String = String.Format("CLS_ImportCFDBAL.InportComprobanteCBB: {0}", ex.Message)

            Throw New Exception(errMessage)
        End Try
    End Function

    Function GetImportCFDtable(UUID As String) As DataTable
        Return ImportCFDXMLDAO.GetImportCFDtable(UUID)
    End Function

    ''' <summary>
    ''' Copies a file into a folder, creating the folder if needed. An empty folder or a missing
    ''' source file makes the call do nothing.
    ''' </summary>
    Sub CopyFileToDirectory(ByVal FileName As String, ByVal TargetDirectory As String)
        Try
            If Not String.IsNullOrEmpty(TargetDirectory) AndAlso System.IO.File.Exists(FileName) Then
                Dim TargetFile As System.IO.FileInfo = New System.IO.FileInfo(FileName)
                If Not System.IO.Directory.Exists(TargetDirectory) Then
                    System.IO.Directory.CreateDirectory(TargetDirectory)
                End If
                Dim ToFileName As String = System.IO.Path.Combine(TargetDirectory, TargetFile.Name)
                ' The case-insensitive comparison stops a copy onto itself, which would otherwise
                ' delete the source on the next line. For example, "C:\in\A.PDF" into "C:\in" does
                ' nothing.
                If String.Compare(FileName, ToFileName, True) <> 0 Then
                    If System.IO.File.Exists(ToFileName) Then
                        ' File.Copy without the overwrite flag throws when the target exists, so
                        ' any existing copy is deleted first.
                        System.IO.File.Delete(ToFileName)
                    End If
                    System.IO.File.Copy(FileName, ToFileName)
                End If
            End If
        Catch ex As Exception
            Dim cErr As String = String.Format("CLS_ImportCFDBAL.CopyFileToDirectory: {0}", ex.Message)
            Console.WriteLine(cErr)
            ' The error is rethrown as a new exception carrying only the prefixed message.
            Throw New Exception(cErr)
        End Try
    End Sub

    ''' <summary>
    ''' Creates an active electronic-invoice series for the company RFC, with folios starting at 1
    ''' and the approval number and year taken from the current month and year. The series letter is
    ''' uppercased, and stamping is stored as "S" or "N". A positive id from Save triggers the book
    ''' update for the configured CFDI version, and the user is told the outcome in a message box.
    ''' </summary>
    Public Sub CreateNewSerieForCFDExt(ByVal Serie As String, OmitirFactura As Boolean, TimbraFactura As Boolean)
        Try
            Dim oBalTipoComprobante As New CLS_TipoComprobanteBAL
            Dim oInfoTipoComprobante As New CLS_TipoComprobanteInfo
            Dim oSerieBAL As New CLS_SerieBAL
            oInfoTipoComprobante = oBalTipoComprobante.GetTipoComprobante(CLS_ComprobanteInfo.eTypeCFD.FacturaElectronica)
            Dim SerieId As Int32
            With New CLS_SerieInfo
                .Active = True
                .ApprovalNumber = Now.Month
                .ApprovalYear = Now.Year
                .FirstFolio = 1
                .IsRetencion = oInfoTipoComprobante.IsRetencion
                .NextFolio = 1
                .OmitirFactura = OmitirFactura
                .OperationType = oInfoTipoComprobante.Id
                .Rfc = oBalCompania.GetCompaniaInfo().Rfc
                .SerialKey = ""
                .Serie = UCase(Serie)
                .TimbraFactura = If(TimbraFactura, "S", "N")
                .XmlFolios = ""
                SerieId = oSerieBAL.Save(.Self, False)
            End With

            ' Save returning zero or less counts as not created, so no book update runs.
            If SerieId > 0 Then
                Dim oGeneralConfigBAL As New CLS_GeneralConfigBAL()
                Dim configGeneral = oGeneralConfigBAL.LoadGeneralConfiguracion()

                ' Only one of the two version checks can match, and a throwaway Form is passed as
                ' the owner the migration routines expect.
                If configGeneral.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                    Dim oCFDIMaster As New CLS_CFDIMaster
                    oCFDIMaster.ActualizarBooksCFDI33(New Form)
                End If

                If configGeneral.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then

                    Dim oCFDIMaster As New CLS_CFDIMaster40
                    oCFDIMaster.MigrateToCFDI40(New Form)

                End If

                MessageBox.Show("La serie ha sido generada.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("No Se ha generado la serie.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            Dim cErr As String = String.Format("CLS_ImportCFDBAL.CreateNewSerieForREP: {0}", ex.Message)
            Console.WriteLine(cErr)
            Throw New Exception(cErr)
        End Try
    End Sub

  ''' <summary>
  ''' Crecion de la tabla temporal histórica para la importación de Comprobantes Fiscales Electronicos
  ''' </summary>
  ''' <returns>[True] la tabla ha sido generada. [False] la tabla no ha sido generada</returns>
  ''' <remarks></remarks>
    Public Shared Function CreateImportCFDXMLTable() As Boolean
        ' Delegates to the shared DAO method and returns its result unchanged.
        Return CLS_ImportCFDXMLDAO.CreateImportCFDXMLTable
    End Function

    Public Shared Function GetImportCFDXMLTableByUUID(uuid As String) As DataTable
        Return CLS_ImportCFDXMLDAO.GetImportCFDXMLTableByUUID(uuid)
    End Function


    ''' <summary>
    ''' Complemento is late-bound, so a missing Complemento member fails only at run time. The same
    ''' XML is loaded as the document and its root is replaced by the same XML parsed as a
    ''' fragment, so the content appears once. Blank input returns Nothing.
    ''' </summary>
    Function BuildComplement(Complemento As Object)

        Dim strDocxml As Object = Nothing
        Dim str As String = Complemento.ToString
        Try
            ' Complemento is read late-bound, so a Nothing value fails on Trim and is rethrown by
            ' the Catch.
            If Complemento.Complemento.Trim <> String.Empty Then

                Dim RootCloned As Xml.XmlDocument = New XmlDocument
                ' Cargar el contenido del comprobante
                RootCloned.LoadXml(Complemento.Complemento.Trim)

                Dim EstadoCuentaNode As XmlNode = RootCloned.DocumentElement
                Dim fragComplemento = RootCloned.CreateDocumentFragment()
                fragComplemento.InnerXml = Complemento.Complemento.Trim
                ' ReplaceChild puts the fragment's nodes where the old root was, and the document
                ' is then written whole to a string.
                RootCloned.ReplaceChild(fragComplemento, EstadoCuentaNode)

                Dim stringWriter = New StringWriter
                Dim xmlTextWriter = New XmlTextWriter(stringWriter)

                RootCloned.WriteTo(xmlTextWriter)

                strDocxml = stringWriter.ToString
                Return strDocxml
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary> ''' Lee el contenido de un archivo de texto ''' FileName Ruta del archivo ''' Encoding ''' return Contenido del archivo ''' </summary>
    Public Shared Function ReadTextFile(FileName As String, Optional Encoding As Encoding = Nothing) As String
        Try
            Dim strText As String
            ' The text is read with code page 65001 (UTF-8).
            Using objReader As New StreamReader(FileName, Encoding.GetEncoding(65001))
                strText = objReader.ReadToEnd()
            End Using

            ' The replace is repeated until no double space remains, because one pass only halves
            ' a run. For example, five spaces become three, then two, then one.
            While (strText.Contains("  "))
                strText = strText.Replace("  ", " ")
            End While

            Dim i As Int32 = 0
            ' The marker text is 17 characters long, so adding 18 puts i one character past the
            ' start of the attribute value. Spaces are then inserted at value offsets 3, 7 and 13,
            ' each offset counting the spaces already added. For example, "123456789012345"
            ' becomes "123 456 78901 2345". The next search starts at i, so each occurrence is
            ' handled once.
            While (strText.IndexOf("NumeroPedimento=""", i) <> -1)
                i = strText.IndexOf("NumeroPedimento=""", i) + 18
                strText = strText.Insert(i + 2, " ")
                strText = strText.Insert(i + 6, " ")
                strText = strText.Insert(i + 12, " ")
            End While

            Return strText
        Catch ex As Exception
            ' Any read or processing error is rethrown with the "CLS_FileAccess.ReadTextFile"
            ' prefix.
            Dim errMessage As String = String.Format("CLS_FileAccess.ReadTextFile: {0}", ex.Message)
            Throw New Exception(errMessage)
        End Try
    End Function

    ''' <summary>
    ''' Returns the file's text, read with StreamReader's default encoding, after a fixed list of
    ''' character-sequence replacements. An empty or missing path throws, and the message is wrapped
    ''' with the "CLS_Xml.GetXMLString" prefix.
    ''' </summary>
    Function GetXMLString(XMLPath As String) As String
        Try
            If Not String.IsNullOrEmpty(XMLPath) AndAlso File.Exists(XMLPath) Then


                Dim strXML As String = ""

                If Not String.IsNullOrEmpty(XMLPath) AndAlso File.Exists(XMLPath) Then
                    Using sReader As StreamReader = New StreamReader(XMLPath)
                        strXML = sReader.ReadToEnd()
                    End Using
                End If

                ' Each replacement swaps the sequence shown for the single character on its right,
                ' or removes it. They are plain string replaces applied in the listed order.
                strXML = strXML.Replace("ï»¿", "")
                strXML = strXML.Replace("Â" & ChrW(129), "")

                strXML = strXML.Replace("Ã±", "ñ")
                strXML = strXML.Replace("Âº", "º")
                strXML = strXML.Replace("Ã" & ChrW(129), "Á")
                strXML = strXML.Replace("Ã" & ChrW(137), "É")
                strXML = strXML.Replace("Ã" & ChrW(141), "Í")
                strXML = strXML.Replace("Ã" & ChrW(147), "Ó")
                strXML = strXML.Replace("Ã" & ChrW(148), "Ô")
                strXML = strXML.Replace("Ã" & ChrW(154), "Ú")
                strXML = strXML.Replace("Ã¡", "á")
                strXML = strXML.Replace("Ã©", "é")
                strXML = strXML.Replace("Ã¨", "è")
                strXML = strXML.Replace("Ã" & ChrW(173), "í")
                strXML = strXML.Replace("Ã³", "ó")
                strXML = strXML.Replace("Ãº", "ú")
                strXML = strXML.Replace("Ã" & ChrW(145), "Ñ")
                strXML = strXML.Replace("Ã" & ChrW(156), "Ü")
                strXML = strXML.Replace("Ã¼", "ü")
                strXML = strXML.Replace("â?º", "›")

                Return strXML

            Else
                Throw New Exception("No se ha recibido una ruta correcta de archivo XML.")
            End If
        Catch ex As Exception
            Dim errMessage As String = String.Format("CLS_Xml.GetXMLString: {0}", ex.Message)
            Console.WriteLine(errMessage)
            Throw New Exception(errMessage)
        End Try
    End Function

#End Region

End Class
End Namespace
