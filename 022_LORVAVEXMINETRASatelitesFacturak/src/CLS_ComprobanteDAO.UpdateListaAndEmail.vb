' Writes comprobante records into an eBOOK book through eBOOK.DataLayer.Functions.UpdateinBook.
' Each method builds a list of CLS_FieldValues column/value pairs and updates the row identified
' by an Id. The full Update copies nearly every CLS_ComprobanteInfo property and addresses the
' book by name, while the other methods touch one to three columns. UpdateEmail and
' UpdateStatusEnvio address the book by ComprobanteBookId instead of a name, so that property must
' already hold the book's id, which the full Update assigns after its write. Every method passes
' any exception back to the caller.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Returns the comprobante's Id when UpdateinBook reports a positive result, and 0 otherwise:
    ''' Id 57 with result 1 gives 57, and result 0 gives 0. The object passed in is modified, since
    ''' its CFDXML may be trimmed and its ComprobanteBookId is set.
    ''' </summary>
    Public Function Update(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String) As Integer
        Try
            Dim ConfBloq As New eBOOK.DataLayer.CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
            ' The book id is resolved from the name up front so it can be stored on
            ' ComprobanteBookId after the write, while the update itself still addresses the book
            ' by name.
            Dim BookID As Integer = ConfBloq.GetBookId(Book_Name)
            Dim FieldValuesList As New List(Of CLS_FieldValues)
            Dim D As Integer = ComprobanteInfo.CFDXML.IndexOf("<")

            ' Drops any characters before the first '<' so the stored XML starts at its first tag.
            ' For "ab<x/>" D is 2, and Substring(2, 6 - 2) yields "<x/>". D of 0 means the text
            ' already starts with '<', and -1 means there is no '<' at all; both leave CFDXML as
            ' it was. The trimmed text is written back onto the caller's object.
            If D > 0 Then
                ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Substring(D, ComprobanteInfo.CFDXML.Length - D)
            End If
            ' Column names are the string literals, and they do not always match the property
            ' names (FhaPedimento from FechaPedimento, NoControl from NumeroControl, NoDeOrden
            ' from NumeroOrden, ReceptorRFC from ReceptorRfc). Renaming a property must therefore
            ' not change the string. Entries given Numerico or Fecha carry that field type, and
            ' the rest use the constructor's default.
            With ComprobanteInfo
                FieldValuesList.Add(New CLS_FieldValues("CertificateSerialNumber", .CertificateSerialNumber))
                FieldValuesList.Add(New CLS_FieldValues("CFDXML", .CFDXML))
                FieldValuesList.Add(New CLS_FieldValues("DigitalSeal", .DigitalSeal))
                FieldValuesList.Add(New CLS_FieldValues("FolioApprovalNumber", .FolioApprovalNumber, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("FolioNumber", .FolioNumber))
                FieldValuesList.Add(New CLS_FieldValues("FolioApprovalYear", .FolioApprovalYear, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("FolioSeries", .FolioSeries))
                FieldValuesList.Add(New CLS_FieldValues("OriginalString", .OriginalString))
                FieldValuesList.Add(New CLS_FieldValues("Version", .Version))
                FieldValuesList.Add(New CLS_FieldValues("Email", .Email))
                FieldValuesList.Add(New CLS_FieldValues("InvoiceDate", .InvoiceDate, eBOOK.DataLayer.ModEnums.FieldType.Fecha))
                FieldValuesList.Add(New CLS_FieldValues("OperationType", .OperationType, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("SerieId", .SerieId, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("OperationBookId", .OperationBookId, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("OperationId", .OperationId, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("ReceptorRFC", .ReceptorRfc))
                FieldValuesList.Add(New CLS_FieldValues("ReceptorName", .ReceptorName))
                FieldValuesList.Add(New CLS_FieldValues("ReceptorResponse", .ReceptorResponse))
                FieldValuesList.Add(New CLS_FieldValues("SubTotal", .SubTotal, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("Descuento", .Descuento, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("TasaIVA", .TasaIVA, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("IVA", .Iva, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("IvaRetenido", .IvaRetenido, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("IsrRetenido", .IsrRetenido, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("Total", .Total, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("Pedimento", .Pedimento))
                FieldValuesList.Add(New CLS_FieldValues("FhaPedimento", .FechaPedimento))
                FieldValuesList.Add(New CLS_FieldValues("Aduana", .Aduana))
                ' Boolean flags are stored as numeric 1 or 0, not as text. The same applies to
                ' IsPaid, IsProgramado, IsInZalrevik, IsValid, IsCancelledInZalrevik and
                ' EstatusRelacion.
                FieldValuesList.Add(New CLS_FieldValues("IsSent", IIf(.IsSent, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("NoControl", .NumeroControl))
                FieldValuesList.Add(New CLS_FieldValues("NoDeOrden", .NumeroOrden))
                FieldValuesList.Add(New CLS_FieldValues("NoRemision", .NumeroRemision))
                FieldValuesList.Add(New CLS_FieldValues("IsPaid", IIf(.IsPaid, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("IsProgramado", IIf(.IsProgramado, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("UUID", .UUID))
                ' FechaTimbrado is only added when it is later than 1 January 1950. An unset or
                ' earlier date therefore leaves that column out of this update instead of writing
                ' it.
                If .FechaTimbrado > New Date(1950, 1, 1) Then
                    FieldValuesList.Add(New CLS_FieldValues("FechaTimbrado", .FechaTimbrado, eBOOK.DataLayer.ModEnums.FieldType.Fecha))
                End If
                FieldValuesList.Add(New CLS_FieldValues("EmisorClave", .EmisorClave))
                FieldValuesList.Add(New CLS_FieldValues("EmisorRFC", .EmisorRFC))
                FieldValuesList.Add(New CLS_FieldValues("EmisorName", .EmisorName))
                FieldValuesList.Add(New CLS_FieldValues("Moneda", .Moneda))
                FieldValuesList.Add(New CLS_FieldValues("Paridad", .Paridad, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("ClaveCliente", .ClaveCliente))
                FieldValuesList.Add(New CLS_FieldValues("Departamento", .Departamento))
                FieldValuesList.Add(New CLS_FieldValues("IsInZalrevik", IIf(.IsInZalrevik, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("IsValid", IIf(.IsValid, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("IsCancelledInZalrevik", IIf(.IsCancelledInZalrevik, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("PSECFDI", .PSECFDI, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("PDFFile", .PDFFile))
                FieldValuesList.Add(New CLS_FieldValues("EstatusRelacion", IIf(.EstatusRelacion, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("Sucursal", .Sucursal))
                FieldValuesList.Add(New CLS_FieldValues("TotalEnLetras", .TotalEnLetras))
                FieldValuesList.Add(New CLS_FieldValues("CertificadoSAT", .CertificadoSAT))
                FieldValuesList.Add(New CLS_FieldValues("TimbreDigital", .TimbreDigital))
                FieldValuesList.Add(New CLS_FieldValues("LugarExpedicion", .LugarExpedicion))
                FieldValuesList.Add(New CLS_FieldValues("EstadoPagado", .EstadoPagado, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                ' EstatusCancelacion and EsCancelable go through CInt, so they are passed as
                ' Integer values under the numeric field type.
                FieldValuesList.Add(New CLS_FieldValues("EstatusCancelacion", CInt(.EstatusCancelacion), eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("PSECFDICAN", .PSECFDICAN, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("FolioCancelacion", .FolioCancelacion))
                FieldValuesList.Add(New CLS_FieldValues("IDCliente", .IDCliente, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("AgrupacionId", .AgrupacionId, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("OpearationIdRefacturado", .OpearationIdRefacturado, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("EsCancelable", CInt(.EsCancelable), eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("PeriodicidadSAT", .PeriodicidadSAT))
                FieldValuesList.Add(New CLS_FieldValues("Meses", .Meses))
                FieldValuesList.Add(New CLS_FieldValues("Anio", .Anio, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("Exportacion", .Exportacion))
                FieldValuesList.Add(New CLS_FieldValues("FacAtrAdquirente", .FacAtrAdquirente))
                FieldValuesList.Add(New CLS_FieldValues("MotivoSAT", .MotivoSAT))
                FieldValuesList.Add(New CLS_FieldValues("FolioSustitucion", .FolioSustitucion))
            End With
            Dim EstEnv As Integer

            ' Passes Nothing as the third argument and the comprobante's Id as the row key. The
            ' Integer that comes back alone decides the return value below.
            EstEnv = eBOOK.DataLayer.Functions.UpdateinBook(Book_Name, FieldValuesList, Nothing, ComprobanteInfo.Id, ConnectionString)
            ' Assigned after the write whether or not it reported success. This lets UpdateEmail
            ' and UpdateStatusEnvio later address the same book by id through this object.
            ComprobanteInfo.ComprobanteBookId = BookID
            Return CInt(IIf(EstEnv > 0, ComprobanteInfo.Id, 0))
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Writes only the ValInterna column of row Id. The result of UpdateinBook is discarded, so 1
    ''' is returned whenever no exception occurs, whatever the update reported.
    ''' </summary>
    Public Function Update(ByVal Valor As String, ByVal Id As Long, ByVal Book_Name As String) As Integer
        Try
            Dim FieldValuesList As New List(Of CLS_FieldValues)

            FieldValuesList.Add(New CLS_FieldValues("ValInterna", Valor))

            eBOOK.DataLayer.Functions.UpdateinBook(Book_Name, FieldValuesList, Nothing, Id, ConnectionString)
            Return 1
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Has the same shape as the overload above but writes the Listanegra column. It likewise
    ''' returns 1 whenever no exception occurs, regardless of what UpdateinBook reports.
    ''' </summary>
    Public Function UpdateLista(ByVal Valor As String, ByVal Id As Long, ByVal Book_Name As String) As Integer
        Try
            Dim FieldValuesList As New List(Of CLS_FieldValues)

            FieldValuesList.Add(New CLS_FieldValues("Listanegra", Valor))

            eBOOK.DataLayer.Functions.UpdateinBook(Book_Name, FieldValuesList, Nothing, Id, ConnectionString)
            Return 1
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Updates only the Email column and returns UpdateinBook's result unchanged. The book is
    ''' chosen by ComprobanteBookId rather than by name, so on an object whose ComprobanteBookId was
    ''' never set, this call sends whatever value that property holds.
    ''' </summary>
    Public Function UpdateEmail(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim FieldValuesList As New List(Of CLS_FieldValues)
            Dim EstEnv As Integer

            With ComprobanteInfo
                FieldValuesList.Add(New CLS_FieldValues("Email", .Email))
            End With
            EstEnv = eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, FieldValuesList, Nothing, ComprobanteInfo.Id, ConnectionString)

            Return EstEnv
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Writes the IsSent flag together with Email and PDFFile in a single update. Like UpdateEmail,
    ''' it needs ComprobanteBookId and Id already set on the object, and it passes UpdateinBook's
    ''' result straight back to the caller.
    ''' </summary>
    Public Function UpdateStatusEnvio(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim FieldValuesList As New List(Of CLS_FieldValues)
            Dim EstEnv As Integer

            With ComprobanteInfo
                FieldValuesList.Add(New CLS_FieldValues("IsSent", IIf(.IsSent, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("Email", .Email))
                FieldValuesList.Add(New CLS_FieldValues("PDFFile", .PDFFile))
            End With
            EstEnv = eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, FieldValuesList, Nothing, ComprobanteInfo.Id, ConnectionString)

            Return EstEnv
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
