' Sets up what a payment subset screen relies on: launcher buttons, report definitions, and the
' subset configuration that ties a header report to a detail report. Button setup searches for
' each of five buttons by integrator, program, section and prompt, inserts only the ones not
' found, and uploads an icon when the resource file exists. Report setup loads a report by code or
' starts a new one, sets its SQL and filter questions, and saves only when the report's
' ActualizarPorChk flag is set. A new subset can only be built once the header report
' "Pagos-Subconjunto_AlmacenDrogas" has a positive id, which RepSubConPagosAlmacenDrogas
' registers, so that must run first. Data queries are handed straight to _RecepcionPagosDAO.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.eFacturas
Imports PROCNASA = LORVAVEX.PROCNASA

Namespace BusinessLayer.Complementos
    Partial Public Class CLS_RecepcionPagosBAL

#Region "Configuracion de Subsets"
        ''' <summary>
        ''' Subset code used both to look up the stored configuration and as the Code of a newly
        ''' built one, so changing it makes GetOrCreateSubsetAlmacenDrogas stop finding the stored
        ''' subset and build a new one.
        ''' </summary>
        Public Const m_DefaultSubsetCode3 As String = "RecepcionPagoSubsetAlmacenDrogas"

        ''' <summary>
        ''' Ensures the five payment buttons exist for one integrator configuration, adding only
        ''' those not found. The satellite value picks the executable and, for the invoice button, a
        ''' trailing flag. With IntegradorId of 0 or less nothing is touched and the function ends
        ''' without Return, so it yields False. Otherwise it returns True whether or not anything
        ''' was inserted.
        ''' </summary>
        Public Function AddBotonesVisualesToSubsetPagosProveedoresClientes(IntegradorId As Integer, satellite As Integer) As Boolean
            Dim ImageFilePath As String = ""
            Dim ImageFileName As String = ""
            ' Holds the id from each Save so the icon upload can be tied to the button row just
            ' written.
            Dim IdTmp As Integer = 0
            If IntegradorId > 0 Then
                Dim objManagerButtons As New CLS_Button
                Dim objButton As New CLS_ButtonInfo
                objButton = New CLS_ButtonInfo

                Dim lstButtons As List(Of CLS_ButtonInfo) = objManagerButtons.FindBy(objButton)
                'sino se encuentra, se consultara por programa, nombre de seccion y se toma el primero que corresponda.
                objButton = New CLS_ButtonInfo
                ' FindBy receives integrator, program, section and prompt as its criteria, so the
                ' prompt text is part of how each button is recognised.
                With objButton
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.Pagos.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.PagosInterface.ToString
                    .Prompt = "Visualizar Pago"
                End With

                lstButtons = objManagerButtons.FindBy(objButton)
                ' Only when nothing matches is the same object completed and saved. An existing
                ' button is left as it is, so changes to description, parameters or order below do
                ' not reach rows already stored (the last button is the exception).
                If (lstButtons Is Nothing) OrElse lstButtons.Count <= 0 Then
                    'se busca por nombre y si aun asi else generar
                    objButton.IdConfiguracion = IntegradorId
                    With objButton
                        .ProgramName = CLS_ButtonInfo.eProgramName.Pagos.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.PagosInterface.ToString
                        .Prompt = "Visualizar Pago"
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Programa
                        .Description = "Mediante esta opción usted podrá visualizar el Pago."
                        ' A satellite of 0 selects Zalrevik.exe and every other value selects
                        ' AuditaNET.exe. The same choice is repeated for each button, so all five
                        ' must be kept in step.
                        .ExeFullPath = If(satellite = 0, "Zalrevik.exe", "AuditaNET.exe")
                        ' Stored verbatim; the words prefixed with & are saved as literal text in
                        ' the parameter string.
                        .ExeParameters = "&USR &PASS VERPAGO &UUID"
                        .OptionTypeId = 0 'no importa por ahora ya que se trata de programas directos.
                        ' Order runs 1 to 5 across the five buttons, in the sequence they are
                        ' created here.
                        .Order = 1
                        .ProcessType = CLS_ButtonInfo.eType.Programa
                    End With
                    'definimos el nombre de la imagen que buscaremos para el boton
                    ImageFilePath = GetResourceIcon_Path("BtnTimbRet")
                    If (Not String.IsNullOrEmpty(ImageFilePath)) AndAlso IO.File.Exists(ImageFilePath) Then
                        objButton.IconPath = ImageFilePath
                    End If
                    'guardamos en la base de datos.
                    IdTmp = objManagerButtons.Save(objButton)
                    ' The path check is repeated so the upload runs only when the file exists.
                    If (Not String.IsNullOrEmpty(ImageFilePath)) AndAlso IO.File.Exists(ImageFilePath) Then
                        'se sube la imagen a la bd y se liga con boton, esto se hara al usuario iniciales=bd
                        objManagerButtons.UploadIconImageFile(IdTmp, ImageFilePath, PROCNASA.gUsuario.Iniciales)
                    End If
                End If

                ' Each button starts from a fresh CLS_ButtonInfo, so no field left from the
                ' previous button ends up in the search criteria.
                objButton = New CLS_ButtonInfo
                objButton.IdConfiguracion = IntegradorId
                With objButton
                    .ProgramName = CLS_ButtonInfo.eProgramName.Pagos.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.PagosInterface.ToString
                    .Prompt = "Ver XML"
                End With
                lstButtons = objManagerButtons.FindBy(objButton)
                If (lstButtons Is Nothing) OrElse lstButtons.Count <= 0 Then
                    objButton.IdConfiguracion = IntegradorId
                    With objButton
                        .ProgramName = CLS_ButtonInfo.eProgramName.Pagos.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.PagosInterface.ToString
                        .Prompt = "Ver XML"
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Programa
                        .Description = "Mediante esta opción usted podrá visualizar el XML de Pago."
                        .ExeFullPath = If(satellite = 0, "Zalrevik.exe", "AuditaNET.exe")
                        ' This button passes &NUM_DOC, where the other four pass &UUID.
                        .ExeParameters = "&USR &PASS VERXMLPAGOS &NUM_DOC"
                        .OptionTypeId = 0 'no importa por ahora ya que se trata de programas directos.
                        .Order = 2
                        .ProcessType = CLS_ButtonInfo.eType.Programa
                    End With
                    'definimos el nombre de la imagen que buscaremos para el boton
                    ImageFilePath = GetResourceIcon_Path("BtnVerXML")
                    If (Not String.IsNullOrEmpty(ImageFilePath)) AndAlso IO.File.Exists(ImageFilePath) Then
                        objButton.IconPath = ImageFilePath
                    End If
                    'guardamos en la base de datos.
                    IdTmp = objManagerButtons.Save(objButton)
                    If (Not String.IsNullOrEmpty(ImageFilePath)) AndAlso IO.File.Exists(ImageFilePath) Then
                        'se sube la imagen a la bd y se liga con boton, esto se hara al usuario iniciales=bd
                        objManagerButtons.UploadIconImageFile(IdTmp, ImageFilePath, PROCNASA.gUsuario.Iniciales)
                    End If
                End If
                objButton = New CLS_ButtonInfo
                objButton.IdConfiguracion = IntegradorId
                With objButton
                    .ProgramName = CLS_ButtonInfo.eProgramName.Pagos.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.PagosInterface.ToString
                    .Prompt = "Descargar XML"
                End With
                lstButtons = objManagerButtons.FindBy(objButton)
                If (lstButtons Is Nothing) OrElse lstButtons.Count <= 0 Then
                    objButton.IdConfiguracion = IntegradorId
                    With objButton
                        .ProgramName = CLS_ButtonInfo.eProgramName.Pagos.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.PagosInterface.ToString
                        .Prompt = "Descargar XML"
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Programa
                        .Description = "Mediante esta opción usted podrá Descargar el XML del Pago."
                        .ExeFullPath = If(satellite = 0, "Zalrevik.exe", "AuditaNET.exe")
                        .ExeParameters = "&USR &PASS EXPORTARXMLPAGOS &UUID"
                        .OptionTypeId = 0 'no importa por ahora ya que se trata de programas directos.
                        .Order = 3
                        .ProcessType = CLS_ButtonInfo.eType.Programa
                    End With
                    'definimos el nombre de la imagen que buscaremos para el boton
                    ImageFilePath = GetResourceIcon_Path("BtnExpXML")
                    If (Not String.IsNullOrEmpty(ImageFilePath)) AndAlso IO.File.Exists(ImageFilePath) Then
                        objButton.IconPath = ImageFilePath
                    End If
                    'guardamos en la base de datos.
                    IdTmp = objManagerButtons.Save(objButton)
                    If (Not String.IsNullOrEmpty(ImageFilePath)) AndAlso IO.File.Exists(ImageFilePath) Then
                        'se sube la imagen a la bd y se liga con boton, esto se hara al usuario iniciales=bd
                        objManagerButtons.UploadIconImageFile(IdTmp, ImageFilePath, PROCNASA.gUsuario.Iniciales)
                    End If
                End If
                objButton = New CLS_ButtonInfo
                objButton.IdConfiguracion = IntegradorId
                With objButton
                    .ProgramName = CLS_ButtonInfo.eProgramName.Pagos.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.PagosInterface.ToString
                    .Prompt = "Descargar PDF"
                End With
                lstButtons = objManagerButtons.FindBy(objButton)
                If (lstButtons Is Nothing) OrElse lstButtons.Count <= 0 Then
                    objButton.IdConfiguracion = IntegradorId
                    With objButton
                        .ProgramName = CLS_ButtonInfo.eProgramName.Pagos.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.PagosInterface.ToString
                        .Prompt = "Descargar PDF"
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Programa
                        .Description = "Mediante esta opción usted podrá exportar el PDF de las retenciones generadas."
                        .ExeFullPath = If(satellite = 0, "Zalrevik.exe", "AuditaNET.exe")
                        .ExeParameters = "&USR &PASS EXPORTARPDFPAGOS &UUID"
                        .OptionTypeId = 0 'no importa por ahora ya que se trata de programas directos.
                        .Order = 4
                        .ProcessType = CLS_ButtonInfo.eType.Programa
                    End With
                    'definimos el nombre de la imagen que buscaremos para el boton
                    ImageFilePath = GetResourceIcon_Path("BtnExpPDF")
                    If (Not String.IsNullOrEmpty(ImageFilePath)) AndAlso IO.File.Exists(ImageFilePath) Then
                        objButton.IconPath = ImageFilePath
                    End If
                    'guardamos en la base de datos.
                    IdTmp = objManagerButtons.Save(objButton)
                    If (Not String.IsNullOrEmpty(ImageFilePath)) AndAlso IO.File.Exists(ImageFilePath) Then
                        'se sube la imagen a la bd y se liga con boton, esto se hara al usuario iniciales=bd
                        objManagerButtons.UploadIconImageFile(IdTmp, ImageFilePath, PROCNASA.gUsuario.Iniciales)
                    End If
                End If
                objButton = New CLS_ButtonInfo
                objButton.IdConfiguracion = IntegradorId
                With objButton
                    .ProgramName = CLS_ButtonInfo.eProgramName.Pagos.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.PagosInterface.ToString
                    .Prompt = "Visualizar Factura"
                End With
                lstButtons = objManagerButtons.FindBy(objButton)
                If (lstButtons Is Nothing) OrElse lstButtons.Count <= 0 Then
                    objButton.IdConfiguracion = IntegradorId
                    With objButton
                        .ProgramName = CLS_ButtonInfo.eProgramName.Pagos.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.PagosInterface.ToString
                        .Prompt = "Visualizar Factura"
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Programa
                        .Description = "Mediante esta opción usted podrá visualizar el Pago."
                        .ExeFullPath = If(satellite = 0, "Zalrevik.exe", "AuditaNET.exe")
                        ' Unlike the others, the invoice button appends the satellite as a flag:
                        ' satellite 0 gives "&USR &PASS VERFACTURA &UUID 0", and any other value,
                        ' say 2, gives "&USR &PASS VERFACTURA &UUID 1".
                        .ExeParameters = "&USR &PASS VERFACTURA &UUID " & If(satellite = 0, "0", "1")
                        .OptionTypeId = 0 'no importa por ahora ya que se trata de programas directos.
                        .Order = 5
                        .ProcessType = CLS_ButtonInfo.eType.Programa
                    End With
                    'definimos el nombre de la imagen que buscaremos para el boton
                    ImageFilePath = GetResourceIcon_Path("RPT")
                    If (Not String.IsNullOrEmpty(ImageFilePath)) AndAlso IO.File.Exists(ImageFilePath) Then
                        objButton.IconPath = ImageFilePath
                    End If
                    'guardamos en la base de datos.
                    IdTmp = objManagerButtons.Save(objButton)
                    If (Not String.IsNullOrEmpty(ImageFilePath)) AndAlso IO.File.Exists(ImageFilePath) Then
                        'se sube la imagen a la bd y se liga con boton, esto se hara al usuario iniciales=bd
                        objManagerButtons.UploadIconImageFile(IdTmp, ImageFilePath, PROCNASA.gUsuario.Iniciales)
                    End If
                Else
                    ' Only the invoice button is refreshed when it already exists. Every matching
                    ' row gets its parameters rewritten for the current satellite and is saved
                    ' again, so switching satellite updates this flag but not the executable path
                    ' of any existing button.
                    For Each objButtonInfoTmp In lstButtons
                        objButtonInfoTmp.ExeParameters = "&USR &PASS VERFACTURA &UUID " & If(satellite = 0, "0", "1")
                        IdTmp = objManagerButtons.Save(objButtonInfoTmp)
                    Next
                End If
                Return True
            End If
        End Function

#Region "Reportes-Subsets"
        ''' <summary>
        ''' Passes the UUIDs string to the DAO unchanged, so its format is whatever that query
        ''' expects.
        ''' </summary>
        Public Function GetComprobantesByUUIDs(UUIDs As String) As DataTable
            Return _RecepcionPagosDAO.GetComprobantesByUUIDs(UUIDs)
        End Function

        'Funcion provisional para crear o editar el reporte que cargara datos para el subset
        Public Function GetReportePAGRec() As Integer
            Try
                Dim objReportBAL As New CLS_ReportBAL
                Dim ReportCode As String = "ValidaNET_PagosRecibidas"

                Dim objReportInfo As CLS_ReportInfo = objReportBAL.GetReport(ReportCode)
                ' A lookup that returns Nothing or an Id of 0 or less is treated as absent, and a
                ' new, empty report object is filled instead.
                If objReportInfo Is Nothing OrElse objReportInfo.Id <= 0 Then
                    objReportInfo = New CLS_ReportInfo
                End If
                With objReportInfo
                    .Name = ReportCode
                    .Description = ReportCode
                    .ReportType = CLS_ReportInfo.eReportType.Consulta
                    ' The SQL comes from the DAO, so each saving call overwrites the stored
                    ' statement with the current query text.
                    .SQLStatement = _RecepcionPagosDAO.QueryRepPagosRecibidos()
                End With
                Dim lstQuestionsTmp As New List(Of CLS_ReportQuestionInfo)
                Dim objReportQuestionInfo As New CLS_ReportQuestionInfo
                Dim objReportQuestionInfo2 As New CLS_ReportQuestionInfo
                Dim objReportQuestionInfo3 As New CLS_ReportQuestionInfo
                objReportQuestionInfo.FilterName = "@UUID"
                objReportQuestionInfo.FilterPrompt = "UUID"
                objReportQuestionInfo.FieldType = "TEXTO"
                objReportQuestionInfo.CompareOperator = "Igual a"
                objReportQuestionInfo.Obligatorio = True
                lstQuestionsTmp.Add(objReportQuestionInfo)
                Dim objId As Integer
                ' Saving is gated by the report's own ActualizarPorChk flag. When it is False,
                ' neither the report nor its questions are written, and objId stays 0.
                If objReportInfo.ActualizarPorChk Then
                    objId = objReportBAL.Save(objReportInfo, lstQuestionsTmp)
                End If

                ' A positive Id on the object wins; otherwise the value Save returned is used. For
                ' example, a new report whose Id is still 0 after saving returns Save's id, and a
                ' new report with the flag clear returns 0.
                If objReportInfo.Id > 0 Then
                    GetReportePAGRec = objReportInfo.Id
                Else
                    GetReportePAGRec = objId
                End If
                objReportInfo = Nothing
            Catch ex As Exception
            End Try
        End Function

#End Region

#Region "Repositorio_Subconjunto_AlmacenDrogas"
        'funcion provisional para actualizacion y creacion de reporte y/o SP 
        Public Overridable Function RepSubConPagosAlmacenDrogas() As Integer
            Dim Vreturn As Integer = 0
            Dim ReportCode As String = ""
            Dim ReportQry As String = ""
            ' The DAO call runs before the report is registered and on every call, even when the
            ' report ends up not being saved.
            _RecepcionPagosDAO.GetStoredProcedureSubAlmacenDrogas()
            ' The two parameter names in the EXEC statement are the same as the FilterName values
            ' defined below; keep them identical when editing either.
            ReportQry = "EXEC SP_RPT_Pagos_Sub2 @FHAINI,@FHAFIN"
            ReportCode = "Pagos-Subconjunto_AlmacenDrogas"
            Dim objReportBAL As New CLS_ReportBAL
            Dim objReportInfo As CLS_ReportInfo = objReportBAL.GetReport(ReportCode)
            If objReportInfo Is Nothing OrElse objReportInfo.Id <= 0 Then
                objReportInfo = New CLS_ReportInfo
            End If
            With objReportInfo
                .Name = ReportCode
                .Description = "Pagos-Subconjunto_AlmacenDrogas"
                .ReportType = CLS_ReportInfo.eReportType.Consulta
                .SQLStatement = ReportQry
            End With
            Dim lstQuestionsTmp As New List(Of CLS_ReportQuestionInfo)
            'preguntar fechra inicio, fecha fin.
            Dim objReportQuestionInfo As New CLS_ReportQuestionInfo
            Dim objReportQuestionInfo2 As New CLS_ReportQuestionInfo
            ' Both dates are mandatory FECHA filters, asked as the start and end of the range.
            objReportQuestionInfo.FilterName = "@FHAINI"
            objReportQuestionInfo.FilterPrompt = "FECHA INICIAL"
            objReportQuestionInfo.FieldType = "FECHA"
            objReportQuestionInfo.CompareOperator = "Igual a"
            objReportQuestionInfo.Obligatorio = True
            lstQuestionsTmp.Add(objReportQuestionInfo)
            objReportQuestionInfo2.FilterName = "@FHAFIN"
            objReportQuestionInfo2.FilterPrompt = "FECHA FINAL"
            objReportQuestionInfo2.FieldType = "FECHA"
            objReportQuestionInfo2.CompareOperator = "Igual a"
            objReportQuestionInfo2.Obligatorio = True
            lstQuestionsTmp.Add(objReportQuestionInfo2)
            ' Vreturn stays 0 unless the flag allows Save to run.
            If objReportInfo.ActualizarPorChk Then
                Vreturn = objReportBAL.Save(objReportInfo, lstQuestionsTmp)
            End If
            If objReportInfo.Id > 0 Then
                Vreturn = objReportInfo.Id
            Else
                Vreturn = Vreturn
            End If
            objReportInfo = Nothing
            Return Vreturn
        End Function

        ''' <summary>
        ''' Returns the subset for m_DefaultSubsetCode3. A stored subset that lacks processes or a
        ''' header relationship field is repaired; when none is stored, a new one is built. Returns
        ''' Nothing when no subset is stored and the header report "Pagos-Subconjunto_AlmacenDrogas"
        ''' has no positive id.
        ''' </summary>
        Public Function GetOrCreateSubsetAlmacenDrogas() As CLS_SubsetInfo
            Dim objSubSet As New CLS_SubSet
            Dim objSubSetInfo As CLS_SubsetInfo = Nothing
            'se obtiene la configuracion del subset
            objSubSetInfo = objSubSet.GetSubSetConfiguration(m_DefaultSubsetCode3)
            If Not objSubSetInfo Is Nothing Then
                ' Either gap triggers a repair and a save; a subset that has both processes and a
                ' relationship field is returned untouched.
                If objSubSetInfo.Processes.Count = 0 Or String.IsNullOrEmpty(objSubSetInfo.RelationShipFieldEnc) Then
                    ' Only the detail report id is looked up in the repair; the header source
                    ' already stored is kept as it is.
                    Dim lngReportId As Integer = (New CLS_ReportBAL).GetId("Fact_Pagos-Subconjunto_AlmacenDrogas")
                    Dim lstProcesses As New List(Of CLS_SubsetProcessInfo)
                    lstProcesses = Conf_ProcesosPagos()
                    '    ASIGNACION DE PROCESOS O ACCIONES AL SUBCONJUNTO
                    If objSubSetInfo.Processes.Count = 0 Then
                        For Each objProcessInfoTmp In lstProcesses
                            objSubSetInfo.Processes.Add(objProcessInfoTmp)
                        Next
                    End If
                    ' The detail source and both relationship fields are written only when the
                    ' header field is empty, so a stored detail configuration is not overwritten.
                    If String.IsNullOrEmpty(objSubSetInfo.RelationShipFieldEnc) Then
                        objSubSetInfo.SourceDetail = True
                        objSubSetInfo.SourceIdDetail = lngReportId
                        objSubSetInfo.SourceTypeDetail = CLS_SubsetInfo.eSubSetSourceType.Reporte
                        ' Header rows are matched to detail rows where the header UUID equals the
                        ' detail UUIDP.
                        objSubSetInfo.RelationShipFieldEnc = "UUID" ' campo clave relacion
                        objSubSetInfo.RelationShipFieldDet = "UUIDP" ' campo clave relacion
                    End If
                    ' Save's return becomes the Id, so the object returned to the caller carries
                    ' the saved row's id.
                    objSubSetInfo.Id = objSubSet.Save(objSubSetInfo)
                End If
                Return objSubSetInfo
            Else
                Dim objReportBAL As New CLS_ReportBAL
                ' Header and detail ids are looked up by report code. Only the header id decides
                ' whether a subset is created; the detail id is stored whatever GetId returned.
                Dim lngReportId As Integer = objReportBAL.GetId("Pagos-Subconjunto_AlmacenDrogas")
                Dim lngReportIdDet As Integer = objReportBAL.GetId("Fact_Pagos-Subconjunto_AlmacenDrogas")
                If lngReportId > 0 Then
                    objSubSetInfo = New CLS_SubsetInfo
                    objSubSetInfo.Processes = New List(Of CLS_SubsetProcessInfo)
                    ' New subsets allow neither editing nor new rows but do allow multi-select,
                    ' and they show the Excel and preview buttons while hiding e-mail.
                    objSubSetInfo.AllowEdit = False
                    objSubSetInfo.AllowNew = False
                    objSubSetInfo.Code = m_DefaultSubsetCode3
                    objSubSetInfo.DisplayEmailButton = False
                    objSubSetInfo.DisplayExcelButton = True
                    objSubSetInfo.DisplayPreviewButton = True
                    objSubSetInfo.MultiSelect = True
                    objSubSetInfo.SourceId = lngReportId
                    objSubSetInfo.SourceType = CLS_SubsetInfo.eSubSetSourceType.Reporte
                    objSubSetInfo.Title = "Pagos Emitidos Almacen de Drogas"
                    objSubSetInfo.SourceDetail = True
                    objSubSetInfo.SourceIdDetail = lngReportIdDet
                    objSubSetInfo.SourceTypeDetail = CLS_SubsetInfo.eSubSetSourceType.Reporte
                    objSubSetInfo.RelationShipFieldEnc = "UUID" ' campo clave relacion
                    objSubSetInfo.RelationShipFieldDet = "UUIDP" ' campo clave relacion
                    Dim lstProcesses As New List(Of CLS_SubsetProcessInfo)
                    lstProcesses = Conf_ProcesosPagos()
                    For Each objProcessInfoTmp In lstProcesses
                        objSubSetInfo.Processes.Add(objProcessInfoTmp)
                    Next
                    objSubSetInfo.Id = objSubSet.Save(objSubSetInfo)
                    Return objSubSetInfo
                End If
            End If
        End Function
#End Region

        ''' <summary>
        ''' Passes the date range to the DAO unchanged.
        ''' </summary>
        Public Function GetComprobantesPagoByFechas(FHAINI As DateTime, FHAFIN As DateTime) As DataTable
            Return _RecepcionPagosDAO.GetComprobantesPagoByFechas(FHAINI, FHAFIN)
        End Function
#End Region
    End Class
End Namespace
