' Writes invoice status changes back to the comprobante store and builds text used to read and
' report on it. Each public Update method copies chosen properties of a CLS_ComprobanteInfo into a
' list of CLS_FieldValues entries (column name, value, field type). It passes that list, with the
' record's ComprobanteBookId and Id and this object's ConnectionString, to UpdateinBook and
' returns that call's Integer result. Booleans are sent as 1 or 0, and some columns are added only
' when their value passes a guard, so a skipped column is simply absent from that call.
' UpdateReferencia instead runs one SQL update keyed by UUID through SqlHelper, and
' GetComprobanteFieldList supplies a column list for SELECT statements.
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.FoundationKnifea.Common
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Text

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region "Métodos"

    ''' <summary>
    ''' Records a cancellation. CancelledOn is always sent, even when IsCancelled is False, so the
    ''' caller must set it to the value the row should hold.
    ''' </summary>
    Public Function UpdateStatusCancelado(ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        Try

            ' The list order is the order the columns are handed to UpdateinBook; each entry pairs
            ' a column name with its value and field type.
            Dim FieldsData As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
            With ComprobanteInfo

                ' IIf turns each Boolean into 1 or 0 before it is stored, and the same pattern is
                ' used for every flag in this class.
                FieldsData.Add(New CLS_FieldValues("IsCancelled", IIf(.IsCancelled, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTBoolean))
                FieldsData.Add(New CLS_FieldValues("CancelledOn", .CancelledOn, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTDateTime))
                FieldsData.Add(New CLS_FieldValues("SendToHub", IIf(.SendToHub, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTBoolean))
                FieldsData.Add(New CLS_FieldValues("IsCancelledInZalrevik", IIf(.IsCancelledInZalrevik, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTBoolean))
                FieldsData.Add(New CLS_FieldValues("PDFFile", .PDFFile, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTString))
                FieldsData.Add(New CLS_FieldValues("EstatusCancelacion", CInt(.EstatusCancelacion), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTBoolean))
                ' MotivoSAT and FolioSustitucion use IsNullOrEmpty, so Nothing or "" leaves the
                ' column out of the update, but a value of "  " is still written.
                If Not String.IsNullOrEmpty(.MotivoSAT) Then
                    FieldsData.Add(New CLS_FieldValues("MotivoSAT", .MotivoSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTString))
                End If
                If Not String.IsNullOrEmpty(.FolioSustitucion) Then
                    FieldsData.Add(New CLS_FieldValues("FolioSustitucion", .FolioSustitucion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTString))
                End If

                ' A PSECFDICAN of 0 or less is treated as not set and is not sent. For example, 3
                ' is written and 0 is skipped.
                If .PSECFDICAN > 0 Then
                    FieldsData.Add(New CLS_FieldValues("PSECFDICAN", .PSECFDICAN, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTBoolean))
                End If

                ' IsNullOrWhiteSpace skips Nothing, "" and blank text such as "  ", so
                ' FolioCancelacion is only written when it holds visible characters.
                If Not String.IsNullOrWhiteSpace(.FolioCancelacion) Then
                    FieldsData.Add(New CLS_FieldValues("FolioCancelacion", .FolioCancelacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTString))
                End If

            End With

            ' The record is located by ComprobanteInfo.Id inside the book ComprobanteBookId, and
            ' the third argument is passed as Nothing.
            Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, FieldsData, Nothing, ComprobanteInfo.Id, Me.ConnectionString)

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Refreshes the SAT-checked status of an invoice. It also stamps FechaActualizacionSAT with
    ''' the current local time on every call, so each call marks a new check.
    ''' </summary>
    Public Function UpdateStatusComprobante(ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        Try

            Dim FieldsData As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)

            With ComprobanteInfo
                FieldsData.Add(New CLS_FieldValues("IsCancelled", IIf(.IsCancelled, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTBoolean))

                ' CancelledOn is only sent when the invoice is flagged cancelled, so clearing
                ' IsCancelled writes 0 but leaves the stored date as it was.
                If .IsCancelled Then
                    FieldsData.Add(New CLS_FieldValues("CancelledOn", .CancelledOn, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTDateTime))
                End If

                FieldsData.Add(New CLS_FieldValues("IsCancelledSAT", IIf(.isCancelledSAT, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTBoolean))
                ' #1/1/0001# is the default value of an unset Date. CancelledOnSAT is written only
                ' when the SAT cancel flag is True and a real date was filled in.
                If .isCancelledSAT AndAlso .CancelledOnSAT <> #1/1/0001# Then
                    FieldsData.Add(New CLS_FieldValues("CancelledOnSAT", .CancelledOnSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTDateTime))
                End If
                FieldsData.Add(New CLS_FieldValues("IsCancelledInZalrevik", IIf(.IsCancelledInZalrevik, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTBoolean))
                FieldsData.Add(New CLS_FieldValues("SendToHub", IIf(.SendToHub, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTBoolean))
                FieldsData.Add(New CLS_FieldValues("PDFFile", .PDFFile, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTString))
                ' Now is taken here, not from ComprobanteInfo, and the object's
                ' FechaActualizacionSAT property is not updated to match.
                FieldsData.Add(New CLS_FieldValues("FechaActualizacionSAT", Now, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTDateTime))
                FieldsData.Add(New CLS_FieldValues("EstatusSAT", .EstatusSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTText))
                FieldsData.Add(New CLS_FieldValues("EstatusCancelacion", CInt(.EstatusCancelacion), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTBoolean))
                FieldsData.Add(New CLS_FieldValues("EsCancelable", CInt(.EsCancelable), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTBoolean))
                If .PSECFDICAN > 0 Then
                    FieldsData.Add(New CLS_FieldValues("PSECFDICAN", .PSECFDICAN, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTBoolean))
                End If

                If Not String.IsNullOrWhiteSpace(.FolioCancelacion) Then
                    FieldsData.Add(New CLS_FieldValues("FolioCancelacion", .FolioCancelacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTString))
                End If
            End With

            Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, FieldsData, Nothing, ComprobanteInfo.Id, Me.ConnectionString)
        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Copies the current SAT check time and status into the initial-status columns, so it
    ''' records the first status check. A Nothing argument returns 0. An exception is passed on
    ''' to the caller.
    ''' </summary>
    Public Function UpdateStatusIni(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        If ComprobanteInfo Is Nothing Then Return 0
        Try

            Dim FieldsData As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)

            With ComprobanteInfo
                ' Both values are read from the in-memory object, not from the row.
                ' UpdateStatusComprobante writes Now to the column without setting the property,
                ' so the caller must fill FechaActualizacionSAT and EstatusSAT first.
                FieldsData.Add(New CLS_FieldValues("FhaInicialXML", .FechaActualizacionSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTDateTime))
                FieldsData.Add(New CLS_FieldValues("EstatusIniSAT", .EstatusSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTText))
            End With

            Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, FieldsData, Nothing, ComprobanteInfo.Id, Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sets DocSAP and referencia on the received-CFD header row(s) whose uuid matches. The result
    ''' is the affected row count, 0 when no row has that uuid.
    ''' </summary>
    Public Function UpdateReferencia(uuid As String, docsap As String, referencia As String) As Integer
        Try
            Dim dao As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            ' The physical table name is looked up through CLS_MAESTRA for "eFact_ReceivedCFD"
            ' rather than being written into the query text.
            Dim recchCFDTableName = dao.GetHeaderTableName("eFact_ReceivedCFD")

            ' Each value is placed inside a quoted SQL literal with every single quote doubled;
            ' for example O'Neil becomes 'O''Neil', so the quote stays part of the text.
            Dim query = $"update {recchCFDTableName} set DocSAP = '{Replace(docsap, "'", "''")}', referencia = '{Replace(referencia, "'", "''")}' where uuid = '{Replace(uuid, "'", "''")}'"
            ' Returns the count from ExecuteNonQuery. An exception is passed on to the caller.
            Return SqlHelper.ExecuteNonQuery(query, Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Records the SAT-side cancellation result, including the AcuseCancelado text, which is always
    ''' sent even when empty.
    ''' </summary>
    Public Function UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        ' 1753-01-01 is the earliest value of the SQL Server datetime type, so an unset Date (year
        ' 1) or any earlier date is kept out of the update.
        Dim minimumDate As Date = New DateTime(1753, 1, 1)

        Try

            Dim FieldsData As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
            With ComprobanteInfo
                FieldsData.Add(New CLS_FieldValues("IsCancelledSAT", IIf(.isCancelledSAT, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTBoolean))
                FieldsData.Add(New CLS_FieldValues("IsCancelledInZalrevik", IIf(.IsCancelledInZalrevik, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTBoolean))
                ' With the cutoff above, a CancelledOnSAT of 0001-01-01 is skipped, and any date
                ' in 1753 or later is written.
                If .CancelledOnSAT >= minimumDate Then
                    FieldsData.Add(New CLS_FieldValues("CancelledOnSAT", .CancelledOnSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTDateTime))
                End If
                FieldsData.Add(New CLS_FieldValues("AcuseCancelado", .AcuseCancelado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTString))
                FieldsData.Add(New CLS_FieldValues("EstatusCancelacion", CInt(.EstatusCancelacion), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTBoolean))
                If .PSECFDICAN > 0 Then
                    FieldsData.Add(New CLS_FieldValues("PSECFDICAN", .PSECFDICAN, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTBoolean))
                End If

                If Not String.IsNullOrWhiteSpace(.FolioCancelacion) Then
                    FieldsData.Add(New CLS_FieldValues("FolioCancelacion", .FolioCancelacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTString))
                End If
            End With

            Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, FieldsData, Nothing, ComprobanteInfo.Id, Me.ConnectionString)

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Records payment state. All three columns are sent on every call, so PaidOn is written even
    ''' when IsPaid is False.
    ''' </summary>
    Public Function UpdateStatusPagado(ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        Try

            Dim FieldsData As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)

            With ComprobanteInfo
                FieldsData.Add(New CLS_FieldValues("IsProgramado", IIf(.IsProgramado, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTBoolean))
                FieldsData.Add(New CLS_FieldValues("IsPaid", IIf(.IsPaid, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTBoolean))
                FieldsData.Add(New CLS_FieldValues("PaidOn", .PaidOn, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FTDateTime))
            End With
            Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, FieldsData, Nothing, ComprobanteInfo.Id, Me.ConnectionString)
        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Builds one pipe-delimited line that starts and ends with "|": RFC, series, folio, approval
    ''' year and number, invoice date and time, total, IVA and cancel flag.
    ''' </summary>
    Private Function UpdateMonthlyReportRow(ComprobanteInfo As CLS_ComprobanteInfo)

        Dim SBRecord As StringBuilder = New StringBuilder

        Try

            With ComprobanteInfo
                SBRecord.Append("|")
                SBRecord.Append(.ReceptorRfc)                                                       'RFC
                SBRecord.Append("|")
                SBRecord.Append(.FolioSeries)                                                       'SERIE
                SBRecord.Append("|")
                SBRecord.Append(.FolioNumber.ToString)                                              'FOLIO
                SBRecord.Append("|")
                ' Year and approval number are appended with no separator, so year 2010 and number
                ' 45 give "201045" in one field.
                SBRecord.Append(.FolioApprovalYear.ToString)                                        'AÑO
                SBRecord.Append(.FolioApprovalNumber.ToString)                                      'NUMERO DE APROBACION
                SBRecord.Append("|")
                ' Each part is padded with zeros, so day 5 and month 3 become "05/03", and hour 9,
                ' minute 7, second 3 become "09:07:03".
                SBRecord.Append(.InvoiceDate.Day.ToString.PadLeft(2, "0"))                          'DD
                SBRecord.Append("/")
                SBRecord.Append(.InvoiceDate.Month.ToString.PadLeft(2, "0"))                        'MM
                SBRecord.Append("/")
                SBRecord.Append(.InvoiceDate.Year.ToString.PadLeft(4, "0"))                         'AAAA
                SBRecord.Append(" ")
                SBRecord.Append(.InvoiceDate.Hour.ToString.PadLeft(2, "0"))                         'HH
                SBRecord.Append(":")
                SBRecord.Append(.InvoiceDate.Minute.ToString.PadLeft(2, "0"))                       'MM
                SBRecord.Append(":")
                SBRecord.Append(.InvoiceDate.Second.ToString.PadLeft(2, "0"))                       'SS
                SBRecord.Append("|")
                ' N2 rounds to two decimals and adds group separators, which are then removed.
                ' Under a culture that groups with commas, 1234567.891 becomes "1,234,567.89" and
                ' then "1234567.89".
                SBRecord.Append(.Total.ToString("N2").Replace(",", ""))                             'TOTAL
                SBRecord.Append("|")
                SBRecord.Append(.Iva.ToString("N2").Replace(",", ""))                               'IVA
                SBRecord.Append("|")
                ' Boolean.ToString gives "True" or "False", so the status field holds that word
                ' rather than 1 or 0.
                SBRecord.Append(.IsCancelled.ToString)                                              'Status
                SBRecord.Append("|")

            End With

            Return SBRecord.ToString

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Returns the column list for a SELECT on the comprobante table, one group per line. Only the
    ''' first line has no leading comma, so the text can follow SELECT directly.
    ''' </summary>
    Public Function GetComprobanteFieldList(Optional ByVal recibidas As Boolean = False) As String

        Dim SBSelect = New StringBuilder
        'Selecciona el campo de bloqueo + todos los campos de la tabla de comprobantes en el libro actual
        SBSelect.AppendLine(String.Format("cve_bloq, {0}, {1}, {2} ", "num_doc", "version", "FolioApprovalNumber"))
        ' Every later line begins with a comma, so lines can be added or removed here without
        ' breaking the list as long as the first line stays first.
        SBSelect.AppendLine(String.Format(",{0}, {1}, {2} ", "FolioApprovalYear", "FolioSeries", "FolioNumber"))
        SBSelect.AppendLine(String.Format(",{0}, {1}, {2} ", "CertificateSerialNumber", "OriginalString", "DigitalSeal"))
        SBSelect.AppendLine(String.Format(",{0}, {1}, {2} ", "CFDXML", "InvoiceDate", "fha_alta"))
        SBSelect.AppendLine(String.Format(",{0}, {1}, {2} ", "OperationType", "SerieId", "OperationBookId"))
        SBSelect.AppendLine(String.Format(",{0}, {1}, {2} ", "OperationId", "IsSent", "Email"))
        SBSelect.AppendLine(String.Format(",{0}, {1}, {2} ", "IsCancelled", "CancelledOn", "ReceptorRFC"))
        SBSelect.AppendLine(String.Format(",{0}, {1}, {2} ", "ReceptorName", "SubTotal", "IVA"))
        SBSelect.AppendLine(String.Format(",{0}, {1}, {2} ", "Descuento", "IvaRetenido", "IsrRetenido"))
        SBSelect.AppendLine(String.Format(",{0}, {1} ", "IsCancelledSAT", "CancelledOnSAT"))
        SBSelect.AppendLine(String.Format(",{0}, {1}, {2} ", "Total", "NoControl", "EmisorClave"))
        SBSelect.AppendLine(String.Format(",{0}, {1} ", "Moneda", "Paridad"))
        SBSelect.AppendLine(String.Format(",{0}, {1}, {2} ", "IsProgramado", "IsPaid", "UUID"))
        SBSelect.AppendLine(String.Format(",{0} ", "PaidOn"))
        SBSelect.AppendLine(String.Format(",{0}, {1}, {2}, [FHA_ALTA] ", "FechaTimbrado", "EmisorRFC", "EmisorName"))
        SBSelect.AppendLine(String.Format(",{0}, {1}, {2}", "IsValid", "Departamento", "IsInZalrevik"))
        SBSelect.AppendLine(String.Format(",{0}", "IsCancelledInZalrevik"))
        SBSelect.AppendLine(String.Format(",{0}", "PDFFile"))
        SBSelect.AppendLine(String.Format(",{0}", "ClaveCliente"))
        SBSelect.AppendLine(String.Format(",{0}", "AcuseCancelado"))
        SBSelect.AppendLine(String.Format(",{0}", "PSECFDI"))
        SBSelect.AppendLine(String.Format(",{0}", "TotalEnLetras"))
        SBSelect.AppendLine(String.Format(",{0}", "CertificadoSAT"))
        SBSelect.AppendLine(String.Format(",{0}", "TimbreDigital"))
        ' Received invoices (recibidas = True) add FechaActualizacionSAT, EstatusSAT and Sucursal;
        ' with the default False those three columns are not selected.
        If (recibidas) Then
            SBSelect.AppendLine(String.Format(",{0}", "FechaActualizacionSAT"))
            SBSelect.AppendLine(String.Format(",{0}", "EstatusSAT"))
            SBSelect.AppendLine(String.Format(",{0}", "Sucursal"))
        End If
        SBSelect.AppendLine(String.Format(",{0}", "EstatusRelacion"))
        SBSelect.AppendLine(String.Format(",{0}", "LugarExpedicion"))
        SBSelect.AppendLine(String.Format(",{0}", "EstadoPagado"))
        SBSelect.AppendLine(String.Format(",{0}", "EstatusCancelacion"))
        SBSelect.AppendLine(String.Format(",{0}", "PSECFDICAN"))
        SBSelect.AppendLine(String.Format(",{0}", "FolioCancelacion"))
        SBSelect.AppendLine(String.Format(",{0}", "IDCliente"))
        SBSelect.AppendLine(String.Format(",{0}", "AgrupacionId"))
        SBSelect.AppendLine(String.Format(",{0}", "OpearationIdRefacturado"))
        SBSelect.AppendLine(String.Format(",{0}", "EsCancelable"))
        SBSelect.AppendLine(String.Format(",{0}", "PeriodicidadSAT"))
        SBSelect.AppendLine(String.Format(",{0}", "Anio"))
        SBSelect.AppendLine(String.Format(",{0}", "Meses"))
        SBSelect.AppendLine(String.Format(",{0}", "FacAtrAdquirente"))
        SBSelect.AppendLine(String.Format(",{0}", "Exportacion"))
        SBSelect.AppendLine(String.Format(",{0}", "MotivoSAT"))
        SBSelect.AppendLine(String.Format(",{0}", "FolioSustitucion"))

        ' The result contains line breaks from AppendLine; SQL treats them as whitespace, so they
        ' do not change the column list.
        Return SBSelect.ToString

    End Function

#End Region

End Class
