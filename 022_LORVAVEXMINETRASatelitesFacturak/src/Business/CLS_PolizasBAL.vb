' Registers three report menu options: customer invoice entries, supplier invoice entries and
' customer credit-note entries. Each public Create...Process method looks up an unclassified
' grouping, fills a button record for a report option and calls its private GetOrCreate helper for
' the report id. It then saves the button and returns that id. Each helper reuses a report found
' by name, or creates one with the SQL text from m_PolizasDAL and three mandatory numeric filters,
' and attaches an .rpt template from the project resources. The constructor creates the DAL
' instance that both ConnectionString and the helpers read.
Imports Microsoft.VisualBasic
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer


Namespace Business
    Public Class CLS_PolizasBAL
        ''' <summary>
        ''' Created in the constructor. It supplies the connection string and the SQL text used by
        ''' all three report definitions.
        ''' </summary>
        Private m_PolizasDAL As Data.CLS_PolizasDAL
        ''' <summary>
        ''' Has no field of its own; get and set go straight to m_PolizasDAL, which the constructor
        ''' has already created.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_PolizasDAL.ConnectionString
            End Get

            Set(ByVal value As String)
                m_PolizasDAL.ConnectionString = value
            End Set
        End Property

        Public Sub New()

            m_PolizasDAL = New Data.CLS_PolizasDAL

        End Sub

        ''' <summary>
        ''' Returns the report id stored as the button's OptionTypeId. On a repeat call the report
        ''' is found and reused, but oButtonBAL.Save is still called with a new button record.
        ''' </summary>
        Public Function CreatepolizaFacturaProcess() As Integer
            Try


                Dim bal As New CLS_AgrupacionesBAL
                ' The grouping for "Clientes" / "ingreso" supplies IdConfiguracion. If it returns
                ' Nothing, reading .Id throws, and the Catch below rewraps that error.
                Dim oConfiguracionZalrevikInfo As Entity.CLS_AgrupacionesInfo = bal.GetAgrupacionSinClasificar("Clientes", "ingreso")

                Dim oButtonBAL As New CLS_Button
                Dim oButtonInfo As New CLS_ButtonInfo
                With oButtonInfo
                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Reporte
                    .Description = "Polizas para Facturas"
                    .ProgramName = "Zalrevik"
                    .ProgramSectionName = "Reportes"
                    .Prompt = "Polizas para Facturas"
                    .IdConfiguracion = oConfiguracionZalrevikInfo.Id

                    .ProcessType = CLS_ButtonInfo.eType.Reporte
                    ' Runs inside the With block before Save. The report and its attachment
                    ' therefore exist before the button is saved, and if the helper throws, no
                    ' button is saved.
                    .OptionTypeId = GetOrCreatePolizasFactura()

                End With


                oButtonBAL.Save(oButtonInfo)
                Return oButtonInfo.OptionTypeId


            Catch ex As Exception
                ' Callers get a plain Exception with the same message. The original exception type
                ' and its stack are not passed on as an inner exception.
                Throw New Exception(ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Get-or-create keyed on the report name "POLIZAFACTURAS". Only the create branch writes
        ''' the SQL, the filters and the template attachment.
        ''' </summary>
        Private Function GetOrCreatePolizasFactura() As Integer

            Dim lresult As Integer = 0
            Dim lsql As String

            ' Read even when the report already exists; the text is then not used.
            lsql = m_PolizasDAL.GatPolizaFacturaString


            Dim lreportBal As New CLS_ReportBAL
            Dim lReport As CLS_ReportInfo = lreportBal.GetReport("POLIZAFACTURAS")

            ' A report that is Nothing, or has an Id of 0 or less, counts as missing. A row that
            ' comes back with Id 0 therefore leads to a new report being created.
            If lReport Is Nothing OrElse Not lReport.Id > 0 Then

                lReport = New CLS_ReportInfo
                With lReport



                    .Name = "POLIZAFACTURAS"
                    .Description = "Polizas de facturas"
                    .ReportType = CLS_ReportInfo.eReportType.Command
                    .SQLStatement = lsql


                    ' Three filters, each numeric, compared with "=" and mandatory: grouping id,
                    ' year and month. They are added in that order before the list goes to Save.
                    Dim lReportQuestions As New List(Of CLS_ReportQuestionInfo)

                    Dim lQuestionAgrupacion As New CLS_ReportQuestionInfo
                    With lQuestionAgrupacion
                        .FilterName = "@IDAGRUPACION"
                        .FilterPrompt = "Id Agrupacion"
                        .FieldType = "NUMERO"
                        .CompareOperator = "="
                        .Obligatorio = True
                    End With
                    lReportQuestions.Add(lQuestionAgrupacion)

                    Dim lQuestionAnio As New CLS_ReportQuestionInfo
                    With lQuestionAnio
                        .FilterName = "@ANIO"
                        .FilterPrompt = "Año"
                        .FieldType = "NUMERO"
                        .CompareOperator = "="
                        .Obligatorio = True
                    End With
                    lReportQuestions.Add(lQuestionAnio)

                    Dim lQuestionMes As New CLS_ReportQuestionInfo
                    With lQuestionMes
                        .FilterName = "@MES"
                        .FilterPrompt = "Mes"
                        .FieldType = "NUMERO"
                        .CompareOperator = "="
                        .Obligatorio = True
                    End With
                    lReportQuestions.Add(lQuestionMes)

                    ' The id comes from two sources. If Save fills lReport.Id, that value wins;
                    ' otherwise Save's return value is kept. Example: Save returns 7 and leaves
                    ' .Id at 0, so lresult is 7; if Save sets .Id to 12, lresult is 12.
                    lresult = lreportBal.Save(lReport, lReportQuestions)


                    If .Id > 0 Then
                        lresult = .Id
                    Else
                        lresult = lresult
                    End If


                End With


                ' The template is attached only when the report is first created. Replacing the
                ' resource does not update reports that already exist.
                Dim rptData() As Byte = My.Resources.PolizaFacturas01
                Dim fileAttachBAL As New CLS_FileAttach
                ' ProgramSec "dbCONF_REPORTES" with IdSec set to the report id links the
                ' attachment to the report row. The file name is the same for all three reports,
                ' so IdSec is what tells them apart.
                Dim fileInfo As New CLS_FileAttachInfo With {.ProgramSec = "dbCONF_REPORTES",
                                                    .IdSec = lresult,
                                                    .AttachDate = Now(),
                                                    .FileName = "ZalrevikRPT.rpt",
                                                    .FileData = rptData
                                                    }
                fileAttachBAL.Save(fileInfo)
            Else
                ' An existing report is returned as it is. Changes to the SQL, filters or template
                ' in this method take effect only where the report does not yet exist.
                lresult = lReport.Id
            End If


            Return lresult
        End Function


        ''' <summary>
        ''' Same flow as CreatepolizaFacturaProcess, but for the "Proveedores" / "ingreso" grouping
        ''' and the supplier report.
        ''' </summary>
        Public Function CreatepolizaFacturaProveedoresProcess() As Integer
            Try


                Dim bal As New CLS_AgrupacionesBAL
                Dim oConfiguracionZalrevikInfo As Entity.CLS_AgrupacionesInfo = bal.GetAgrupacionSinClasificar("Proveedores", "ingreso")

                Dim oButtonBAL As New CLS_Button
                Dim oButtonInfo As New CLS_ButtonInfo
                With oButtonInfo
                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Reporte
                    .Description = "PolizaFacturasProveedores"
                    .ProgramName = "Zalrevik"
                    .ProgramSectionName = "Reportes"
                    .Prompt = "PolizaFacturasProveedores"
                    .IdConfiguracion = oConfiguracionZalrevikInfo.Id

                    .ProcessType = CLS_ButtonInfo.eType.Reporte
                    ' As for customers, the report and its attachment are created before the
                    ' button is saved.
                    .OptionTypeId = GetOrCreatePolizasFacturaProveedores()

                End With


                oButtonBAL.Save(oButtonInfo)
                Return oButtonInfo.OptionTypeId


            Catch ex As Exception
                ' Rewraps with only the message, like the customer version.
                Throw New Exception(ex.Message)
            End Try

        End Function


        ''' <summary>
        ''' Differs from GetOrCreatePolizasFactura only in the report name
        ''' "POLIZAFACTURASPROVEEDORES", the description and the resource PolizaProveedores01.
        ''' </summary>
        Private Function GetOrCreatePolizasFacturaProveedores() As Integer

            Dim lresult As Integer = 0
            Dim lsql As String


            ' The same DAL property the customer invoice report reads.
            lsql = m_PolizasDAL.GatPolizaFacturaString


            Dim lreportBal As New CLS_ReportBAL
            Dim lReport As CLS_ReportInfo = lreportBal.GetReport("POLIZAFACTURASPROVEEDORES")

            ' Same missing-report test: Nothing, or an Id of 0 or less.
            If lReport Is Nothing OrElse Not lReport.Id > 0 Then

                lReport = New CLS_ReportInfo
                With lReport



                    .Name = "POLIZAFACTURASPROVEEDORES"
                    .Description = "Polizas de facturas de proveedores"
                    .ReportType = CLS_ReportInfo.eReportType.Command
                    .SQLStatement = lsql

                    ' Same three mandatory numeric filters in the same order: grouping id, year
                    ' and month.
                    Dim lReportQuestions As New List(Of CLS_ReportQuestionInfo)

                    Dim lQuestionAgrupacion As New CLS_ReportQuestionInfo
                    With lQuestionAgrupacion
                        .FilterName = "@IDAGRUPACION"
                        .FilterPrompt = "Id Agrupacion"
                        .FieldType = "NUMERO"
                        .CompareOperator = "="
                        .Obligatorio = True
                    End With
                    lReportQuestions.Add(lQuestionAgrupacion)

                    Dim lQuestionAnio As New CLS_ReportQuestionInfo
                    With lQuestionAnio
                        .FilterName = "@ANIO"
                        .FilterPrompt = "Año"
                        .FieldType = "NUMERO"
                        .CompareOperator = "="
                        .Obligatorio = True
                    End With
                    lReportQuestions.Add(lQuestionAnio)

                    Dim lQuestionMes As New CLS_ReportQuestionInfo
                    With lQuestionMes
                        .FilterName = "@MES"
                        .FilterPrompt = "Mes"
                        .FieldType = "NUMERO"
                        .CompareOperator = "="
                        .Obligatorio = True
                    End With
                    lReportQuestions.Add(lQuestionMes)

                    ' Prefers the Id that Save sets on lReport, and otherwise keeps Save's return
                    ' value.
                    lresult = lreportBal.Save(lReport, lReportQuestions)
                    If .Id > 0 Then
                        lresult = .Id
                    Else
                        lresult = lresult
                    End If
                End With

                ' Attached only on first creation and linked through IdSec to the new report id.
                Dim rptData() As Byte = My.Resources.PolizaProveedores01
                Dim fileAttachBAL As New CLS_FileAttach
                Dim fileInfo As New CLS_FileAttachInfo With {.ProgramSec = "dbCONF_REPORTES",
                                                    .IdSec = lresult,
                                                    .AttachDate = Now(),
                                                    .FileName = "ZalrevikRPT.rpt",
                                                    .FileData = rptData
                                                    }
                fileAttachBAL.Save(fileInfo)

            Else
                ' Existing supplier report is reused unchanged.
                lresult = lReport.Id
            End If

            Return lresult

        End Function

        ''' <summary>
        ''' Same flow for credit notes, using the "Clientes" / "egreso" grouping instead of
        ''' "ingreso".
        ''' </summary>
        Public Function CreatepolizaNotaCreditoProcess() As Integer
            Try

                Dim bal As New CLS_AgrupacionesBAL
                Dim oConfiguracionZalrevikInfo As Entity.CLS_AgrupacionesInfo = bal.GetAgrupacionSinClasificar("Clientes", "egreso")

                Dim oButtonBAL As New CLS_Button
                Dim oButtonInfo As New CLS_ButtonInfo
                With oButtonInfo
                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Reporte
                    .Description = "Poliza de Nota de Credito"
                    .ProgramName = "Zalrevik"
                    .ProgramSectionName = "Reportes"
                    .Prompt = "Poliza de Nota de Credito"
                    .IdConfiguracion = oConfiguracionZalrevikInfo.Id

                    .ProcessType = CLS_ButtonInfo.eType.Reporte
                    ' The report is resolved before the button is saved, so a failure here leaves
                    ' no button.
                    .OptionTypeId = GetOrCreatePolizasNotaCredito()

                End With


                oButtonBAL.Save(oButtonInfo)
                Return oButtonInfo.OptionTypeId


            Catch ex As Exception
                ' Rewraps with only the message.
                Throw New Exception(ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Get-or-create keyed on "POLIZANOTADECREDITO"; the template comes from the resource
        ''' PolizaNotasDeCredito01.
        ''' </summary>
        Private Function GetOrCreatePolizasNotaCredito() As Integer

            Dim lresult As Integer = 0
            Dim lsql As String

            ' Same SQL property as the two invoice reports.
            lsql = m_PolizasDAL.GatPolizaFacturaString


            Dim lreportBal As New CLS_ReportBAL
            Dim lReport As CLS_ReportInfo = lreportBal.GetReport("POLIZANOTADECREDITO")

            ' Nothing, or an Id of 0 or less, sends control to the create branch.
            If lReport Is Nothing OrElse Not lReport.Id > 0 Then

                lReport = New CLS_ReportInfo
                With lReport



                    .Name = "POLIZANOTADECREDITO"
                    .Description = "Polizas de notas de credito"
                    .ReportType = CLS_ReportInfo.eReportType.Command
                    .SQLStatement = lsql

                    ' Same grouping-id, year and month filters, all mandatory numeric equality
                    ' tests.
                    Dim lReportQuestions As New List(Of CLS_ReportQuestionInfo)

                    Dim lQuestionAgrupacion As New CLS_ReportQuestionInfo
                    With lQuestionAgrupacion
                        .FilterName = "@IDAGRUPACION"
                        .FilterPrompt = "Id Agrupacion"
                        .FieldType = "NUMERO"
                        .CompareOperator = "="
                        .Obligatorio = True
                    End With
                    lReportQuestions.Add(lQuestionAgrupacion)

                    Dim lQuestionAnio As New CLS_ReportQuestionInfo
                    With lQuestionAnio
                        .FilterName = "@ANIO"
                        .FilterPrompt = "Año"
                        .FieldType = "NUMERO"
                        .CompareOperator = "="
                        .Obligatorio = True
                    End With
                    lReportQuestions.Add(lQuestionAnio)

                    Dim lQuestionMes As New CLS_ReportQuestionInfo
                    With lQuestionMes
                        .FilterName = "@MES"
                        .FilterPrompt = "Mes"
                        .FieldType = "NUMERO"
                        .CompareOperator = "="
                        .Obligatorio = True
                    End With
                    lReportQuestions.Add(lQuestionMes)

                    ' As in the other helpers, a positive Id set by Save takes priority over the
                    ' returned value.
                    lresult = lreportBal.Save(lReport, lReportQuestions)

                    If .Id > 0 Then
                        lresult = .Id
                    Else
                        lresult = lresult
                    End If

                End With

                ' The template bytes are saved only for a newly created report.
                Dim rptData() As Byte = My.Resources.PolizaNotasDeCredito01
                Dim fileAttachBAL As New CLS_FileAttach
                Dim fileInfo As New CLS_FileAttachInfo With {.ProgramSec = "dbCONF_REPORTES",
                                                    .IdSec = lresult,
                                                    .AttachDate = Now(),
                                                    .FileName = "ZalrevikRPT.rpt",
                                                    .FileData = rptData
                                                    }
                fileAttachBAL.Save(fileInfo)

            Else
                ' An existing credit-note report's id is returned without touching its definition
                ' or attachment.
                lresult = lReport.Id
            End If

            Return lresult

        End Function

    End Class
End Namespace
