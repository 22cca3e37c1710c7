' Registers and configures the received-payments section: the external-process definitions, a
' tabular report, and the toolbar buttons, and it also writes a stored payment document's XML to
' disk. Two private builders return fixed process lists: one for eFacturas.exe commands keyed by
' document number and registration date, one for ValidaNET.exe commands keyed by document number
' alone. AddBotonesVisualesToSubsetPagosRecibidos persists buttons, one by one, through
' CLS_Button, using the same command tokens as the ValidaNET.exe process list. The two
' ExportToXMLRECPAG functions look up a comprobante in the book behind the "eFact_ReceivedCFD"
' header table and save its CFDXML under a name built from the general configuration.
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BO
Imports LORVAVEX.PROCNASA.DA
Imports LORVAVEX.PROCNASA.EO
Imports Microsoft.VisualBasic.CoreLibNET
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.LegacyDA

Namespace BusinessLayer.Complementos

    Partial Public Class CLS_RecepcionPagosBAL


#Region "Pagos Recibidos"
        ''' <summary>
        ''' Builds ten process entries, all launching eFacturas.exe hidden; each entry pairs a Proc_
        ''' name with a command word that sits between the credential tokens and the document
        ''' tokens.
        ''' </summary>
        Private Function Conf_ProcesosPagos() As List(Of CLS_SubsetProcessInfo)
            Dim ArrProcessInfo As New List(Of CLS_SubsetProcessInfo)
            Try

                Dim ProcessInfo1 As New CLS_SubsetProcessInfo
                ProcessInfo1.ProcessName = Proc_VisualizarPago
                ProcessInfo1.FullPath = "eFacturas.exe"
                ' The &-prefixed tokens are stored as literal text in Parameters; only the command
                ' word changes from one entry to the next.
                ProcessInfo1.Parameters = "&USR &PASS VERPAGO &NUM_DOC &FECHAALTA"
                ProcessInfo1.UpdateAfterExecution = False
                ProcessInfo1.Visible = False
                ArrProcessInfo.Add(ProcessInfo1)

                ProcessInfo1 = New CLS_SubsetProcessInfo
                ProcessInfo1.ProcessName = Proc_VerXML
                ProcessInfo1.FullPath = "eFacturas.exe"
                ProcessInfo1.Parameters = "&USR &PASS VERXMLPAGOS &NUM_DOC &FECHAALTA"
                ProcessInfo1.UpdateAfterExecution = False
                ProcessInfo1.Visible = False
                ArrProcessInfo.Add(ProcessInfo1)

                ProcessInfo1 = New CLS_SubsetProcessInfo
                ProcessInfo1.ProcessName = Proc_DescargarXML
                ProcessInfo1.FullPath = "eFacturas.exe"
                ProcessInfo1.Parameters = "&USR &PASS EXPORTARXMLPAGOS &NUM_DOC &FECHAALTA"
                ProcessInfo1.UpdateAfterExecution = False
                ProcessInfo1.Visible = False
                ArrProcessInfo.Add(ProcessInfo1)

                ProcessInfo1 = New CLS_SubsetProcessInfo
                ProcessInfo1.ProcessName = Proc_DescargarPDF
                ProcessInfo1.FullPath = "eFacturas.exe"
                ProcessInfo1.Parameters = "&USR &PASS EXPORTARPDFPAGOS &NUM_DOC &FECHAALTA"
                ProcessInfo1.UpdateAfterExecution = False
                ProcessInfo1.Visible = False
                ArrProcessInfo.Add(ProcessInfo1)

                ProcessInfo1 = New CLS_SubsetProcessInfo
                ProcessInfo1.ProcessName = Proc_Enviar
                ProcessInfo1.FullPath = "eFacturas.exe"
                ProcessInfo1.Parameters = "&USR &PASS ENVIARPAGOS &NUM_DOC &FECHAALTA"
                ProcessInfo1.UpdateAfterExecution = False
                ProcessInfo1.Visible = False
                ArrProcessInfo.Add(ProcessInfo1)

                ProcessInfo1 = New CLS_SubsetProcessInfo
                ProcessInfo1.ProcessName = Proc_SuprimirPago
                ProcessInfo1.FullPath = "eFacturas.exe"
                ProcessInfo1.Parameters = "&USR &PASS SUPRIMIRPAGO &NUM_DOC &FECHAALTA"
                ' From this entry on, every process in the list sets UpdateAfterExecution to True
                ' (delete, cancel, stamp, send to Zalrevik, validate status); the five before it
                ' set it to False.
                ProcessInfo1.UpdateAfterExecution = True
                ProcessInfo1.Visible = False
                ArrProcessInfo.Add(ProcessInfo1)

                ProcessInfo1 = New CLS_SubsetProcessInfo
                ProcessInfo1.ProcessName = Proc_Cancelar
                ProcessInfo1.FullPath = "eFacturas.exe"
                ProcessInfo1.Parameters = "&USR &PASS CANCELARPAGO &NUM_DOC &FECHAALTA"
                ProcessInfo1.UpdateAfterExecution = True
                ProcessInfo1.Visible = False
                ArrProcessInfo.Add(ProcessInfo1)

                ProcessInfo1 = New CLS_SubsetProcessInfo
                ProcessInfo1.ProcessName = Proc_TimbrarPago
                ProcessInfo1.FullPath = "eFacturas.exe"
                ProcessInfo1.Parameters = "&USR &PASS TIMBRARPAGOS &NUM_DOC &FECHAALTA"
                ProcessInfo1.UpdateAfterExecution = True
                ProcessInfo1.Visible = False
                ArrProcessInfo.Add(ProcessInfo1)

                ProcessInfo1 = New CLS_SubsetProcessInfo
                ProcessInfo1.ProcessName = Proc_EnviarAZalrevik
                ProcessInfo1.FullPath = "eFacturas.exe"
                ProcessInfo1.Parameters = "&USR &PASS IMPORT2ZALREVIK &NUM_DOC &FECHAALTA"
                ProcessInfo1.UpdateAfterExecution = True
                ProcessInfo1.Visible = False
                ArrProcessInfo.Add(ProcessInfo1)


                ProcessInfo1 = New CLS_SubsetProcessInfo
                ProcessInfo1.ProcessName = Proc_ValidarEstatusSAT
                ProcessInfo1.FullPath = "eFacturas.exe"
                ProcessInfo1.Parameters = "&USR &PASS VALIDARESTATUSPAGOSAT &NUM_DOC &FECHAALTA"
                ProcessInfo1.UpdateAfterExecution = True
                ProcessInfo1.Visible = False
                ArrProcessInfo.Add(ProcessInfo1)

            Catch ex As Exception
                ' Any exception while filling the list makes the caller receive Nothing, not a
                ' partial list, so callers must check for Nothing before iterating.
                Return Nothing
            End Try
            ' Normal exit returns the ten entries in the order they were added.
            Return ArrProcessInfo
        End Function

        ''' <summary>
        ''' Finds or creates the report definition named "Fact_Pagos-Recibidos-Subconjunto", sets
        ''' its SQL and two mandatory filters, saves it only when its ActualizarPorChk flag is set,
        ''' and returns the report Id or 0.
        ''' </summary>
        Public Overridable Function RepSubFacPagosRecibidos() As Integer
            Dim intResultado As Integer = 0
            ' Called on the DAO field before the report definition is looked up or built.
            _RecepcionPagosDAO.GetStoredProcedureFactRECPAG()
            ' The @AN_ACT and @MES placeholders are filled from the two report questions below,
            ' whose FilterName values are exactly these strings.
            Dim sql As String = "EXEC SP_VALIDANET_FACTURAS_PAGOS_RECIBIDOS @AN_ACT,@MES"

            Dim RptBAL As New CLS_ReportBAL
            Dim reportdescripcion = "Fact_Pagos-Recibidos-Subconjunto" 'Nombre del reporte

            Dim ReportEO As CLS_ReportInfo = RptBAL.GetReport(reportdescripcion)
            ' A missing report, or one with Id 0 or less, is replaced by a fresh CLS_ReportInfo,
            ' so the With block always works on a non-null object.
            If ReportEO Is Nothing OrElse ReportEO.Id <= 0 Then
                ReportEO = New CLS_ReportInfo
            End If

            With ReportEO
                .Name = reportdescripcion
                .Description = "Obtiene las Facturas de los Pagos recibidos  del Mes"
                .ReportType = CLS_ReportInfo.eReportType.Tabular
                .SQLStatement = sql
                Dim ListQuestions As New List(Of CLS_ReportQuestionInfo)

                Dim FiltroAño As New CLS_ReportQuestionInfo
                Dim FiltroMes As New CLS_ReportQuestionInfo

                ' Year filter: a text field compared with "=", required, and given the help list
                ' from CLS_AniosBAL.
                FiltroAño.FilterName = "@AN_ACT"
                FiltroAño.FilterPrompt = "AÑO"
                FiltroAño.FieldType = "TEXTO"
                FiltroAño.CompareOperator = "="
                FiltroAño.HelpId = CLS_AniosBAL.GetHelp_Anios()
                FiltroAño.Obligatorio = True
                ListQuestions.Add(FiltroAño)


                FiltroMes.FilterName = "@MES"
                FiltroMes.FilterPrompt = "MES"
                FiltroMes.FieldType = "TEXTO"
                FiltroMes.CompareOperator = "="
                ' Month filter mirrors the year filter but takes its help list from CLS_MesesBAL.
                FiltroMes.HelpId = CLS_MesesBAL.GetHelp_Meses()
                FiltroMes.Obligatorio = True
                ListQuestions.Add(FiltroMes)


                ' The report and its questions are stored only when the object's ActualizarPorChk
                ' is True; otherwise intResultado stays 0 at this point.
                If .ActualizarPorChk Then
                    intResultado = RptBAL.Save(ReportEO, ListQuestions)
                End If

                ' A positive Id replaces the value returned by Save, so an existing report returns
                ' its own Id even when it was not saved. A freshly created report that was not
                ' saved keeps Id 0 and returns 0.
                If .Id > 0 Then
                    intResultado = .Id
                End If
            End With
            Return intResultado
        End Function

#Region "Process"
        ''' <summary>
        ''' Builds five hidden ValidaNET.exe process entries for the received-payments subset: view,
        ''' view XML, export XML, export PDF and send to Zalrevik.
        ''' </summary>
        Private Function Conf_ProcesosPagosRecibidos() As List(Of CLS_SubsetProcessInfo)
            Dim ArrProcessInfo As New List(Of CLS_SubsetProcessInfo)
            Try

                Dim ProcessInfo1 As New CLS_SubsetProcessInfo
                ProcessInfo1.ProcessName = Proc_VisualizarPago
                ProcessInfo1.FullPath = "ValidaNET.exe"
                ' Unlike the eFacturas.exe list, these parameters end at &NUM_DOC with no
                ' &FECHAALTA. VRECPAG, VXMLRECPAG, EXPXMLRECPAG, EXPPDFRECPAG and IMP2GDTRECPAG
                ' are also the ExeParameters of the matching buttons below, so a change here must
                ' be made there too.
                ProcessInfo1.Parameters = "&USR &PASS VRECPAG &NUM_DOC"
                ProcessInfo1.UpdateAfterExecution = False
                ProcessInfo1.Visible = False
                ArrProcessInfo.Add(ProcessInfo1)

                ProcessInfo1 = New CLS_SubsetProcessInfo
                ProcessInfo1.ProcessName = Proc_VerXML
                ProcessInfo1.FullPath = "ValidaNET.exe"
                ProcessInfo1.Parameters = "&USR &PASS VXMLRECPAG &NUM_DOC"
                ProcessInfo1.UpdateAfterExecution = False
                ProcessInfo1.Visible = False
                ArrProcessInfo.Add(ProcessInfo1)

                ProcessInfo1 = New CLS_SubsetProcessInfo
                ProcessInfo1.ProcessName = Proc_DescargarXML
                ProcessInfo1.FullPath = "ValidaNET.exe"
                ProcessInfo1.Parameters = "&USR &PASS EXPXMLRECPAG &NUM_DOC"
                ProcessInfo1.UpdateAfterExecution = False
                ProcessInfo1.Visible = False
                ArrProcessInfo.Add(ProcessInfo1)

                ProcessInfo1 = New CLS_SubsetProcessInfo
                ProcessInfo1.ProcessName = Proc_DescargarPDF
                ProcessInfo1.FullPath = "ValidaNET.exe"
                ProcessInfo1.Parameters = "&USR &PASS EXPPDFRECPAG &NUM_DOC"
                ProcessInfo1.UpdateAfterExecution = False
                ProcessInfo1.Visible = False
                ArrProcessInfo.Add(ProcessInfo1)

                ProcessInfo1 = New CLS_SubsetProcessInfo
                ProcessInfo1.ProcessName = Proc_EnviarAZalrevik
                ProcessInfo1.FullPath = "ValidaNET.exe"
                ProcessInfo1.Parameters = "&USR &PASS IMP2GDTRECPAG &NUM_DOC"
                ' In this list only the send-to-Zalrevik entry sets UpdateAfterExecution to True.
                ProcessInfo1.UpdateAfterExecution = True
                ProcessInfo1.Visible = False
                ArrProcessInfo.Add(ProcessInfo1)

            Catch ex As Exception
                ' On any exception the caller receives Nothing instead of the list.
                Return Nothing
            End Try
            Return ArrProcessInfo
        End Function

#End Region

#Region "Botones visuales"

        ''' <summary>
        ''' Upserts six Polizas/Subconjunto buttons for the given configuration Id: view, view XML,
        ''' export XML, export PDF, send to Zalrevik and linear export, in that order. For Id 0 or
        ''' below nothing is touched and False is returned.
        ''' </summary>
        Public Function AddBotonesVisualesToSubsetPagosRecibidos(ByVal IntegradorId As Integer) As Boolean
            Dim strIconPath = ""
            Dim ButtonEO As New CLS_ButtonInfo
            Dim intButtonId = 0

            ' Every lookup and save below needs a positive IntegradorId, because the buttons are
            ' keyed by IdConfiguracion.
            If IntegradorId > 0 Then
                Dim buttonBAL As New CLS_Button

                ButtonEO = New CLS_ButtonInfo
                Dim lstButton = buttonBAL.FindBy(ButtonEO)

                ButtonEO = New CLS_ButtonInfo
                With ButtonEO
                    .IdConfiguracion = IntegradorId
                End With

                ' The lookup key is configuration Id + program name + section + Prompt. A button
                ' whose Prompt text changes is no longer found by this key, and a new one is
                ' created instead.
                With ButtonEO
                    .ProgramName = CLS_ButtonInfo.eProgramName.Polizas.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Subconjunto.ToString
                    .Prompt = Proc_VisualizarPago
                End With

                lstButton = buttonBAL.FindBy(ButtonEO)

                ' When matches exist, the first one is reused so that Save works on the stored
                ' record rather than adding a duplicate; any further matches are left untouched.
                If (Not lstButton Is Nothing) AndAlso lstButton.Count > 0 Then
                    ButtonEO = lstButton(0)
                End If

                ' The block runs whether the lookup returned Nothing, an empty list or matches, so
                ' each button is always written: either the matched record updated in place or the
                ' new object saved.
                If (lstButton Is Nothing) OrElse lstButton.Count >= 0 Then


                    With ButtonEO
                        ' Sets the key fields again on whichever object was chosen, so a reused
                        ' record keeps the same configuration, program, section and prompt that it
                        ' was found by.
                        .IdConfiguracion = IntegradorId
                    End With


                    With ButtonEO
                        .ProgramName = CLS_ButtonInfo.eProgramName.Polizas.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Subconjunto.ToString
                        .Prompt = Proc_VisualizarPago
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Boton
                        .Description = "Mediante esta opción usted podrá visualizar el Pago."
                        .ExeFullPath = "ValidaNET.exe"
                        .ExeParameters = "&USR &PASS VRECPAG &NUM_DOC"
                        .OptionTypeId = CLS_ButtonInfo.eProcessType.Proceso
                        ' Order sets the button's position; the six buttons use 1, 2, 3, 4, 7 and
                        ' 8.
                        .Order = 1
                        .ProcessType = CLS_ButtonInfo.eType.Button

                        ' GetResourceIcon_Path returns a path for the key; IconPath is set only
                        ' when that path is non-empty and the file exists, so a missing icon
                        ' leaves any IconPath already on a reused record as it was.
                        strIconPath = GetResourceIcon_Path("BtnTimbRet")
                        If Not String.IsNullOrEmpty(strIconPath) AndAlso File.Exists(strIconPath) Then
                            .IconPath = strIconPath
                        End If
                    End With

                    ' Save returns the button Id used for the icon upload. The upload repeats the
                    ' file check and records the current user's Iniciales from the global
                    ' gUsuario.
                    intButtonId = buttonBAL.Save(ButtonEO)
                    If Not String.IsNullOrEmpty(strIconPath) AndAlso File.Exists(strIconPath) Then
                        buttonBAL.UploadIconImageFile(intButtonId, strIconPath, gUsuario.Iniciales)
                    End If

                End If


                ' Each following button repeats the same steps: a fresh key object, FindBy, reuse
                ' of the first match, field overwrite, Save, then an optional icon upload.
                ButtonEO = New CLS_ButtonInfo
                With ButtonEO
                    .IdConfiguracion = IntegradorId
                End With

                With ButtonEO
                    .ProgramName = CLS_ButtonInfo.eProgramName.Polizas.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Subconjunto.ToString
                    .Prompt = Proc_VerXML
                End With

                lstButton = buttonBAL.FindBy(ButtonEO)

                If (Not lstButton Is Nothing) AndAlso lstButton.Count > 0 Then
                    ButtonEO = lstButton(0)
                End If

                If (lstButton Is Nothing) OrElse lstButton.Count >= 0 Then


                    With ButtonEO
                        .IdConfiguracion = IntegradorId
                    End With


                    With ButtonEO
                        .ProgramName = CLS_ButtonInfo.eProgramName.Polizas.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Subconjunto.ToString
                        .Prompt = Proc_VerXML
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Boton
                        .Description = "Mediante esta opción usted podrá visualizar el XML de Pago."
                        .ExeFullPath = "ValidaNET.exe"
                        .ExeParameters = "&USR &PASS VXMLRECPAG &NUM_DOC"
                        .OptionTypeId = CLS_ButtonInfo.eProcessType.Proceso
                        .Order = 2
                        .ProcessType = CLS_ButtonInfo.eType.Button

                        ' strIconPath is reassigned for each button, so the later upload check
                        ' always tests the icon chosen for this button, not one left over from the
                        ' previous button.
                        strIconPath = GetResourceIcon_Path("BtnVerXML")
                        If Not String.IsNullOrEmpty(strIconPath) AndAlso File.Exists(strIconPath) Then
                            .IconPath = strIconPath
                        End If
                    End With

                    intButtonId = buttonBAL.Save(ButtonEO)
                    If Not String.IsNullOrEmpty(strIconPath) AndAlso File.Exists(strIconPath) Then
                        buttonBAL.UploadIconImageFile(intButtonId, strIconPath, gUsuario.Iniciales)
                    End If

                End If


                ButtonEO = New CLS_ButtonInfo
                With ButtonEO
                    .IdConfiguracion = IntegradorId
                End With

                With ButtonEO
                    .ProgramName = CLS_ButtonInfo.eProgramName.Polizas.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Subconjunto.ToString
                    .Prompt = Proc_DescargarXML
                End With

                lstButton = buttonBAL.FindBy(ButtonEO)

                If (Not lstButton Is Nothing) AndAlso lstButton.Count > 0 Then
                    ButtonEO = lstButton(0)
                End If

                If (lstButton Is Nothing) OrElse lstButton.Count >= 0 Then


                    With ButtonEO
                        .IdConfiguracion = IntegradorId
                    End With


                    With ButtonEO
                        .ProgramName = CLS_ButtonInfo.eProgramName.Polizas.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Subconjunto.ToString
                        .Prompt = Proc_DescargarXML
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Boton
                        .Description = "Mediante esta opción usted podrá Descargar el XML del Pago."
                        .ExeFullPath = "ValidaNET.exe"
                        .ExeParameters = "&USR &PASS EXPXMLRECPAG &NUM_DOC"
                        .OptionTypeId = CLS_ButtonInfo.eProcessType.Proceso
                        .Order = 3
                        .ProcessType = CLS_ButtonInfo.eType.Button

                        strIconPath = GetResourceIcon_Path("BtnExpXML")
                        If Not String.IsNullOrEmpty(strIconPath) AndAlso File.Exists(strIconPath) Then
                            .IconPath = strIconPath
                        End If
                    End With

                    intButtonId = buttonBAL.Save(ButtonEO)
                    If Not String.IsNullOrEmpty(strIconPath) AndAlso File.Exists(strIconPath) Then
                        buttonBAL.UploadIconImageFile(intButtonId, strIconPath, gUsuario.Iniciales)
                    End If

                End If

                ButtonEO = New CLS_ButtonInfo
                With ButtonEO
                    .IdConfiguracion = IntegradorId
                End With

                With ButtonEO
                    .ProgramName = CLS_ButtonInfo.eProgramName.Polizas.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Subconjunto.ToString
                    .Prompt = Proc_DescargarPDF
                End With

                lstButton = buttonBAL.FindBy(ButtonEO)

                If (Not lstButton Is Nothing) AndAlso lstButton.Count > 0 Then
                    ButtonEO = lstButton(0)
                End If

                If (lstButton Is Nothing) OrElse lstButton.Count >= 0 Then


                    With ButtonEO
                        .IdConfiguracion = IntegradorId
                    End With


                    With ButtonEO
                        .ProgramName = CLS_ButtonInfo.eProgramName.Polizas.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Subconjunto.ToString
                        .Prompt = Proc_DescargarPDF
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Boton
                        ' The description text is stored as written; only Prompt and the key
                        ' fields are used for the lookup.
                        .Description = "Mediante esta opción usted podrá exportar el PDF de las retenciones generadas."
                        .ExeFullPath = "ValidaNET.exe"
                        .ExeParameters = "&USR &PASS EXPPDFRECPAG &NUM_DOC"
                        .OptionTypeId = CLS_ButtonInfo.eProcessType.Proceso
                        .Order = 4
                        .ProcessType = CLS_ButtonInfo.eType.Button

                        strIconPath = GetResourceIcon_Path("BtnExpPDF")
                        If Not String.IsNullOrEmpty(strIconPath) AndAlso File.Exists(strIconPath) Then
                            .IconPath = strIconPath
                        End If
                    End With

                    intButtonId = buttonBAL.Save(ButtonEO)
                    If Not String.IsNullOrEmpty(strIconPath) AndAlso File.Exists(strIconPath) Then
                        buttonBAL.UploadIconImageFile(intButtonId, strIconPath, gUsuario.Iniciales)
                    End If

                End If

                ButtonEO = New CLS_ButtonInfo
                With ButtonEO
                    .IdConfiguracion = IntegradorId
                End With

                With ButtonEO
                    .ProgramName = CLS_ButtonInfo.eProgramName.Polizas.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Subconjunto.ToString
                    ' The lookup uses Proc_EnviarAZalrevik, but the saved Prompt below is the
                    ' literal "Enviar a Zalrevik". Later runs only find this button again while
                    ' the two strings are equal.
                    .Prompt = Proc_EnviarAZalrevik
                End With

                lstButton = buttonBAL.FindBy(ButtonEO)

                If (Not lstButton Is Nothing) AndAlso lstButton.Count > 0 Then
                    ButtonEO = lstButton(0)
                End If

                If (lstButton Is Nothing) OrElse lstButton.Count >= 0 Then


                    With ButtonEO
                        .IdConfiguracion = IntegradorId
                    End With


                    With ButtonEO
                        .ProgramName = CLS_ButtonInfo.eProgramName.Polizas.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Subconjunto.ToString
                        .Prompt = "Enviar a Zalrevik"
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Boton
                        .Description = "Mediante esta opción usted podrá importar pagos a Zalrevik."
                        .ExeFullPath = "ValidaNET.exe"
                        .ExeParameters = "&USR &PASS IMP2GDTRECPAG &NUM_DOC"
                        .OptionTypeId = CLS_ButtonInfo.eProcessType.Proceso
                        ' Order 7 follows Order 4 directly; no button in this method takes 5 or 6.
                        .Order = 7
                        .ProcessType = CLS_ButtonInfo.eType.Button

                        strIconPath = GetResourceIcon_Path("BtnImport2Zalrevik")
                        If Not String.IsNullOrEmpty(strIconPath) AndAlso File.Exists(strIconPath) Then
                            .IconPath = strIconPath
                        End If
                    End With

                    intButtonId = buttonBAL.Save(ButtonEO)
                    If Not String.IsNullOrEmpty(strIconPath) AndAlso File.Exists(strIconPath) Then
                        buttonBAL.UploadIconImageFile(intButtonId, strIconPath, gUsuario.Iniciales)
                    End If

                End If

                'Agregar Exportar Lineal
                ButtonEO = New CLS_ButtonInfo
                With ButtonEO
                    .IdConfiguracion = IntegradorId
                End With

                With ButtonEO
                    .ProgramName = CLS_ButtonInfo.eProgramName.Polizas.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Subconjunto.ToString
                    ' Linear export button: same lookup-and-upsert pattern, but it is saved
                    ' without any icon step.
                    .Prompt = Proc_ExportLineal
                End With

                lstButton = buttonBAL.FindBy(ButtonEO)

                If (Not lstButton Is Nothing) AndAlso lstButton.Count > 0 Then
                    ButtonEO = lstButton(0)
                End If

                If (lstButton Is Nothing) OrElse lstButton.Count >= 0 Then


                    With ButtonEO
                        .IdConfiguracion = IntegradorId
                    End With


                    With ButtonEO
                        .ProgramName = CLS_ButtonInfo.eProgramName.Polizas.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Subconjunto.ToString
                        .Prompt = Proc_ExportLineal
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Boton
                        .Description = "Mediante esta opción usted podrá exportar linealmente a EXCEL"
                        .ExeFullPath = "ValidaNET.exe"
                        ' This is the only button whose parameters end with &FECHAALTA instead of
                        ' &NUM_DOC.
                        .ExeParameters = "&USR &PASS EXPORTLINEALRECPAG &FECHAALTA"
                        .OptionTypeId = CLS_ButtonInfo.eProcessType.Proceso
                        .Order = 8
                        .ProcessType = CLS_ButtonInfo.eType.Button

                        ' Save sits inside the With block and its Id is not used further, because
                        ' no icon is uploaded for this button.
                        intButtonId = buttonBAL.Save(ButtonEO)

                    End With


                End If
            End If

            ' True for any positive IntegradorId, whatever the individual saves returned; False
            ' only when the guard skipped all work.
            Return IntegradorId > 0
        End Function


#End Region


#End Region

        ''' <summary>
        ''' Loads the comprobante with Num_Doc = folio from the book behind the "eFact_ReceivedCFD"
        ''' header table, writes its CFDXML into folder, and returns the bare file name. Declared
        ''' without a return type, so callers get that string as Object.
        ''' </summary>
        Public Function ExportToXMLRECPAG(folio As Integer, folder As String)

            Dim DA As New CLS_RecepcionPagosDAO
            Dim mBAL As New CLS_MAESTRA
            ' The table-name and book-Id lookups run against the system connection string, not a
            ' company database.
            mBAL.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            Dim ComproBAL As New CLS_ComprobanteBAL
            Dim facturaEO As CLS_ComprobanteInfo
            ' The logical name is first resolved to a physical header table, then to its book Id;
            ' both are needed before the comprobante can be fetched.
            Dim tableName As String = mBAL.GetHeaderTableName("eFact_ReceivedCFD")
            Dim bookId As Integer = mBAL.GetBookIdbyTableName(tableName)

            ' The folio is passed as Num_Doc together with the book Id. A Nothing result makes the
            ' next line fail before any file is written.
            facturaEO = ComproBAL.GetComprobanteByBookIdNum_Doc(folio, bookId)

            Dim XMLDOC2 As New XmlDocument
            ' Parsing happens before a file name is built, so malformed CFDXML throws an
            ' XmlException and leaves the folder unchanged.
            XMLDOC2.LoadXml(facturaEO.CFDXML)


            ''Conversion de cadena xml validado por sat A DataSet
            Dim lector As StringReader
            lector = New StringReader(facturaEO.CFDXML)
            Dim docto As New DataSet
            docto.ReadXml(lector)

            Dim fileName As String = ""

            ' Reloads the shared global gGeneralConfig on every call, replacing whatever value
            ' other code had set in it.
            gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            ' A configured FormatOutputName hands naming to GetComprobanteOutputFileName; only
            ' when it is missing or empty is the name built from the folio fields.
            If Not gGeneralConfig Is Nothing AndAlso Not String.IsNullOrEmpty(gGeneralConfig.FormatOutputName) Then
                fileName = String.Format("{0}.xml", ComproBAL.GetComprobanteOutputFileName(facturaEO))
            Else
                If Not String.IsNullOrEmpty(facturaEO.FolioSeries) Then
                    ' Example: FolioSeries "A" and FolioNumber 15 give "A15.xml"; with an empty
                    ' series the next branch gives "15.xml".
                    fileName = String.Format("{0}{1}.xml", facturaEO.FolioSeries, facturaEO.FolioNumber)
                Else
                    fileName = String.Format("{0}.xml", facturaEO.FolioNumber)
                End If
            End If


            Dim fullFileName As String = System.IO.Path.Combine(folder, fileName)

            ' XmlDocument.Save creates the file or overwrites one with the same name, so two
            ' comprobantes that produce the same name end with the later export in place.
            XMLDOC2.Save(fullFileName)

            ' Only the name is returned; callers that need the full path must combine it with
            ' folder themselves.
            Return fileName
        End Function

        ''' <summary>
        ''' Same lookup, parse and save steps as ExportToXMLRECPAG; only the name built when a
        ''' series is present differs.
        ''' </summary>
        Public Function ExportToXMLRECPAG2(folio As Integer, folder As String)


            Dim DA As New CLS_RecepcionPagosDAO
            Dim mBAL As New CLS_MAESTRA
            mBAL.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            Dim ComproBAL As New CLS_ComprobanteBAL
            Dim facturaEO As CLS_ComprobanteInfo
            Dim tableName As String = mBAL.GetHeaderTableName("eFact_ReceivedCFD")
            Dim bookId As Integer = mBAL.GetBookIdbyTableName(tableName)

            facturaEO = ComproBAL.GetComprobanteByBookIdNum_Doc(folio, bookId)

            Dim XMLDOC2 As New XmlDocument
            XMLDOC2.LoadXml(facturaEO.CFDXML)


            ''Conversion de cadena xml validado por sat A DataSet
            Dim lector As StringReader
            lector = New StringReader(facturaEO.CFDXML)
            Dim docto As New DataSet
            docto.ReadXml(lector)

            Dim fileName As String = ""

            gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            If Not gGeneralConfig Is Nothing AndAlso Not String.IsNullOrEmpty(gGeneralConfig.FormatOutputName) Then
                fileName = String.Format("{0}.xml", ComproBAL.GetComprobanteOutputFileName(facturaEO))
            Else
                If Not String.IsNullOrEmpty(facturaEO.FolioSeries) Then
                    ' Example: EmisorRFC "R1", series "A", number 15 and a UUID starting "abcde"
                    ' give "R1_A_15_abcde.xml". Substring(0, 5) needs a UUID that is non-null and
                    ' at least five characters long, or this line throws.
                    fileName = String.Format("{0}_{1}_{2}_{3}.xml", facturaEO.EmisorRFC, facturaEO.FolioSeries, facturaEO.FolioNumber, facturaEO.UUID.Substring(0, 5))
                Else
                    ' Without a series the name is the same as in ExportToXMLRECPAG, for example
                    ' "15.xml".
                    fileName = String.Format("{0}.xml", facturaEO.FolioNumber)
                End If
            End If

            Dim fullFileName As String = System.IO.Path.Combine(folder, fileName)

            XMLDOC2.Save(fullFileName)

            ' Returns the bare file name, as an Object, just like the first export function.
            Return fileName
        End Function

    End Class

End Namespace
