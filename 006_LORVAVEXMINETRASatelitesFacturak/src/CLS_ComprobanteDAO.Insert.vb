' Stores a CLS_ComprobanteInfo record in a named book. First it looks up the book's numeric id,
' then cuts CFDXML so it starts at its first '<'. Next it turns each property into a
' CLS_FieldValues name/value pair, with flags stored as 1/0 and numbers and dates tagged by
' FieldType, and passes the list to InsertinBook. The id it returns and the book id it looked up
' are both written back onto the same info object, so callers can read them from it after the
' call.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer


Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Returns the id produced by InsertinBook. It also changes ComprobanteInfo in place: CFDXML
    ''' may be shortened, and Id and ComprobanteBookId are assigned.
    ''' </summary>
    Public Overloads Function Insert(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String,
                           ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
        Dim Id As Integer
        Try
            ' The book id is found by name through CLS_Conf_Bloq using this DAO's connection
            ' string. It is fetched before the insert but only copied onto the info object once
            ' the insert has returned.
            Dim cls_conf_bloq As New CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq
            cls_conf_bloq.ConnectionString = Me.ConnectionString
            Dim BaseBookId As Integer = cls_conf_bloq.GetBookId(Book_Name)

            ' Each entry pairs a name string with a value, kept in the order of the Add calls
            ' below.
            Dim fvComprobante As New List(Of CLS_FieldValues)

            '############################ Busca quitar el texto del comprobante para guardarlo con solo la seccion XML ################################################
            Dim xmlInicio As Integer = ComprobanteInfo.CFDXML.IndexOf("<")


            ' IndexOf returns -1 when there is no '<' and 0 when the text already starts with one,
            ' so only a positive index triggers the cut. For example, "abc<cfdi/>" gives 3, and
            ' Substring(3, 10 - 3) keeps "<cfdi/>". A Nothing CFDXML makes IndexOf throw, and that
            ' exception reaches the Catch below.
            If xmlInicio > 0 Then
                ' The property on the caller's object is overwritten, so the caller also sees the
                ' stripped XML after the method returns.
                ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Substring(xmlInicio,
                                                                          ComprobanteInfo.CFDXML.Length - xmlInicio)
            End If


            ' Inside the With block, the short .Property form and the full
            ' ComprobanteInfo.Property form read the same object.
            With ComprobanteInfo
                fvComprobante.Add(New CLS_FieldValues("CertificateSerialNumber",
                                                      ComprobanteInfo.CertificateSerialNumber))
                ' Trim applies only to the value being stored; the property itself keeps any
                ' surrounding whitespace left after the cut above.
                fvComprobante.Add(New CLS_FieldValues("CFDXML", ComprobanteInfo.CFDXML.Trim))
                fvComprobante.Add(New CLS_FieldValues("DigitalSeal", ComprobanteInfo.DigitalSeal))
                ' Numeric values are converted to strings with CStr and sent with a FieldType
                ' marker; pairs built with only two arguments carry no explicit type in this
                ' method.
                fvComprobante.Add(New CLS_FieldValues("FolioApprovalNumber",
                                                      CStr(ComprobanteInfo.FolioApprovalNumber),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("FolioNumber", ComprobanteInfo.FolioNumber))
                fvComprobante.Add(New CLS_FieldValues("FolioApprovalYear",
                                                      CStr(ComprobanteInfo.FolioApprovalYear),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("FolioSeries", ComprobanteInfo.FolioSeries))
                fvComprobante.Add(New CLS_FieldValues("OriginalString", ComprobanteInfo.OriginalString))
                fvComprobante.Add(New CLS_FieldValues("Version", ComprobanteInfo.Version))
                fvComprobante.Add(New CLS_FieldValues("Email", ComprobanteInfo.Email))
                ' CStr on a Date formats it with the current culture's date and time pattern,
                ' tagged as DateTime.
                fvComprobante.Add(New CLS_FieldValues("InvoiceDate", CStr(ComprobanteInfo.InvoiceDate),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                fvComprobante.Add(New CLS_FieldValues("OperationType", CStr(ComprobanteInfo.OperationType),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("SerieId", CStr(ComprobanteInfo.SerieId),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("OperationBookId", CStr(ComprobanteInfo.OperationBookId),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("OperationId", CStr(ComprobanteInfo.OperationId),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("ReceptorRFC", ComprobanteInfo.ReceptorRfc))
                fvComprobante.Add(New CLS_FieldValues("ReceptorName", ComprobanteInfo.ReceptorName))
                fvComprobante.Add(New CLS_FieldValues("ReceptorResponse", ComprobanteInfo.ReceptorResponse))
                fvComprobante.Add(New CLS_FieldValues("SubTotal", CStr(ComprobanteInfo.SubTotal),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("Descuento", CStr(ComprobanteInfo.Descuento),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("TasaIVA", CStr(ComprobanteInfo.TasaIVA),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("IVA", CStr(ComprobanteInfo.Iva),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("IvaRetenido", CStr(ComprobanteInfo.IvaRetenido),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("IsrRetenido", CStr(ComprobanteInfo.IsrRetenido),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("Total", CStr(ComprobanteInfo.Total),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                ' Booleans become 1 or 0: IIf returns an Object holding 1 or 0, and CStr turns it
                ' into "1" or "0" tagged Numeric. The same pattern repeats for the other flags
                ' below.
                fvComprobante.Add(New CLS_FieldValues("IsCancelled", CStr(IIf(.IsCancelled, 1, 0)),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("IsSent", CStr(IIf(.IsSent, 1, 0)),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("NoControl", ComprobanteInfo.NumeroControl))
                fvComprobante.Add(New CLS_FieldValues("NoDeOrden", ComprobanteInfo.NumeroOrden))
                fvComprobante.Add(New CLS_FieldValues("NoRemision", ComprobanteInfo.NumeroRemision))
                fvComprobante.Add(New CLS_FieldValues("Pedimento", ComprobanteInfo.Pedimento))
                fvComprobante.Add(New CLS_FieldValues("FhaPedimento", ComprobanteInfo.FechaPedimento))
                fvComprobante.Add(New CLS_FieldValues("Aduana", ComprobanteInfo.Aduana))
                fvComprobante.Add(New CLS_FieldValues("IsPaid", CStr(IIf(.IsPaid, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("IsProgramado", CStr(IIf(.IsProgramado, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("UUID", ComprobanteInfo.UUID))
                ' FechaTimbrado is only included when it is later than 1 Jan 1950. An unset Date
                ' defaults to 1 Jan 0001, so in that case the pair is left out of the list
                ' entirely rather than sent with a value.
                If .FechaTimbrado > New Date(1950, 1, 1) Then
                    fvComprobante.Add(New CLS_FieldValues("FechaTimbrado", CStr(.FechaTimbrado), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                End If
                fvComprobante.Add(New CLS_FieldValues("EmisorClave", .EmisorClave))
                ' CStr on EmisorRFC and EmisorName passes them as strings with no FieldType
                ' marker, like the other text pairs.
                fvComprobante.Add(New CLS_FieldValues("EmisorRFC", CStr(.EmisorRFC)))
                fvComprobante.Add(New CLS_FieldValues("EmisorName", CStr(.EmisorName)))
                fvComprobante.Add(New CLS_FieldValues("Moneda", .Moneda))
                fvComprobante.Add(New CLS_FieldValues("Paridad", CStr(.Paridad), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("ClaveCliente", .ClaveCliente))
                fvComprobante.Add(New CLS_FieldValues("Departamento", .Departamento))
                fvComprobante.Add(New CLS_FieldValues("IsInZalrevik", CStr(IIf(.IsInZalrevik, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("IsValid", CStr(IIf(.IsValid, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("IsCancelledInZalrevik", CStr(IIf(.IsCancelledInZalrevik, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                ' PSECFDI is passed as it is, without CStr, while still tagged Numeric.
                fvComprobante.Add(New CLS_FieldValues("PSECFDI", .PSECFDI, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                ' EstatusRelacion goes through IIf like the flags above, so its value is treated
                ' as a truth test and stored as 1 or 0.
                fvComprobante.Add(New CLS_FieldValues("EstatusRelacion", CStr(IIf(.EstatusRelacion, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("Sucursal", .Sucursal))
                fvComprobante.Add(New CLS_FieldValues("TotalEnLetras", .TotalEnLetras))
                fvComprobante.Add(New CLS_FieldValues("CertificadoSAT", .CertificadoSAT))
                fvComprobante.Add(New CLS_FieldValues("TimbreDigital", .TimbreDigital))
                fvComprobante.Add(New CLS_FieldValues("LugarExpedicion", .LugarExpedicion))
                ' EstadoPagado, EstatusCancelacion and PSECFDICAN are stored as their CStr text
                ' with a Numeric tag, not reduced to 1/0.
                fvComprobante.Add(New CLS_FieldValues("EstadoPagado", CStr(.EstadoPagado), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("EstatusCancelacion", CStr(.EstatusCancelacion), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("PSECFDICAN", CStr(.PSECFDICAN), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("FolioCancelacion", .FolioCancelacion))
                fvComprobante.Add(New CLS_FieldValues("IDCliente", CStr(.IDCliente), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("AgrupacionId", CStr(.AgrupacionId), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("OpearationIdRefacturado", CStr(.OpearationIdRefacturado), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("EsCancelable", CStr(.EsCancelable), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("PeriodicidadSAT", .PeriodicidadSAT))
                fvComprobante.Add(New CLS_FieldValues("Meses", .Meses))
                fvComprobante.Add(New CLS_FieldValues("Anio", CStr(.Anio), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                fvComprobante.Add(New CLS_FieldValues("Exportacion", .Exportacion))
                fvComprobante.Add(New CLS_FieldValues("FacAtrAdquirente", .FacAtrAdquirente))
                fvComprobante.Add(New CLS_FieldValues("MotivoSAT", .MotivoSAT))
                fvComprobante.Add(New CLS_FieldValues("FolioSustitucion", .FolioSustitucion))

            End With


            ' InsertinBook receives the book name, not BaseBookId, together with the full pair
            ' list and this DAO's connection string; its integer result becomes the new record's
            ' id.
            Id = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(Book_Name, fvComprobante, Nothing,
                                                                       Me.ConnectionString)

            ' Id and ComprobanteBookId are set only after InsertinBook returns; if anything above
            ' throws, neither property is touched, although CFDXML may already have been cut.
            ComprobanteInfo.Id = Id
            ComprobanteInfo.ComprobanteBookId = BaseBookId

            Return Id
        Catch ex As Exception
            ' Any failure, whether from the book lookup, the XML cut, building the pairs or the
            ' insert, goes back to the caller with no local recovery.
            Throw ex
        End Try
    End Function


End Class
