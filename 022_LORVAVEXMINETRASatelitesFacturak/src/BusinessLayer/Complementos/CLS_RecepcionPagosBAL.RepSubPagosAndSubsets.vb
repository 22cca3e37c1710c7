' Handles the payment-reception chores of the class: asking for a recipient email, reducing
' account numbers to digits, deleting a payment, registering stored-procedure reports, building
' the subsets that browse them, and writing a payment's stored XML to disk. The report methods all
' get a report by name, create a blank one when it is missing or has Id <= 0, overwrite its
' fields, save it only when ActualizarPorChk is set, and return its Id. The subset methods find
' their header report by name through GetId and create nothing while it is missing. So
' "Pagos-Recibidos" and "Pagos-Subconjunto" must be registered by RepSubPagosRecibidos and
' RepSubConPagos before the matching subset can be built. RepSubPagosRecibidos, RepSubConPagos and
' GetOrCreateDefaultFormatPrint use the class-level _RecepcionPagosDAO field as it stands, which
' SuprimirPago replaces with a new instance.
Imports CFDLib
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

Imports LORVAVEX.PROCNASA.BusinessLayer
Imports System.ServiceModel
Imports System.Xml
Imports System.IO
Imports System.Windows.Forms

Namespace BusinessLayer.Complementos
    Partial Public Class CLS_RecepcionPagosBAL

        Private Function InputMail(ByRef Mail As String, Optional ByVal CorreosPago As String = "", Optional RFC As String = "") As Boolean

            If String.IsNullOrEmpty(CorreosPago) = False Then
                Mail = InputBox("Captura Correo del Destinatario " & RFC, "Email", Mail & ";" & CorreosPago)


            Else
                Mail = InputBox("Captura Correo del Destinatario " & RFC, "Email", Mail)

            End If

            ' InputBox returns an empty string when the user cancels, so Cancel and a blank answer
            ' both end here with False.
            If String.IsNullOrEmpty(Mail) Then
                Return False
            End If
            If CLS_Email.IsValidEmailAddress(Mail) = False Then
                If MessageBox.Show("Correo inválido. ¿Capturar de Nuevo?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    ' The retry passes no CorreosPago and no RFC, so the new prompt omits the RFC
                    ' and is prefilled with the rejected text held in Mail.
                    Return InputMail(Mail, "")
                Else
                    Return False
                End If
            End If

            Return True
        End Function

        ''' <summary>
        ''' Keeps only the ten ASCII digits, in their original order. For example, "12-34 56" gives
        ''' "123456". Null or empty input, or input with no digits, gives "".
        ''' </summary>
        Private Function SoloNumeros(ByVal NumeroCuenta As String) As String
            Dim Numeros As String = "0123456789"
            Dim Salida As String = ""
            Dim arr() As Char
            If String.IsNullOrEmpty(NumeroCuenta) = False Then
                arr = NumeroCuenta.ToCharArray()
                For Each i As Char In arr
                    If Numeros.Contains(i) Then
                        Salida = Salida + i
                    End If

                Next
            End If
            Return Salida
        End Function

        Public Overridable Function SuprimirPago(ByVal idPAG As Integer, ByVal Pregunta As Boolean) As Integer
            ' Assigns the class-level field rather than a local, so the report methods below that
            ' call _RecepcionPagosDAO use this instance afterwards.
            _RecepcionPagosDAO = New DataLayer.Complementos.CLS_RecepcionPagosDAO

            Dim result As Integer = _RecepcionPagosDAO.SuprimirPago(idPAG)
            ' Any positive count from the DAO counts as success. Pregunta only decides whether the
            ' user sees a message; the raw result is returned either way.
            If result > 0 Then
                If Pregunta Then
                    MessageBox.Show("Se ha suprimido el pago correctamente", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                If Pregunta Then
                    MessageBox.Show("Error al suprimir el pago", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Registers the "Pagos-Recibidos" report, which runs SP_VALIDANET_PAGOS_RECIBIDOS with
        ''' year and month prompts. It first calls GetStoredProcedurePagosR on the shared DAO field,
        ''' which therefore must already be assigned. GetOrCreateSubsetPagosRecibidos later looks
        ''' this report up by name as its header source.
        ''' </summary>
        Public Overridable Function RepSubPagosRecibidos() As Integer
            Dim result As Integer = 0
            _RecepcionPagosDAO.GetStoredProcedurePagosR()

            Dim ls_sql As String


            ' The @AN_ACT and @MES placeholders match the FilterName values of the two prompts
            ' built below.
            ls_sql = "EXEC SP_VALIDANET_PAGOS_RECIBIDOS @AN_ACT,@MES"

            Dim _ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim ReportName = "Pagos-Recibidos"

            Dim _Report = _ReportBAL.GetReport(ReportName)

            ' Get-or-create: a report that is missing, or has a non-positive Id, is replaced by a
            ' blank CLS_ReportInfo that has not been saved yet.
            If _Report Is Nothing OrElse _Report.Id <= 0 Then
                _Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            End If

            With _Report
                .Name = ReportName
                .Description = "Pagos-Recibidos"
                .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.StoredProcedure
                .SQLStatement = ls_sql

                Dim Filters As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)

                Dim _filter1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                Dim _filter2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                With _filter1
                    .FilterName = "@AN_ACT"
                    .FilterPrompt = "AÑO"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                    ' The year prompt takes its HelpId from the years help list and the month
                    ' prompt from the months list, and both are marked mandatory.
                    .HelpId = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AniosBAL.GetHelp_Anios()
                    .Obligatorio = True
                End With
                Filters.Add(_filter1)

                With _filter2
                    .FilterName = "@MES"
                    .FilterPrompt = "MES"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                    .HelpId = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_MesesBAL.GetHelp_Meses()
                    .Obligatorio = True
                End With
                Filters.Add(_filter2)


                ' Name, SQL and the new prompts are only persisted when ActualizarPorChk is set on
                ' the report; otherwise they are discarded.
                If .ActualizarPorChk Then
                    result = _ReportBAL.Save(_Report, Filters)
                End If

                ' A positive Id wins over Save's return value. For example, an existing report
                ' with Id 15 returns 15, and a new report that was not saved returns 0.
                If .Id > 0 Then
                    result = .Id
                Else
                    result = result
                End If

            End With
            Return result
        End Function

        ''' <summary>
        ''' Follows the same pattern as RepSubPagosRecibidos, but calls GetStoredProcedureSub and
        ''' registers "Pagos-Subconjunto" over SP_RPT_Pagos_Sub. GetOrCreateSubset looks this name
        ''' up for its header.
        ''' </summary>
        Public Overridable Function RepSubConPagos() As Integer
            Dim result As Integer = 0
            _RecepcionPagosDAO.GetStoredProcedureSub()

            Dim ls_sql As String


            ls_sql = "EXEC SP_RPT_Pagos_Sub @AN_ACT,@MES"

            Dim _ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim ReportName = "Pagos-Subconjunto"

            Dim _Report = _ReportBAL.GetReport(ReportName)

            If _Report Is Nothing OrElse _Report.Id <= 0 Then
                _Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            End If

            With _Report
                .Name = ReportName
                .Description = "Pagos-Subconjunto"
                .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.StoredProcedure
                .SQLStatement = ls_sql

                Dim Filters As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)

                Dim _filter1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                Dim _filter2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                With _filter1
                    .FilterName = "@AN_ACT"
                    .FilterPrompt = "AÑO"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                    .HelpId = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AniosBAL.GetHelp_Anios()
                    .Obligatorio = True
                End With
                Filters.Add(_filter1)

                With _filter2
                    .FilterName = "@MES"
                    .FilterPrompt = "MES"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                    .HelpId = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_MesesBAL.GetHelp_Meses()
                    .Obligatorio = True
                End With
                Filters.Add(_filter2)


                If .ActualizarPorChk Then
                    result = _ReportBAL.Save(_Report, Filters)
                End If

                If .Id > 0 Then
                    result = .Id
                Else
                    result = result
                End If

            End With
            Return result
        End Function

        ''' <summary>
        ''' Función que se puede usar para actualizar un formato de impresion
        ''' </summary>
        Public Overridable Function GetOrCreateDefaultFormatPrint() As Integer

            ' Registers the "Pagos" report over SP_PagosFacturak with a single folio prompt. In
            ' the same ActualizarPorChk case, it stores the embedded RPT_FacturakPagos_11 layout
            ' as an attachment of that report. Returns the report Id, or 0 for a new report that
            ' was not saved.
            Dim result As Integer = 0

            _RecepcionPagosDAO.GetStoredProcedureScript()

            Dim ls_sql As String

            ls_sql = "EXEC SP_PagosFacturak @NUM_DOC"

            Dim _ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim ReportName = "Pagos"

            Dim _Report = _ReportBAL.GetReport(ReportName)

            If _Report Is Nothing OrElse _Report.Id <= 0 Then
                _Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            End If

            With _Report
                .Name = ReportName
                .Description = "Pagos"
                .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.StoredProcedure
                .SQLStatement = ls_sql

                Dim Filters As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)

                Dim _filter1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                ' Unlike the year and month prompts, this one sets no HelpId or Obligatorio, so
                ' the folio is typed freely.
                With _filter1
                    .FilterName = "@NUM_DOC"
                    .FilterPrompt = "Folio Pago"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                End With
                Filters.Add(_filter1)


                If .ActualizarPorChk Then
                    result = _ReportBAL.Save(_Report, Filters)
                End If

                If .Id > 0 Then
                    result = .Id
                Else
                    result = result
                End If

            End With

            ' This check is repeated outside the With, so the layout is attached exactly when the
            ' report itself was saved. The attachment is keyed on result, the Id just returned.
            If _Report.ActualizarPorChk Then

                Dim rptContent() As Byte
                rptContent = My.Resources.RPT_FacturakPagos_11

                Dim File As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                Dim _FileAttach = File.GetFileAttach("dbCONF_REPORTES", result, False)

                ' A missing attachment is created and tied to the dbCONF_REPORTES section and the
                ' report Id, so the next call finds and updates it.
                If _FileAttach Is Nothing OrElse _FileAttach.Id <= 0 Then
                    _FileAttach = New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                    With _FileAttach
                        .ProgramSec = "dbCONF_REPORTES"
                        .IdSec = result
                    End With
                End If

                ' Date, name and bytes are overwritten on every run, so the stored layout is
                ' always replaced by the one compiled into the resources.
                _FileAttach.AttachDate = Now
                _FileAttach.FileName = "RPT_FacturakPagos_11.rpt"
                _FileAttach.FileData = rptContent

                File.Save(_FileAttach)

            End If

            Return result

        End Function


        ''' <summary>
        ''' Procedimiento Para cargar todos los reportes enviados desde empresas ligadas a mi empresa
        ''' </summary>
        Public Function GetOrCreateSubsetPagosRecibidos() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
            ' Loads the subset stored under m_DefaultSubsetCode2. A complete existing subset is
            ' returned without saving. An incomplete one is repaired and saved. When none exists,
            ' one is created only if the "Pagos-Recibidos" header report is registered; otherwise
            ' the method returns Nothing.
            Dim _SubsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing
            Dim _SubSetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
            Dim _SubsetInfo2 = _SubSetBAL.GetSubSetConfiguration(m_DefaultSubsetCode2)


            If _SubsetInfo2 IsNot Nothing Then

                ' A subset counts as incomplete when it has no processes or no header relation
                ' field. Or evaluates both sides, and reading Count requires Processes to be
                ' non-null.
                If _SubsetInfo2.Processes.Count = 0 Or String.IsNullOrEmpty(_SubsetInfo2.RelationShipFieldEnc) Then

                    Dim _ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                    ' The detail report Id is used as GetId returns it, without the positive check
                    ' the header Id gets below.
                    Dim repid As Integer = _ReportBAL.GetId("Fact_Pagos-Recibidos-Subconjunto")

                    'Creando Procesos
                    Dim Processes As New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo)

                    Processes = Conf_ProcesosPagosRecibidos()

                    ' Existing processes are kept as they are; the configured ones are added only
                    ' to an empty list and never merged in.
                    If _SubsetInfo2.Processes.Count = 0 Then
                        For Each proceso As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo In Processes
                            _SubsetInfo2.Processes.Add(proceso)
                        Next
                    End If

                    ' The detail link is set only when the header relation field is empty, so a
                    ' subset missing just its processes keeps its current detail source.
                    If String.IsNullOrEmpty(_SubsetInfo2.RelationShipFieldEnc) Then
                        _SubsetInfo2.SourceDetail = True
                        _SubsetInfo2.SourceIdDetail = repid
                        _SubsetInfo2.SourceTypeDetail = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report
                        ' Pairs the header field UUID with the detail field UUIDP to relate header
                        ' rows to detail rows.
                        _SubsetInfo2.RelationShipFieldEnc = "UUID"
                        _SubsetInfo2.RelationShipFieldDet = "UUIDP"

                    End If

                    ' Save's return value becomes the Id, so the returned info carries the stored
                    ' Id.
                    _SubsetInfo2.Id = _SubSetBAL.Save(_SubsetInfo2)
                End If

                _SubsetInfo = _SubsetInfo2

            Else
                'creando subconjunto
                Dim _ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                Dim repid As Integer = _ReportBAL.GetId("Pagos-Recibidos")
                Dim repidDetail As Integer = _ReportBAL.GetId("Fact_Pagos-Recibidos-Subconjunto")
                ' Without the header report nothing is built or saved, and _SubsetInfo stays
                ' Nothing.
                If repid > 0 Then

                    _SubsetInfo2 = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                    ' The list is created explicitly so the process loop below has a list to add
                    ' to.
                    _SubsetInfo2.Processes = New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo)

                    With _SubsetInfo2
                        ' Configures a read-only, multi-select grid that shows Excel and preview
                        ' buttons but no email button.
                        .AllowEdit = False
                        .AllowNew = False
                        .Code = m_DefaultSubsetCode2
                        .DisplayEmailButton = False
                        .DisplayExcelButton = True
                        .DisplayPreviewButton = True
                        .MultiSelect = True
                        .SourceId = repid
                        .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report
                        .Title = "Pagos Recibidos"

                        .SourceDetail = True
                        .SourceIdDetail = repidDetail
                        .SourceTypeDetail = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report
                        .RelationShipFieldEnc = "UUID"
                        .RelationShipFieldDet = "UUIDP"

                    End With

                    Dim Processes As New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo)

                    Processes = Conf_ProcesosPagosRecibidos()

                    For Each proceso As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo In Processes
                        _SubsetInfo2.Processes.Add(proceso)
                    Next

                    ' The new subset is saved once with its processes already attached, so a later
                    ' call finds it complete.
                    _SubsetInfo2.Id = _SubSetBAL.Save(_SubsetInfo2)

                    _SubsetInfo = _SubsetInfo2

                End If

            End If
            Return _SubsetInfo

        End Function
        ''' <summary>
        ''' Procedimiento Para cargar todos los pagos emitidos
        ''' </summary>
        Public Function GetOrCreateSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
            ' Mirrors GetOrCreateSubsetPagosRecibidos for issued payments. It uses
            ' m_DefaultSubsetCode, the header report "Pagos-Subconjunto", the detail report
            ' "Fact_Pagos-Subconjunto", Conf_ProcesosPagos and the title "Pagos Emitidos".
            Dim _SubsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing
            Dim _SubSetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
            Dim _SubsetInfo2 = _SubSetBAL.GetSubSetConfiguration(m_DefaultSubsetCode)


            If _SubsetInfo2 IsNot Nothing Then

                If _SubsetInfo2.Processes.Count = 0 Or String.IsNullOrEmpty(_SubsetInfo2.RelationShipFieldEnc) Then

                    Dim _ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                    Dim repid As Integer = _ReportBAL.GetId("Fact_Pagos-Subconjunto")

                    'Creando Procesos
                    Dim Processes As New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo)

                    Processes = Conf_ProcesosPagos()

                    If _SubsetInfo2.Processes.Count = 0 Then
                        For Each proceso As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo In Processes
                            _SubsetInfo2.Processes.Add(proceso)
                        Next
                    End If

                    If String.IsNullOrEmpty(_SubsetInfo2.RelationShipFieldEnc) Then
                        _SubsetInfo2.SourceDetail = True
                        _SubsetInfo2.SourceIdDetail = repid
                        _SubsetInfo2.SourceTypeDetail = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report
                        _SubsetInfo2.RelationShipFieldEnc = "UUID"
                        _SubsetInfo2.RelationShipFieldDet = "UUIDP"

                    End If

                    _SubsetInfo2.Id = _SubSetBAL.Save(_SubsetInfo2)
                End If

                _SubsetInfo = _SubsetInfo2

            Else
                'creando subconjunto
                Dim _ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                Dim repid As Integer = _ReportBAL.GetId("Pagos-Subconjunto")
                Dim repidDetail As Integer = _ReportBAL.GetId("Fact_Pagos-Subconjunto")
                ' As in the received-payments version, this returns Nothing when
                ' "Pagos-Subconjunto" is not registered, so RepSubConPagos must have saved it
                ' first.
                If repid > 0 Then

                    _SubsetInfo2 = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                    _SubsetInfo2.Processes = New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo)

                    With _SubsetInfo2
                        .AllowEdit = False
                        .AllowNew = False
                        .Code = m_DefaultSubsetCode
                        .DisplayEmailButton = False
                        .DisplayExcelButton = True
                        .DisplayPreviewButton = True
                        .MultiSelect = True
                        .SourceId = repid
                        .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report
                        .Title = "Pagos Emitidos"

                        .SourceDetail = True
                        .SourceIdDetail = repidDetail
                        .SourceTypeDetail = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report
                        .RelationShipFieldEnc = "UUID"
                        .RelationShipFieldDet = "UUIDP"

                    End With

                    Dim Processes As New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo)

                    Processes = Conf_ProcesosPagos()

                    For Each proceso As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo In Processes
                        _SubsetInfo2.Processes.Add(proceso)
                    Next

                    _SubsetInfo2.Id = _SubSetBAL.Save(_SubsetInfo2)

                    _SubsetInfo = _SubsetInfo2

                End If

            End If
            Return _SubsetInfo

        End Function
        ''' <summary>
        ''' Writes the stored CFD XML for a folio into the folder and returns only the file name,
        ''' not the full path. The XML is parsed twice: the XmlDocument is saved as the file, and
        ''' the DataSet is read only to build the default name.
        ''' </summary>
        Public Function ExportToXML(ByVal folio As Integer, ByVal folder As String, Optional ByVal ProcesoImportacion As String = "", Optional FacturakFileNameTXT_A As String = "") As Object

            ' A local DAO shadows the class field, so the field is left unchanged.
            Dim _RecepcionPagosDAO As New DataLayer.Complementos.CLS_RecepcionPagosDAO
            Dim row As DataRow = _RecepcionPagosDAO.GetXMLByOperationID(folio)
            Dim xmlDoc As New XmlDocument
            xmlDoc.LoadXml(row("CFDXML").ToString())


            Dim s = New StringReader(row("CFDXML").ToString())
            Dim DataSet As New DataSet()
            ' ReadXml infers tables from element names and columns from attributes, which is how
            ' the Comprobante element's Serie and Folio become readable cells.
            DataSet.ReadXml(s)

            Dim nameXML As String = ""
            If Not ProcesoImportacion = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                ' The name is Serie followed by Folio. For example, Serie "A" and Folio "105" give
                ' "A105.xml". A Comprobante without one of those attributes has no such column,
                ' and the lookup throws.
                nameXML = $"{DataSet.Tables("Comprobante").Rows(0)("Serie").ToString}{DataSet.Tables("Comprobante").Rows(0)("Folio").ToString & ".xml"}"
            Else
                ' Under the DraroTro_To_Facturak import the name comes from FacturakFileNameTXT_A
                ' instead, e.g. "ABC" gives "ABC.xml".
                nameXML = $"{FacturakFileNameTXT_A & ".xml"}"
            End If


            ' XmlDocument.Save overwrites any existing file with the same name in the folder.
            Dim path = IO.Path.Combine(folder, nameXML)
            xmlDoc.Save(path)
            Return (nameXML)

        End Function
    End Class
End Namespace
