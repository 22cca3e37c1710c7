' Writes an edited invoice record back to a per-period book table, with three Update overloads
' that chain into one another. The date-based overloads build the book name from m_BookNamePrefix
' plus a four-digit year and two-digit month, then delegate to the overload that takes an explicit
' book name. That core overload flattens the info object into a list of column/value/type triples
' and sends it to Functions.UpdateinBook with the inherited ConnectionString. The passed info
' object is changed as a side effect: its CFDXML may be trimmed and its ComprobanteBookId is set.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Core update: returns ComprobanteInfo.Id when UpdateinBook reports more than zero affected
    ''' rows, otherwise 0, so callers can tell a missed row from a success without an exception.
    ''' </summary>
    Public Function Update(ByVal ComprobanteInfo As CLS_ComprobanteInfo,
                           ByVal Book_Name As String,
                           ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
        Try
            ' The book id is looked up before anything is written, so a bad Book_Name fails here
            ' before the update runs. The id is only stored on the info object once UpdateinBook
            ' has returned.
            Dim Conf_Bloq As New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
            Dim Bloq As Integer = Conf_Bloq.GetBookId(Book_Name)

            Dim FieldList As New List(Of CLS_FieldValues)
            ' Drops any characters before the first "<" so the stored XML starts at its first tag.
            ' For example, "ab<cfdi..." gives Ipos 2 and keeps "<cfdi...". If Ipos is 0 the text
            ' already starts with "<", and if it is -1 there is no "<" at all; in both cases the
            ' text is left as it is.
            Dim Ipos As Int32 = ComprobanteInfo.CFDXML.IndexOf("<")
            If Ipos > 0 Then
                ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Substring(Ipos, ComprobanteInfo.CFDXML.Length - Ipos)
            End If

            With ComprobanteInfo
                FieldList.Add(New CLS_FieldValues("CertificateSerialNumber", ComprobanteInfo.CertificateSerialNumber, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("CFDXML", ComprobanteInfo.CFDXML.Trim, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("DigitalSeal", ComprobanteInfo.DigitalSeal, FieldType.cadena))
                ' The CInt, CDec and CDate conversions throw on values that cannot be converted.
                ' The exception propagates out of Update before UpdateinBook is called, so nothing
                ' is written.
                FieldList.Add(New CLS_FieldValues("FolioApprovalNumber", CInt(ComprobanteInfo.FolioApprovalNumber), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("FolioNumber", ComprobanteInfo.FolioNumber, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("FolioApprovalYear", CInt(ComprobanteInfo.FolioApprovalYear), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("FolioSeries", ComprobanteInfo.FolioSeries, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("OriginalString", ComprobanteInfo.OriginalString, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("Version", ComprobanteInfo.Version, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("Email", ComprobanteInfo.Email, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("InvoiceDate", CDate(ComprobanteInfo.InvoiceDate), FieldType.Fecha))
                FieldList.Add(New CLS_FieldValues("OperationType", CInt(ComprobanteInfo.OperationType), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("SerieId", CInt(ComprobanteInfo.SerieId), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("OperationBookId", CInt(ComprobanteInfo.OperationBookId), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("OperationId", CInt(ComprobanteInfo.OperationId), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("ReceptorRFC", ComprobanteInfo.ReceptorRfc, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("ReceptorName", ComprobanteInfo.ReceptorName, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("ReceptorResponse", ComprobanteInfo.ReceptorResponse, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("SubTotal", CDec(ComprobanteInfo.SubTotal), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("Descuento", CDec(ComprobanteInfo.Descuento), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("TasaIVA", CDec(ComprobanteInfo.TasaIVA), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("IVA", CDec(ComprobanteInfo.Iva), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("IvaRetenido", CDec(ComprobanteInfo.IvaRetenido), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("IsrRetenido", CDec(ComprobanteInfo.IsrRetenido), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("Total", CDec(ComprobanteInfo.Total), FieldType.Numerico))
                ' Boolean flags are stored as numeric 1/0 through IIf. The same pattern repeats
                ' for IsSent, IsPaid, IsProgramado, IsInZalrevik, IsValid, IsCancelledInZalrevik
                ' and EstatusRelacion.
                FieldList.Add(New CLS_FieldValues("IsCancelled", IIf(ComprobanteInfo.IsCancelled, 1, 0), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("IsSent", IIf(ComprobanteInfo.IsSent, 1, 0), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("NoControl", ComprobanteInfo.NumeroControl, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("NoDeOrden", ComprobanteInfo.NumeroOrden, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("NoRemision", ComprobanteInfo.NumeroRemision, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("Pedimento", ComprobanteInfo.Pedimento, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("FhaPedimento", ComprobanteInfo.FechaPedimento, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("Aduana", ComprobanteInfo.Aduana, FieldType.cadena))

                FieldList.Add(New CLS_FieldValues("IsPaid", IIf(ComprobanteInfo.IsPaid, 1, 0), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("IsProgramado", IIf(ComprobanteInfo.IsProgramado, 1, 0), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("UUID", ComprobanteInfo.UUID, FieldType.cadena))
                ' FechaTimbrado is added to the list only when it is later than 1950-01-01. An
                ' unset Date, whose default is 1/1/0001, is therefore left out of the field list
                ' instead of being sent as a value.
                If ComprobanteInfo.FechaTimbrado > New Date(1950, 1, 1) Then
                    FieldList.Add(New CLS_FieldValues("FechaTimbrado", CDate(ComprobanteInfo.FechaTimbrado), FieldType.Fecha))
                End If
                FieldList.Add(New CLS_FieldValues("EmisorClave", ComprobanteInfo.EmisorClave, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("EmisorRFC", ComprobanteInfo.EmisorRFC, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("EmisorName", ComprobanteInfo.EmisorName, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("Moneda", ComprobanteInfo.Moneda, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("Paridad", CDec(ComprobanteInfo.Paridad), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("ClaveCliente", ComprobanteInfo.ClaveCliente, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("Departamento", ComprobanteInfo.Departamento, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("IsInZalrevik", IIf(ComprobanteInfo.IsInZalrevik, 1, 0), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("IsValid", IIf(ComprobanteInfo.IsValid, 1, 0), FieldType.Numerico))

                FieldList.Add(New CLS_FieldValues("IsCancelledInZalrevik", IIf(ComprobanteInfo.IsCancelledInZalrevik, 1, 0), FieldType.Numerico))
                ' Unlike the other numeric fields, PSECFDI is passed without a CInt or CDec
                ' conversion.
                FieldList.Add(New CLS_FieldValues("PSECFDI", ComprobanteInfo.PSECFDI, FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("TotalEnLetras", CStr(ComprobanteInfo.TotalEnLetras), FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("CertificadoSAT", CStr(ComprobanteInfo.CertificadoSAT), FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("TimbreDigital", CStr(ComprobanteInfo.TimbreDigital), FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("EstatusRelacion", IIf(ComprobanteInfo.EstatusRelacion, 1, 0), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("Sucursal", ComprobanteInfo.Sucursal, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("LugarExpedicion", ComprobanteInfo.LugarExpedicion, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("EstadoPagado", CInt(ComprobanteInfo.EstadoPagado), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("EstatusCancelacion", CInt(CInt(ComprobanteInfo.EstatusCancelacion)), FieldType.Numerico))
                ' PSECFDICAN is included only when it is positive, so 0 or a negative value keeps
                ' the column out of this update's field list.
                If ComprobanteInfo.PSECFDICAN > 0 Then
                    FieldList.Add(New CLS_FieldValues("PSECFDICAN", CInt(ComprobanteInfo.PSECFDICAN), FieldType.Numerico))
                End If
                ' FolioCancelacion is sent only when it has non-whitespace text. Nothing, "" and "
                ' " all leave it out of the list.
                If String.IsNullOrWhiteSpace(.FolioCancelacion) = False Then
                    FieldList.Add(New CLS_FieldValues("FolioCancelacion", .FolioCancelacion, FieldType.cadena))
                End If
                FieldList.Add(New CLS_FieldValues("IDCliente", CInt(ComprobanteInfo.IDCliente), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("AgrupacionId", CInt(ComprobanteInfo.AgrupacionId), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("OpearationIdRefacturado", CInt(ComprobanteInfo.OpearationIdRefacturado), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("EsCancelable", CInt(ComprobanteInfo.EsCancelable), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("PeriodicidadSAT", ComprobanteInfo.PeriodicidadSAT, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("Meses", ComprobanteInfo.Meses, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("Anio", CInt(ComprobanteInfo.Anio), FieldType.Numerico))
                FieldList.Add(New CLS_FieldValues("Exportacion", ComprobanteInfo.Exportacion, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("FacAtrAdquirente", ComprobanteInfo.FacAtrAdquirente, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("MotivoSAT", ComprobanteInfo.MotivoSAT, FieldType.cadena))
                FieldList.Add(New CLS_FieldValues("FolioSustitucion", ComprobanteInfo.FolioSustitucion, FieldType.cadena))
            End With
            ' The third argument is passed as Nothing. The row is identified by ComprobanteInfo.Id
            ' inside the named book.
            Dim ResultusUpdate As Integer = Functions.UpdateinBook(Book_Name, FieldList, Nothing, ComprobanteInfo.Id, ConnectionString)

            ' The book id from the earlier GetBookId lookup is recorded on the caller's object
            ' after the update call returns.
            ComprobanteInfo.ComprobanteBookId = Bloq
            Update = IIf(ResultusUpdate > 0, ComprobanteInfo.Id, 0)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Chooses the period for the book name from Fechafacturacion when one is given, otherwise from
    ''' InvoiceDate. It then delegates to the explicit-book-name overload.
    ''' </summary>
    Public Function Update(ByVal ComprobanteInfo As CLS_ComprobanteInfo,
                           ByVal Transaction As CLS_SqlCommandWithTransaction,
                           Optional ByVal Fechafacturacion As Date = Nothing) As Integer
        Try
            Dim strAno As String
            Dim strMes As String
            ' An omitted Fechafacturacion has the default Date value, which equals Nothing, so the
            ' code falls back to InvoiceDate.
            If Fechafacturacion <> Nothing Then
                ' The "0#" format keeps at least two digits; a four-digit year such as 2023 stays
                ' "2023".
                strAno = Format(Fechafacturacion.Year, "0#")
                ' Pads single-digit months with a leading zero, so March becomes "03" while
                ' November stays "11". The book name always ends in two month digits.
                strMes = IIf(Fechafacturacion.Month < 10, String.Format("0{0}", Fechafacturacion.Month), Fechafacturacion.Month.ToString)
            Else
                strAno = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
                strMes = IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString)
            End If
            ' Example: with a year of 2023 and a month of 3, the name is m_BookNamePrefix followed
            ' by "202303".
            Dim BookName As String = String.Format("{0}{1}{2}", m_BookNamePrefix, strAno, strMes)
            ' Invoices dated before 2010 go to the bare prefix book. This test always uses
            ' InvoiceDate, even when Fechafacturacion supplied the period.
            If ComprobanteInfo.InvoiceDate.Year < 2010 Then
                BookName = m_BookNamePrefix
            End If
            Return Update(ComprobanteInfo, BookName, Transaction)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Derives the book name from InvoiceDate alone, using the same year, month and pre-2010 rules
    ''' as the overload above.
    ''' </summary>
    Public Function Update(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim strAno As String = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
            Dim strMes As String = IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString)
            Dim BookName As String = String.Format("{0}{1}{2}", m_BookNamePrefix, strAno, strMes)
            ' As above, a pre-2010 InvoiceDate overrides the year-and-month suffix and selects the
            ' bare prefix book.
            If ComprobanteInfo.InvoiceDate.Year < 2010 Then
                BookName = m_BookNamePrefix
            End If

            ' Calls Update with the info object and the derived book name, and returns that call's
            ' result unchanged.
            Return Update(ComprobanteInfo, BookName)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
