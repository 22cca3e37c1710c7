' Handles the payment-receipt complement in the business layer. It exports a received CFD's stored
' XML to a file and registers a query report definition. It forwards prepayment operations to the
' data layer, adds up payment tax totals, and builds eBook book structures with their template
' fields. Most methods share the `_RecepcionPagosDAO` instance, whose connection string is set
' through the ConnectionString property. The book-structure methods read `_BookName`, `_BookName2`
' and `_Version` from the class.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports CFDLib.Entities
Imports CFDLib.Entities.Complementos.RecepcionPagos
Imports System.IO
Imports System.Xml
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace BusinessLayer.Complementos
Partial Public Class CLS_RecepcionPagosBAL

    ''' <summary>
    ''' Finds the book of the "eFact_ReceivedCFD" header table and loads the comprobante whose
    ''' document number is folio. It writes the comprobante's stored CFDXML into folder and returns
    ''' only the file name, not the full path. XmlDocument.Save overwrites any file already at that
    ''' path.
    ''' </summary>
    Public Function ExportToXMLRECPAG(folio As Integer, ByVal folder As String)

        Dim RecepcionPagosDAO As New CLS_RecepcionPagosDAO
        ' These master lookups use the global system connection string, not the ConnectionString
        ' property of this class.
        Dim _MaestraDAO As New CLS_MAESTRA With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}

        Dim ComprobanteBAL As New CLS_ComprobanteBAL
        Dim TableName As String
        Dim BookId As Integer
        ' The book id is looked up by table name, so the header table name has to be resolved
        ' first.
        TableName = _MaestraDAO.GetHeaderTableName("eFact_ReceivedCFD")
        BookId = _MaestraDAO.GetBookIdbyTableName(TableName)

        Dim ComprobatenInf As CLS_ComprobanteInfo

        'Obtiene Datos del Comprobante
        ComprobatenInf = ComprobanteBAL.GetComprobanteByBookIdNum_Doc(CStr(folio), CStr(BookId))

        'Crea el Docto
        Dim xml As New XmlDocument
        ' LoadXml throws if CFDXML is not well-formed XML, so in that case nothing is written to
        ' folder.
        xml.LoadXml(ComprobatenInf.CFDXML)

        Dim r As New StringReader(ComprobatenInf.CFDXML)
        Dim d As New DataSet
        d.ReadXml(r)

        Dim sresult As String = ""

        Dim GeneralConfigBalObj As CLS_GeneralConfigBAL = New CLS_GeneralConfigBAL()
        ' gGeneralConfig is reloaded and reassigned on every export, replacing whatever value it
        ' held before.
        gGeneralConfig = GeneralConfigBalObj.LoadGeneralConfiguracion()


        ' With a configured FormatOutputName, the name comes from GetComprobanteOutputFileName.
        ' Otherwise it is series followed by number: series "A" and folio number 15 give
        ' "A15.xml", and an empty series gives "15.xml".
        If gGeneralConfig IsNot Nothing AndAlso Not String.IsNullOrEmpty(gGeneralConfig.FormatOutputName) Then
            sresult = String.Format("{0}.xml", ComprobanteBAL.GetComprobanteOutputFileName(ComprobatenInf))

        Else
            If Not String.IsNullOrEmpty(ComprobatenInf.FolioSeries) Then
                sresult = String.Format("{0}{1}.xml", ComprobatenInf.FolioSeries, ComprobatenInf.FolioNumber)
            Else
                sresult = String.Format("{0}.xml", ComprobatenInf.FolioNumber)
            End If
        End If

        Dim stream As String = Path.Combine(folder, sresult)

        xml.Save(stream)

        Return sresult

    End Function

    ''' <summary>
    ''' Creates or updates the report definition "Fact_Pagos-Subconjunto_AlmacenDrogas". It is a
    ''' query report that runs the stored procedure with two required date prompts. Returns the
    ''' report's Id when it is positive; otherwise it returns the value from Save, or 0 when no save
    ''' happened.
    ''' </summary>
    Public Overridable Function RepSubConFACPAG_AlmacenDrogas() As Integer
        Dim result As Integer = 0

        ' Called before the report definition is built. Its return value is not used.
        _RecepcionPagosDAO.GetStoredProcedureFACxPAGSubAlmacenDrogas()

        Dim query As String
        query = "EXEC SP_RPT_FACTURAS_PAGO_ALM_DROGAS @FHAINI,@FHAFIN"

        Dim ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim reportName As String
        reportName = "Fact_Pagos-Subconjunto_AlmacenDrogas"
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = ReportBAL.GetReport(reportName)

        ' A missing report or a non-positive Id produces a fresh CLS_ReportInfo. An existing
        ' report is reused, so its Id is kept and its fields below are overwritten.
        If Report Is Nothing OrElse Report.Id <= 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If

        With Report

            .Name = reportName
            .Description = "Obtiene la lista de Facturas relacionadas a los pagos de almacen de drogas."
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Query
            .SQLStatement = query

            Dim questions As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)

            ' FilterName values must match the @FHAINI and @FHAFIN placeholders in the query text.
            ' Both prompts are dates, compared with "Igual a", and mandatory.
            Dim questionFechaInicial As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            questionFechaInicial.FilterName = "@FHAINI"
            questionFechaInicial.FilterPrompt = "FECHA INICIAL"
            questionFechaInicial.FieldType = "FECHA"
            questionFechaInicial.CompareOperator = "Igual a"
            questionFechaInicial.Obligatorio = True
            questions.Add(questionFechaInicial)

            Dim questionFechaFinal As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            questionFechaFinal.FilterName = "@FHAFIN"
            questionFechaFinal.FilterPrompt = "FECHA FINAL"
            questionFechaFinal.FieldType = "FECHA"
            questionFechaFinal.CompareOperator = "Igual a"
            questionFechaFinal.Obligatorio = True
            questions.Add(questionFechaFinal)

            ' Save runs only when ActualizarPorChk is true, and a positive Id then overrides
            ' Save's result. Example: an existing report with Id 12 and ActualizarPorChk False
            ' returns 12 without saving.
            If .ActualizarPorChk Then result = ReportBAL.Save(Report, questions)
            If .Id > 0 Then
                result = .Id
            Else
                result = result
            End If

        End With

        Return result
    End Function

    ''' <summary>
    ''' This method and the three below pass their arguments straight to `_RecepcionPagosDAO` and
    ''' return its result unchanged.
    ''' </summary>
    Public Function GetPrepagosXEmitir() As DataTable
        Return _RecepcionPagosDAO.GetPrepagosXEmitir()
    End Function

    Public Function DeletePagosPagoPrepago(BookId As Integer, OperacionId As Integer) As Integer
        Return _RecepcionPagosDAO.DeletePagosPagoPrepago(BookId, OperacionId)
    End Function

    Public Function GetComplementoByPrepago(BookId As Integer, OperacionId As Integer) As List(Of EntityObjects.Complementos.CLS_Pago)
        Return _RecepcionPagosDAO.GetComplementoByPrepago(BookId, OperacionId)
    End Function

    Public Function UpdateComprobanteBookIdAndComprobanteId(ID As Integer, BookId As Integer, ComprobanteId As Integer) As Boolean
        Return _RecepcionPagosDAO.UpdateComprobanteBookIdAndComprobanteId(ID, BookId, ComprobanteId)
    End Function

    ''' <summary>
    ''' Adds every payment's Monto to MontoTotalPagos and splits each payment's taxes into totals.
    ''' Retentions are matched by the names "IVA", "ISR" and "IEPS", while transfers are matched by
    ''' the code "002". Any other code falls through every case and is not counted.
    ''' </summary>
    Public Function CalcularTotalesImpuestos(PagoList As List(Of CLS_Pago)) As CLS_Totales

        Dim Totales As Object = New CLS_Totales

        Try

            ' All totals start at zero, so an empty PagoList returns a CLS_Totales holding only
            ' zeros.
            Totales = New CLS_Totales
            Totales.TotalRetencionesIVA = 0
            Totales.TotalRetencionesISR = 0
            Totales.TotalRetencionesIEPS = 0
            Totales.TotalTrasladosBaseIVA16 = 0
            Totales.TotalTrasladosBaseIVA8 = 0
            Totales.TotalTrasladosBaseIVA0 = 0
            Totales.TotalTrasladosBaseIVAExento = 0
            Totales.TotalTrasladosImpuestoIVA16 = 0
            Totales.TotalTrasladosImpuestoIVA8 = 0
            Totales.TotalTrasladosImpuestoIVA0 = 0
            Totales.MontoTotalPagos = 0

            For Each Pago As CLS_Pago In PagoList

                Totales.MontoTotalPagos += Pago.Monto

                For Each Impuesto As CLS_Impuestos In Pago.Impuestos

                    For Each Retencion As CLS_Retencion In Impuesto.Retenciones
                        Select Case Retencion.Impuesto
                            Case "IVA"
                                Totales.TotalRetencionesIVA += Retencion.Importe
                            Case "ISR"
                                Totales.TotalRetencionesISR += Retencion.Importe
                            Case "IEPS"
                                Totales.TotalRetencionesIEPS += Retencion.Importe
                        End Select
                    Next

                    For Each Traslado As CLS_Traslado In Impuesto.Traslados

                        ' Rates are compared as exact strings, so "0.16" would not match
                        ' "0.160000" and would be skipped. Example: two 16% transfers with base
                        ' 100/tax 16 and base 50/tax 8 give TotalTrasladosBaseIVA16 150 and
                        ' TotalTrasladosImpuestoIVA16 24.
                        If Traslado.Impuesto = "002" AndAlso Traslado.TipoFactor = "Tasa" Then
                            Select Case Traslado.TasaOCuota
                                Case "0.160000"
                                    Totales.TotalTrasladosBaseIVA16 += Traslado.Base
                                    Totales.TotalTrasladosImpuestoIVA16 += Traslado.Importe
                                Case "0.080000"
                                    Totales.TotalTrasladosBaseIVA8 += Traslado.Base
                                    Totales.TotalTrasladosImpuestoIVA8 += Traslado.Importe
                                Case "0.000000"
                                    Totales.TotalTrasladosBaseIVA0 += Traslado.Base
                                    Totales.TotalTrasladosImpuestoIVA0 += Traslado.Importe
                            End Select
                        End If

                        ' Exempt IVA transfers add only their Base, because there is no exempt tax
                        ' total to add an Importe to.
                        If Traslado.Impuesto = "002" AndAlso Traslado.TipoFactor = "Exento" Then
                            Totales.TotalTrasladosBaseIVAExento += Traslado.Base
                        End If

                    Next

                Next

            Next

        Catch ex As Exception
            ' Any failure, including a Nothing list or Nothing collection, is rethrown as a plain
            ' Exception. The new exception keeps the original message with a prefix, but not the
            ' original exception or its stack trace.
            Throw New Exception(String.Format("CalcularImpuestosTotalesCFDI: {0}", ex.Message))
        End Try

        Return Totales
    End Function

    ''' <summary>
    ''' This property and the five below return the matching shared names from
    ''' CLS_RecepcionPagosDAO, so no instance is needed.
    ''' </summary>
    Public Shared ReadOnly Property BookName() As String
        Get
            Return CLS_RecepcionPagosDAO.BookName
        End Get
    End Property

    Public Shared ReadOnly Property BookName2() As String
        Get
            Return CLS_RecepcionPagosDAO.BookName2
        End Get
    End Property

    Public Shared ReadOnly Property BookName3() As String
        Get
            Return CLS_RecepcionPagosDAO.BookName3
        End Get
    End Property

    Public Shared ReadOnly Property BookName4() As String
        Get
            Return CLS_RecepcionPagosDAO.BookName4
        End Get
    End Property

    Public Shared ReadOnly Property BookName5() As String
        Get
            Return CLS_RecepcionPagosDAO.BookName5
        End Get
    End Property

    Public Shared ReadOnly Property BookName6() As String
        Get
            Return CLS_RecepcionPagosDAO.BookName6
        End Get
    End Property

    ''' <summary>
    ''' The value is stored on the shared DAO instance, so setting it changes the connection for
    ''' every method here that goes through `_RecepcionPagosDAO`.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return _RecepcionPagosDAO.ConnectionString
        End Get
        Set(value As String)
            _RecepcionPagosDAO.ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the module book definition for the header book `_BookName`, with fields from
    ''' GetTemplateFieldCollection and version `_Version`. The AssemblyName argument goes to the
    ''' CLS_BookStructure constructor, while ModuleName comes from the AssemblyName resource, so the
    ''' two values can differ.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure

        Dim bs As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure

        Try

            Dim bb As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo

            With bb
                .Description = "Complemento RecepcionPagos"
                .IsForModule = True
                .Name = _BookName
                .ModuleName = My.Resources.AssemblyName
            End With

            Dim template As New CoreFoundation.eBook.BusinessLayer.CLS_Template

            With template
                .Description = _BookName
                .Fields = GetTemplateFieldCollection()
                .Version = _Version
            End With

            bs = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, bb, "Complemento RecepcionPagos", template)

        Catch ex As Exception
            Dim msg As String = String.Format("GetBookStructure: {0}", ex.Message)
            ' The original exception is kept as the inner exception, and the message is prefixed
            ' with the method name.
            Throw New Exception(msg, ex)
        End Try

        Return bs
    End Function
    ''' <summary>
    ''' Builds four header fields in this order: a read-only, mandatory Version defaulting to "1.0",
    ''' then three hidden numeric fields linking the complement to its prefactura. Their TabIndex
    ''' values are 1, 29, 30 and 31, and Coord_Y steps by 20 from 20 to 80.
    ''' </summary>
    Private Function GetTemplateFieldCollection() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Try

            Dim tfc As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim tf As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

            tf = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With tf
                .Coord_X = 5
                .Coord_Y = 20
                .Description = "Version"
                .FieldName = "Version"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 50
                .isMandatory = True
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
                .DefaultValue = "1.0"
                .Documentation = "Version del complemento."
            End With

            ' Each field is added right after its properties are set, because tf is then replaced
            ' by a new instance for the next field.
            tfc.Add(tf)

            tf = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With tf
                .Coord_X = 5
                .Coord_Y = 40
                .Description = "OperacionID"
                ' Unlike the two numeric fields after it, OperacionID sets no Length or
                ' DefaultValue, so it keeps the class defaults for those.
                .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
                .FieldName = "OperacionID"
                .FieldType = "NUMERO"
                .Hide = True
                .isMandatory = False
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 29
                .Width = 112
            End With

            tfc.Add(tf)

            tf = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            With tf
                .Coord_X = 50
                .Coord_Y = 60
                .Description = "OperacionBookId"
                .Documentation = "Id del book de la prefactura a la que se relaciona este complemento."
                .FieldName = "OperacionBookId"
                .FieldType = "NUMERO"
                .Hide = True
                .Length = 50
                .isMandatory = False
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 30
                .Width = 112
                .DefaultValue = 0
            End With

            tfc.Add(tf)

            tf = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            With tf
                .Coord_X = 50
                .Coord_Y = 80
                .Description = "OperacionGenericId"
                .Documentation = "Numero de documento de la prefactura que se relaciona a este complemento."
                .FieldName = "OperacionGenericId"
                .FieldType = "NUMERO"
                .Hide = True
                .Length = 50
                .isMandatory = False
                ' OperacionGenericId is the only field here with a non-empty Letter.
                .Letter = "AC"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 31
                .Width = 112
                .DefaultValue = 0
            End With

            tfc.Add(tf)

            Return tfc

        Catch ex As Exception
            ' Only the message is rethrown. The exception type, stack trace and inner exception
            ' are lost, and GetBookStructure then adds its own prefix.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same shape as GetBookStructure, but for the payment book `_BookName2`, taking its fields
    ''' from GetTemplateFieldCollection2. Errors are prefixed "GetBookStructure2:" and keep the
    ''' original as the inner exception.
    ''' </summary>
    Public Function GetBookStructure2(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure

        Dim bs As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure

        Try

            Dim bb As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo

            With bb
                .Description = "Complemento RecepcionPagos Pago"
                .IsForModule = True
                .Name = _BookName2
                .ModuleName = My.Resources.AssemblyName
            End With

            Dim template As New CoreFoundation.eBook.BusinessLayer.CLS_Template

            With template
                .Description = _BookName2
                .Fields = GetTemplateFieldCollection2()
                .Version = _Version
            End With

            bs = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, bb, "Complemento RecepcionPagos Pago", template)

        Catch ex As Exception
            Dim msg As String = String.Format("GetBookStructure2: {0}", ex.Message)
            Throw New Exception(msg, ex)
        End Try

        Return bs
    End Function

End Class
End Namespace
