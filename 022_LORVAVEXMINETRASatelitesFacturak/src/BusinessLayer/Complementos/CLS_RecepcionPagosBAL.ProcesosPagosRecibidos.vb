' Builds the definitions the received-payments subset of CLS_RecepcionPagosBAL relies on: lists of
' external-program operations, a report over a stored procedure, and stored toolbar buttons. Each
' operation or button pairs an executable with a command-line template. Its &USR, &PASS, &NUM_DOC
' and &FECHAALTA tokens are left in place here, not replaced. One process list targets
' eFacturas.exe and the other ValidaNET.exe. The button method repeats the ValidaNET verbs, so a
' command changed in one place must be changed in the other. The report and button methods find an
' existing record by its keys, fill the found or new record, and save it through the report and
' button classes.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer.Complementos

    Partial Public Class CLS_RecepcionPagosBAL

#Region "Variables"

#End Region

#Region "Property"

#End Region

#Region "Config Sub Conjuntos"

#Region "Variables Locales"

#End Region

        ''' <summary>
        ''' Returns ten eFacturas.exe descriptors in a fixed order, each with the template user,
        ''' password, verb, document number, registration date. All are hidden (Visible False). If
        ''' anything inside the Try throws, the caller gets Nothing instead of a partially filled
        ''' list, so the result must be checked for Nothing before use.
        ''' </summary>
        Private Function Conf_ProcesosPagos() As List(Of CLS_SubsetProcessInfo)
            Dim lst_ops = New List(Of CLS_SubsetProcessInfo)
            Try
                'Deberan existir los eXE
                'Subconjuntos y Procesos
                Dim item = New CLS_SubsetProcessInfo
                With item
                    .ProcessName = Proc_VisualizarPago
                    .FullPath = "eFacturas.exe"
                    ' The only part that changes from entry to entry is the verb between &PASS and
                    ' &NUM_DOC, here VERPAGO; the & tokens stay as literal placeholders in this
                    ' list.
                    .Parameters = "&USR &PASS VERPAGO &NUM_DOC &FECHAALTA"
                    ' The first five entries (view, view XML, download XML, download PDF, send)
                    ' keep UpdateAfterExecution False; every entry from SUPRIMIRPAGO onward sets
                    ' it True.
                    .UpdateAfterExecution = False
                    .Visible = False
                End With
                lst_ops.Add(item)

                item = New CLS_SubsetProcessInfo
                With item
                    .ProcessName = Proc_VerXML
                    .FullPath = "eFacturas.exe"
                    .Parameters = "&USR &PASS VERXMLPAGOS &NUM_DOC &FECHAALTA"
                    .UpdateAfterExecution = False
                    .Visible = False
                End With
                lst_ops.Add(item)

                item = New CLS_SubsetProcessInfo
                With item
                    .ProcessName = Proc_DescargarXML
                    .FullPath = "eFacturas.exe"
                    .Parameters = "&USR &PASS EXPORTARXMLPAGOS &NUM_DOC &FECHAALTA"
                    .UpdateAfterExecution = False
                    .Visible = False
                End With
                lst_ops.Add(item)

                item = New CLS_SubsetProcessInfo
                With item
                    .ProcessName = Proc_DescargarPDF
                    .FullPath = "eFacturas.exe"
                    .Parameters = "&USR &PASS EXPORTARPDFPAGOS &NUM_DOC &FECHAALTA"
                    .UpdateAfterExecution = False
                    .Visible = False
                End With
                lst_ops.Add(item)

                item = New CLS_SubsetProcessInfo
                With item
                    .ProcessName = Proc_Enviar
                    .FullPath = "eFacturas.exe"
                    .Parameters = "&USR &PASS ENVIARPAGOS &NUM_DOC &FECHAALTA"
                    .UpdateAfterExecution = False
                    .Visible = False
                End With
                lst_ops.Add(item)

                item = New CLS_SubsetProcessInfo
                With item
                    .ProcessName = Proc_SuprimirPago
                    .FullPath = "eFacturas.exe"
                    .Parameters = "&USR &PASS SUPRIMIRPAGO &NUM_DOC &FECHAALTA"
                    ' From this entry through VALIDARESTATUSPAGOSAT, UpdateAfterExecution is True,
                    ' in contrast to the five read-style entries above.
                    .UpdateAfterExecution = True
                    .Visible = False
                End With
                lst_ops.Add(item)

                item = New CLS_SubsetProcessInfo
                With item
                    .ProcessName = Proc_Cancelar
                    .FullPath = "eFacturas.exe"
                    .Parameters = "&USR &PASS CANCELARPAGO &NUM_DOC &FECHAALTA"
                    .UpdateAfterExecution = True
                    .Visible = False
                End With
                lst_ops.Add(item)

                item = New CLS_SubsetProcessInfo
                With item
                    .ProcessName = Proc_TimbrarPago
                    .FullPath = "eFacturas.exe"
                    .Parameters = "&USR &PASS TIMBRARPAGOS &NUM_DOC &FECHAALTA"
                    .UpdateAfterExecution = True
                    .Visible = False
                End With
                lst_ops.Add(item)

                item = New CLS_SubsetProcessInfo
                With item
                    .ProcessName = Proc_EnviarAZalrevik
                    .FullPath = "eFacturas.exe"
                    .Parameters = "&USR &PASS IMPORT2ZALREVIK &NUM_DOC &FECHAALTA"
                    .UpdateAfterExecution = True
                    .Visible = False
                End With
                lst_ops.Add(item)

                item = New CLS_SubsetProcessInfo
                With item
                    .ProcessName = Proc_ValidarEstatusSAT
                    .FullPath = "eFacturas.exe"
                    .Parameters = "&USR &PASS VALIDARESTATUSPAGOSAT &NUM_DOC &FECHAALTA"
                    .UpdateAfterExecution = True
                    .Visible = False
                End With
                lst_ops.Add(item)

            Catch ex As Exception
                ' Nothing, not an empty list, signals failure; an empty list cannot occur on
                ' success because ten items are always added.
                Return Nothing
            End Try
            Return lst_ops
        End Function

        ''' <summary>
        ''' Finds or creates the report named Fact_Pagos-Recibidos-Subconjunto, sets its SQL and its
        ''' two mandatory filters, optionally saves it, and returns an id. The return is 0 when no
        ''' stored id is known and no save happened.
        ''' </summary>
        Public Overridable Function RepSubFacPagosRecibidos() As Integer


            Dim codigo As Integer = 0


            ' Called before the report is defined; the SQL set below calls
            ' SP_VALIDANET_FACTURAS_PAGOS_RECIBIDOS by name.
            _RecepcionPagosDAO.GetStoredProcedureFactRECPAG()

            Dim sql As String

            ' The placeholders @AN_ACT and @MES must stay identical to the FilterName values given
            ' to the two filters below, since those are the names the filters carry.
            sql = "EXEC SP_VALIDANET_FACTURAS_PAGOS_RECIBIDOS @AN_ACT,@MES"


            Dim br As New CLS_ReportBAL

            Dim report_name As String = "Fact_Pagos-Recibidos-Subconjunto"
            ' Lookup is by name only; a missing report or one with Id <= 0 is replaced by a new
            ' CLS_ReportInfo, so the fields below are written either onto the stored record or
            ' onto a fresh one.
            Dim report As CLS_ReportInfo = br.GetReport(report_name)
            If report Is Nothing OrElse report.Id <= 0 Then
                report = New CLS_ReportInfo
            End If
            With report
                .Name = report_name
                .Description = "Obtiene las Facturas de los Pagos recibidos  del Mes"
                ' FromSQLView marks the report as driven by the SQLStatement text assigned next
                ' rather than by another source.
                .ReportType = CLS_ReportInfo.eReportType.FromSQLView
                .SQLStatement = sql
                'Preparando Filtros
                Dim filters As New List(Of CLS_ReportQuestionInfo)
                ' Two separate filter objects are needed because each is added to the list by
                ' reference; reusing one object would leave both entries describing the month.
                Dim filter As New CLS_ReportQuestionInfo
                Dim filter1 As New CLS_ReportQuestionInfo
                With filter
                    .FilterName = "@AN_ACT"
                    .FilterPrompt = "AÑO"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                    ' The year prompt takes its help list from CLS_AniosBAL, the month prompt from
                    ' CLS_MesesBAL; both are text fields compared with "=" and are mandatory.
                    .HelpId = CLS_AniosBAL.GetHelp_Anios()
                    .Obligatorio = True
                End With
                filters.Add(filter)
                With filter1
                    .FilterName = "@MES"
                    .FilterPrompt = "MES"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                    .HelpId = CLS_MesesBAL.GetHelp_Meses()
                    .Obligatorio = True
                End With
                filters.Add(filter1)

                ' Nothing is persisted unless ActualizarPorChk is set on the report; when it is,
                ' codigo takes whatever br.Save returns.
                If .ActualizarPorChk Then
                    codigo = br.Save(report, filters)
                End If
                ' Worked cases: a stored report with Id 42 returns 42 whether or not Save ran; a
                ' new report that was not saved returns 0; a new report that was saved returns
                ' Save's result when report.Id is still 0 afterwards.
                If .Id > 0 Then
                    codigo = report.Id
                Else
                    codigo = codigo
                End If
            End With


            Return codigo
        End Function

        ''' <summary>
        ''' Returns five ValidaNET.exe descriptors. Their templates carry only user, password, verb
        ''' and document number, with no &amp;FECHAALTA. On an exception it returns Nothing, as the
        ''' eFacturas list does.
        ''' </summary>
        Private Function Conf_ProcesosPagosRecibidos() As List(Of CLS_SubsetProcessInfo)
            Dim lst_ops = New List(Of CLS_SubsetProcessInfo)
            Try
                'Deberan existir los eXE
                'Subconjuntos y Procesos
                Dim item As New CLS_SubsetProcessInfo
                With item
                    .ProcessName = Proc_VisualizarPago
                    .FullPath = "ValidaNET.exe"
                    ' VRECPAG here, and the other four verbs in this list, are repeated in the
                    ' ExeParameters of the matching buttons in
                    ' AddBotonesVisualesToSubsetPagosRecibidos.
                    .Parameters = "&USR &PASS VRECPAG &NUM_DOC"
                    .UpdateAfterExecution = False
                    .Visible = False
                End With
                lst_ops.Add(item)

                item = New CLS_SubsetProcessInfo
                With item
                    .ProcessName = Proc_VerXML
                    .FullPath = "ValidaNET.exe"
                    .Parameters = "&USR &PASS VXMLRECPAG &NUM_DOC"
                    .UpdateAfterExecution = False
                    .Visible = False
                End With
                lst_ops.Add(item)

                item = New CLS_SubsetProcessInfo
                With item
                    .ProcessName = Proc_DescargarXML
                    .FullPath = "ValidaNET.exe"
                    .Parameters = "&USR &PASS EXPXMLRECPAG &NUM_DOC"
                    .UpdateAfterExecution = False
                    .Visible = False
                End With
                lst_ops.Add(item)

                item = New CLS_SubsetProcessInfo
                With item
                    .ProcessName = Proc_DescargarPDF
                    .FullPath = "ValidaNET.exe"
                    .Parameters = "&USR &PASS EXPPDFRECPAG &NUM_DOC"
                    .UpdateAfterExecution = False
                    .Visible = False
                End With
                lst_ops.Add(item)

                item = New CLS_SubsetProcessInfo
                With item
                    .ProcessName = Proc_EnviarAZalrevik
                    .FullPath = "ValidaNET.exe"
                    .Parameters = "&USR &PASS IMP2GDTRECPAG &NUM_DOC"
                    ' IMP2GDTRECPAG is the only entry in this list with UpdateAfterExecution True;
                    ' the view and export entries leave it False.
                    .UpdateAfterExecution = True
                    .Visible = False
                End With
                lst_ops.Add(item)


            Catch ex As Exception
                Return Nothing
            End Try
            Return lst_ops
        End Function


        ''' <summary>
        ''' For a configuration id, looks up six buttons by the keys id, program name, section and
        ''' prompt, fills each found or new record, and saves it. Icons are attached for the first
        ''' five when the icon file exists on disk.
        ''' </summary>
        Public Function AddBotonesVisualesToSubsetPagosRecibidos(ByVal IntegradorId As Integer) As Boolean
            Dim descartar As Boolean
            Dim iconFilePath As String = ""
            Dim idOk As Integer = 0
            ' An IntegradorId of 0 or less skips every lookup and save, and the method returns
            ' False.
            If IntegradorId > 0 Then
                Dim Busqueda_opciones As New CLS_Button
                Dim probar_Op As New CLS_ButtonInfo
                Dim lst_opciones As List(Of CLS_ButtonInfo)


                'Opcion 1
                probar_Op = New CLS_ButtonInfo
                lst_opciones = Busqueda_opciones.FindBy(probar_Op)

                ' The probe carries only the four key fields, so FindBy matches on the
                ' configuration id, SAT_VALIDANET_FAC_REC_PAG, SubsetSOR and the prompt text.
                probar_Op = New CLS_ButtonInfo
                With probar_Op
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.SAT_VALIDANET_FAC_REC_PAG.ToString()
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.SubsetSOR.ToString()
                    .Prompt = Proc_VisualizarPago
                End With

                lst_opciones = Busqueda_opciones.FindBy(probar_Op)
                If lst_opciones IsNot Nothing AndAlso lst_opciones.Count > 0 Then
                    ' When a match exists, the first returned record becomes the object that is
                    ' filled and saved, so the stored button is rewritten instead of a second one
                    ' being built from scratch.
                    probar_Op = lst_opciones.Item(0)

                End If

                ' Count is never negative, so this block runs whether or not a match was found;
                ' with no match it fills the probe object itself.
                If lst_opciones Is Nothing OrElse lst_opciones.Count >= 0 Then
                    With probar_Op
                        'recien viene de la tabla
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.SAT_VALIDANET_FAC_REC_PAG.ToString()
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.SubsetSOR.ToString()
                        .Prompt = Proc_VisualizarPago
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.nada
                        .Description = "Mediante esta opción usted podrá visualizar el Pago."
                        .ExeFullPath = "ValidaNET.exe"
                        ' Matches the VRECPAG template in Conf_ProcesosPagosRecibidos; changing
                        ' the verb or tokens here alone would make the button and the process list
                        ' launch different commands.
                        .ExeParameters = "&USR &PASS VRECPAG &NUM_DOC"
                        .OptionTypeId = CStr(0)
                        ' Order values in this method are 1, 2, 3, 4, 7 and 8.
                        .Order = 1
                        .ProcessType = CLS_ButtonInfo.eType.BTN_APP
                    End With
                    ' GetResourceIcon_Path is asked for the icon by key; IconPath is set only when
                    ' a non-empty path points to an existing file, and otherwise it keeps whatever
                    ' value the record already had.
                    iconFilePath = GetResourceIcon_Path("BtnTimbRet")
                    If Not String.IsNullOrEmpty(iconFilePath) Then
                        If System.IO.File.Exists(iconFilePath) Then
                            probar_Op.IconPath = iconFilePath
                        End If
                    End If
                    ' The id returned by Save is what the icon upload is attached to, so the
                    ' upload must come after the save; it is stamped with the current user's
                    ' initials from PROCNASA.Global.gUsuario.
                    idOk = Busqueda_opciones.Save(probar_Op)
                    If Not String.IsNullOrEmpty(iconFilePath) AndAlso System.IO.File.Exists(iconFilePath) Then
                        Busqueda_opciones.UploadIconImageFile(idOk, iconFilePath, PROCNASA.[Global].gUsuario.Iniciales)
                    End If
                End If


                'Opcion 2
                probar_Op = New CLS_ButtonInfo
                With probar_Op
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.SAT_VALIDANET_FAC_REC_PAG.ToString()
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.SubsetSOR.ToString()
                    .Prompt = Proc_VerXML
                End With

                ' Same lookup, fill and save pattern for the view-XML button, keyed by
                ' Proc_VerXML, with Order 2 and the VXMLRECPAG template.
                lst_opciones = Busqueda_opciones.FindBy(probar_Op)
                If lst_opciones IsNot Nothing AndAlso lst_opciones.Count > 0 Then
                    probar_Op = lst_opciones.Item(0)

                End If

                If lst_opciones Is Nothing OrElse lst_opciones.Count >= 0 Then
                    With probar_Op
                        'recien viene de la tabla
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.SAT_VALIDANET_FAC_REC_PAG.ToString()
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.SubsetSOR.ToString()
                        .Prompt = Proc_VerXML
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.nada
                        .Description = "Mediante esta opción usted podrá visualizar el XML de Pago."
                        .ExeFullPath = "ValidaNET.exe"
                        .ExeParameters = "&USR &PASS VXMLRECPAG &NUM_DOC"
                        .OptionTypeId = CStr(0)
                        .Order = 2
                        .ProcessType = CLS_ButtonInfo.eType.BTN_APP
                    End With
                    ' Icon key BtnVerXML; the same exists-on-disk check decides both IconPath and
                    ' the upload after saving.
                    iconFilePath = GetResourceIcon_Path("BtnVerXML")
                    If Not String.IsNullOrEmpty(iconFilePath) Then
                        If System.IO.File.Exists(iconFilePath) Then
                            probar_Op.IconPath = iconFilePath
                        End If
                    End If
                    idOk = Busqueda_opciones.Save(probar_Op)
                    If Not String.IsNullOrEmpty(iconFilePath) AndAlso System.IO.File.Exists(iconFilePath) Then
                        Busqueda_opciones.UploadIconImageFile(idOk, iconFilePath, PROCNASA.[Global].gUsuario.Iniciales)
                    End If
                End If

                'Opcion 3
                probar_Op = New CLS_ButtonInfo
                With probar_Op
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.SAT_VALIDANET_FAC_REC_PAG.ToString()
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.SubsetSOR.ToString()
                    .Prompt = Proc_DescargarXML
                End With

                ' Download-XML button keyed by Proc_DescargarXML; its EXPXMLRECPAG template must
                ' stay in step with the ValidaNET process list.
                lst_opciones = Busqueda_opciones.FindBy(probar_Op)
                If lst_opciones IsNot Nothing AndAlso lst_opciones.Count > 0 Then
                    probar_Op = lst_opciones.Item(0)

                End If

                If lst_opciones Is Nothing OrElse lst_opciones.Count >= 0 Then
                    With probar_Op
                        'recien viene de la tabla
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.SAT_VALIDANET_FAC_REC_PAG.ToString()
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.SubsetSOR.ToString()
                        .Prompt = Proc_DescargarXML
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.nada
                        .Description = "Mediante esta opción usted podrá Descargar el XML del Pago."
                        .ExeFullPath = "ValidaNET.exe"
                        .ExeParameters = "&USR &PASS EXPXMLRECPAG &NUM_DOC"
                        .OptionTypeId = CStr(0)
                        .Order = 3
                        .ProcessType = CLS_ButtonInfo.eType.BTN_APP
                    End With
                    iconFilePath = GetResourceIcon_Path("BtnExpXML")
                    If Not String.IsNullOrEmpty(iconFilePath) Then
                        If System.IO.File.Exists(iconFilePath) Then
                            probar_Op.IconPath = iconFilePath
                        End If
                    End If
                    idOk = Busqueda_opciones.Save(probar_Op)
                    If Not String.IsNullOrEmpty(iconFilePath) AndAlso System.IO.File.Exists(iconFilePath) Then
                        Busqueda_opciones.UploadIconImageFile(idOk, iconFilePath, PROCNASA.[Global].gUsuario.Iniciales)
                    End If
                End If


                'Opcion 5
                probar_Op = New CLS_ButtonInfo
                With probar_Op
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.SAT_VALIDANET_FAC_REC_PAG.ToString()
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.SubsetSOR.ToString()
                    .Prompt = Proc_DescargarPDF
                End With

                ' Download-PDF button keyed by Proc_DescargarPDF, saved with Order 4 and the
                ' EXPPDFRECPAG template from the ValidaNET list.
                lst_opciones = Busqueda_opciones.FindBy(probar_Op)
                If lst_opciones IsNot Nothing AndAlso lst_opciones.Count > 0 Then
                    probar_Op = lst_opciones.Item(0)

                End If

                If lst_opciones Is Nothing OrElse lst_opciones.Count >= 0 Then
                    With probar_Op
                        'recien viene de la tabla
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.SAT_VALIDANET_FAC_REC_PAG.ToString()
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.SubsetSOR.ToString()
                        .Prompt = Proc_DescargarPDF
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.nada
                        .Description = "Mediante esta opción usted podrá exportar el PDF de las retenciones generadas."
                        .ExeFullPath = "ValidaNET.exe"
                        .ExeParameters = "&USR &PASS EXPPDFRECPAG &NUM_DOC"
                        .OptionTypeId = CStr(0)
                        .Order = 4
                        .ProcessType = CLS_ButtonInfo.eType.BTN_APP
                    End With
                    iconFilePath = GetResourceIcon_Path("BtnExpPDF")
                    If Not String.IsNullOrEmpty(iconFilePath) Then
                        If System.IO.File.Exists(iconFilePath) Then
                            probar_Op.IconPath = iconFilePath
                        End If
                    End If
                    idOk = Busqueda_opciones.Save(probar_Op)
                    If Not String.IsNullOrEmpty(iconFilePath) AndAlso System.IO.File.Exists(iconFilePath) Then
                        Busqueda_opciones.UploadIconImageFile(idOk, iconFilePath, PROCNASA.[Global].gUsuario.Iniciales)
                    End If
                End If


                'Opcion 6
                probar_Op = New CLS_ButtonInfo
                With probar_Op
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.SAT_VALIDANET_FAC_REC_PAG.ToString()
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.SubsetSOR.ToString()
                    .Prompt = Proc_EnviarAZalrevik
                End With

                ' The lookup matches on Proc_EnviarAZalrevik, but the record is saved with the
                ' literal prompt "Enviar a Zalrevik", so a later run finds this record only when
                ' the two texts are equal.
                lst_opciones = Busqueda_opciones.FindBy(probar_Op)
                If lst_opciones IsNot Nothing AndAlso lst_opciones.Count > 0 Then
                    probar_Op = lst_opciones.Item(0)

                End If

                If lst_opciones Is Nothing OrElse lst_opciones.Count >= 0 Then
                    With probar_Op
                        'recien viene de la tabla
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.SAT_VALIDANET_FAC_REC_PAG.ToString()
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.SubsetSOR.ToString()
                        .Prompt = "Enviar a Zalrevik"
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.nada
                        .Description = "Mediante esta opción usted podrá importar pagos a Zalrevik."
                        .ExeFullPath = "ValidaNET.exe"
                        ' IMP2GDTRECPAG mirrors the only ValidaNET process entry that has
                        ' UpdateAfterExecution True.
                        .ExeParameters = "&USR &PASS IMP2GDTRECPAG &NUM_DOC"
                        .OptionTypeId = CStr(0)
                        .Order = 7
                        .ProcessType = CLS_ButtonInfo.eType.BTN_APP
                    End With
                    iconFilePath = GetResourceIcon_Path("BtnImport2Zalrevik")
                    If Not String.IsNullOrEmpty(iconFilePath) Then
                        If System.IO.File.Exists(iconFilePath) Then
                            probar_Op.IconPath = iconFilePath
                        End If
                    End If
                    idOk = Busqueda_opciones.Save(probar_Op)
                    If Not String.IsNullOrEmpty(iconFilePath) AndAlso System.IO.File.Exists(iconFilePath) Then
                        Busqueda_opciones.UploadIconImageFile(idOk, iconFilePath, PROCNASA.[Global].gUsuario.Iniciales)
                    End If
                End If

                ' The linear-export button keyed by Proc_ExportLineal has no counterpart in either
                ' process list in this class.
                probar_Op = New CLS_ButtonInfo
                With probar_Op
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.SAT_VALIDANET_FAC_REC_PAG.ToString()
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.SubsetSOR.ToString()
                    .Prompt = Proc_ExportLineal
                End With

                lst_opciones = Busqueda_opciones.FindBy(probar_Op)
                If lst_opciones IsNot Nothing AndAlso lst_opciones.Count > 0 Then
                    probar_Op = lst_opciones.Item(0)

                End If

                If lst_opciones Is Nothing OrElse lst_opciones.Count >= 0 Then
                    With probar_Op
                        'recien viene de la tabla
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.SAT_VALIDANET_FAC_REC_PAG.ToString()
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.SubsetSOR.ToString()
                        .Prompt = Proc_ExportLineal
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.nada
                        .Description = "Mediante esta opción usted podrá exportar linealmente a EXCEL"
                        .ExeFullPath = "ValidaNET.exe"
                        ' Unlike the other buttons, this template passes &FECHAALTA and no
                        ' &NUM_DOC.
                        .ExeParameters = "&USR &PASS EXPORTLINEALRECPAG &FECHAALTA"
                        .OptionTypeId = CStr(0)
                        .Order = 8
                        .ProcessType = CLS_ButtonInfo.eType.BTN_APP
                    End With
                    ' This button gets no icon step, so any IconPath already on a found record is
                    ' saved unchanged.
                    idOk = Busqueda_opciones.Save(probar_Op)
                End If

            End If
            ' descartar is never assigned, so the result is False for every input, including after
            ' successful saves.
            Return descartar
        End Function
#End Region

    End Class


End Namespace
