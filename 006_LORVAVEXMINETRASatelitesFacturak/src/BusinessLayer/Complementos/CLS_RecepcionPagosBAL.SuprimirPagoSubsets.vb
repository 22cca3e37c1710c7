' Handles payment receipts: it deletes a payment through the data-access object, registers three
' catalog reports, builds two subset configurations that link those reports, and writes a
' payment's stored XML to disk. Each report method first calls a DAO method and then looks the
' report up by name, creating a blank definition when none exists. It saves the definition only
' when ActualizarPorChk is set. The subset methods look a configuration up by code and either
' repair it or build it new. Building one needs the header report ("Pagos-Recibidos" or
' "Pagos-Subconjunto") to already exist, so the matching report method has to run first. Otherwise
' the subset method returns Nothing.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.InternalBooks
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports System.IO
Imports System.Windows.Forms

Namespace BusinessLayer.Complementos
Partial Public Class CLS_RecepcionPagosBAL
#Region "Globals"
    ''' <summary>
    ''' Shared by the report methods, which call it as they find it, while SuprimirPago replaces it
    ''' with a fresh instance on every call.
    ''' </summary>
    Private _RecepcionPagosDAO As New CLS_RecepcionPagosDAO
    ''' <summary>
    ''' Code of the subset titled "Pagos Emitidos", built by GetOrCreateSubset; m_DefaultSubsetCode2
    ''' below identifies the "Pagos Recibidos" subset.
    ''' </summary>
    Public Const m_DefaultSubsetCode As String = "RecepcionPagoSubset"
    Public Const m_DefaultSubsetCode2 As String = "RecepcionPagoRecibidosSubset"
#End Region 'Globals

#Region "Poblar BD Interna"

    ''' <summary>
    ''' InputMail
    ''' </summary>
    ''' <param name="Mail">Mail</param>
    ''' <returns>Boolean</returns>
    Private Function InputMail(ByRef Mail As String, Optional ByVal CorreosPago As String = "", Optional ByVal RFC As String = "") As Boolean
        If Not String.IsNullOrEmpty(CorreosPago) Then
            Mail = InputBox("Captura Correo del Destinatario " & RFC, "Email", Mail & ";" & CorreosPago)
        Else
            Mail = InputBox("Captura Correo del Destinatario " & RFC, "Email", Mail)
        End If

        ' InputBox returns an empty string on Cancel, so cancelling and clearing the box both end
        ' here with False.
        If String.IsNullOrEmpty(Mail) Then
            Return False
        End If
        If CLS_Email.IsValidEmailAddress(Mail) = False Then
            If MessageBox.Show("Correo inválido. ¿Capturar de Nuevo?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' The retry passes only Mail, so the new prompt is prefilled with the rejected
                ' text and shows neither the RFC nor the payment addresses.
                Return InputMail(Mail)
            Else
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Keeps only the ASCII digits 0-9, in their original order; e.g. "12-34 A5" gives "12345".
    ''' Null or empty input gives "".
    ''' </summary>
    Private Function SoloNumeros(ByVal NumeroCuenta As String) As String
        Dim numeros As String = "0123456789"
        Dim res As String = ""
        If Not String.IsNullOrEmpty(NumeroCuenta) Then
            For Each elemento In NumeroCuenta.ToCharArray
                If numeros.Contains(elemento) Then
                    res &= elemento
                End If
            Next

        End If
        Return res
    End Function

    ''' <summary>
    ''' Returns the DAO's result unchanged, and a value above zero counts as success. With Pregunta
    ''' False no message box appears, so a batch caller has to check the returned number itself.
    ''' </summary>
    Public Overridable Function SuprimirPago(ByVal idPAG As Integer, ByVal Pregunta As Boolean) As Integer
        _RecepcionPagosDAO = New CLS_RecepcionPagosDAO
        Dim result As Integer = _RecepcionPagosDAO.SuprimirPago(idPAG)
        If result > 0 AndAlso Pregunta Then
            MessageBox.Show("Se ha suprimido el pago correctamente", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf Pregunta Then
            MessageBox.Show("Error al suprimir el pago", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        Return result
    End Function
    Public Overridable Function RepSubPagosRecibidos() As Integer
        Dim _return As Integer = 0
        ' The DAO call runs before the report definition is built, and its result is not used. The
        ' report's SQL statement then executes SP_VALIDANET_PAGOS_RECIBIDOS.
        _RecepcionPagosDAO.GetStoredProcedurePagosR()
        Dim _reportSQLStatement As String = "EXEC SP_VALIDANET_PAGOS_RECIBIDOS @AN_ACT,@MES"
        Dim _reportBal As New CLS_ReportBAL
        'Guardar o Actualizar el reporte
        Dim _reportName As String = "Pagos-Recibidos"
        Dim _report As CLS_ReportInfo = _reportBal.GetReport(_reportName)
        ' An existing report keeps its Id, so the following assignments and Save work on that
        ' record. When the name is not found, or its Id is not positive, a blank object is filled
        ' in instead.
        If _report Is Nothing OrElse _report.Id <= 0 Then
            _report = New CLS_ReportInfo
        End If
        With _report
            .Name = _reportName
            .Description = "Pagos-Recibidos"
            .ReportType = CLS_ReportInfo.eReportType.Detallado
            .SQLStatement = _reportSQLStatement
            ' The two filter names match the @AN_ACT and @MES placeholders in the SQL statement.
            ' Both filters are mandatory and take their help lists from the year and month BALs.
            Dim Item As New List(Of CLS_ReportQuestionInfo)
            Dim _Anio As New CLS_ReportQuestionInfo
            Dim _Mes As New CLS_ReportQuestionInfo
            _Anio.FilterName = "@AN_ACT"
            _Anio.FilterPrompt = "AÑO"
            _Anio.FieldType = "TEXTO"
            _Anio.CompareOperator = "="
            _Anio.HelpId = CLS_AniosBAL.GetHelp_Anios
            _Anio.Obligatorio = True
            Item.Add(_Anio)
            _Mes.FilterName = "@MES"
            _Mes.FilterPrompt = "MES"
            _Mes.FieldType = "TEXTO"
            _Mes.CompareOperator = "="
            _Mes.HelpId = CLS_MesesBAL.GetHelp_Meses
            _Mes.Obligatorio = True
            Item.Add(_Mes)
            ' Without ActualizarPorChk nothing is saved, and _return keeps 0 unless the report
            ' already had an Id.
            If _report.ActualizarPorChk Then
                _return = _reportBal.Save(_report, Item)
            End If
        End With
        ' A positive report Id wins over Save's result. For example, an existing report with Id 12
        ' returns 12. When the Id is still 0 after Save, Save's return value is used, and with no
        ' save that value is 0.
        If _report.Id > 0 Then
            _return = _report.Id
        Else
            _return = _return
        End If
        Return _return
    End Function
    Public Overridable Function RepSubConPagos() As Integer
        Dim _return As Integer = 0
        ' Follows the same pattern as RepSubPagosRecibidos, here registering "Pagos-Subconjunto",
        ' which executes SP_RPT_Pagos_Sub with the same mandatory year and month filters.
        _RecepcionPagosDAO.GetStoredProcedureSub()
        Dim _reportSQLStatement As String = "EXEC SP_RPT_Pagos_Sub @AN_ACT,@MES"
        'Guardar o Actualizar el reporte
        Dim _reportBal As New CLS_ReportBAL
        Dim _reportName As String = "Pagos-Subconjunto"
        Dim _report As CLS_ReportInfo = _reportBal.GetReport(_reportName)
        If _report Is Nothing OrElse _report.Id <= 0 Then
            _report = New CLS_ReportInfo
        End If
        With _report
            .Name = _reportName
            .Description = "Pagos-Subconjunto"
            .ReportType = CLS_ReportInfo.eReportType.Detallado
            .SQLStatement = _reportSQLStatement
            Dim Item As New List(Of CLS_ReportQuestionInfo)
            Dim _Anio As New CLS_ReportQuestionInfo
            Dim _Mes As New CLS_ReportQuestionInfo
            _Anio.FilterName = "@AN_ACT"
            _Anio.FilterPrompt = "AÑO"
            _Anio.FieldType = "TEXTO"
            _Anio.CompareOperator = "="
            _Anio.HelpId = CLS_AniosBAL.GetHelp_Anios
            _Anio.Obligatorio = True
            Item.Add(_Anio)
            _Mes.FilterName = "@MES"
            _Mes.FilterPrompt = "MES"
            _Mes.FieldType = "TEXTO"
            _Mes.CompareOperator = "="
            _Mes.HelpId = CLS_MesesBAL.GetHelp_Meses
            _Mes.Obligatorio = True
            Item.Add(_Mes)
            If _report.ActualizarPorChk Then
                _return = _reportBal.Save(_report, Item)
            End If
        End With
        If _report.Id > 0 Then
            _return = _report.Id
        Else
            _return = _return
        End If
        Return _return
    End Function
    Public Overridable Function GetOrCreateDefaultFormatPrint() As Integer
        Dim _return As Integer = 0
        ' Registers the "Pagos" print report, whose single filter @NUM_DOC carries the payment
        ' folio. That filter has no help list and is not marked mandatory.
        _RecepcionPagosDAO.GetStoredProcedureScript()
        Dim _reportSQLStatement As String = "EXEC SP_PagosFacturak @NUM_DOC"
        'Guardar o Actualizar el reporte
        Dim _reportBal As New CLS_ReportBAL
        Dim _reportName As String = "Pagos"
        Dim _report As CLS_ReportInfo = _reportBal.GetReport(_reportName)
        If _report Is Nothing OrElse _report.Id <= 0 Then
            _report = New CLS_ReportInfo
        End If
        With _report
            .Name = _reportName
            .Description = "Pagos"
            .ReportType = CLS_ReportInfo.eReportType.Detallado
            .SQLStatement = _reportSQLStatement
            Dim Item As New List(Of CLS_ReportQuestionInfo)
            Dim _Num As New CLS_ReportQuestionInfo
            _Num.FilterName = "@NUM_DOC"
            _Num.FilterPrompt = "Folio Pago"
            _Num.FieldType = "TEXTO"
            _Num.CompareOperator = "="

            Item.Add(_Num)
            If _report.ActualizarPorChk Then
                _return = _reportBal.Save(_report, Item)
            End If
        End With
        If _report.Id > 0 Then
            _return = _report.Id
        Else
            _return = _return
        End If
        ' The embedded Crystal layout resource is stored as an attachment keyed by
        ' "dbCONF_REPORTES" and the report Id in _return. An existing attachment is overwritten
        ' with the current resource bytes and date.
        If _report.ActualizarPorChk Then
            Dim _FileAttachData As Byte() = My.Resources.RPT_FacturakPagos_14

            ' Insert File Attach
            Dim _FileAttachBal As New CLS_FileAttach
            ' The third argument False is passed unchanged to GetFileAttach, and its meaning is
            ' not visible here.
            Dim _attachFile As CLS_FileAttachInfo = _FileAttachBal.GetFileAttach("dbCONF_REPORTES", _return, False)

            If _attachFile Is Nothing OrElse _attachFile.Id <= 0 Then
                _attachFile = New CLS_FileAttachInfo With {.ProgramSec = "dbCONF_REPORTES", .IdSec = _return}
            End If

            With _attachFile
                .AttachDate = Now
                .FileName = "RPT_FacturakPagos_14.rpt"
                .FileData = _FileAttachData
                _FileAttachBal.Save(_attachFile)
            End With
        End If
        Return _return
    End Function

    Public Function GetOrCreateSubsetPagosRecibidos() As CLS_SubsetInfo
        Dim _return As CLS_SubsetInfo = Nothing
        Dim _subSetBal As New CLS_SubSet
        ' An existing configuration is re-saved only when it has no processes or no relationship
        ' field. A complete one is returned as loaded.
        Dim _subSet As CLS_SubsetInfo = _subSetBal.GetSubSetConfiguration(m_DefaultSubsetCode2)
        If _subSet IsNot Nothing Then
            ' Each missing part is repaired independently. Processes are added only when the list
            ' is empty, so existing processes are never duplicated, and the detail link is set
            ' only when RelationShipFieldEnc is empty.
            If _subSet.Processes.Count = 0 Or String.IsNullOrEmpty(_subSet.RelationShipFieldEnc) Then
                ' The detail report is found by name and its Id is used as-is, without checking
                ' that it is positive.
                Dim _subSetProcessId As Integer = New CLS_ReportBAL().GetId("Fact_Pagos-Recibidos-Subconjunto")
                Dim _subSetProcess As New List(Of CLS_SubsetProcessInfo)
                _subSetProcess = Conf_ProcesosPagosRecibidos()
                If _subSet.Processes.Count = 0 Then
                    For Each pr In _subSetProcess
                        _subSet.Processes.Add(pr)
                    Next
                End If
                If String.IsNullOrEmpty(_subSet.RelationShipFieldEnc) Then
                    'El subset solo tendra un documento Detalle
                    _subSet.SourceDetail = True
                    _subSet.SourceIdDetail = _subSetProcessId
                    _subSet.SourceTypeDetail = CLS_SubsetInfo.eSubSetSourceType.Reporte
                    'Campos de la relacion
                    _subSet.RelationShipFieldEnc = "UUID"
                    _subSet.RelationShipFieldDet = "UUIDP"
                End If
                ' Save's return value replaces the Id, so the returned object carries the stored
                ' identifier.
                _subSet.Id = _subSetBal.Save(_subSet)
            End If
            _return = _subSet
        Else
            '----------------------------
            '   Crear un subset vacío   |
            '----------------------------
            Dim _reportBal As New CLS_ReportBAL
            Dim _subSetProcessIdEnc As Integer = _reportBal.GetId("Pagos-Recibidos")
            Dim _subSetProcessIdDet As Integer = _reportBal.GetId("Fact_Pagos-Recibidos-Subconjunto")
            ' Only the header report Id is checked. If "Pagos-Recibidos" is not in the catalog,
            ' nothing is created and the method returns Nothing.
            If _subSetProcessIdEnc > 0 Then
                _subSet = New CLS_SubsetInfo
                With _subSet
                    .Processes = New List(Of CLS_SubsetProcessInfo)
                    ' The subset is read-only (no edit, no new) and allows multi-select. It shows
                    ' Excel export and preview buttons but no email button.
                    .AllowEdit = False
                    .AllowNew = False
                    .Code = m_DefaultSubsetCode2
                    .DisplayEmailButton = False
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    .MultiSelect = True
                    .SourceId = _subSetProcessIdEnc
                    .SourceType = CLS_SubsetInfo.eSubSetSourceType.Reporte
                    .Title = "Pagos Recibidos"
                    'El subset solo tendra un documento Detalle
                    .SourceDetail = True
                    .SourceIdDetail = _subSetProcessIdDet
                    .SourceTypeDetail = CLS_SubsetInfo.eSubSetSourceType.Reporte
                    'Campos de la relacion
                    .RelationShipFieldEnc = "UUID"
                    .RelationShipFieldDet = "UUIDP"
                End With

                'Obtener la configuracion para el proceso
                Dim _subSetProcess As New List(Of CLS_SubsetProcessInfo)
                ' Processes come from Conf_ProcesosPagosRecibidos, the same source the repair path
                ' uses, so new and repaired subsets get the same process list.
                _subSetProcess = Conf_ProcesosPagosRecibidos()
                For Each _subSetProc As CLS_SubsetProcessInfo In _subSetProcess
                    _subSet.Processes.Add(_subSetProc)
                Next


                _subSet.Id = _subSetBal.Save(_subSet)
                _return = _subSet
            End If
        End If
        Return _return
    End Function
    Public Function GetOrCreateSubset() As CLS_SubsetInfo

        Dim _return As CLS_SubsetInfo = Nothing
        Dim _subSetBal As New CLS_SubSet
        ' Mirrors GetOrCreateSubsetPagosRecibidos for issued payments. It uses
        ' m_DefaultSubsetCode, the header report "Pagos-Subconjunto", the detail report
        ' "Fact_Pagos-Subconjunto" and the processes from Conf_ProcesosPagos.
        Dim _subSet As CLS_SubsetInfo = _subSetBal.GetSubSetConfiguration(m_DefaultSubsetCode)
        If _subSet IsNot Nothing Then
            ' Or evaluates both sides, and either condition alone triggers the repair-and-save
            ' path below.
            If _subSet.Processes.Count = 0 Or String.IsNullOrEmpty(_subSet.RelationShipFieldEnc) Then
                Dim _subSetProcessId As Integer = New CLS_ReportBAL().GetId("Fact_Pagos-Subconjunto")
                Dim _subSetProcess As New List(Of CLS_SubsetProcessInfo)
                _subSetProcess = Conf_ProcesosPagos()
                If _subSet.Processes.Count = 0 Then
                    For Each pr In _subSetProcess
                        _subSet.Processes.Add(pr)
                    Next
                End If
                If String.IsNullOrEmpty(_subSet.RelationShipFieldEnc) Then
                    'El subset solo tendra un documento Detalle
                    _subSet.SourceDetail = True
                    _subSet.SourceIdDetail = _subSetProcessId
                    _subSet.SourceTypeDetail = CLS_SubsetInfo.eSubSetSourceType.Reporte
                    'Campos de la relacion
                    _subSet.RelationShipFieldEnc = "UUID"
                    _subSet.RelationShipFieldDet = "UUIDP"
                End If
                _subSet.Id = _subSetBal.Save(_subSet)
            End If
            _return = _subSet
        Else
            '----------------------------
            '   Crear un subset vacío   |
            '----------------------------
            Dim _reportBal As New CLS_ReportBAL
            Dim _subSetProcessIdEnc As Integer = _reportBal.GetId("Pagos-Subconjunto")
            Dim _subSetProcessIdDet As Integer = _reportBal.GetId("Fact_Pagos-Subconjunto")
            ' When "Pagos-Subconjunto" has not been registered, for example because RepSubConPagos
            ' has not run or did not save, the method returns Nothing.
            If _subSetProcessIdEnc > 0 Then
                _subSet = New CLS_SubsetInfo
                With _subSet
                    .Processes = New List(Of CLS_SubsetProcessInfo)
                    .AllowEdit = False
                    .AllowNew = False
                    .Code = m_DefaultSubsetCode
                    .DisplayEmailButton = False
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    .MultiSelect = True
                    .SourceId = _subSetProcessIdEnc
                    .SourceType = CLS_SubsetInfo.eSubSetSourceType.Reporte
                    ' The title differs from the received-payments subset, but the button,
                    ' selection and UUID/UUIDP relationship settings are identical.
                    .Title = "Pagos Emitidos"
                    'El subset solo tendra un documento Detalle
                    .SourceDetail = True
                    .SourceIdDetail = _subSetProcessIdDet
                    .SourceTypeDetail = CLS_SubsetInfo.eSubSetSourceType.Reporte
                    'Campos de la relacion
                    .RelationShipFieldEnc = "UUID"
                    .RelationShipFieldDet = "UUIDP"
                End With

                'Obtener la configuracion para el proceso
                Dim _subSetProcess As New List(Of CLS_SubsetProcessInfo)
                _subSetProcess = Conf_ProcesosPagos()
                For Each _subSetProc As CLS_SubsetProcessInfo In _subSetProcess
                    _subSet.Processes.Add(_subSetProc)
                Next


                ' The Id assigned here comes from Save, and the same object is handed back to the
                ' caller.
                _subSet.Id = _subSetBal.Save(_subSet)
                _return = _subSet
            End If
        End If
        Return _return
    End Function

#End Region 'Poblar BD Interna
    Public Function ExportToXML(folio As Integer, folder As String, Optional ProcesoImportacion As String = "", Optional FacturakFileNameTXT_A As String = "")
        Dim ops As New CLS_RecepcionPagosDAO
        ' Fetches the stored row for the folio, whose CFDXML column holds the whole voucher XML.
        Dim drPagos As DataRow = CType(ops.GetXMLByOperationID(folio), DataRow)
        Dim doc As New Xml.XmlDocument
        ' The XML is parsed twice: the XmlDocument is what gets written to disk, and the DataSet
        ' exposes the Comprobante element's attributes as columns.
        doc.LoadXml(drPagos("CFDXML").ToString)
        Dim srt As New StringReader(drPagos("CFDXML").ToString)
        Dim ds As New DataSet
        ' DataSet.ReadXml turns the Comprobante element into a table and its Serie and Folio
        ' attributes into columns of row 0.
        ds.ReadXml(srt)
        Dim fileName As String = ""

        ' Apart from that one import process, the file name is Serie followed by Folio; e.g. Serie
        ' "A" and Folio "105" give "A105.xml". For DraroTro_To_Facturak the caller-supplied
        ' FacturakFileNameTXT_A is used instead, e.g. "PAG01" gives "PAG01.xml".
        If ProcesoImportacion <> CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
            fileName = String.Format("{0}{1}", ds.Tables("Comprobante").Rows(0).Item("Serie").ToString, ds.Tables("Comprobante").Rows(0).Item("Folio").ToString + ".xml")
        Else
            fileName = String.Format("{0}", FacturakFileNameTXT_A + ".xml")
        End If

        Dim path As String = System.IO.Path.Combine(folder, fileName)

        ' XmlDocument.Save overwrites any file already at that path.
        doc.Save(path)

        ' Returns only the file name; the caller combines it with folder again if it needs the
        ' full path.
        Return fileName
    End Function

End Class
End Namespace
