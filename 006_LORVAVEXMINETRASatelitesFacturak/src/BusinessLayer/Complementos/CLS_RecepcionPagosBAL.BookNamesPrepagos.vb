' Defines the business-layer half of the payment-receipt complement: it reads book names from the
' data layer, registers a date-range report, forwards prepayment queries and updates to the
' `_RecepcionPagosDAO` instance, totals the taxes of a payment list, and builds the eBook book
' structures for the complement. The instance fields `_BookName` and `_BookName2` and the
' `_Version` value feed `GetBookStructure` and `GetBookStructure2`. Each of these pairs a
' `CLS_BookInfo` with a template whose fields come from a private builder. `ConnectionString`
' passes straight through to the DAO, so it must be set before any DAO-backed call is made.
Imports System.Xml.Serialization
Imports CFDLib

Namespace BusinessLayer.Complementos

    Partial Public Class CLS_RecepcionPagosBAL

        ''' <summary>
        ''' Copied as-is onto the template `Version` in both `GetBookStructure` methods, with
        ''' whatever value it holds when they run.
        ''' </summary>
        Private _Version As String
        ''' <summary>
        ''' Each `BookName` property reads the matching shared value on the DAO at every call, so
        ''' the business and data layers always report the same book name.
        ''' </summary>
        Public Shared ReadOnly Property BookName As String
            Get
                Return DataLayer.Complementos.CLS_RecepcionPagosDAO.BookName
            End Get
        End Property
        Public Shared ReadOnly Property BookName2 As String
            Get
                Return DataLayer.Complementos.CLS_RecepcionPagosDAO.BookName2
            End Get
        End Property
        Public Shared ReadOnly Property BookName3 As String
            Get
                Return DataLayer.Complementos.CLS_RecepcionPagosDAO.BookName3
            End Get
        End Property
        Public Shared ReadOnly Property BookName4 As String
            Get
                Return DataLayer.Complementos.CLS_RecepcionPagosDAO.BookName4
            End Get
        End Property
        Public Shared ReadOnly Property BookName5 As String
            Get
                Return DataLayer.Complementos.CLS_RecepcionPagosDAO.BookName5
            End Get
        End Property
        Public Shared ReadOnly Property BookName6 As String
            Get
                Return DataLayer.Complementos.CLS_RecepcionPagosDAO.BookName6
            End Get
        End Property
        ''' <summary>
        ''' These initializers run when an instance is created, so each object keeps the `BookName`
        ''' and `BookName2` values read at that moment and uses them in the book structures below.
        ''' </summary>
        Private _BookName As String = BookName
        Private _BookName2 As String = BookName2
        ''' <summary>
        ''' Creates or updates the custom report for invoices linked to warehouse payments. It
        ''' returns the report's Id when that is positive, otherwise the value from `Save`,
        ''' otherwise 0.
        ''' </summary>
        Public Overridable Function RepSubConFACPAG_AlmacenDrogas() As Integer

            Dim n_Ret As Integer = 0

            ' The DAO call comes first; the script below runs `SP_RPT_FACTURAS_PAGO_ALM_DROGAS`,
            ' and its `@FHAINI` and `@FHAFIN` parameters are filled from the two questions defined
            ' further down.
            _RecepcionPagosDAO.GetStoredProcedureFACxPAGSubAlmacenDrogas()

            Dim script As String = "EXEC SP_RPT_FACTURAS_PAGO_ALM_DROGAS @FHAINI,@FHAFIN"

            Dim rpt_bl As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL

            Dim rptName As String
            Dim rpt As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo

            rptName = "Fact_Pagos-Subconjunto_AlmacenDrogas"

            rpt = rpt_bl.GetReport(rptName)
            ' A missing report, or one with a non-positive Id, is treated as new, so the settings
            ' below fill either the stored record or a fresh object.
            If rpt Is Nothing OrElse rpt.Id <= 0 Then
                rpt = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            End If

            With rpt
                .Name = rptName
                .Description = "Obtiene la lista de Facturas relacionadas a los pagos de almacen de drogas."
                .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Custom
                .SQLStatement = script

                Dim rpt_questions As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)

                ' Each question's `FilterName` must match a parameter name in `script` exactly, or
                ' the date entered by the user has nothing to bind to.
                Dim quFechaInicial As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                Dim quFechaFinal As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo

                With quFechaInicial
                    .FilterName = "@FHAINI"
                    .FilterPrompt = "FECHA INICIAL"
                    .FieldType = "FECHA"
                    .CompareOperator = "Igual a"
                    .Obligatorio = True
                    rpt_questions.Add(quFechaInicial)
                End With

                With quFechaFinal
                    .FilterName = "@FHAFIN"
                    .FilterPrompt = "FECHA FINAL"
                    .FieldType = "FECHA"
                    .CompareOperator = "Igual a"
                    .Obligatorio = True
                    rpt_questions.Add(quFechaFinal)
                End With

                ' The report is saved only when its own `ActualizarPorChk` flag is set; otherwise
                ' the definition built here is not persisted.
                If .ActualizarPorChk Then
                    n_Ret = rpt_bl.Save(rpt, rpt_questions)
                End If

                ' A positive Id wins over `Save`'s return. For example, an existing report with Id
                ' 12 yields 12, while a new report that was not saved yields 0.
                If .Id > 0 Then
                    n_Ret = .Id
                Else
                    n_Ret = n_Ret
                End If

            End With
            Return n_Ret
        End Function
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
        ''' Adds up payment amounts and tax amounts across all payments, each multiplied by that
        ''' payment's `TipoCambioP`, and returns them in one `CLS_Totales`. `Impuestos` is typed
        ''' `Object`, so the property accesses below are late-bound and resolved at run time.
        ''' </summary>
        Public Function CalcularTotalesImpuestos(ByVal PagoList As List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago)) As CFDLib.Entities.Complementos.RecepcionPagos.CLS_Totales
            Dim Impuestos As Object = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Totales

            Try
                Impuestos = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Totales

                ' Every total starts at zero, so an empty `PagoList` returns a `CLS_Totales` with
                ' all totals at zero.
                Impuestos.TotalRetencionesIVA = 0
                Impuestos.TotalRetencionesISR = 0
                Impuestos.TotalRetencionesIEPS = 0
                Impuestos.TotalTrasladosBaseIVA16 = 0
                Impuestos.TotalTrasladosBaseIVA8 = 0
                Impuestos.TotalTrasladosBaseIVA0 = 0
                Impuestos.TotalTrasladosBaseIVAExento = 0
                Impuestos.TotalTrasladosImpuestoIVA16 = 0
                Impuestos.TotalTrasladosImpuestoIVA8 = 0
                Impuestos.TotalTrasladosImpuestoIVA0 = 0
                Impuestos.MontoTotalPagos = 0

                ' A `Nothing` list fails here, and the exception is rethrown with the method's
                ' label by the handler below.
                For Each Pago As CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago In PagoList

                    ' For example, `Monto` 100 with `TipoCambioP` 18.5 adds 1850 to the total.
                    Impuestos.MontoTotalPagos += (Pago.Monto * Pago.TipoCambioP)

                    ' Payments without taxes, and `Nothing` entries inside `Impuestos`, still
                    ' count toward `MontoTotalPagos` but add no tax.
                    If Not Pago.Impuestos Is Nothing AndAlso Pago.Impuestos.Count > 0 Then
                        For Each Item As CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos In Pago.Impuestos
                            If Not Item Is Nothing Then
                                If Not Item.Retenciones Is Nothing AndAlso Item.Retenciones.Count > 0 Then
                                    For Each RItem As CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion In Item.Retenciones
                                        ' Withholdings are routed by tax code; any code other than
                                        ' the three listed is skipped without error.
                                        Select Case RItem.Impuesto
                                            Case "001"      'ISR
                                                Impuestos.TotalRetencionesISR += (Convert.ToDouble(RItem.Importe) * Pago.TipoCambioP)
                                            Case "002"      'IVA
                                                Impuestos.TotalRetencionesIVA += (Convert.ToDouble(RItem.Importe) * Pago.TipoCambioP)
                                            Case "003"      'IEPS
                                                Impuestos.TotalRetencionesIEPS += (Convert.ToDouble(RItem.Importe) * Pago.TipoCambioP)
                                        End Select
                                    Next
                                End If

                                If Not Item.Traslados Is Nothing AndAlso Item.Traslados.Count > 0 Then
                                    For Each TItem As CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado In Item.Traslados
                                        ' Only IVA transfers of factor type "Tasa" whose rate
                                        ' string matches one of the three six-decimal forms
                                        ' exactly are added. A rate written differently, such as
                                        ' "0.16", falls through every case. For example, Base 1000
                                        ' and Importe 160 at "0.160000" with `TipoCambioP` 1 add
                                        ' 1000 and 160 to the 16% totals.
                                        If TItem.Impuesto = "002" AndAlso TItem.TipoFactor = "Tasa" Then
                                            Select Case TItem.TasaOCuota
                                                Case "0.160000"
                                                    Impuestos.TotalTrasladosBaseIVA16 += (Convert.ToDouble(TItem.Base) * Pago.TipoCambioP)
                                                    Impuestos.TotalTrasladosImpuestoIVA16 += (Convert.ToDouble(TItem.Importe) * Pago.TipoCambioP)
                                                Case "0.080000"
                                                    Impuestos.TotalTrasladosBaseIVA8 += (Convert.ToDouble(TItem.Base) * Pago.TipoCambioP)
                                                    Impuestos.TotalTrasladosImpuestoIVA8 += (Convert.ToDouble(TItem.Importe) * Pago.TipoCambioP)
                                                Case "0.000000"
                                                    Impuestos.TotalTrasladosBaseIVA0 += (Convert.ToDouble(TItem.Base) * Pago.TipoCambioP)
                                                    Impuestos.TotalTrasladosImpuestoIVA0 += (Convert.ToDouble(TItem.Importe) * Pago.TipoCambioP)
                                            End Select
                                        End If

                                        ' This check runs separately from the "Tasa" branch. An
                                        ' exempt IVA transfer adds only its Base, because exempt
                                        ' transfers have no tax amount to total.
                                        If TItem.Impuesto = "002" AndAlso TItem.TipoFactor = "Exento" Then
                                            Impuestos.TotalTrasladosBaseIVAExento += (Convert.ToDouble(TItem.Base) * Pago.TipoCambioP)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                Next

                ' Only the payment total is rounded to two decimals; the tax totals keep full
                ' precision. `Math.Round` without a mode uses round-half-to-even.
                Impuestos.MontoTotalPagos = Math.Round(Impuestos.MontoTotalPagos, 2)

            Catch ex As Exception
                ' Only the message is carried over, prefixed with a label; the original exception
                ' is not attached as the inner exception.
                Throw New Exception(String.Format("CalcularImpuestosTotalesCFDI: {0}", ex.Message))
            End Try

            Return Impuestos
        End Function
#Region "Object Structure"
        ''' <summary>
        ''' Reads and writes the DAO's connection string directly; this class holds no copy of its
        ''' own.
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
        ''' Builds the structure for the main complement book. The module name comes from the
        ''' assembly's resources, while the `AssemblyName` argument goes only to the
        ''' `CLS_BookStructure` constructor.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Dim res As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing

            Try

                Dim book As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                With book
                    .Description = "Complemento RecepcionPagos"
                    .IsForModule = True
                    .Name = _BookName
                    .ModuleName = My.Resources.AssemblyName
                End With
                Dim template As New CoreFoundation.eBook.BusinessLayer.CLS_Template
                With template
                    .Description = _BookName
                    ' The field collection is rebuilt on every call, so each returned template
                    ' gets its own field objects.
                    .Fields = GetTemplateFieldCollection()
                    .Version = _Version
                End With

                res = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName,
                                               book,
                                               "Complemento RecepcionPagos",
                                               template)
            Catch ex As Exception
                ' Unlike the field builder, this handler keeps the original exception as the inner
                ' exception.
                Throw New Exception(String.Format("GetBookStructure: {0}", ex.Message), ex)
            End Try

            Return res
        End Function
        ''' <summary>
        ''' Returns four header fields, all in section 'E', stacked 20 units apart vertically (Y =
        ''' 20, 40, 60, 80). `TabIndex` values jump from 1 to 29–31.
        ''' </summary>
        Private Function GetTemplateFieldCollection() As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
            Try

                Dim col As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

                Dim field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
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
                    .SectionType = "E"c
                    .TabIndex = 1
                    .Width = 112
                    ' The version field is visible, mandatory and read-only, so its shown value
                    ' comes from this default of "1.0".
                    .DefaultValue = "1.0"
                    .Documentation = "Version del complemento."
                End With
                col.Add(field)

                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 40
                    .Description = "OperacionID"
                    .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
                    .FieldName = "OperacionID"
                    .FieldType = "NUMERO"
                    ' `OperacionID` is hidden and read-only, with no `Length` or default value set
                    ' here.
                    .Hide = True
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 29
                    .Width = 112
                End With
                col.Add(field)

                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 50
                    .Coord_Y = 60
                    .Description = "OperacionBookId"
                    .Documentation = "Id del book de la prefactura a la que se relaciona este complemento."
                    .FieldName = "OperacionBookId"
                    .FieldType = "NUMERO"
                    ' `OperacionBookId` and `OperacionGenericId` are hidden but writable with a
                    ' default of 0, so code can fill them in without any user input.
                    .Hide = True
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 30
                    .Width = 112
                    .DefaultValue = 0
                End With
                col.Add(field)

                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 50
                    .Coord_Y = 80
                    .Description = "OperacionGenericId"
                    .Documentation = "Numero de documento de la prefactura que se relaciona a este complemento."
                    .FieldName = "OperacionGenericId"
                    .FieldType = "NUMERO"
                    .Hide = True
                    .Length = 50
                    .isMandatory = False
                    ' `OperacionGenericId` is the only field here with a non-empty `Letter` value.
                    .Letter = "AC"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 31
                    .Width = 112
                    .DefaultValue = 0
                End With
                col.Add(field)

                Return col
            Catch ex As Exception
                ' The rethrown exception keeps only the message text; the stack trace and
                ' exception type of the original are not kept.
                Throw New Exception(ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Builds the structure for the payment-detail book the same way as `GetBookStructure`, but
        ''' with `_BookName2` and the fields from `GetTemplateFieldCollection2`.
        ''' </summary>
        Public Function GetBookStructure2(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Dim res As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing

            Try

                Dim book As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                With book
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

                ' The description given to the constructor matches the book's `Description` set
                ' above, so both show "Complemento RecepcionPagos Pago".
                res = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName,
                                               book,
                                               "Complemento RecepcionPagos Pago",
                                               template)
            Catch ex As Exception
                Throw New Exception(String.Format("GetBookStructure2: {0}", ex.Message), ex)
            End Try

            Return res
        End Function

#End Region
    End Class
End Namespace
