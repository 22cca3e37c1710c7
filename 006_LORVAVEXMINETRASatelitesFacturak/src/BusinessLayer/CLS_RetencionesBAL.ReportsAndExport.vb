' Registers the action buttons and report definitions for the Retenciones program section, and
' reads or exports a retention's stored XML. AddVisualizarRPTRetnecionButtonToSubset runs the same
' find-then-create sequence for five prompts. Each newly created button gets an icon that
' GetResourceIcon_Path renders from embedded resources into a temporary PNG. SaveReportRetencion
' and SaveRetencionEmitidaReport both look up the report named "RetencionEmitida". Only when it is
' missing do they create it with a single "@DOC" filter and attach an embedded .rpt file, and
' either way they return the report id. GetComprobanteXML and ExportToXML both fetch the retention
' through GetRetencion and work from its Retenciones.XML string.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports CFDLib.Entities.Retenciones

Namespace BusinessLayer
    Partial Public Class CLS_RetencionesBAL
        ''' <summary>
        ''' Read only by SaveRetencionEmitidaReport, which passes it to the data layer to build the
        ''' report script, so it must be set before that call.
        ''' </summary>
        Public Property ConnectionString As String

        ''' <summary>
        ''' For each of the five prompts, a button is looked up by IdConfiguracion, ProgramName,
        ''' ProgramSectionName and Prompt, and is created only when the lookup finds nothing. A
        ''' second call with the same integrator therefore adds no duplicates. The result is True on
        ''' every path that returns, including when nothing was done.
        ''' </summary>
        Public Function AddVisualizarRPTRetnecionButtonToSubset(ByVal IntegradorId As Integer) As Boolean
            Dim pathFile As String = ""
            Dim res As Integer = 0
            ' An IntegradorId of zero or less skips every lookup and save, and the method still
            ' returns True.
            If IntegradorId > 0 Then

                Dim BookButtonBAL As New CLS_Button
                Dim BookButtonInfo As New CLS_ButtonInfo
                BookButtonInfo.IdConfiguracion = IntegradorId
                With BookButtonInfo
                    .ProgramName = CLS_ButtonInfo.eProgramName.pnFacturakNet.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.pnt_Retenciones.ToString
                    .Prompt = "Visualizar Retención"

                End With

                ' A Nothing result and an empty list are both treated as "button not registered".
                Dim lstBookButtons As List(Of CLS_ButtonInfo) = BookButtonBAL.FindBy(BookButtonInfo)
                If lstBookButtons Is Nothing OrElse lstBookButtons.Count <= 0 Then
                    ' The search object is reused as the record to save, so the four key fields
                    ' are set again here and the saved row matches what FindBy will match on the
                    ' next call.
                    BookButtonInfo.IdConfiguracion = IntegradorId
                    With BookButtonInfo
                        .ProgramName = CLS_ButtonInfo.eProgramName.pnFacturakNet.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.pnt_Retenciones.ToString
                        .Prompt = "Visualizar Retención"
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.eNA
                        .Description = "Mediante esta opción usted podrá visualizar las retenciones generadas."
                        .ExeFullPath = "eFacturas.exe"
                        ' All five buttons launch the same executable; only the keyword in this
                        ' parameter string differs between them. In this one it is VERRETENCION.
                        .ExeParameters = "&USR &PASS VERRETENCION &NUM_DOC"
                        .OptionTypeId = CStr(0)
                        ' "Ver XML" below is also given Order 1, so these two buttons share an
                        ' order value, while the remaining three use 2, 3 and 4.
                        .Order = 1
                        .ProcessType = CLS_ButtonInfo.eType.eExecutable
                        .Enabled = True
                        ' Each call writes a fresh timestamped PNG, so the file exists only if the
                        ' resource key is known. An empty path leaves IconPath unset, and no
                        ' upload follows.
                        pathFile = GetResourceIcon_Path("BtnVerRPT")
                        If Not String.IsNullOrEmpty(pathFile) AndAlso System.IO.File.Exists(pathFile) Then
                            .IconPath = pathFile
                        End If
                        ' The integer returned by Save is taken as the new button's id. The icon
                        ' upload has to follow the save because it needs that id.
                        res = BookButtonBAL.Save(BookButtonInfo)
                        If Not String.IsNullOrEmpty(pathFile) AndAlso System.IO.File.Exists(pathFile) Then
                            BookButtonBAL.UploadIconImageFile(res, pathFile, gUsuario.Iniciales)
                        End If
                    End With
                End If

                ' A fresh object is used for each prompt so that IconPath, Order and the other
                ' fields set for the previous button cannot leak into the next lookup or save.
                BookButtonInfo = New CLS_ButtonInfo
                BookButtonInfo.IdConfiguracion = IntegradorId
                With BookButtonInfo
                    .ProgramName = CLS_ButtonInfo.eProgramName.pnFacturakNet.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.pnt_Retenciones.ToString
                    .Prompt = "Ver XML"

                End With

                lstBookButtons = BookButtonBAL.FindBy(BookButtonInfo)
                If lstBookButtons Is Nothing OrElse lstBookButtons.Count <= 0 Then
                    BookButtonInfo.IdConfiguracion = IntegradorId
                    With BookButtonInfo
                        .ProgramName = CLS_ButtonInfo.eProgramName.pnFacturakNet.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.pnt_Retenciones.ToString
                        .Prompt = "Ver XML"
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.eNA
                        .Description = "Mediante esta opción usted podrá visualizar el XML de las retenciones generadas."
                        .ExeFullPath = "eFacturas.exe"
                        .ExeParameters = "&USR &PASS VERXMLRETENCION &NUM_DOC"
                        .OptionTypeId = CStr(0)
                        .Order = 1
                        .ProcessType = CLS_ButtonInfo.eType.eExecutable
                        .Enabled = True
                        pathFile = GetResourceIcon_Path("BtnVerXML")
                        If Not String.IsNullOrEmpty(pathFile) AndAlso System.IO.File.Exists(pathFile) Then
                            .IconPath = pathFile
                        End If
                        res = BookButtonBAL.Save(BookButtonInfo)
                        If Not String.IsNullOrEmpty(pathFile) AndAlso System.IO.File.Exists(pathFile) Then
                            BookButtonBAL.UploadIconImageFile(res, pathFile, gUsuario.Iniciales)
                        End If
                    End With
                End If

                ' Same pattern for the cancel button, which uses the CANCELARETENCION keyword and
                ' Order 2.
                BookButtonInfo = New CLS_ButtonInfo
                BookButtonInfo.IdConfiguracion = IntegradorId
                With BookButtonInfo
                    .ProgramName = CLS_ButtonInfo.eProgramName.pnFacturakNet.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.pnt_Retenciones.ToString
                    .Prompt = "Cancelar"
                End With

                lstBookButtons = BookButtonBAL.FindBy(BookButtonInfo)
                If lstBookButtons Is Nothing OrElse lstBookButtons.Count <= 0 Then
                    BookButtonInfo.IdConfiguracion = IntegradorId
                    With BookButtonInfo
                        .ProgramName = CLS_ButtonInfo.eProgramName.pnFacturakNet.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.pnt_Retenciones.ToString
                        .Prompt = "Cancelar"
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.eNA
                        .Description = "Mediante esta opción podrá cancelar una retención emitida."
                        .ExeFullPath = "eFacturas.exe"
                        .ExeParameters = "&USR &PASS CANCELARETENCION &NUM_DOC"
                        .OptionTypeId = CStr(0)
                        .Order = 2
                        .ProcessType = CLS_ButtonInfo.eType.eExecutable
                        .Enabled = True
                        pathFile = GetResourceIcon_Path("BtnCancelRet")
                        If Not String.IsNullOrEmpty(pathFile) AndAlso System.IO.File.Exists(pathFile) Then
                            .IconPath = pathFile
                        End If
                        res = BookButtonBAL.Save(BookButtonInfo)
                        If Not String.IsNullOrEmpty(pathFile) AndAlso System.IO.File.Exists(pathFile) Then
                            BookButtonBAL.UploadIconImageFile(res, pathFile, gUsuario.Iniciales)
                        End If
                    End With
                End If

                ' Same pattern for XML export, with the EXPORTARXMLRETENCION keyword and Order 3.
                BookButtonInfo = New CLS_ButtonInfo
                BookButtonInfo.IdConfiguracion = IntegradorId
                With BookButtonInfo
                    .ProgramName = CLS_ButtonInfo.eProgramName.pnFacturakNet.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.pnt_Retenciones.ToString
                    .Prompt = "Exportar XML"

                End With

                lstBookButtons = BookButtonBAL.FindBy(BookButtonInfo)
                If lstBookButtons Is Nothing OrElse lstBookButtons.Count <= 0 Then
                    BookButtonInfo.IdConfiguracion = IntegradorId
                    With BookButtonInfo
                        .ProgramName = CLS_ButtonInfo.eProgramName.pnFacturakNet.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.pnt_Retenciones.ToString
                        .Prompt = "Exportar XML"
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.eNA
                        .Description = "Mediante esta opción usted podrá exportar el XML de las retenciones generadas."
                        .ExeFullPath = "eFacturas.exe"
                        .ExeParameters = "&USR &PASS EXPORTARXMLRETENCION &NUM_DOC"
                        .OptionTypeId = CStr(0)
                        .Order = 3
                        .ProcessType = CLS_ButtonInfo.eType.eExecutable
                        .Enabled = True
                        pathFile = GetResourceIcon_Path("BtnExpXML")
                        If Not String.IsNullOrEmpty(pathFile) AndAlso System.IO.File.Exists(pathFile) Then
                            .IconPath = pathFile
                        End If
                        res = BookButtonBAL.Save(BookButtonInfo)
                        If Not String.IsNullOrEmpty(pathFile) AndAlso System.IO.File.Exists(pathFile) Then
                            BookButtonBAL.UploadIconImageFile(res, pathFile, gUsuario.Iniciales)
                        End If
                    End With
                End If

                ' Same pattern for PDF export, with the EXPORTARPDFRETENCION keyword and Order 4.
                BookButtonInfo = New CLS_ButtonInfo
                BookButtonInfo.IdConfiguracion = IntegradorId
                With BookButtonInfo
                    .ProgramName = CLS_ButtonInfo.eProgramName.pnFacturakNet.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.pnt_Retenciones.ToString
                    .Prompt = "Exportar PDF"
                End With

                lstBookButtons = BookButtonBAL.FindBy(BookButtonInfo)
                If lstBookButtons Is Nothing OrElse lstBookButtons.Count <= 0 Then
                    BookButtonInfo.IdConfiguracion = IntegradorId
                    With BookButtonInfo
                        .ProgramName = CLS_ButtonInfo.eProgramName.pnFacturakNet.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.pnt_Retenciones.ToString
                        .Prompt = "Exportar PDF"
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.eNA
                        .Description = "Mediante esta opción usted podrá exportar el PDF de las retenciones generadas."
                        .ExeFullPath = "eFacturas.exe"
                        .ExeParameters = "&USR &PASS EXPORTARPDFRETENCION &NUM_DOC"
                        .OptionTypeId = CStr(0)
                        .Order = 4
                        .ProcessType = CLS_ButtonInfo.eType.eExecutable
                        .Enabled = True
                        pathFile = GetResourceIcon_Path("BtnExpPDF")
                        If Not String.IsNullOrEmpty(pathFile) AndAlso System.IO.File.Exists(pathFile) Then
                            .IconPath = pathFile
                        End If
                        res = BookButtonBAL.Save(BookButtonInfo)
                        If Not String.IsNullOrEmpty(pathFile) AndAlso System.IO.File.Exists(pathFile) Then
                            BookButtonBAL.UploadIconImageFile(res, pathFile, gUsuario.Iniciales)
                        End If
                    End With
                End If


            End If

            Return True
        End Function

        ''' <summary>
        ''' Delegates straight to the data layer; no checks or ordering are added here.
        ''' </summary>
        Public Sub AlterREtencionesTable()
            Dim ret As New DataLayer.CLS_Retencion_DAL()
            ret.AlterRetencionesTable()

        End Sub
        ''' <summary>
        ''' Writes the embedded bitmap for a known key into a "CXCTmp" folder under the process's
        ''' current directory and returns the full file path. The file name is the key, an
        ''' underscore, the current time as yyyyMMddHHmmss and ".PNG". For example, "BtnExpPDF"
        ''' gives "BtnExpPDF_" plus 14 timestamp digits plus ".PNG". An unknown key returns an empty
        ''' string, which callers treat as having no icon.
        ''' </summary>
        Private Function GetResourceIcon_Path(ByVal btnIcon As String) As String
            Try
                ' The folder depends on Environment.CurrentDirectory, so the location moves with
                ' the process's working directory.
                Dim tempFolder As String = IO.Path.Combine(System.Environment.CurrentDirectory, "CXCTmp")
                ' The timestamp has one-second resolution, so two calls with the same key within
                ' the same second produce the same path, and the second save writes over the first
                ' file.
                Dim imageFileName As String = String.Format("{0}_{1}.PNG", btnIcon, Format(Now, "yyyyMMddHHmmss"))
                Dim pathIconFile As String = IO.Path.Combine(tempFolder, imageFileName)
                If Not IO.Directory.Exists(tempFolder) Then
                    IO.Directory.CreateDirectory(tempFolder)
                End If

                Dim bitMap As System.Drawing.Bitmap = Nothing
                ' Six keys are recognised here, including "BtnTimbRet" alongside the five used by
                ' the button registration above.
                Select Case btnIcon
                    Case "BtnTimbRet"
                        bitMap = My.Resources.Documents_Check
                    Case "BtnVerXML"
                        bitMap = My.Resources.XML_Data_2
                    Case "BtnCancelRet"
                        bitMap = My.Resources.Documents_Delete
                    Case "BtnExpXML"
                        bitMap = My.Resources.ExportXML
                    Case "BtnExpPDF"
                        bitMap = My.Resources.PDF
                    Case "BtnVerRPT"
                        bitMap = My.Resources.Documents_Search
                    Case Else
                        ' Returns before any file is written, although the folder may already have
                        ' been created above.
                        Return ""

                End Select
                ' The file is written before the path is returned, because callers check
                ' File.Exists on that path before using it.
                bitMap.Save(pathIconFile)
                bitMap.Dispose()
                Return pathIconFile
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Runs the stored-procedure script through the data layer first. It then ensures a
        ''' "RetencionEmitida" report exists whose SQL executes that procedure, and returns the
        ''' report id, whether the report is new or already existed.
        ''' </summary>
        Public Function SaveReportRetencion() As Integer
            Try
                Dim rptFacId As Integer = 0
                Dim retDal As New DataLayer.CLS_Retencion_DAL()
                retDal.ExecuteScript_SP_Retencion()
                ' The interpolated pieces are constant strings, so the result is always "EXEC
                ' SP_Fctrk_Retencion @DOC". Here "@DOC" matches the FilterName of the report
                ' question below.
                Dim script As String = $"EXEC {"SP_Fctrk_Retencion"} {"@DOC"}"
                Dim bReport As New CLS_ReportBAL
                ' When a report with this name already exists, its id is returned as is; its SQL
                ' and attached file are not updated.
                Dim reportInfo As CLS_ReportInfo = bReport.GetReport("RetencionEmitida")
                If reportInfo Is Nothing OrElse reportInfo.Id <= 0 Then
                    reportInfo = New CLS_ReportInfo
                    With reportInfo
                        .Name = "RetencionEmitida"
                        .Description = "Reporte de Retención Emitida"
                        .ReportType = CLS_ReportInfo.eReportType.ReporteCristal
                        .SQLStatement = script
                        Dim reportQuestions As New List(Of CLS_ReportQuestionInfo)
                        Dim questionInfo As New CLS_ReportQuestionInfo
                        questionInfo.FilterName = "@DOC"
                        questionInfo.FilterPrompt = "Número de Retención"
                        questionInfo.FieldType = "NUMERO"
                        questionInfo.CompareOperator = "="
                        reportQuestions.Add(questionInfo)
                        ' The id returned by Save is used unless Save also filled reportInfo.Id
                        ' with a positive value, in which case that value wins.
                        rptFacId = bReport.Save(reportInfo, reportQuestions)
                        If .Id > 0 Then
                            rptFacId = .Id
                        Else
                            rptFacId = rptFacId
                        End If
                    End With
                    ' The embedded .rpt bytes are attached to the new report under ProgramSec
                    ' "dbCONF_REPORTES" with IdSec set to the report id. This happens only when
                    ' the report is first created.
                    Dim fileBytes() As Byte = My.Resources.Rpt_Fctrk_Retencion
                    Dim fileBAL As New CLS_FileAttach
                    Dim fileInfo As New CLS_FileAttachInfo With {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = rptFacId,
                        .AttachDate = Now,
                        .FileName = "Rpt_Fctrk_Retencion.rpt",
                        .FileData = fileBytes
                    }
                    fileBAL.Save(fileInfo)

                Else
                    rptFacId = reportInfo.Id

                End If

                Return rptFacId
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Uses the same report name, "RetencionEmitida", as SaveReportRetencion. Whichever of the
        ''' two runs first decides the stored SQL and the attached .rpt, and the later one just
        ''' returns the existing id.
        ''' </summary>
        Public Function SaveRetencionEmitidaReport() As Integer
            Try
                Dim rptFacId As Integer = 0
                ' The script comes from the data layer using ConnectionString rather than a fixed
                ' EXEC string, and no stored-procedure script is run first.
                Dim script As String = DataLayer.CLS_Retencion_DAL.getRetencionEmitidaScript(Me.ConnectionString)
                Dim bReport As New CLS_ReportBAL
                Dim reportInfo As CLS_ReportInfo = bReport.GetReport("RetencionEmitida")
                If reportInfo Is Nothing OrElse reportInfo.Id <= 0 Then
                    reportInfo = New CLS_ReportInfo
                    With reportInfo
                        .Name = "RetencionEmitida"
                        .Description = "Reporte de Retencion Emitida"
                        .ReportType = CLS_ReportInfo.eReportType.ReporteCristal
                        .SQLStatement = script
                        Dim reportQuestions As New List(Of CLS_ReportQuestionInfo)
                        Dim questionInfo As New CLS_ReportQuestionInfo
                        questionInfo.FilterName = "@DOC"
                        questionInfo.FilterPrompt = "Número de Retención"
                        questionInfo.FieldType = "NUMERO"
                        questionInfo.CompareOperator = "="
                        reportQuestions.Add(questionInfo)
                        ' Same id resolution as in SaveReportRetencion: a positive Id set on
                        ' reportInfo by Save takes precedence over the returned value.
                        rptFacId = bReport.Save(reportInfo, reportQuestions)
                        If .Id > 0 Then
                            rptFacId = .Id
                        Else
                            rptFacId = rptFacId
                        End If
                    End With
                    ' Attaches a different embedded resource under the file name
                    ' "Retencion_Comprobante.rpt", keyed to the same ProgramSec and report id as
                    ' above.
                    Dim fileBytes() As Byte = My.Resources.Retencion_Comprobante_a
                    Dim fileBAL As New CLS_FileAttach
                    Dim fileInfo As New CLS_FileAttachInfo With {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = rptFacId,
                        .AttachDate = Now,
                        .FileName = "Retencion_Comprobante.rpt",
                        .FileData = fileBytes
                    }
                    fileBAL.Save(fileInfo)

                Else
                    rptFacId = reportInfo.Id

                End If

                Return rptFacId
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns Nothing when the retention's XML string is empty or Nothing, so callers must
        ''' check the result before reading CFDXML. Otherwise CFDXML carries the raw XML string
        ''' unchanged.
        ''' </summary>
        Public Function GetComprobanteXML(folio As Integer) As CLS_ComprobanteInfo
            Dim Comprobante As CFDLib.Entities.Retenciones.RetencionesEntity = GetRetencion(folio)
            Dim compInfo As CLS_ComprobanteInfo = Nothing
            ' Only the emptiness of the string is checked here; the XML is not parsed.
            If Not String.IsNullOrEmpty(Comprobante.Retenciones.XML) Then
                compInfo = New CLS_ComprobanteInfo
                compInfo.CFDXML = Comprobante.Retenciones.XML
            End If
            Return compInfo
        End Function

        ''' <summary>
        ''' Parses the stored XML and saves it into the given folder as "Retencion" followed by the
        ''' Serie and the folio, plus ".xml". For example, Serie "A" with folio 15 gives
        ''' "RetencionA15.xml".
        ''' </summary>
        Public Sub ExportToXML(folio As Integer, folder As String)
            Dim Comprobante As RetencionesEntity = GetRetencion(folio)
            Dim xml As New Xml.XmlDocument
            ' LoadXml throws on an empty string or malformed XML, so in that case nothing is
            ' written to disk.
            xml.LoadXml(Comprobante.Retenciones.XML)
            ' A Nothing or empty Serie contributes nothing, so the name falls back to "Retencion"
            ' plus the folio.
            Dim xmlFileName As String = $"Retencion{Comprobante.Retenciones.Serie}{ folio}{ ".xml"}"
            Dim xmlFilePath As String = IO.Path.Combine(folder, xmlFileName)
            ' XmlDocument.Save overwrites an existing file of the same name, and the folder has to
            ' exist already because it is not created here.
            xml.Save(xmlFilePath)
        End Sub


    End Class
End Namespace
