' Saves one comprobante as a new row in a book chosen by name. Insert first looks up the book's
' id, then cuts any text before the first "<" from the CFD XML. It then builds an ordered list of
' column name, value and field type entries from the info object and passes that list to the
' shared InsertinBook routine. The new row id and the book id are written back onto the same
' ComprobanteInfo instance, so the caller's object changes as a side effect.
Imports MinetraLogic
Imports MinetraCore.Comon
Imports LORVAVEX.MINETRA.Satelites.Facturak.ModEnums
Imports LORVAVEX.MINETRA.CORE.FRAMEWORK.OLD.CommonOLD
Imports LORVAVEX.PROCNASA.DataAccess

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Returns the row id produced by InsertinBook. The ComprobanteInfo argument is changed in
    ''' place: CFDXML may be shortened, and Id and ComprobanteBookId are set after a successful
    ''' insert. The row is written through Book_Name and ConnectionString alone.
    ''' </summary>
    Public Function Insert(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
        'Inserta
        Try
            ' The lookup object gets this DAO's ConnectionString, so the book id is resolved
            ' against the same database that InsertinBook later writes to.
            Dim cnsc = New CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq() With {.ConnectionString = ConnectionString}
            ' Resolved before any row is built, so if the book name cannot be looked up and this
            ' call throws, nothing is inserted. BookID is not sent as a column; it is only stamped
            ' onto the info object at the end.
            Dim BookID As Integer = cnsc.GetBookId(Book_Name)

            ' Entries are added in a fixed order below; each one names the target column
            ' explicitly, so the column names are what must match the book.
            Dim fields As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

            ' Finds the first "<" so that any leading text before the XML can be dropped. For
            ' "abc<cfdi..." pos is 3 and the kept part starts at index 3 with length Length minus
            ' 3, giving "<cfdi...". If pos is 0 the text already starts with "<" and is untouched;
            ' if it is -1 there is no "<" and the text is kept whole.
            Dim pos As Integer = ComprobanteInfo.CFDXML.IndexOf("<")
            If pos > 0 Then
                ' The shortened XML is assigned back to the caller's object, not just to a local
                ' copy, so later users of ComprobanteInfo see the cut version.
                ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Substring(pos, ComprobanteInfo.CFDXML.Length - pos)
            End If

            With ComprobanteInfo

                ' Each entry pairs a column name with a value and a FieldType of cadena, numerico
                ' or fecha. The value is passed as read from the property, without conversion,
                ' except where IIf or Trim is applied.
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CertificateSerialNumber", .CertificateSerialNumber, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                ' Trim removes whitespace at both ends only for the stored column. The object's
                ' CFDXML keeps any trailing whitespace, because only the leading cut above was
                ' assigned back.
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CFDXML", .CFDXML.Trim, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DigitalSeal", .DigitalSeal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioApprovalNumber", .FolioApprovalNumber, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioNumber", .FolioNumber, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioApprovalYear", .FolioApprovalYear, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioSeries", .FolioSeries, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OriginalString", .OriginalString, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Version", .Version, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Email", .Email, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("InvoiceDate", .InvoiceDate, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.fecha))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OperationType", .OperationType, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SerieId", .SerieId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OperationBookId", .OperationBookId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OperationId", .OperationId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                ' Column names do not always equal property names. For example ReceptorRFC comes
                ' from ReceptorRfc, and NoControl, NoDeOrden and NoRemision come from the Numero
                ' properties. Renaming a property does not change the column it fills.
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ReceptorRFC", .ReceptorRfc, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ReceptorName", .ReceptorName, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ReceptorResponse", .ReceptorResponse, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SubTotal", .SubTotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descuento", .Descuento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TasaIVA", .TasaIVA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IVA", .Iva, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IvaRetenido", .IvaRetenido, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsrRetenido", .IsrRetenido, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Total", .Total, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                ' Boolean flags are stored as numerico 1 or 0 through IIf. IsCancelled True
                ' becomes 1 and False becomes 0. IsSent, IsPaid, IsProgramado and the flags
                ' further down follow the same pattern.
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelled", IIf(.IsCancelled, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsSent", IIf(.IsSent, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoControl", .NumeroControl, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoDeOrden", .NumeroOrden, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoRemision", .NumeroRemision, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Pedimento", .Pedimento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                ' FhaPedimento is sent with the cadena type, so FechaPedimento goes to the insert
                ' as whatever the property holds and not as a fecha value.
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FhaPedimento", .FechaPedimento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Aduana", .Aduana, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsPaid", IIf(.IsPaid, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsProgramado", IIf(.IsProgramado, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("UUID", .UUID, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                ' FechaTimbrado is added only when it is later than 1 January 1950. An unset
                ' DateTime, whose default is year 1, fails this test, so the FechaTimbrado column
                ' is left out of the insert entirely instead of receiving that value.
                If .FechaTimbrado > New DateTime(1950, 1, 1) Then
                    fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaTimbrado", .FechaTimbrado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.fecha))
                End If
                ' From here on every column is added unconditionally. The only optional entry is
                ' the FechaTimbrado one above.
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EmisorClave", .EmisorClave, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EmisorRFC", .EmisorRFC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EmisorName", .EmisorName, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Moneda", .Moneda, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Paridad", .Paridad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveCliente", .ClaveCliente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Departamento", .Departamento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                ' IsInZalrevik, IsValid and IsCancelledInZalrevik are converted to 1 or 0 in the
                ' same way as the earlier flags.
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsInZalrevik", IIf(.IsInZalrevik, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsValid", IIf(.IsValid, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelledInZalrevik", IIf(.IsCancelledInZalrevik, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                ' PSECFDI is passed through unchanged as numerico, unlike the flags around it that
                ' go through IIf.
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PSECFDI", .PSECFDI, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                ' EstatusRelacion goes through IIf, so its value is tested as a Boolean and stored
                ' as 1 or 0, not as its raw value.
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusRelacion", IIf(.EstatusRelacion, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Sucursal", .Sucursal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalEnLetras", .TotalEnLetras, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CertificadoSAT", .CertificadoSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TimbreDigital", .TimbreDigital, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("LugarExpedicion", .LugarExpedicion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                ' EstadoPagado, EstatusCancelacion and PSECFDICAN are passed unchanged as
                ' numerico, while IsPaid above is reduced to 1 or 0.
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstadoPagado", .EstadoPagado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusCancelacion", .EstatusCancelacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PSECFDICAN", .PSECFDICAN, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioCancelacion", .FolioCancelacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IDCliente", .IDCliente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("AgrupacionId", .AgrupacionId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                ' The column name is spelled exactly as OpearationIdRefacturado, matching the
                ' property, and the insert needs that exact string.
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OpearationIdRefacturado", .OpearationIdRefacturado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                ' EsCancelable is sent as-is with the numerico type and is not converted through
                ' IIf.
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EsCancelable", .EsCancelable, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PeriodicidadSAT", .PeriodicidadSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                ' Meses is sent as cadena while Anio on the next line is numerico, so the two go
                ' to the insert with different field types.
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Meses", .Meses, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Anio", .Anio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.numerico))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Exportacion", .Exportacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FacAtrAdquirente", .FacAtrAdquirente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MotivoSAT", .MotivoSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioSustitucion", .FolioSustitucion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.cadena))

            End With

            ' Sends the complete list to the generic book insert. The third argument is passed as
            ' Nothing. The returned Integer is taken as the new row's id.
            Dim insert_id As Integer = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(Book_Name, fields, Nothing, Me.ConnectionString)
            ' Write-back happens only after InsertinBook returns. If the insert throws, Id and
            ' ComprobanteBookId keep their old values, although CFDXML may already have been
            ' shortened.
            ComprobanteInfo.Id = insert_id
            ComprobanteInfo.ComprobanteBookId = BookID
            ' Returns the same id that was just stored on ComprobanteInfo.Id, so callers can use
            ' either one.
            Return insert_id
        Catch ex As Exception
            ' Any failure in the lookup, the list building or the insert reaches the caller as the
            ' same exception object. Because it uses Throw ex, the exception's stack trace
            ' restarts at this line.
            Throw ex
        End Try

    End Function

End Class
