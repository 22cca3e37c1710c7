' Saves invoice records into a book through the shared UpdateinBook routine. Each method builds a
' list of column-name/value pairs, tagging numeric and date values, and passes it along with the
' record Id and this object's connection string. The full Update resolves the book's numeric id
' from its name, trims the stored XML, writes nearly every column, and then stores the book id
' back on the info object. UpdateEmail and UpdateStatusEnvio find the book by that stored
' ComprobanteBookId instead of by name, so they rely on it having been set first, for example by
' an earlier Update on the same object. Every method passes exceptions back to the caller.
Imports System.Data.OleDb
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Tools
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Criteria
Imports LORVAVEX.MINETRA.CoreFoundation.Common


Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject


#Region "Funciones de actualizacion"
    ''' <summary>
    ''' Writes the full set of invoice columns for the record identified by ComprobanteInfo.Id. It
    ''' returns that Id when UpdateinBook reports more than zero affected rows, and 0 otherwise. It
    ''' also changes the caller's object: CFDXML may be trimmed and ComprobanteBookId is
    ''' overwritten.
    ''' </summary>
    Public Function Update(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String) As Integer
        Try
            Dim conf_bloq As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq
            conf_bloq.ConnectionString = Me.ConnectionString
            ' The book id is looked up before anything is written. It is only used afterwards, to
            ' fill ComprobanteBookId for the later UpdateEmail and UpdateStatusEnvio calls.
            Dim bookId As Integer = conf_bloq.GetBookId(Book_Name)
            Dim lista As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
            'Grabar en la base de datos los cambios
            Dim indice As Integer = ComprobanteInfo.CFDXML.IndexOf("<")
            ' Drops any characters in front of the first '<' so the stored XML starts at its first
            ' tag. For example, "xx<a/>" gives indice 2 and Substring(2, 4), which is "<a/>". When
            ' indice is 0, or -1 because there is no '<', the text is left unchanged. A Nothing
            ' CFDXML makes IndexOf throw before anything is written.
            If indice > 0 Then
                ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Substring(indice, ComprobanteInfo.CFDXML.Length - indice)
            End If

            ' The first argument of each pair is the book's column name, and it does not always
            ' match the property name. Examples are FhaPedimento from FechaPedimento, NoControl
            ' from NumeroControl and ReceptorRFC from ReceptorRfc. A column rename has to be made
            ' in these strings, not in the properties.
            With ComprobanteInfo
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CertificateSerialNumber", .CertificateSerialNumber))
                lista.Add(New CLS_FieldValues("CFDXML", .CFDXML))
                lista.Add(New CLS_FieldValues("DigitalSeal", .DigitalSeal))
                ' Numeric columns carry FieldType.Numerico and date columns carry FieldType.Fecha.
                ' Text columns are passed with no type argument.
                lista.Add(New CLS_FieldValues("FolioApprovalNumber", .FolioApprovalNumber, FieldType.Numerico))
                lista.Add(New CLS_FieldValues("FolioNumber", .FolioNumber))
                lista.Add(New CLS_FieldValues("FolioApprovalYear", .FolioApprovalYear, FieldType.Numerico))
                lista.Add(New CLS_FieldValues("FolioSeries", .FolioSeries))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("OriginalString", .OriginalString))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Version", .Version))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Email", .Email))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("InvoiceDate", .InvoiceDate, FieldType.Fecha))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("OperationType", .OperationType, FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("SerieId", .SerieId, FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("OperationBookId", .OperationBookId, FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("OperationId", .OperationId, FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ReceptorRFC", .ReceptorRfc))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ReceptorName", .ReceptorName))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ReceptorResponse", .ReceptorResponse))

                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("SubTotal", .SubTotal, FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Descuento", .Descuento, FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TasaIVA", .TasaIVA, FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IVA", .Iva, FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IvaRetenido", .IvaRetenido, FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IsrRetenido", .IsrRetenido, FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Total", .Total, FieldType.Numerico))


                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Pedimento", .Pedimento))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FhaPedimento", .FechaPedimento))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Aduana", .Aduana))

                ' Boolean flags are stored as 1 or 0 and tagged Numerico. The same pattern is
                ' used for IsPaid, IsProgramado, IsInZalrevik, IsValid, IsCancelledInZalrevik
                ' and EstatusRelacion.
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IsSent", IIf(.IsSent, 1, 0), FieldType.Numerico))

                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NoControl", .NumeroControl))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NoDeOrden", .NumeroOrden))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NoRemision", .NumeroRemision))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IsPaid", IIf(.IsPaid, 1, 0), FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IsProgramado", IIf(.IsProgramado, 1, 0), FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("UUID", .UUID))

                ' A FechaTimbrado at or before the cutoff literal, including an unset DateTime
                ' default, is left out of the list. In that case no FechaTimbrado value is sent
                ' with this update.
                If .FechaTimbrado > #1/1/1950# Then
                    lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaTimbrado", .FechaTimbrado, FieldType.Fecha))
                End If
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("EmisorClave", .EmisorClave))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("EmisorRFC", .EmisorRFC))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("EmisorName", .EmisorName))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Moneda", .Moneda))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Paridad", .Paridad, FieldType.Numerico))

                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveCliente", .ClaveCliente))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Departamento", .Departamento))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IsInZalrevik", IIf(.IsInZalrevik, 1, 0), FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IsValid", IIf(.IsValid, 1, 0), FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelledInZalrevik", IIf(.IsCancelledInZalrevik, 1, 0), FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PSECFDI", .PSECFDI, FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PDFFile", .PDFFile))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusRelacion", IIf(.EstatusRelacion, 1, 0), FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Sucursal", .Sucursal))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalEnLetras", .TotalEnLetras))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CertificadoSAT", .CertificadoSAT))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TimbreDigital", .TimbreDigital))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("LugarExpedicion", .LugarExpedicion))

                ' These status and id values are passed as they are, without the 1/0 conversion
                ' used for the Boolean flags above.
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("EstadoPagado", .EstadoPagado, FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusCancelacion", .EstatusCancelacion, FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PSECFDICAN", .PSECFDICAN, FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioCancelacion", .FolioCancelacion))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IDCliente", .IDCliente, FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("AgrupacionId", .AgrupacionId, FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("OpearationIdRefacturado", .OpearationIdRefacturado, FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("EsCancelable", .EsCancelable, FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PeriodicidadSAT", .PeriodicidadSAT))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Meses", .Meses))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Anio", .Anio, FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Exportacion", .Exportacion))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FacAtrAdquirente", .FacAtrAdquirente))

                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("MotivoSAT", .MotivoSAT))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioSustitucion", .FolioSustitucion))

            End With

            ' Here the book is addressed by its name. UpdateEmail and UpdateStatusEnvio use the
            ' numeric overload instead.
            Dim resultado As Integer = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(Book_Name, lista, Nothing, ComprobanteInfo.Id, Me.ConnectionString)
            ' This assignment runs whether or not any row was affected. A failed lookup or write
            ' throws first, so on those paths it never runs.
            ComprobanteInfo.ComprobanteBookId = bookId
            ' IIf returns Object, which is converted to the Integer return type. A result of 0
            ' therefore means UpdateinBook returned zero or less.
            Return IIf(resultado > 0, ComprobanteInfo.Id, 0)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Writes only the ValInterna column of record Id in the named book. It returns 1 whatever
    ''' UpdateinBook reports, so a caller learns of failure only through an exception.
    ''' </summary>
    Public Function Update(Valor As String, Id As Long, ByVal Book_Name As String) As Integer
        Try
            Dim lista As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
            'Grabar en la base de datos los cambios

            lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ValInterna", Valor))


            ' The result of UpdateinBook is discarded here.
            LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(Book_Name, lista, Nothing, Id, Me.ConnectionString)
            Return 1
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Writes only the Listanegra column of record Id in the named book. It works like the
    ''' ValInterna overload above, returning 1 unless an exception is raised.
    ''' </summary>
    Public Function UpdateLista(Valor As String, Id As Long, ByVal Book_Name As String) As Integer
        Try
            Dim lista As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
            'Grabar en la base de datos los cambios

            lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Listanegra", Valor))


            ' The result is discarded here as well, so the 1 below does not mean a row was
            ' changed.
            LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(Book_Name, lista, Nothing, Id, Me.ConnectionString)
            Return 1
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Rewrites only the Email column of the record. ComprobanteInfo.Id selects the record, and
    ''' ComprobanteInfo.ComprobanteBookId selects the book.
    ''' </summary>
    Public Function UpdateEmail(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim lista As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
            'Grabar en la base de datos los cambios
            With ComprobanteInfo
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Email", .Email))
            End With

            ' Unlike the string-based methods, this one returns UpdateinBook's own result
            ' unchanged. It uses whatever ComprobanteBookId the object holds, which the full
            ' Update sets from the book name.
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, lista, Nothing, ComprobanteInfo.Id, Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Records the sending outcome by writing IsSent, Email and PDFFile together in one call. The
    ''' send flag, the address used and the attached file are saved as one set.
    ''' </summary>
    Public Function UpdateStatusEnvio(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim lista As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
            'Grabar en la base de datos los cambios
            With ComprobanteInfo
                ' IsSent is stored as 1 or 0 in the same way as in the full Update. Here the enum
                ' is written with its full namespace, but it is the same FieldType.Numerico tag.
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IsSent", IIf(.IsSent, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Email", .Email))
                lista.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PDFFile", .PDFFile))
            End With

            ' Returns UpdateinBook's result directly. Like UpdateEmail, it depends on
            ' ComprobanteBookId already holding the right book id.
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, lista, Nothing, ComprobanteInfo.Id, Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region
End Class
