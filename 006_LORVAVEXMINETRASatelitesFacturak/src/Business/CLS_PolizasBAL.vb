' Registers three report options in the menu system, one for each of three kinds of "poliza"
' report. Each public Create...Process method looks up the unclassified grouping for a party
' ("Clientes" or "Proveedores") and a direction ("ingreso" or "egreso"). It builds a
' child-behavior report button under "Zalrevik" / "Reportes" and fills its OptionTypeId from a
' private GetOrCreate method before saving it. Each GetOrCreate method finds its report by a fixed
' name, or creates it with SQL text from m_PolizasDAL, three mandatory filters and an embedded
' report file attached to the new report row.
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Namespace Business
Public Class CLS_PolizasBAL
    ''' <summary>
    ''' Created in the constructor, so ConnectionString can be read or set at any time after New.
    ''' The GetOrCreate methods also read their SQL text from it.
    ''' </summary>
    Private m_PolizasDAL As CLS_PolizasDAL
    ''' <summary>
    ''' Has no backing field of its own: it reads and writes the DAL's connection string directly.
    ''' The report, button, grouping and attachment managers are created inside the methods and are
    ''' not handed this value here.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return m_PolizasDAL.ConnectionString
        End Get
        Set(ByVal value As String)
            m_PolizasDAL.ConnectionString = value
        End Set
    End Property
    Public Sub New()
        m_PolizasDAL = New CLS_PolizasDAL
    End Sub

    ''' <summary>
    ''' Returns the report id stored in the button, not an id for the button itself. If the grouping
    ''' lookup returns Nothing, reading agrupacion.Id raises a NullReferenceException, which the
    ''' Catch below rewraps.
    ''' </summary>
    Public Function CreatepolizaFacturaProcess() As Integer
        Try
            Dim mngrAgrupaciones As New CLS_AgrupacionesBAL
            Dim agrupacion As CLS_AgrupacionesInfo = mngrAgrupaciones.GetAgrupacionSinClasificar("Clientes", "ingreso")
            Dim mngrBtn As New CLS_Button
            Dim btn As New CLS_ButtonInfo
            btn.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Report
            btn.Description = "Polizas para Facturas"
            btn.ProgramName = "Zalrevik"
            btn.ProgramSectionName = "Reportes"
            btn.Prompt = "Polizas para Facturas"
            btn.IdConfiguracion = agrupacion.Id
            btn.ProcessType = CLS_ButtonInfo.eType.ChildBehavior
            ' The report must exist before the button is saved, because the button stores the
            ' report's id. This call finds the report or creates it first.
            btn.OptionTypeId = GetOrCreatePolizasFactura()
            mngrBtn.Save(btn)
            Return btn.OptionTypeId
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the id of the report named POLIZAFACTURAS. The report counts as missing when the
    ''' lookup returns Nothing or an Id of zero or less, and only then is it created, attachment
    ''' included.
    ''' </summary>
    Private Function GetOrCreatePolizasFactura() As Integer
        Dim retVal As Integer = 0
        ' The SQL text is fetched on every call, but it is used only when the report has to be
        ' created.
        Dim sqlString As String = m_PolizasDAL.GatPolizaFacturaString()
        Dim mngrReports As New CLS_ReportBAL
        Dim rptPolizasEmitidas As CLS_ReportInfo = mngrReports.GetReport("POLIZAFACTURAS")
        ' OrElse stops the check before .Id is read when the lookup returned Nothing.
        If rptPolizasEmitidas Is Nothing OrElse
           rptPolizasEmitidas.Id <= 0 Then
            rptPolizasEmitidas = New CLS_ReportInfo
            With rptPolizasEmitidas
                .Name = "POLIZAFACTURAS"
                .Description = "Polizas de facturas"
                .ReportType = CLS_ReportInfo.eReportType.Fichero
                .SQLStatement = sqlString
                ' Defines three filters the user must fill: grouping id, year and month. Each is
                ' numeric and compared with "=".
                Dim rptQuestions As New List(Of CLS_ReportQuestionInfo)
                Dim rptQstAgrupacion As New CLS_ReportQuestionInfo
                rptQstAgrupacion.FilterName = "@IDAGRUPACION"
                rptQstAgrupacion.FilterPrompt = "Id Agrupacion"
                rptQstAgrupacion.FieldType = "NUMERO"
                rptQstAgrupacion.CompareOperator = "="
                rptQstAgrupacion.Obligatorio = True
                rptQuestions.Add(rptQstAgrupacion)
                Dim rptQstAnio As New CLS_ReportQuestionInfo
                rptQstAnio.FilterName = "@ANIO"
                rptQstAnio.FilterPrompt = "Año"
                rptQstAnio.FieldType = "NUMERO"
                rptQstAnio.CompareOperator = "="
                rptQstAnio.Obligatorio = True
                rptQuestions.Add(rptQstAnio)
                Dim rptQstMes As New CLS_ReportQuestionInfo
                rptQstMes.FilterName = "@MES"
                rptQstMes.FilterPrompt = "Mes"
                rptQstMes.FieldType = "NUMERO"
                rptQstMes.CompareOperator = "="
                rptQstMes.Obligatorio = True
                rptQuestions.Add(rptQstMes)
                ' The id from the saved object wins over Save's return value. For example, if Save
                ' sets .Id to 15, retVal becomes 15 whatever Save returned. If .Id stays 0 and
                ' Save returns 15, retVal stays 15.
                retVal = mngrReports.Save(rptPolizasEmitidas, rptQuestions)
                If .Id > 0 Then
                    retVal = .Id
                Else
                    retVal = retVal
                End If
            End With
            ' The report layout comes from an embedded resource. It is stored as an attachment on
            ' the report row, identified by ProgramSec "dbCONF_REPORTES" and IdSec, the report id.
            Dim rptBinary As Byte() = My.Resources.PolizaFacturas01
            Dim mngrFileAttach As New CLS_FileAttach()
            Dim rptFileAttach As New CLS_FileAttachInfo
            With rptFileAttach
                .ProgramSec = "dbCONF_REPORTES"
                ' Depends on retVal holding the new report's id from the Save step above. If both
                ' .Id and Save's result were 0, the attachment is saved with IdSec 0.
                .IdSec = retVal
                .AttachDate = Now
                .FileName = "ZalrevikRPT.rpt"
                .FileData = rptBinary
            End With
            mngrFileAttach.Save(rptFileAttach)
        Else
            ' When the report already exists, neither its SQL nor its attachment is touched. A
            ' changed SQL string or resource therefore does not reach reports created earlier.
            retVal = rptPolizasEmitidas.Id
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Follows the same flow as CreatepolizaFacturaProcess, but uses the "Proveedores"/"ingreso"
    ''' grouping and the POLIZAFACTURASPROVEEDORES report.
    ''' </summary>
    Public Function CreatepolizaFacturaProveedoresProcess() As Integer
        Try
            Dim mngrAgrupaciones As New CLS_AgrupacionesBAL
            Dim agrupacion As CLS_AgrupacionesInfo = mngrAgrupaciones.GetAgrupacionSinClasificar("Proveedores", "ingreso")
            Dim mngrBtn As New CLS_Button
            Dim btn As New CLS_ButtonInfo
            btn.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Report
            btn.Description = "PolizaFacturasProveedores"
            btn.ProgramName = "Zalrevik"
            btn.ProgramSectionName = "Reportes"
            btn.Prompt = "PolizaFacturasProveedores"
            btn.IdConfiguracion = agrupacion.Id
            btn.ProcessType = CLS_ButtonInfo.eType.ChildBehavior
            ' The report is found or created before the button is saved, so the button always
            ' carries a report id.
            btn.OptionTypeId = GetOrCreatePolizasFacturaProveedores()
            mngrBtn.Save(btn)
            Return btn.OptionTypeId
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Works like GetOrCreatePolizasFactura. It differs in the report name and description and in
    ''' the embedded resource it attaches; the SQL text comes from the same DAL call.
    ''' </summary>
    Private Function GetOrCreatePolizasFacturaProveedores() As Integer
        Dim retVal As Integer = 0
        Dim sqlString As String = m_PolizasDAL.GatPolizaFacturaString()
        Dim mngrReports As New CLS_ReportBAL
        Dim rptMain As CLS_ReportInfo = mngrReports.GetReport("POLIZAFACTURASPROVEEDORES")
        If rptMain Is Nothing OrElse
           rptMain.Id <= 0 Then
            rptMain = New CLS_ReportInfo
            With rptMain
                .Name = "POLIZAFACTURASPROVEEDORES"
                .Description = "Polizas de facturas de proveedores"
                .ReportType = CLS_ReportInfo.eReportType.Fichero
                .SQLStatement = sqlString
                Dim rptQuestions As New List(Of CLS_ReportQuestionInfo)
                Dim rptQstAgrupacion As New CLS_ReportQuestionInfo
                rptQstAgrupacion.FilterName = "@IDAGRUPACION"
                rptQstAgrupacion.FilterPrompt = "Id Agrupacion"
                rptQstAgrupacion.FieldType = "NUMERO"
                rptQstAgrupacion.CompareOperator = "="
                rptQstAgrupacion.Obligatorio = True
                rptQuestions.Add(rptQstAgrupacion)
                Dim rptQstAnio As New CLS_ReportQuestionInfo
                rptQstAnio.FilterName = "@ANIO"
                rptQstAnio.FilterPrompt = "Año"
                rptQstAnio.FieldType = "NUMERO"
                rptQstAnio.CompareOperator = "="
                rptQstAnio.Obligatorio = True
                rptQuestions.Add(rptQstAnio)
                Dim rptQstMes As New CLS_ReportQuestionInfo
                rptQstMes.FilterName = "@MES"
                rptQstMes.FilterPrompt = "Mes"
                rptQstMes.FieldType = "NUMERO"
                rptQstMes.CompareOperator = "="
                rptQstMes.Obligatorio = True
                rptQuestions.Add(rptQstMes)
                ' Takes the object's Id when it is positive, otherwise Save's return value.
                retVal = mngrReports.Save(rptMain, rptQuestions)
                If .Id > 0 Then
                    retVal = .Id
                Else
                    retVal = retVal
                End If
            End With
            ' This resource is attached under the same file name as the other two reports. The
            ' attachments are told apart only by IdSec.
            Dim rptBinary As Byte() = My.Resources.PolizaProveedores01
            Dim mngrFileAttach As New CLS_FileAttach()
            Dim rptFileAttach As New CLS_FileAttachInfo
            With rptFileAttach
                .ProgramSec = "dbCONF_REPORTES"
                .IdSec = retVal
                .AttachDate = Now
                .FileName = "ZalrevikRPT.rpt"
                .FileData = rptBinary
            End With
            mngrFileAttach.Save(rptFileAttach)
        Else
            ' An existing report is returned as-is, without updating its SQL or attachment.
            retVal = rptMain.Id
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Follows the same flow as the other two Process methods, but uses the "Clientes"/"egreso"
    ''' grouping and the POLIZANOTADECREDITO report.
    ''' </summary>
    Public Function CreatepolizaNotaCreditoProcess() As Integer
        Try
            Dim mngrAgrupaciones As New CLS_AgrupacionesBAL
            Dim agrupacion As CLS_AgrupacionesInfo = mngrAgrupaciones.GetAgrupacionSinClasificar("Clientes", "egreso")
            Dim mngrBtn As New CLS_Button
            Dim btn As New CLS_ButtonInfo
            btn.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Report
            btn.Description = "Poliza de Nota de Credito"
            btn.ProgramName = "Zalrevik"
            btn.ProgramSectionName = "Reportes"
            btn.Prompt = "Poliza de Nota de Credito"
            btn.IdConfiguracion = agrupacion.Id
            btn.ProcessType = CLS_ButtonInfo.eType.ChildBehavior
            ' The report is found or created before the button is saved, so the button stores that
            ' report's id.
            btn.OptionTypeId = GetOrCreatePolizasNotaCredito()
            mngrBtn.Save(btn)
            Return btn.OptionTypeId
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same find-or-create pattern, for POLIZANOTADECREDITO. A new report gets the same three
    ''' mandatory filters and the PolizaNotasDeCredito01 resource.
    ''' </summary>
    Private Function GetOrCreatePolizasNotaCredito() As Integer
        Dim retVal As Integer = 0
        Dim sqlString As String = m_PolizasDAL.GatPolizaFacturaString()
        Dim mngrReports As New CLS_ReportBAL
        Dim rptMain As CLS_ReportInfo = mngrReports.GetReport("POLIZANOTADECREDITO")
        If rptMain Is Nothing OrElse
           rptMain.Id <= 0 Then
            rptMain = New CLS_ReportInfo
            With rptMain
                .Name = "POLIZANOTADECREDITO"
                .Description = "Polizas de notas de credito"
                .ReportType = CLS_ReportInfo.eReportType.Fichero
                .SQLStatement = sqlString
                Dim rptQuestions As New List(Of CLS_ReportQuestionInfo)
                Dim rptQstAgrupacion As New CLS_ReportQuestionInfo
                rptQstAgrupacion.FilterName = "@IDAGRUPACION"
                rptQstAgrupacion.FilterPrompt = "Id Agrupacion"
                rptQstAgrupacion.FieldType = "NUMERO"
                rptQstAgrupacion.CompareOperator = "="
                rptQstAgrupacion.Obligatorio = True
                rptQuestions.Add(rptQstAgrupacion)
                Dim rptQstAnio As New CLS_ReportQuestionInfo
                rptQstAnio.FilterName = "@ANIO"
                rptQstAnio.FilterPrompt = "Año"
                rptQstAnio.FieldType = "NUMERO"
                rptQstAnio.CompareOperator = "="
                rptQstAnio.Obligatorio = True
                rptQuestions.Add(rptQstAnio)
                Dim rptQstMes As New CLS_ReportQuestionInfo
                rptQstMes.FilterName = "@MES"
                rptQstMes.FilterPrompt = "Mes"
                rptQstMes.FieldType = "NUMERO"
                rptQstMes.CompareOperator = "="
                rptQstMes.Obligatorio = True
                rptQuestions.Add(rptQstMes)
                ' Takes the object's Id when it is positive, otherwise Save's return value.
                retVal = mngrReports.Save(rptMain, rptQuestions)
                If .Id > 0 Then
                    retVal = .Id
                Else
                    retVal = retVal
                End If
            End With
            ' Stored under "dbCONF_REPORTES" with IdSec set to this report's id.
            Dim rptBinary As Byte() = My.Resources.PolizaNotasDeCredito01
            Dim mngrFileAttach As New CLS_FileAttach()
            Dim rptFileAttach As New CLS_FileAttachInfo
            With rptFileAttach
                .ProgramSec = "dbCONF_REPORTES"
                .IdSec = retVal
                .AttachDate = Now
                .FileName = "ZalrevikRPT.rpt"
                .FileData = rptBinary
            End With
            mngrFileAttach.Save(rptFileAttach)
        Else
            ' An existing report is returned without its SQL or attachment being refreshed.
            retVal = rptMain.Id
        End If
        Return retVal
    End Function
End Class
End Namespace
