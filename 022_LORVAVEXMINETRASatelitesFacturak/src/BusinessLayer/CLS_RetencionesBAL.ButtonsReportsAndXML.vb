' Registers the toolbar buttons that launch eFacturas.exe for retention documents, creates the
' internal "RetencionEmitida" report definition with its attached report file, and reads or
' exports the XML stored for a retention. Each button routine follows the same pattern: it fills a
' CLS_ButtonInfo with only the lookup fields, calls FindBy, and only when nothing matches fills
' the remaining fields, saves the button and uploads an icon that GetResourceIcon_Path writes from
' embedded resources to a temp folder. The two report routines use the same lookup-or-create
' pattern on one shared report name, so whichever runs first defines the report. GetComprobanteXML
' and ExportToXML both start from GetRetencion.
Imports System.IO
Imports LORVAVEX.MINETRA.BusinessLayer.API
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.API
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports CFDLib.Entities
Imports System.Drawing
Imports ImportCore.v100.BusinessLayer
Imports ImportCore.v100.EntityLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports CFDLib.Entities.Retenciones
Imports System.Xml
Imports LORVAVEX.PROCNASA.[GLOBAL]

Namespace BusinessLayer
Partial Public Class CLS_RetencionesBAL


    ''' <summary>
    ''' Ensures the single "Emitir Retención" button exists in the Integrador main section for this
    ''' configuration. A non-positive IntegradorId skips all work. The result is True whether or not
    ''' a button was created, so callers cannot use it to tell the cases apart.
    ''' </summary>
    Public Function AddEmitirRetnecionButtonToIntegrador(IntegradorId As Integer) As Boolean
        Dim icoPath As String = ""
        Dim btnId As Integer = 0


        If IntegradorId > 0 Then
            Dim btnBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
            Dim btnInfo As New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo

            With btnInfo
                .IdConfiguracion = IntegradorId
                .ProgramName = "Integrador"
                .ProgramSectionName = "IntegradorPrincipal"
                .Prompt = "Emitir Retención"
            End With

            ' The duplicate check is keyed on configuration id, program, section and Prompt, so
            ' changing the Prompt text makes the next run create a second button instead of
            ' finding this one.
            Dim btnList = btnBAL.FindBy(btnInfo)

            ' A Nothing result and an empty list are treated alike: both mean the button is absent
            ' and must be created.
            If btnList Is Nothing OrElse btnList.Count <= 0 Then

                With btnInfo
                    .IdConfiguracion = IntegradorId
                    .ProgramName = "Integrador"
                    .ProgramSectionName = "IntegradorPrincipal"
                    .Prompt = "Emitir Retención"
                    .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.OptionType
                    .Description = "Mediante esta opción usted podrá timbrar las retenciones generadas."
                    .ExeFullPath = "eFacturas.exe"
                    ' The &USR, &PASS and &NUM_DOC tokens appear in every button in this file, and
                    ' only the middle word differs between them (RETENCION here; VERRETENCION,
                    ' VERXMLRETENCION, CANCELARETENCION, EXPORTARXMLRETENCION and
                    ' EXPORTARPDFRETENCION in the others).
                    .ExeParameters = "&USR &PASS RETENCION &NUM_DOC"
                    .OptionTypeId = CLS_OptionTypeInfo.eMinetraElement.OptionType
                    .Order = 1
                    .ProcessType = CLS_ButtonInfo.eType.Executable
                    .UpdateAfterExecution = True
                    ' UpdateAfterExecution is set only on this button, not on the five created in
                    ' AddVisualizarRPTRetnecionButtonToSubset.
                    .Code = "INTERT"
                    .Enabled = True
                End With

                ' GetResourceIcon_Path returns an empty string for an unknown key, so both the
                ' IconPath assignment and the upload below are skipped rather than pointing at a
                ' missing file.
                icoPath = GetResourceIcon_Path("BtnTimbRet")
                If Not String.IsNullOrEmpty(icoPath) AndAlso File.Exists(icoPath) Then
                    btnInfo.IconPath = icoPath
                End If

                ' The upload must come after Save because it needs the id that Save returns.
                btnId = btnBAL.Save(btnInfo)
                If Not String.IsNullOrEmpty(icoPath) AndAlso File.Exists(icoPath) Then
                    btnBAL.UploadIconImageFile(btnId, icoPath, gUsuario.Iniciales)
                End If
            End If


        End If

        Return True
    End Function

    ''' <summary>
    ''' Ensures five buttons exist in the VpnClientes section of CPAssistBOOK: view report, view
    ''' XML, cancel, export XML and export PDF. Each is looked up and created independently, so a
    ''' rerun after a partial earlier run adds only the missing ones. A failure in one block rolls
    ''' back that button and rethrows, so later buttons are not attempted, while buttons committed
    ''' earlier remain. Non-positive ids do nothing, and the result is always True.
    ''' </summary>
    Public Function AddVisualizarRPTRetnecionButtonToSubset(IntegradorId As Integer) As Boolean
        Dim icoPath As String = ""
        Dim btnId As Integer = 0


        If IntegradorId > 0 Then
            Dim btnBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
            Dim btnInfo As New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo


            '**********************************************************************************************************
            '   BTN PArA VISUALIZAR REPORTE
            '**********************************************************************************************************

            With btnInfo
                .IdConfiguracion = IntegradorId
                .ProgramName = CLS_ButtonInfo.eProgramName.CPAssistBOOK.ToString()
                .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.VpnClientes.ToString()
                .Prompt = "Visualizar Retención"
            End With

            ' Same four-field lookup as in AddEmitirRetnecionButtonToIntegrador; the Prompt text
            ' is what tells the five buttons apart within the section.
            Dim btnList = btnBAL.FindBy(btnInfo)

            If btnList Is Nothing OrElse btnList.Count <= 0 Then

                ' The transaction spans both Save and the icon upload, so the button row and its
                ' icon are committed or rolled back together.
                btnBAL.BeginTransaction()
                Try
                    With btnInfo
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.CPAssistBOOK.ToString()
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.VpnClientes.ToString()
                        .Prompt = "Visualizar Retención"
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.OptionType
                        .Description = "Mediante esta opción usted podrá visualizar las retenciones generadas."
                        .ExeFullPath = "eFacturas.exe"
                        .ExeParameters = "&USR &PASS VERRETENCION &NUM_DOC"
                        .OptionTypeId = CLS_OptionTypeInfo.eMinetraElement.OptionType
                        ' Order values in this routine are 1 for view report, 1 for view XML, 2
                        ' for cancel, 3 for export XML and 4 for export PDF.
                        .Order = 1
                        .ProcessType = CLS_ButtonInfo.eType.Executable
                        .Enabled = True
                    End With

                    icoPath = GetResourceIcon_Path("BtnVerRPT")
                    If Not String.IsNullOrEmpty(icoPath) AndAlso File.Exists(icoPath) Then
                        btnInfo.IconPath = icoPath
                    End If

                    btnId = btnBAL.Save(btnInfo)
                    If Not String.IsNullOrEmpty(icoPath) AndAlso File.Exists(icoPath) Then
                        btnBAL.UploadIconImageFile(btnId, icoPath, gUsuario.Iniciales)
                    End If
                    btnBAL.CommitTransaction()
                Catch ex As Exception
                    ' Rollback runs before the rethrow so the open transaction is closed before
                    ' control leaves this block; because this uses Throw ex, the caller sees a
                    ' stack trace that starts here.
                    btnBAL.RollBackTransaction()
                    Throw ex
                End Try
            End If


            '**********************************************************************************************************
            '  BTN PARA VISUALIZAR XML
            '*********************************************************************************************************
            btnInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo

            With btnInfo
                .IdConfiguracion = IntegradorId
                .ProgramName = CLS_ButtonInfo.eProgramName.CPAssistBOOK.ToString()
                .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.VpnClientes.ToString()
                .Prompt = "Ver XML"
            End With

            ' btnList is reused for each lookup; it holds only the result for the current Prompt.
            btnList = btnBAL.FindBy(btnInfo)

            If btnList Is Nothing OrElse btnList.Count <= 0 Then

                btnBAL.BeginTransaction()
                Try
                    With btnInfo
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.CPAssistBOOK.ToString()
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.VpnClientes.ToString()
                        .Prompt = "Ver XML"
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.OptionType
                        .Description = "Mediante esta opción usted podrá visualizar el XML de las retenciones generadas."
                        .ExeFullPath = "eFacturas.exe"
                        .ExeParameters = "&USR &PASS VERXMLRETENCION &NUM_DOC"
                        .OptionTypeId = CLS_OptionTypeInfo.eMinetraElement.OptionType
                        .Order = 1
                        .ProcessType = CLS_ButtonInfo.eType.Executable
                        .Enabled = True
                    End With

                    ' "BtnVerXML" maps to its own embedded image in GetResourceIcon_Path; each of
                    ' the five buttons passes a different key.
                    icoPath = GetResourceIcon_Path("BtnVerXML")
                    If Not String.IsNullOrEmpty(icoPath) AndAlso File.Exists(icoPath) Then
                        btnInfo.IconPath = icoPath
                    End If

                    btnId = btnBAL.Save(btnInfo)
                    If Not String.IsNullOrEmpty(icoPath) AndAlso File.Exists(icoPath) Then
                        btnBAL.UploadIconImageFile(btnId, icoPath, gUsuario.Iniciales)
                    End If
                    btnBAL.CommitTransaction()
                Catch ex As Exception
                    btnBAL.RollBackTransaction()
                    Throw ex
                End Try
            End If

            '*********************************************************************************************************
            '  BTN PARA CANCELAR
            '*********************************************************************************************************
            btnInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo


            With btnInfo
                .IdConfiguracion = IntegradorId
                .ProgramName = CLS_ButtonInfo.eProgramName.CPAssistBOOK.ToString()
                .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.VpnClientes.ToString()
                .Prompt = "Cancelar"
            End With

            btnList = btnBAL.FindBy(btnInfo)

            If btnList Is Nothing OrElse btnList.Count <= 0 Then

                btnBAL.BeginTransaction()
                Try
                    With btnInfo
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.CPAssistBOOK.ToString()
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.VpnClientes.ToString()
                        .Prompt = "Cancelar"
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.OptionType
                        .Description = "Mediante esta opción podrá cancelar una retención emitida."
                        .ExeFullPath = "eFacturas.exe"
                        .ExeParameters = "&USR &PASS CANCELARETENCION &NUM_DOC"
                        .OptionTypeId = CLS_OptionTypeInfo.eMinetraElement.OptionType
                        ' Cancel is ordered after both view buttons (Order 2).
                        .Order = 2
                        .ProcessType = CLS_ButtonInfo.eType.Executable
                        .Enabled = True
                    End With

                    icoPath = GetResourceIcon_Path("BtnCancelRet")
                    If Not String.IsNullOrEmpty(icoPath) AndAlso File.Exists(icoPath) Then
                        btnInfo.IconPath = icoPath
                    End If

                    btnId = btnBAL.Save(btnInfo)
                    If Not String.IsNullOrEmpty(icoPath) AndAlso File.Exists(icoPath) Then
                        btnBAL.UploadIconImageFile(btnId, icoPath, gUsuario.Iniciales)
                    End If
                    btnBAL.CommitTransaction()
                Catch ex As Exception
                    btnBAL.RollBackTransaction()
                    Throw ex
                End Try
            End If

            '*********************************************************************************************************
            '  BTN PARA EXPORTAR XML
            '*********************************************************************************************************
            btnInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo

            With btnInfo
                .IdConfiguracion = IntegradorId
                .ProgramName = CLS_ButtonInfo.eProgramName.CPAssistBOOK.ToString()
                .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.VpnClientes.ToString()
                .Prompt = "Exportar XML"
            End With

            btnList = btnBAL.FindBy(btnInfo)

            If btnList Is Nothing OrElse btnList.Count <= 0 Then

                btnBAL.BeginTransaction()
                Try
                    With btnInfo
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.CPAssistBOOK.ToString()
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.VpnClientes.ToString()
                        .Prompt = "Exportar XML"
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.OptionType
                        .Description = "Mediante esta opción usted podrá exportar el XML de las retenciones generadas."
                        .ExeFullPath = "eFacturas.exe"
                        .ExeParameters = "&USR &PASS EXPORTARXMLRETENCION &NUM_DOC"
                        .OptionTypeId = CLS_OptionTypeInfo.eMinetraElement.OptionType
                        ' Export XML takes Order 3.
                        .Order = 3
                        .ProcessType = CLS_ButtonInfo.eType.Executable
                        .Enabled = True
                    End With

                    icoPath = GetResourceIcon_Path("BtnExpXML")
                    If Not String.IsNullOrEmpty(icoPath) AndAlso File.Exists(icoPath) Then
                        btnInfo.IconPath = icoPath
                    End If

                    btnId = btnBAL.Save(btnInfo)
                    If Not String.IsNullOrEmpty(icoPath) AndAlso File.Exists(icoPath) Then
                        btnBAL.UploadIconImageFile(btnId, icoPath, gUsuario.Iniciales)
                    End If
                    btnBAL.CommitTransaction()
                Catch ex As Exception
                    btnBAL.RollBackTransaction()
                    Throw ex
                End Try
            End If


            '*********************************************************************************************************
            '  BTN PARA EXPORTAR PDF
            '*********************************************************************************************************
            btnInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo

            With btnInfo
                .IdConfiguracion = IntegradorId
                .ProgramName = CLS_ButtonInfo.eProgramName.CPAssistBOOK.ToString()
                .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.VpnClientes.ToString()
                .Prompt = "Exportar PDF"
            End With

            btnList = btnBAL.FindBy(btnInfo)

            If btnList Is Nothing OrElse btnList.Count <= 0 Then

                btnBAL.BeginTransaction()
                Try
                    With btnInfo
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.CPAssistBOOK.ToString()
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.VpnClientes.ToString()
                        .Prompt = "Exportar PDF"
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.OptionType
                        .Description = "Mediante esta opción usted podrá exportar el PDF de las retenciones generadas."
                        .ExeFullPath = "eFacturas.exe"
                        .ExeParameters = "&USR &PASS EXPORTARPDFRETENCION &NUM_DOC"
                        .OptionTypeId = CLS_OptionTypeInfo.eMinetraElement.OptionType
                        ' Export PDF takes Order 4, the highest in this section.
                        .Order = 4
                        .ProcessType = CLS_ButtonInfo.eType.Executable
                        .Enabled = True
                    End With

                    icoPath = GetResourceIcon_Path("BtnExpPDF")
                    If Not String.IsNullOrEmpty(icoPath) AndAlso File.Exists(icoPath) Then
                        btnInfo.IconPath = icoPath
                    End If

                    btnId = btnBAL.Save(btnInfo)
                    If Not String.IsNullOrEmpty(icoPath) AndAlso File.Exists(icoPath) Then
                        btnBAL.UploadIconImageFile(btnId, icoPath, gUsuario.Iniciales)
                    End If
                    btnBAL.CommitTransaction()
                Catch ex As Exception
                    btnBAL.RollBackTransaction()
                    Throw ex
                End Try
            End If


        End If

        Return True
    End Function

    ''' <summary>
    ''' Hands the retention table change entirely to the data layer; this class adds no checks of
    ''' its own.
    ''' </summary>
    Public Sub AlterREtencionesTable()

        Dim dal As New CLS_Retencion_DAL

        dal.AlterRetencionesTable()

    End Sub

    ''' <summary>
    ''' Writes the embedded bitmap chosen by btnIcon to a PNG file under CXCTmp in the current
    ''' working directory and returns its full path. Known keys are BtnTimbRet, BtnVerXML,
    ''' BtnCancelRet, BtnExpXML, BtnExpPDF and BtnVerRPT; any other key returns an empty string, and
    ''' callers rely on that to skip the icon. Files written here are not removed by this method.
    ''' </summary>
    Private Function GetResourceIcon_Path(btnIcon As String) As String
        Try
            ' Environment.CurrentDirectory is the process working directory, not necessarily the
            ' executable folder, so the folder location depends on how the program was started.
            Dim folder = Path.Combine(Environment.CurrentDirectory, "CXCTmp")
            ' The name is the key plus a 14-digit timestamp accurate to the second, e.g.
            ' BtnExpPDF_ followed by yyyyMMddHHmmss and .PNG, so two calls with the same key in
            ' the same second target the same file.
            Dim icoName = $"{btnIcon}_{Format(Now, "yyyyMMddHHmmss")}.PNG"
            Dim icoFilePath = Path.Combine(folder, icoName)
            Dim icoContent As Bitmap = Nothing

            ' The folder is created first because Bitmap.Save fails when the target directory does
            ' not exist.
            If Not Directory.Exists(folder) Then
                Directory.CreateDirectory(folder)
            End If

            Select Case btnIcon
                Case "BtnTimbRet"
                    icoContent = My.Resources.Documents_Check
                Case "BtnVerXML"
                    icoContent = My.Resources.XML_Data_2
                Case "BtnCancelRet"
                    icoContent = My.Resources.Documents_Delete
                Case "BtnExpXML"
                    icoContent = My.Resources.ExportXML
                Case "BtnExpPDF"
                    icoContent = My.Resources.PDF
                Case "BtnVerRPT"
                    icoContent = My.Resources.Documents_Search
                Case Else
                    ' Returning here means an unknown key never reaches the Save call below, so
                    ' icoContent is never used while still Nothing.
                    Return ""
            End Select


            ' The bitmap is saved and then disposed in that order; disposing first would leave
            ' nothing to write.
            icoContent.Save(icoFilePath)
            icoContent.Dispose()

            Return icoFilePath

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    Public Function SaveReportRetencion() As Integer
        Try
            Dim rptId As Integer = 0
            Dim RetencionDal = New CLS_Retencion_DAL()
            RetencionDal.ExecuteScript_SP_Retencion()


            ' The interpolation only joins literals, giving the fixed text "EXEC
            ' SP_Fctrk_Retencion @DOC"; the @DOC placeholder matches the FilterName of the
            ' question created below.
            Dim sqlstmt = $"EXEC {"SP_Fctrk_Retencion"} {"@DOC"}"

            Dim rptBAL = New CLS_ReportBAL()
            Dim rptInfo = rptBAL.GetReport("RetencionEmitida")

            ' A Nothing result and a non-positive Id both mean "not found", which sends control to
            ' the create branch.
            If rptInfo Is Nothing OrElse rptInfo.Id <= 0 Then

                rptInfo = New CLS_ReportInfo

                With rptInfo
                    .Name = "RetencionEmitida"
                    .Description = "Reporte de Retención Emitida"
                    .ReportType = CLS_ReportInfo.eReportType.Internal
                    .SQLStatement = sqlstmt
                End With

                Dim questionList As New List(Of CLS_ReportQuestionInfo)

                Dim questionInfo As New CLS_ReportQuestionInfo
                With questionInfo
                    .FilterName = "@DOC"
                    .FilterPrompt = "Número de Retención"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                questionList.Add(questionInfo)
                ' rptId first takes Save's return value; the check below replaces it with
                ' rptInfo.Id only when Save left a positive Id on the object.
                rptId = rptBAL.Save(rptInfo, questionList)

                If rptInfo.Id > 0 Then
                    rptId = rptInfo.Id
                End If

                ' The attachment is linked to the report through ProgramSec "dbCONF_REPORTES" and
                ' IdSec = rptId, so rptId must already hold the saved report's id at this point.
                Dim rptResource As Byte() = My.Resources.Rpt_Fctrk_Retencion
                Dim rptAttachBAL As New CLS_FileAttach()
                Dim rptAttachInfo As New CLS_FileAttachInfo With {
                        .ProgramSec = "dbCONF_REPORTES", .IdSec = rptId, .AttachDate = Now, .FileName = "Rpt_Fctrk_Retencion.rpt", .FileData = rptResource
                    }
                rptAttachBAL.Save(rptAttachInfo)
            Else
                ' For an existing report only the id is returned; nothing is updated or
                ' re-attached.
                rptId = rptInfo.Id
            End If

            Return rptId
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same lookup-or-create flow as SaveReportRetencion for the same report name
    ''' "RetencionEmitida", but the SQL comes from the DAL using this instance's connection string
    ''' and the attached file is Retencion_Comprobante.rpt. Because both methods share the name,
    ''' whichever runs first defines the stored SQL and file, and the other only returns that id.
    ''' </summary>
    Public Function SaveRetencionEmitidaReport() As Integer
        Try
            Dim rptId As Integer = 0

            ' The statement is fetched before the lookup, so it is requested even when the report
            ' already exists and it goes unused.
            Dim sqlstmt As String = CLS_Retencion_DAL.getRetencionEmitidaScript(Me.ConnectionString)

            Dim rptBAL = New CLS_ReportBAL()
            Dim rptInfo = rptBAL.GetReport("RetencionEmitida")

            If rptInfo Is Nothing OrElse rptInfo.Id <= 0 Then

                rptInfo = New CLS_ReportInfo

                With rptInfo
                    .Name = "RetencionEmitida"
                    .Description = "Reporte de Retencion Emitida"
                    .ReportType = CLS_ReportInfo.eReportType.Internal
                    .SQLStatement = sqlstmt
                End With

                Dim questionList As New List(Of CLS_ReportQuestionInfo)

                Dim questionInfo As New CLS_ReportQuestionInfo
                With questionInfo
                    .FilterName = "@DOC"
                    .FilterPrompt = "Número de Retención"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                questionList.Add(questionInfo)
                ' As in SaveReportRetencion, Save's return value is used only when the saved
                ' object carries no positive Id.
                rptId = rptBAL.Save(rptInfo, questionList)

                If rptInfo.Id > 0 Then
                    rptId = rptInfo.Id
                End If


                ' The file name stored with this attachment, Retencion_Comprobante.rpt, does not
                ' carry the "_a" that appears in the resource name.
                Dim rptResource As Byte() = My.Resources.Retencion_Comprobante_a
                Dim rptAttachBAL As New CLS_FileAttach()
                Dim rptAttachInfo As New CLS_FileAttachInfo With {
                        .ProgramSec = "dbCONF_REPORTES", .IdSec = rptId, .AttachDate = Now, .FileName = "Retencion_Comprobante.rpt", .FileData = rptResource
                    }
                rptAttachBAL.Save(rptAttachInfo)
            Else
                rptId = rptInfo.Id
            End If

            Return rptId
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns a CLS_ComprobanteInfo holding only the stored XML in CFDXML, or Nothing when the
    ''' retention's XML is null or empty, so callers must check for Nothing. It expects GetRetencion
    ''' to return an object whose Retenciones member is set.
    ''' </summary>
    Public Function GetComprobanteXML(folio As Integer) As CLS_ComprobanteInfo

        Dim ret = GetRetencion(folio)
        Dim cfdinfo As CLS_ComprobanteInfo = Nothing
        ' String.IsNullOrEmpty treats both a null and an empty XML as "no document", so neither
        ' produces an object.
        If Not String.IsNullOrEmpty(ret.Retenciones.XML) Then
            cfdinfo = New CLS_ComprobanteInfo
            cfdinfo.CFDXML = ret.Retenciones.XML
        End If

        Return cfdinfo
    End Function

    ''' <summary>
    ''' Writes the stored XML of one retention to folder as Retencion + Serie + folio + ".xml"; for
    ''' example Serie "A" and folio 15 give RetencionA15.xml. The folder must already exist, and
    ''' XmlDocument.Save overwrites any file of the same name.
    ''' </summary>
    Public Sub ExportToXML(folio As Integer, folder As String)
        Dim ret = GetRetencion(folio)
        Dim xmldoc As New XmlDocument
        ' Loading through XmlDocument makes malformed or empty XML throw an XmlException here,
        ' before any file is created.
        xmldoc.LoadXml(ret.Retenciones.XML)

        ' The serie and folio are joined with no separator, so the file name depends on both the
        ' serie text and the folio value.
        Dim xfilename = $"Retencion{ret.Retenciones.Serie}{folio}{ ".xml"}"
        Dim xfilepath = Path.Combine(folder, xfilename)

        xmldoc.Save(xfilepath)
    End Sub

End Class
End Namespace
