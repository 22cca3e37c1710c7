' Provisions the configuration records behind a payments subset: toolbar buttons, SQL report
' definitions and the subset itself, plus two thin pass-throughs to _RecepcionPagosDAO. Each
' provisioning method looks up what already exists, then creates, repairs or updates only as
' needed, so reruns are mostly idempotent. Buttons are keyed by configuration id, program name,
' section name and prompt text. Reports are looked up by title and saved only when their
' ActualizarPorChk flag is true. GetOrCreateSubsetAlmacenDrogas builds a new subset only when the
' report titled "Pagos-Subconjunto_AlmacenDrogas" already has a positive id, which
' RepSubConPagosAlmacenDrogas can provide, so that method should run first.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites
Imports LORVAVEX.MINETRA.CoreFoundation

Namespace BusinessLayer.Complementos
Partial Public Class CLS_RecepcionPagosBAL


    ''' <summary>
    ''' Ensures five buttons exist for IntegradorId in the SPTPagos_Cliente section of
    ''' CLS_RecepcionPagos. For each prompt it searches first and creates the button only when no
    ''' match is found. The fifth button, "Visualizar Factura", is also updated when it already
    ''' exists. Returns True only when IntegradorId is positive. Otherwise execution falls through
    ''' to End Function and the default Boolean, False, is returned with nothing touched.
    ''' </summary>
    Public Function AddBotonesVisualesToSubsetPagosProveedoresClientes(ByVal IntegradorId As Integer, ByVal satellite As Integer) As Boolean

        ' Holds the icon path of the button being processed. It is reassigned before each button's
        ' Save and upload.
        Dim m_linkpath As String = ""
        ' Receives the id returned by Save. That id must be passed to UploadIconImageFile, so the
        ' upload always comes after the save.
        Dim m_buttonId As Integer = 0


        'if Id corresponde a...
        If IntegradorId > 0 Then
            ' Single service instance used for every FindBy, Save and UploadIconImageFile call in
            ' this method.
            Dim mCLS_ButtonBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
            Dim nCLS_ButtonInfo As New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            Dim nCLS_ButtonInfo2 As New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            nCLS_ButtonInfo2 = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            Dim Boton = mCLS_ButtonBAL.FindBy(nCLS_ButtonInfo2)
            ' nCLS_ButtonInfo2 is the shared search key for all five buttons. Each block rewrites
            ' the same four fields, and only Prompt actually changes, so a button's existence is
            ' decided by its prompt text within this configuration and section.
            With nCLS_ButtonInfo2
                .IdConfiguracion = IntegradorId
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CLS_RecepcionPagos.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SPTPagos_Cliente.ToString
                .Prompt = "Visualizar Pago"
            End With
            Boton = mCLS_ButtonBAL.FindBy(nCLS_ButtonInfo2)
            ' A Nothing result and an empty collection both count as "not found". An existing
            ' match for this prompt is left exactly as stored.
            If Boton Is Nothing OrElse Boton.Count <= 0 Then
                With nCLS_ButtonInfo
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CLS_RecepcionPagos.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SPTPagos_Cliente.ToString
                    .Prompt = "Visualizar Pago"

                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.NONE
                    .Description = "Mediante esta opción usted podrá visualizar el Pago."
                    ' A satellite value of 0 selects Zalrevik.exe and any other value selects
                    ' AuditaNET.exe. The same rule applies to all five buttons.
                    .ExeFullPath = If(satellite = 0, "Zalrevik.exe", "AuditaNET.exe")
                    ' Command line for the launched program. The trailing token differs between
                    ' buttons: &UUID here, &NUM_DOC for "Ver XML".
                    .ExeParameters = "&USR &PASS VERPAGO &UUID"
                    .OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.NONE
                    ' Order positions the button among its siblings. The first four new buttons
                    ' get 1 through 4.
                    .Order = 1
                    .ProcessType = CLS_ButtonInfo.eType.MINETRA
                End With
                ' The icon is optional. If the resolved path is empty or the file is missing, the
                ' button is saved without IconPath and no upload happens. The same existence test
                ' is repeated after Save.
                m_linkpath = GetResourceIcon_Path("BtnTimbRet")
                If (Not String.IsNullOrEmpty(m_linkpath) AndAlso File.Exists(m_linkpath)) Then
                    nCLS_ButtonInfo.IconPath = m_linkpath
                End If
                ' Save returns the new button id, which the icon upload below needs.
                m_buttonId = mCLS_ButtonBAL.Save(nCLS_ButtonInfo)
                If (Not String.IsNullOrEmpty(m_linkpath) AndAlso File.Exists(m_linkpath)) Then
                    mCLS_ButtonBAL.UploadIconImageFile(m_buttonId, m_linkpath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                End If
            End If
            ' A fresh object for each new button keeps earlier values out of it. For example, if
            ' the "BtnVerXML" icon file is missing, IconPath stays unset instead of still holding
            ' the "BtnTimbRet" path from the previous button.
            nCLS_ButtonInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo

            With nCLS_ButtonInfo2
                .IdConfiguracion = IntegradorId
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CLS_RecepcionPagos.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SPTPagos_Cliente.ToString
                ' Changing only the prompt retargets the shared search key to the "Ver XML"
                ' button.
                .Prompt = "Ver XML"
            End With
            Boton = mCLS_ButtonBAL.FindBy(nCLS_ButtonInfo2)
            If Boton Is Nothing OrElse Boton.Count <= 0 Then
                With nCLS_ButtonInfo
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CLS_RecepcionPagos.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SPTPagos_Cliente.ToString
                    .Prompt = "Ver XML"
                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.NONE
                    .Description = "Mediante esta opción usted podrá visualizar el XML de Pago."
                    .ExeFullPath = If(satellite = 0, "Zalrevik.exe", "AuditaNET.exe")
                    ' Unlike the other buttons, this one passes &NUM_DOC rather than &UUID as its
                    ' last token.
                    .ExeParameters = "&USR &PASS VERXMLPAGOS &NUM_DOC"
                    .OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.NONE
                    ' Second position in the button order.
                    .Order = 2
                    .ProcessType = CLS_ButtonInfo.eType.MINETRA
                End With

                m_linkpath = GetResourceIcon_Path("BtnVerXML")

                If (Not String.IsNullOrEmpty(m_linkpath) AndAlso File.Exists(m_linkpath)) Then
                    nCLS_ButtonInfo.IconPath = m_linkpath
                End If
                m_buttonId = mCLS_ButtonBAL.Save(nCLS_ButtonInfo)
                If (Not String.IsNullOrEmpty(m_linkpath) AndAlso File.Exists(m_linkpath)) Then
                    mCLS_ButtonBAL.UploadIconImageFile(m_buttonId, m_linkpath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                End If
            End If

            nCLS_ButtonInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            With nCLS_ButtonInfo2
                .IdConfiguracion = IntegradorId
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CLS_RecepcionPagos.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SPTPagos_Cliente.ToString
                ' Retargets the search key to the "Descargar XML" button.
                .Prompt = "Descargar XML"
            End With
            Boton = mCLS_ButtonBAL.FindBy(nCLS_ButtonInfo2)
            If Boton Is Nothing OrElse Boton.Count <= 0 Then
                With nCLS_ButtonInfo
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CLS_RecepcionPagos.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SPTPagos_Cliente.ToString
                    .Prompt = "Descargar XML"
                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.NONE
                    .Description = "Mediante esta opción usted podrá Descargar el XML del Pago."
                    .ExeFullPath = If(satellite = 0, "Zalrevik.exe", "AuditaNET.exe")
                    .ExeParameters = "&USR &PASS EXPORTARXMLPAGOS &UUID"
                    .OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.NONE
                    ' Third position in the button order.
                    .Order = 3
                    .ProcessType = CLS_ButtonInfo.eType.MINETRA
                End With
                m_linkpath = GetResourceIcon_Path("BtnExpXML")
                If (Not String.IsNullOrEmpty(m_linkpath) AndAlso File.Exists(m_linkpath)) Then
                    nCLS_ButtonInfo.IconPath = m_linkpath
                End If
                m_buttonId = mCLS_ButtonBAL.Save(nCLS_ButtonInfo)
                If (Not String.IsNullOrEmpty(m_linkpath) AndAlso File.Exists(m_linkpath)) Then
                    mCLS_ButtonBAL.UploadIconImageFile(m_buttonId, m_linkpath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                End If
            End If

            nCLS_ButtonInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            With nCLS_ButtonInfo2
                .IdConfiguracion = IntegradorId
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CLS_RecepcionPagos.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SPTPagos_Cliente.ToString
                ' Retargets the search key to the "Descargar PDF" button.
                .Prompt = "Descargar PDF"
            End With
            Boton = mCLS_ButtonBAL.FindBy(nCLS_ButtonInfo2)
            If Boton Is Nothing OrElse Boton.Count <= 0 Then
                With nCLS_ButtonInfo
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CLS_RecepcionPagos.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SPTPagos_Cliente.ToString
                    .Prompt = "Descargar PDF"
                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.NONE
                    .Description = "Mediante esta opción usted podrá exportar el PDF de las retenciones generadas."
                    .ExeFullPath = If(satellite = 0, "Zalrevik.exe", "AuditaNET.exe")
                    .ExeParameters = "&USR &PASS EXPORTARPDFPAGOS &UUID"
                    .OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.NONE
                    ' Fourth position in the button order.
                    .Order = 4
                    .ProcessType = CLS_ButtonInfo.eType.MINETRA
                End With
                m_linkpath = GetResourceIcon_Path("BtnExpPDF")
                If (Not String.IsNullOrEmpty(m_linkpath) AndAlso File.Exists(m_linkpath)) Then
                    nCLS_ButtonInfo.IconPath = m_linkpath
                End If
                m_buttonId = mCLS_ButtonBAL.Save(nCLS_ButtonInfo)
                If (Not String.IsNullOrEmpty(m_linkpath) AndAlso File.Exists(m_linkpath)) Then
                    mCLS_ButtonBAL.UploadIconImageFile(m_buttonId, m_linkpath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                End If
            End If

            nCLS_ButtonInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            With nCLS_ButtonInfo2
                .IdConfiguracion = IntegradorId
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CLS_RecepcionPagos.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SPTPagos_Cliente.ToString
                ' Retargets the search key to the "Visualizar Factura" button. This is the only
                ' button that is also updated when it already exists.
                .Prompt = "Visualizar Factura"
            End With
            Boton = mCLS_ButtonBAL.FindBy(nCLS_ButtonInfo2)
            If Boton Is Nothing OrElse Boton.Count <= 0 Then
                With nCLS_ButtonInfo
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CLS_RecepcionPagos.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SPTPagos_Cliente.ToString
                    .Prompt = "Visualizar Factura"

                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.NONE
                    .Description = "Mediante esta opción usted podrá visualizar el Pago."
                    .ExeFullPath = If(satellite = 0, "Zalrevik.exe", "AuditaNET.exe")
                    ' Appends a satellite flag after &UUID. With satellite 0 the parameters become
                    ' "&USR &PASS VERFACTURA &UUID 0". With satellite 3 they become "&USR &PASS
                    ' VERFACTURA &UUID 1", so every non-zero value collapses to 1.
                    .ExeParameters = "&USR &PASS VERFACTURA &UUID " & If(satellite = 0, "0", "1")

                    .OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.NONE
                    ' Gets Order 1, the same value as "Visualizar Pago".
                    .Order = 1
                    .ProcessType = CLS_ButtonInfo.eType.MINETRA
                End With
                ' The icon key here is "RPT", not one of the Btn-prefixed keys used by the other
                ' four buttons.
                m_linkpath = GetResourceIcon_Path("RPT")
                If (Not String.IsNullOrEmpty(m_linkpath) AndAlso File.Exists(m_linkpath)) Then
                    nCLS_ButtonInfo.IconPath = m_linkpath
                End If
                m_buttonId = mCLS_ButtonBAL.Save(nCLS_ButtonInfo)
                If (Not String.IsNullOrEmpty(m_linkpath) AndAlso File.Exists(m_linkpath)) Then
                    mCLS_ButtonBAL.UploadIconImageFile(m_buttonId, m_linkpath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                End If

            Else
                ' Update path. Each matching button gets its ExeParameters rebuilt from the
                ' current satellite value and is saved again, so calling the method with a
                ' different satellite switches the trailing flag on stored buttons. Other fields,
                ' including ExeFullPath, are not rewritten here.
                For Each nCLS_ButtonInfo In Boton
                    nCLS_ButtonInfo.ExeParameters = "&USR &PASS VERFACTURA &UUID " & If(satellite = 0, "0", "1")

                    m_buttonId = mCLS_ButtonBAL.Save(nCLS_ButtonInfo)
                Next
            End If

            ' Reached only inside the positive-id branch, after all five buttons have been
            ' checked.
            Return True
        End If

    End Function

    ''' <summary>
    ''' Delegates directly to the data layer. The format of the UUIDs string is whatever
    ''' _RecepcionPagosDAO.GetComprobantesByUUIDs expects.
    ''' </summary>
    Public Function GetComprobantesByUUIDs(ByVal UUIDs As String) As System.Data.DataTable
        Return _RecepcionPagosDAO.GetComprobantesByUUIDs(UUIDs)
    End Function

    ''' <summary>
    ''' Defines or refreshes the "ValidaNET_PagosRecibidas" SQL report, which has one mandatory UUID
    ''' text filter, and returns its id. Any exception is swallowed. In that case the value returned
    ''' is whatever ReportId held at that point, which is 0 if the save had not yet returned.
    ''' </summary>
    Public Function GetReportePAGRec() As Integer

        Dim mCLS_ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim ReportId As Integer

        Try
            Dim ReportTitle As String = "ValidaNET_PagosRecibidas"
            ' Looks the report up by title. A missing report, or one with an id of zero or less,
            ' is replaced by a new empty definition that is filled in below.
            Dim ReportObj As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = mCLS_ReportBAL.GetReport(ReportTitle)
            If ReportObj Is Nothing OrElse ReportObj.Id <= 0 Then
                ReportObj = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            End If
            With ReportObj
                .Name = ReportTitle
                .Description = ReportTitle
                .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
                ' The SQL text comes from the DAO and is rewritten on every call, even for an
                ' existing report.
                .SQLStatement = _RecepcionPagosDAO.QueryRepPagosRecibidos()

                Dim Preguntas As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
                Dim qPeriodDte As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                Dim qPeriodHta As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                Dim qRFC As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo

                ' This question holds the UUID filter. Its FilterName "@UUID" is the parameter
                ' name the question supplies to the report, and Obligatorio makes the value
                ' required.
                With qPeriodDte
                    .FilterName = "@UUID"
                    .FilterPrompt = "UUID"
                    .FieldType = "TEXTO"
                    .CompareOperator = "Igual a"
                    .Obligatorio = True
                End With
                Preguntas.Add(qPeriodDte)

                ' Persistence depends on the report's own ActualizarPorChk flag. When it is False
                ' nothing is saved and ReportId stays 0 from here.
                If ReportObj.ActualizarPorChk Then
                    ReportId = mCLS_ReportBAL.Save(ReportObj, Preguntas)
                End If
                ' A positive id already on the object takes precedence over Save's return value.
                ' For example, an existing report with Id 15 returns 15 whether or not it was
                ' saved. For a new object whose Id is still 0 or less, the value from Save is
                ' returned, or 0 if it was not saved.
                If (ReportObj.Id > 0) Then
                    ReportId = ReportObj.Id
                Else
                    ReportId = ReportId
                End If
            End With
        Catch ex As Exception
        End Try

        Return ReportId
    End Function

    ''' <summary>
    ''' Defines or refreshes the "Pagos-Subconjunto_AlmacenDrogas" report, which runs a stored
    ''' procedure with a start date and an end date, and returns its id. It has no exception
    ''' handling, so errors from the DAO or the report service reach the caller.
    ''' </summary>
    Public Overridable Function RepSubConPagosAlmacenDrogas() As Integer

        Dim mReportId As Integer = 0
        Dim strSQL As String


        ' Runs before the report definition is built. Its return value is not used.
        _RecepcionPagosDAO.GetStoredProcedureSubAlmacenDrogas()
        ' The report runs a stored procedure call whose two parameter names must match the
        ' FilterName values "@FHAINI" and "@FHAFIN" of the questions below.
        strSQL = "EXEC SP_RPT_Pagos_Sub2 @FHAINI,@FHAFIN"

        Dim mCLS_ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim ReportTitle As String = "Pagos-Subconjunto_AlmacenDrogas"
        Dim ReportObj As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = mCLS_ReportBAL.GetReport(ReportTitle)
        If ReportObj Is Nothing OrElse ReportObj.Id <= 0 Then
            ReportObj = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With ReportObj
            .Name = ReportTitle
            .Description = "Pagos-Subconjunto_AlmacenDrogas"
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
            ' The SQL is a fixed EXEC statement, unlike the DAO-supplied query in
            ' GetReportePAGRec.
            .SQLStatement = strSQL

            Dim Preguntas As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim qPeriodDte As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Dim qPeriodHta As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo


            'Modificar los siguientes parámetros que son obligatorios
            With qPeriodDte
                ' Start of the date range. It is a mandatory date question bound to @FHAINI.
                .FilterName = "@FHAINI"
                .FilterPrompt = "FECHA INICIAL"
                .FieldType = "FECHA"
                .CompareOperator = "Igual a"
                .Obligatorio = True
            End With
            Preguntas.Add(qPeriodDte)
            With qPeriodHta
                ' End of the date range. It is a mandatory date question bound to @FHAFIN.
                .FilterName = "@FHAFIN"
                .FilterPrompt = "FECHA FINAL"
                .FieldType = "FECHA"
                .CompareOperator = "Igual a"
                .Obligatorio = True
            End With
            Preguntas.Add(qPeriodHta)

            ' Same persistence rule as GetReportePAGRec: the report is saved only when
            ' ActualizarPorChk is True.
            If ReportObj.ActualizarPorChk Then
                mReportId = mCLS_ReportBAL.Save(ReportObj, Preguntas)
            End If
            ' A positive existing id wins. Otherwise the Save result is used, or 0 when no save
            ' happened.
            If (ReportObj.Id > 0) Then
                mReportId = ReportObj.Id
            Else
                mReportId = mReportId
            End If
        End With

        Return mReportId
    End Function

    ''' <summary>
    ''' Returns the subset configuration stored under m_DefaultSubsetCode3, repairing it when it is
    ''' incomplete or creating it when it is absent. Returns Nothing when the subset is absent and
    ''' the report "Pagos-Subconjunto_AlmacenDrogas" has no positive id, because execution then
    ''' reaches End Function without a Return.
    ''' </summary>
    Public Function GetOrCreateSubsetAlmacenDrogas() As eBOOK.EntityObjects.InternalBooks.CLS_SubsetInfo
        Dim m_QCPE_SubsetInfo As eBOOK.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing
        Dim m_CLS_SubsetBAL As New eBOOK.BusinessLayer.InternalBooks.CLS_SubSet
        ' An existing configuration takes the repair branch below. Nothing takes the creation
        ' branch.
        m_QCPE_SubsetInfo = m_CLS_SubsetBAL.GetSubSetConfiguration(m_DefaultSubsetCode3)

        'se busca el ID del reporte del subconjunto principal
        If Not m_QCPE_SubsetInfo Is Nothing Then
            ' Repair runs when there are no processes or when the header relationship field is
            ' empty. Each of the two gaps is then filled independently, so data that is already
            ' present is kept.
            If (m_QCPE_SubsetInfo.Processes.Count = 0) Or (String.IsNullOrEmpty(m_QCPE_SubsetInfo.RelationShipFieldEnc)) Then


                Dim m_CLS_ReportBAL2 As New eBook.BusinessLayer.CLS_ReportBAL
                ' The detail report is located by title. Its id is used without checking that it
                ' is positive.
                Dim mIntegradorDetailReportId2 As Integer = m_CLS_ReportBAL2.GetId("Fact_Pagos-Subconjunto_AlmacenDrogas")
                ' This list is replaced immediately by the result of Conf_ProcesosPagos.
                Dim m_Processes As New List(Of CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_SubsetProcessInfo)

                'se carga la configuración de los botones para los pagos.
                m_Processes = Conf_ProcesosPagos()
                'se cargan los procesos
                If (m_QCPE_SubsetInfo.Processes.Count = 0) Then
                    ' Processes are copied in only when the list is empty, so an existing set is
                    ' never duplicated or merged.
                    For Each nProcess In m_Processes
                        m_QCPE_SubsetInfo.Processes.Add(nProcess)
                    Next
                End If

                ' Links header rows to detail rows: the header's UUID column is matched against
                ' the detail's UUIDP column, and the detail rows come from the report located
                ' above.
                If (String.IsNullOrEmpty(m_QCPE_SubsetInfo.RelationShipFieldEnc)) Then
                    'se define campo relación
                    m_QCPE_SubsetInfo.SourceDetail = True
                    m_QCPE_SubsetInfo.SourceIdDetail = mIntegradorDetailReportId2
                    m_QCPE_SubsetInfo.SourceTypeDetail = eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.REPORTE
                    m_QCPE_SubsetInfo.RelationShipFieldEnc = "UUID"
                    m_QCPE_SubsetInfo.RelationShipFieldDet = "UUIDP"
                End If
                ' Saves the repaired configuration and stores the id returned by Save back on the
                ' object.
                m_QCPE_SubsetInfo.Id = m_CLS_SubsetBAL.Save(m_QCPE_SubsetInfo)
            End If
            ' The configuration is returned whether or not it needed repair.
            Return m_QCPE_SubsetInfo
        Else
            Dim m_CLS_ReportBAL As New eBook.BusinessLayer.CLS_ReportBAL
            ' Both report ids are looked up by title. Only the header report id decides whether a
            ' subset can be created.
            Dim mIntegradorReportId As Integer = m_CLS_ReportBAL.GetId("Pagos-Subconjunto_AlmacenDrogas")
            Dim mIntegradorDetailReportId As Integer = m_CLS_ReportBAL.GetId("Fact_Pagos-Subconjunto_AlmacenDrogas")
            If (mIntegradorReportId > 0) Then
                m_QCPE_SubsetInfo = New eBOOK.EntityObjects.InternalBooks.CLS_SubsetInfo
                ' A new CLS_SubsetInfo gets an explicit empty process list before processes are
                ' added to it.
                m_QCPE_SubsetInfo.Processes = New List(Of CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_SubsetProcessInfo)
                With m_QCPE_SubsetInfo
                    ' The new subset is read-only with multi-select enabled. The Excel and preview
                    ' buttons are shown and the email button is hidden.
                    .AllowEdit = False
                    .AllowNew = False
                    .Code = m_DefaultSubsetCode3
                    .DisplayEmailButton = False
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    .MultiSelect = True
                    .SourceId = mIntegradorReportId
                    .SourceType = eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.REPORTE
                    .Title = "Pagos Emitidos Almacen de Drogas"

                    'se define campo relación
                    .SourceDetail = True
                    ' The detail report id is stored as-is, even when the lookup returned zero or
                    ' less.
                    .SourceIdDetail = mIntegradorDetailReportId
                    .SourceTypeDetail = eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.REPORTE
                    .RelationShipFieldEnc = "UUID"
                    .RelationShipFieldDet = "UUIDP"
                End With

                Dim m_Processes As New List(Of CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_SubsetProcessInfo)
                ' The same process set that the repair branch uses.
                m_Processes = Conf_ProcesosPagos()

                For Each mProcess In m_Processes
                    m_QCPE_SubsetInfo.Processes.Add(mProcess)
                Next
                ' The first Save creates the subset under m_DefaultSubsetCode3. Later calls find
                ' it and take the repair branch.
                m_QCPE_SubsetInfo.Id = m_CLS_SubsetBAL.Save(m_QCPE_SubsetInfo)
                Return m_QCPE_SubsetInfo
            Else
            End If
        End If

    End Function

    ''' <summary>
    ''' Delegates to the data layer with the start and end dates passed unchanged.
    ''' </summary>
    Public Function GetComprobantesPagoByFechas(ByVal FHAINI As Date, ByVal FHAFIN As Date) As System.Data.DataTable
        Return _RecepcionPagosDAO.GetComprobantesPagoByFechas(FHAINI, FHAFIN)

    End Function
End Class
End Namespace
