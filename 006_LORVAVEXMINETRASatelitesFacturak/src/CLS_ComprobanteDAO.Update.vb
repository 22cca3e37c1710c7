' Writes an edited invoice record (a comprobante) back to a per-month book table. The two
' date-driven Update overloads build the book name from a prefix, a four-digit year and a
' two-digit month, or use the prefix alone for invoices dated before 2010. They then hand off to
' the book-name overload. That overload trims the stored XML, flattens the record into
' column-value pairs typed as text, numeric or date, and updates the row keyed by the record Id
' through Functions.UpdateinBook. Callers learn the outcome from the returned Id, which is 0 when
' no row changed.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region "Public Methods"

#Region "Update"

    ''' <summary>
    ''' Returns ComprobanteInfo.Id when the update touched at least one row, otherwise 0. It also
    ''' stores the target book's id on ComprobanteInfo.
    ''' </summary>
    Public Function Update(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
        Try
            ' The book id is resolved before anything is written, so a failing lookup throws
            ' before the update runs. The value is only copied onto the record after the update.
            Dim bookId As Integer = New CLS_Conf_Bloq() With {
            .ConnectionString = ConnectionString}.GetBookId(Book_Name)
            Dim fielsValues As New List(Of CLS_FieldValues)
            ' Drops any characters before the first "<". For example, text with "<" at index 2
            ' keeps everything from index 2 on. A string already starting with "<" (index 0) or
            ' holding no "<" (index -1) is left unchanged. The change is made on the caller's
            ' object, so the caller also sees the trimmed XML.
            Dim i As Integer = ComprobanteInfo.CFDXML.IndexOf("<")
            If (i > 0) Then
                ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Substring(i, ComprobanteInfo.CFDXML.Length - i)
            End If

            ' Booleans are stored as "1" or "0" typed numeric. Numbers and dates are turned into
            ' text with CStr, which formats them by the current culture.
            With ComprobanteInfo
                fielsValues.Add(New CLS_FieldValues("CertificateSerialNumber", .CertificateSerialNumber, ModEnums.FieldType.TableText))
                ' Trim runs after the leading cut, so trailing whitespace is removed as well.
                fielsValues.Add(New CLS_FieldValues("CFDXML", .CFDXML.Trim, ModEnums.FieldType.TableText))
                fielsValues.Add(New CLS_FieldValues("DigitalSeal", .DigitalSeal))
                fielsValues.Add(New CLS_FieldValues("FolioApprovalNumber", CStr(.FolioApprovalNumber), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("FolioNumber", .FolioNumber))
                fielsValues.Add(New CLS_FieldValues("FolioApprovalYear", CStr(.FolioApprovalYear), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("FolioSeries", .FolioSeries))
                fielsValues.Add(New CLS_FieldValues("OriginalString", .OriginalString))
                fielsValues.Add(New CLS_FieldValues("Version", .Version))
                fielsValues.Add(New CLS_FieldValues("Email", .Email))
                fielsValues.Add(New CLS_FieldValues("InvoiceDate", CStr(.InvoiceDate), ModEnums.FieldType.TableDate))
                fielsValues.Add(New CLS_FieldValues("OperationType", CStr(.OperationType), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("SerieId", CStr(.SerieId), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("OperationBookId", CStr(.OperationBookId), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("OperationId", CStr(.OperationId), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("ReceptorRFC", .ReceptorRfc))
                fielsValues.Add(New CLS_FieldValues("ReceptorName", .ReceptorName))
                fielsValues.Add(New CLS_FieldValues("ReceptorResponse", .ReceptorResponse))
                fielsValues.Add(New CLS_FieldValues("SubTotal", CStr(.SubTotal), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("Descuento", CStr(.Descuento), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("TasaIVA", CStr(.TasaIVA), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("IVA", CStr(.Iva), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("IvaRetenido", CStr(.IvaRetenido), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("IsrRetenido", CStr(.IsrRetenido), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("Total", CStr(.Total), ModEnums.FieldType.TableNumeric))
                ' IIf returns an Object holding 1 or 0, and CStr turns it into "1" or "0".
                fielsValues.Add(New CLS_FieldValues("IsCancelled", CStr(IIf(.IsCancelled, 1, 0)), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("IsSent", CStr(IIf(.IsSent, 1, 0)), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("NoControl", .NumeroControl))
                fielsValues.Add(New CLS_FieldValues("NoDeOrden", .NumeroOrden))
                fielsValues.Add(New CLS_FieldValues("NoRemision", .NumeroRemision))
                fielsValues.Add(New CLS_FieldValues("Pedimento", .Pedimento))
                fielsValues.Add(New CLS_FieldValues("FhaPedimento", .FechaPedimento))
                fielsValues.Add(New CLS_FieldValues("Aduana", .Aduana))
                fielsValues.Add(New CLS_FieldValues("IsPaid", CStr(IIf(.IsPaid, 1, 0)), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("IsProgramado", CStr(IIf(.IsProgramado, 1, 0)), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("UUID", .UUID))
                ' An unset Date (year 1) fails this test, so FechaTimbrado is not sent and the
                ' stored stamp date is not overwritten by a default value.
                If (.FechaTimbrado > New Date(1950, 1, 1)) Then
                    fielsValues.Add(New CLS_FieldValues("FechaTimbrado", CStr(.FechaTimbrado), ModEnums.FieldType.TableDate))
                End If
                fielsValues.Add(New CLS_FieldValues("EmisorClave", .EmisorClave))
                fielsValues.Add(New CLS_FieldValues("EmisorRFC", CStr(.EmisorRFC)))
                fielsValues.Add(New CLS_FieldValues("EmisorName", CStr(.EmisorName)))
                fielsValues.Add(New CLS_FieldValues("Moneda", .Moneda))
                fielsValues.Add(New CLS_FieldValues("Paridad", CStr(.Paridad), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("ClaveCliente", .ClaveCliente))
                fielsValues.Add(New CLS_FieldValues("Departamento", .Departamento))
                fielsValues.Add(New CLS_FieldValues("IsInZalrevik", CStr(IIf(.IsInZalrevik, 1, 0)), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("IsValid", CStr(IIf(.IsValid, 1, 0)), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("IsCancelledInZalrevik", CStr(IIf(.IsCancelledInZalrevik, 1, 0)), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("PSECFDI", .PSECFDI, ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("TotalEnLetras", .TotalEnLetras))
                fielsValues.Add(New CLS_FieldValues("CertificadoSAT", .CertificadoSAT))
                fielsValues.Add(New CLS_FieldValues("TimbreDigital", .TimbreDigital))
                fielsValues.Add(New CLS_FieldValues("EstatusRelacion", CStr(IIf(.EstatusRelacion, 1, 0)), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("Sucursal", .Sucursal))
                fielsValues.Add(New CLS_FieldValues("LugarExpedicion", .LugarExpedicion))
                fielsValues.Add(New CLS_FieldValues("EstadoPagado", CStr(.EstadoPagado), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("EstatusCancelacion", CStr(.EstatusCancelacion), ModEnums.FieldType.TableNumeric))
                ' A zero or negative PSECFDICAN is not sent, so any value already stored in that
                ' column is kept.
                If (.PSECFDICAN > 0) Then
                    fielsValues.Add(New CLS_FieldValues("PSECFDICAN", CStr(.PSECFDICAN), ModEnums.FieldType.TableNumeric))
                End If
                ' FolioCancelacion is only written when it has visible text, so a blank value
                ' never clears an existing folio.
                If Not String.IsNullOrWhiteSpace(.FolioCancelacion) Then
                    fielsValues.Add(New CLS_FieldValues("FolioCancelacion", .FolioCancelacion))
                End If
                fielsValues.Add(New CLS_FieldValues("IDCliente", CStr(.IDCliente), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("AgrupacionId", CStr(.AgrupacionId), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("OpearationIdRefacturado", CStr(.OpearationIdRefacturado), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("EsCancelable", CStr(.EsCancelable), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("PeriodicidadSAT", .PeriodicidadSAT))
                fielsValues.Add(New CLS_FieldValues("Meses", .Meses))
                fielsValues.Add(New CLS_FieldValues("Anio", CStr(.Anio), ModEnums.FieldType.TableNumeric))
                fielsValues.Add(New CLS_FieldValues("Exportacion", .Exportacion))
                fielsValues.Add(New CLS_FieldValues("FacAtrAdquirente", .FacAtrAdquirente))
                fielsValues.Add(New CLS_FieldValues("MotivoSAT", .MotivoSAT))
                fielsValues.Add(New CLS_FieldValues("FolioSustitucion", .FolioSustitucion))
            End With
            ' Updates the row whose key is ComprobanteInfo.Id in the table named by Book_Name,
            ' using the pairs built above. Nothing is passed as the third argument.
            Dim rowsAffected As Integer = Functions.UpdateinBook(Book_Name, fielsValues, Nothing, ComprobanteInfo.Id, ConnectionString)
            ' Set whether or not a row changed, so callers must check the return value rather than
            ' this field.
            ComprobanteInfo.ComprobanteBookId = bookId

            ' IIf yields an Object that is converted to Integer on return. For example, Id 57 with
            ' one affected row returns 57, and zero rows returns 0.
            Return IIf(rowsAffected > 0, ComprobanteInfo.Id, 0)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Fechafacturacion defaults to Nothing, which for a Date is Date.MinValue. The comparison
    ''' below therefore tells an explicit billing date apart from an omitted one.
    ''' </summary>
    Public Function Update(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Transaction As CLS_SqlCommandWithTransaction, Optional Fechafacturacion As Date = Nothing) As Integer
        Try
            Dim anoFacturacion, mesFacturacion As String
            If Fechafacturacion <> Nothing Then
                ' The "0#" format pads to at least two digits, so a four-digit year passes through
                ' unchanged.
                anoFacturacion = Format(Fechafacturacion.Year, "0#")
                ' Single-digit months are zero-padded, so 3 becomes "03" while 11 stays "11". This
                ' keeps book names a fixed length.
                mesFacturacion = IIf(Fechafacturacion.Month < 10, String.Format("0{0}", Fechafacturacion.Month), Fechafacturacion.Month.ToString)
            Else
                anoFacturacion = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
                mesFacturacion = IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString)
            End If
            ' With prefix "P", year 2015 and month 3, the name is "P201503".
            Dim bookName As String = String.Format("{0}{1}{2}", m_BookNamePrefix, anoFacturacion, mesFacturacion)
            ' This cutoff always checks InvoiceDate, even when Fechafacturacion was given. An
            ' invoice dated before 2010 therefore goes to the prefix-only book whatever billing
            ' date is passed.
            If ComprobanteInfo.InvoiceDate.Year < 2010 Then
                bookName = m_BookNamePrefix
            End If

            ' The derived name and the transaction go to the book-name overload, which does the
            ' actual write.
            Return Update(ComprobanteInfo, bookName, Transaction)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Derives the book name the same way, but only from InvoiceDate and without a transaction.
    ''' </summary>
    Public Function Update(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim anoFacturacion As String = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
            Dim mesFacturacion As String = IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString)
            Dim bookName As String = String.Format("{0}{1}{2}", m_BookNamePrefix, anoFacturacion, mesFacturacion)
            If ComprobanteInfo.InvoiceDate.Year < 2010 Then
                bookName = m_BookNamePrefix
            End If

            ' Passes the record and the computed book name on to the Update overload that takes
            ' just those two arguments.
            Return Update(ComprobanteInfo, bookName)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

#End Region

End Class
