' Persists status changes of a comprobante record and builds text used to read or report it. Each
' Update method except UpdateReferencia copies chosen properties of a CLS_ComprobanteInfo into a
' list of name, value and type entries. It passes that list, with the record's ComprobanteBookId
' and Id, to UpdateinBook and returns that call's integer unchanged. Booleans go in as "1" or "0",
' dates and numbers as CStr text, and several optional fields are added only when they hold a
' value. UpdateReferencia instead writes a SQL update by uuid against a table name looked up at
' run time, and GetComprobanteFieldList returns the column names for reading these records.
Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.VO

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject


    ''' <summary>
    ''' Writes the cancellation state. IsCancelled, CancelledOn, SendToHub, IsCancelledInZalrevik,
    ''' PDFFile and EstatusCancelacion are always in the list, so CancelledOn is written even when
    ''' IsCancelled is False. The remaining four fields are sent only when set.
    ''' </summary>
    Public Function UpdateStatusCancelado(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim ResultInt As Integer
            Dim FieldsList As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
            Dim Comprobante As CLS_ComprobanteInfo
            Comprobante = ComprobanteInfo
            ' IIf returns a boxed 1 or 0, and CStr turns it into "1" or "0" for a column tagged
            ' NumericType. The same pattern encodes every Boolean in this class.
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelled", CStr(IIf(Comprobante.IsCancelled, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericType))
            ' CStr on a Date gives text in the current culture's date format, so the DateType tag
            ' goes with a culture-dependent string.
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CancelledOn", CStr(Comprobante.CancelledOn), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateType))
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SendToHub", CStr(IIf(Comprobante.SendToHub, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericType))
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelledInZalrevik", CStr(IIf(Comprobante.IsCancelledInZalrevik, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericType))
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PDFFile", Comprobante.PDFFile, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.StringType))
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusCancelacion", CStr(Comprobante.EstatusCancelacion), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericType))
            ' An empty or Nothing MotivoSAT is left out of the list, so this call does not write
            ' that column. A value of only spaces passes this test and is sent.
            If Not String.IsNullOrEmpty(Comprobante.MotivoSAT) Then
                FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MotivoSAT", Comprobante.MotivoSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.StringType))
            End If
            ' FolioSustitucion follows the same rule: empty or Nothing is omitted, whitespace is
            ' sent.
            If Not String.IsNullOrEmpty(Comprobante.FolioSustitucion) Then
                FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioSustitucion", Comprobante.FolioSustitucion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.StringType))
            End If
            ' Zero or negative PSECFDICAN values are not sent. For example, 0 is skipped and 3 is
            ' written as "3".
            If Comprobante.PSECFDICAN > 0 Then
                FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PSECFDICAN", CStr(Comprobante.PSECFDICAN), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericType))
            End If
            ' This check uses IsNullOrWhiteSpace, unlike the two above, so a FolioCancelacion of "
            ' " is omitted as well.
            If Not String.IsNullOrWhiteSpace(Comprobante.FolioCancelacion) Then
                FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioCancelacion", Comprobante.FolioCancelacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.StringType))
            End If
            ' Only the local alias is cleared. The call below reads ComprobanteBookId and Id from
            ' the parameter, which still refers to the object.
            Comprobante = Nothing

            ' Apart from the field list, the third argument is Nothing. The returned integer is
            ' passed straight back to the caller.
            ResultInt = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, FieldsList, Nothing, ComprobanteInfo.Id, ConnectionString)

            Return ResultInt
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Writes the general status, including the SAT state. Unlike UpdateStatusCancelado, each
    ''' cancellation date is sent only when its flag is True.
    ''' </summary>
    Public Function UpdateStatusComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        Try
            Dim ResultInt As Integer
            Dim FieldsList As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
            Dim Comprobante As CLS_ComprobanteInfo
            Comprobante = ComprobanteInfo
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelled", CStr(IIf(Comprobante.IsCancelled, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericType))
            ' When IsCancelled is False, only the 0 flag is written and the existing CancelledOn
            ' is not part of the update.
            If Comprobante.IsCancelled Then
                FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CancelledOn", CStr(Comprobante.CancelledOn), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateType))
            End If

            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelledSAT", CStr(IIf(Comprobante.isCancelledSAT, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericType))
            ' CancelledOnSAT is paired with IsCancelledSAT the same way: a False flag leaves the
            ' date out.
            If Comprobante.isCancelledSAT Then
                FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CancelledOnSAT", CStr(Comprobante.CancelledOnSAT), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateType))
            End If

            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelledInZalrevik", CStr(IIf(Comprobante.IsCancelledInZalrevik, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericType))

            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SendToHub", CStr(IIf(Comprobante.SendToHub, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericType))
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PDFFile", Comprobante.PDFFile, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.StringType))
            ' The SAT update time comes from the local clock (Now), not from the object.
            ' UpdateStatusIni later reads FechaActualizacionSAT from the object, not from this
            ' column.
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaActualizacionSAT", CStr(Now), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateType))
            ' EstatusSAT is passed as is and tagged TextType, unlike the StringType used for the
            ' other text fields here.
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusSAT", Comprobante.EstatusSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TextType))
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusCancelacion", CStr(Comprobante.EstatusCancelacion), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericType))
            ' EsCancelable is converted with CStr and tagged NumericType, like EstatusCancelacion.
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EsCancelable", CStr(Comprobante.EsCancelable), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericType))

            ' Optional fields follow the same rules as in UpdateStatusCancelado: PSECFDICAN only
            ' when greater than 0, and FolioCancelacion only when not blank.
            If Comprobante.PSECFDICAN > 0 Then
                FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PSECFDICAN", CStr(Comprobante.PSECFDICAN), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericType))
            End If
            If Not String.IsNullOrWhiteSpace(Comprobante.FolioCancelacion) Then
                FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioCancelacion", Comprobante.FolioCancelacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.StringType))
            End If
            Comprobante = Nothing

            ResultInt = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, FieldsList, Nothing, ComprobanteInfo.Id, ConnectionString)

            Return ResultInt
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Records the initial SAT snapshot. The object's FechaActualizacionSAT goes into
    ''' FhaInicialXML, and its EstatusSAT into EstatusIniSAT.
    ''' </summary>
    Public Function UpdateStatusIni(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim ResultInt As Integer
            Dim FieldsList As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
            Dim Comprobante As CLS_ComprobanteInfo
            Comprobante = ComprobanteInfo
            ' Nothing here checks the date, so whatever FechaActualizacionSAT holds, including an
            ' unset default, is written in CStr form.
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FhaInicialXML", CStr(Comprobante.FechaActualizacionSAT), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateType))
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusIniSAT", Comprobante.EstatusSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TextType))

            Comprobante = Nothing

            ResultInt = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, FieldsList, Nothing, ComprobanteInfo.Id, ConnectionString)

            Return ResultInt
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sets DocSAP and referencia on every row of the received-CFD table whose uuid matches. It
    ''' bypasses UpdateinBook and returns the integer from SqlHelper.ExecuteNonQuery.
    ''' </summary>
    Public Function UpdateReferencia(ByVal uuid As String, ByVal docsap As String, ByVal referencia As String) As Integer

        Try
            Dim ResultInt As Integer
            Dim sql As String
            Dim MAE As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            MAE.ConnectionString = ConnectionString
            ' The physical table name is looked up from the logical name "eFact_ReceivedCFD"
            ' through CLS_MAESTRA. Its ConnectionString must be set first, which the line above
            ' does.
            Dim tableName As String = MAE.GetHeaderTableName("eFact_ReceivedCFD")
            ' Each value sits inside single quotes, so each embedded quote is doubled to keep it
            ' literal. For example, O'Brien becomes 'O''Brien'. The table name is inserted without
            ' quoting.
            sql = String.Format("update {0} set DocSAP = '{1}', referencia = '{2}' where uuid = '{3}'", tableName, Replace(docsap, "'", "''"), Replace(referencia, "'", "''"), Replace(uuid, "'", "''"))

            ResultInt = SqlHelper.ExecuteNonQuery(sql, ConnectionString)
            Return ResultInt
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Records the SAT-side cancellation, including the acknowledgement text in AcuseCancelado.
    ''' </summary>
    Public Function UpdateStatusCanceladoOnSATCFDI(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        Dim ResultInt As Integer
        Dim FieldsList As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
        ' 1753-01-01 is the earliest value the SQL Server datetime type accepts, and serves as the
        ' cut-off for sending CancelledOnSAT.
        Dim FechaMinima As DateTime = New DateTime(1753, 1, 1)

        Try
            FieldsList = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
            Dim Comprobante As CLS_ComprobanteInfo
            Comprobante = ComprobanteInfo
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelledSAT", CStr(IIf(Comprobante.isCancelledSAT, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericType))
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelledInZalrevik", CStr(IIf(Comprobante.IsCancelledInZalrevik, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericType))
            ' Compare returns 0 or more when CancelledOnSAT is on or after the cut-off. An unset
            ' Date (0001-01-01) gives a negative result and is left out, while 1753-01-01 itself
            ' is sent.
            If DateTime.Compare(Comprobante.CancelledOnSAT, FechaMinima) >= 0 Then
                FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CancelledOnSAT", CStr(Comprobante.CancelledOnSAT), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateType))
            End If
            ' AcuseCancelado is always sent, even when it is empty or Nothing.
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("AcuseCancelado", Comprobante.AcuseCancelado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.StringType))
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusCancelacion", CStr(Comprobante.EstatusCancelacion), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericType))

            ' PSECFDICAN and FolioCancelacion are optional, with the same rules as in the other
            ' status updates.
            If Comprobante.PSECFDICAN > 0 Then
                FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PSECFDICAN", CStr(Comprobante.PSECFDICAN), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericType))
            End If
            If Not String.IsNullOrWhiteSpace(Comprobante.FolioCancelacion) Then
                FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioCancelacion", Comprobante.FolioCancelacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.StringType))
            End If
            Comprobante = Nothing

            ResultInt = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, FieldsList, Nothing, ComprobanteInfo.Id, ConnectionString)

            Return ResultInt
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Writes the payment state. IsProgramado, IsPaid and PaidOn are always sent together, so
    ''' PaidOn is written even when IsPaid is False.
    ''' </summary>
    Public Function UpdateStatusPagado(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim ResultInt As Integer
            Dim FieldsList As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
            Dim Comprobante As CLS_ComprobanteInfo
            Comprobante = ComprobanteInfo
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsProgramado", CStr(IIf(Comprobante.IsProgramado, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericType))
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsPaid", CStr(IIf(Comprobante.IsPaid, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericType))
            FieldsList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PaidOn", CStr(Comprobante.PaidOn), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateType))
            Comprobante = Nothing
            ResultInt = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, FieldsList, Nothing, ComprobanteInfo.Id, ConnectionString)
            Return ResultInt
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds one pipe-delimited text line for an invoice and returns it as Object, although the
    ''' value is always a String. The line starts and ends with "|" and carries eight values:
    ''' receiver RFC, series, folio, approval year and number, date, total, IVA and cancelled flag.
    ''' </summary>
    Private Function UpdateMonthlyReportRow(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Object

        Dim numericDay As Integer

        Dim paddedDay As String

        Dim numericHour As Integer

        Dim paddedHour As String

        Dim numericMinutes As Integer

        Dim paddedMinutes As String

        Dim numericSeconds As Integer

        Dim paddedSeconds As String

        Dim invoiceRow As New StringBuilder


        Try

            With ComprobanteInfo
                invoiceRow.Append("|")
                invoiceRow.Append(.ReceptorRfc)
                invoiceRow.Append("|")
                invoiceRow.Append(.FolioSeries) ' serie
                invoiceRow.Append("|")
                invoiceRow.Append(.FolioNumber.ToString) ' folio
                invoiceRow.Append("|")
                ' No separator is appended between these two values, so an approval year of 2010
                ' and an approval number of 123 come out as "2010123".
                invoiceRow.Append(.FolioApprovalYear.ToString) 'anio de aprobacion
                invoiceRow.Append(.FolioApprovalNumber.ToString)
                invoiceRow.Append("|")
                ' The date is assembled by hand as dd/MM/yyyy HH:mm:ss, padding each part with
                ' zeros. For example, day 5, month 3, hour 9, minute 7 and second 3 give
                ' "05/03/yyyy 09:07:03". Hour is 0 to 23, so there is no AM/PM marker.
                numericDay = .InvoiceDate.Day
                paddedDay = numericDay.ToString.PadLeft(2, "0"c)
                invoiceRow.Append(paddedDay)
                invoiceRow.Append("/")
                invoiceRow.Append(.InvoiceDate.Month.ToString.PadLeft(2, "0"c))
                invoiceRow.Append("/")
                invoiceRow.Append(.InvoiceDate.Year.ToString.PadLeft(4, "0"c))
                invoiceRow.Append(" ")
                numericHour = .InvoiceDate.Hour()
                paddedHour = numericHour.ToString.PadLeft(2, "0"c)
                invoiceRow.Append(paddedHour)
                invoiceRow.Append(":")
                numericMinutes = .InvoiceDate.Minute()
                paddedMinutes = numericMinutes.ToString.PadLeft(2, "0"c)
                invoiceRow.Append(paddedMinutes)
                invoiceRow.Append(":")
                numericSeconds = .InvoiceDate.Second
                paddedSeconds = numericSeconds.ToString.PadLeft(2, "0"c)
                invoiceRow.Append(paddedSeconds)
                invoiceRow.Append("|")
                ' "N2" formats with two decimals and the current culture's group separators, and
                ' removing commas drops those separators. For example, 1234.5 gives "1,234.50" and
                ' then "1234.50".
                invoiceRow.Append(.Total.ToString("N2").Replace(",", ""))
                invoiceRow.Append("|")
                invoiceRow.Append(.Iva.ToString("N2").Replace(",", ""))
                invoiceRow.Append("|")
                ' Boolean.ToString writes "True" or "False" here, not the 1 or 0 used by the
                ' Update methods.
                invoiceRow.Append(.IsCancelled.ToString)
                invoiceRow.Append("|")
            End With
            Return invoiceRow.ToString
        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Returns the comma-separated names of the comprobante fields as multi-line text. Each line
    ''' after the first starts with a comma, so lines can be added or moved without leaving a
    ''' trailing comma.
    ''' </summary>
    Public Function GetComprobanteFieldList(Optional ByVal recibidas As Boolean = False) As String
        Dim ComprobanteFieldsList As New StringBuilder
        ' The first line has no leading comma and must stay first. Anything placed before it would
        ' need its own separator.
        ComprobanteFieldsList.AppendLine(String.Format("cve_bloq, {0}, {1}, {2} ", "num_doc", "version", "FolioApprovalNumber"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}, {1}, {2} ", "FolioApprovalYear", "FolioSeries", "FolioNumber"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}, {1}, {2} ", "CertificateSerialNumber", "OriginalString", "DigitalSeal"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}, {1}, {2} ", "CFDXML", "InvoiceDate", "fha_alta"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}, {1}, {2} ", "OperationType", "SerieId", "OperationBookId"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}, {1}, {2} ", "OperationId", "IsSent", "Email"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}, {1}, {2} ", "IsCancelled", "CancelledOn", "ReceptorRFC"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}, {1}, {2} ", "ReceptorName", "SubTotal", "IVA"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}, {1}, {2} ", "Descuento", "IvaRetenido", "IsrRetenido"))
        ' Some lines carry two names or one instead of three, so the grouping per line has no
        ' meaning beyond layout.
        ComprobanteFieldsList.AppendLine(String.Format(",{0}, {1} ", "IsCancelledSAT", "CancelledOnSAT"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}, {1}, {2} ", "Total", "NoControl", "EmisorClave"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}, {1} ", "Moneda", "Paridad"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}, {1}, {2} ", "IsProgramado", "IsPaid", "UUID"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0} ", "PaidOn"))
        ' Besides the three formatted names, this line appends [FHA_ALTA] literally in brackets.
        ' The list already contains fha_alta earlier, so the name appears twice.
        ComprobanteFieldsList.AppendLine(String.Format(",{0}, {1}, {2}, [FHA_ALTA] ", "FechaTimbrado", "EmisorRFC", "EmisorName"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}, {1}, {2}", "IsValid", "Departamento", "IsInZalrevik"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "IsCancelledInZalrevik"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "PDFFile"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "ClaveCliente"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "AcuseCancelado"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "PSECFDI"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "TotalEnLetras"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "CertificadoSAT"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "TimbreDigital"))

        ' Only when recibidas is True are FechaActualizacionSAT, EstatusSAT and Sucursal inserted
        ' here, in the middle of the list. The columns that follow keep their order in both cases.
        If recibidas = True Then
            ComprobanteFieldsList.AppendLine(String.Format(",{0}", "FechaActualizacionSAT"))
            ComprobanteFieldsList.AppendLine(String.Format(",{0}", "EstatusSAT"))
            ComprobanteFieldsList.AppendLine(String.Format(",{0}", "Sucursal"))
        End If
        ' The names from here to the end are always included, whatever the value of recibidas.
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "EstatusRelacion"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "LugarExpedicion"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "EstadoPagado"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "EstatusCancelacion"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "PSECFDICAN"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "FolioCancelacion"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "IDCliente"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "AgrupacionId"))
        ' The name is spelled OpearationIdRefacturado and must match the stored field exactly as
        ' written.
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "OpearationIdRefacturado"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "EsCancelable"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "PeriodicidadSAT"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "Anio"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "Meses"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "FacAtrAdquirente"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "Exportacion"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "MotivoSAT"))
        ComprobanteFieldsList.AppendLine(String.Format(",{0}", "FolioSustitucion"))
        ' AppendLine leaves a line break after the final name, so the text ends with a newline.
        Return ComprobanteFieldsList.ToString
    End Function

End Class
