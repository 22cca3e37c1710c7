' Writes payment-receipt complement data to eBOOK books by turning entity objects into lists of
' field-name/value pairs and passing each list to the eBOOK InsertinBook or UpdateinBook function.
' Each method targets one book through the class's m_BookName2 to m_BookName6 fields and uses the
' inherited ConnectionString. Updates pass the record id as a separate argument, and some also
' send it as a NUM_DOC key field. Inserts of tax data send the caller's OperacionId as a key
' field. No method handles errors itself: each catch rethrows to the caller.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace DataLayer.Complementos

    Partial Public Class CLS_RecepcionPagosDAO
        Inherits CLS_BaseDataObject

#Region " Default Book Names "
#End Region

#Region " Default Methods "

        ''' <summary>
        ''' Rewrites every column of a related-document row in book 3, including the balance, paid
        ''' and tip amounts. The row is found by Doc.Id. The result is whatever UpdateinBook
        ''' returns, with no post-processing.
        ''' </summary>
        Public Function Update3(ByVal Doc As CLS_DoctoRelacionado) As Integer
            Try
                Dim _Entity As New List(Of Common.DataLayer.CLS_FieldValues)
                With Doc
                    ' The row id is also sent as NUM_DOC and flagged as a number key field, so the
                    ' id appears both in the field list and as the explicit id argument below.
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.NumberKeyField))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("IdDocumento", .IdDocumento))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("Serie", .Serie))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("Folio", .Folio))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("MonedaDR", .MonedaDR))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("TipoCambioDR", .TipoCambioDR))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("MetodoDePagoDR", .MetodoDePagoDR))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("NumParcialidad", .NumParcialidad))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("ImpSaldoAnt", .ImpSaldoAnt))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("ImpPagado", .ImpPagado))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("ImpSaldoInsoluto", .ImpSaldoInsoluto))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("PropinaAnt", .PropinaAnt))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("PropinaPagada", .PropinaPagada))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("PropinaInsoluto", .PropinaInsoluto))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("GranTotal", .GranTotal))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("ObjetoImpDR", .ObjetoImpDR))
                End With
                ' The id argument is taken from the same Doc.Id that fills NUM_DOC, so the key
                ' field and the target row always agree.
                Return eBOOK.DataLayer.Functions.UpdateinBook(m_BookName3, _Entity, Nothing, Doc.Id, ConnectionString)
            Catch ex As Exception
                ' Nothing is caught here, so any failure from building the field list or from
                ' UpdateinBook reaches the caller as an exception rather than as a return value.
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Inserts a tax-totals row into book 4. It carries only the two totals and OperacionId,
        ''' with OperacionId flagged as a number key field. There is no NUM_DOC, because the row
        ''' does not exist yet.
        ''' </summary>
        Public Function Insert4(ByVal Impuestos As CLS_Impuestos) As Integer
            Try
                Dim _Entity As New List(Of Common.DataLayer.CLS_FieldValues)
                With Impuestos
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("TotalImpuestosRetenidos", .TotalImpuestosRetenidos))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("TotalImpuestosTrasladados", .TotalImpuestosTrasladados))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.NumberKeyField))
                End With
                ' Returns InsertinBook's result unchanged. How a caller reads that integer depends
                ' on InsertinBook.
                Return eBOOK.DataLayer.Functions.InsertinBook(m_BookName4, _Entity, Nothing, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Updates only the retained and transferred totals of the book 4 row identified by
        ''' Impuestos.Id. OperacionId is not resent, so the row's link to its operation is left as
        ''' it was inserted.
        ''' </summary>
        Public Function Update4(ByVal Impuestos As CLS_Impuestos) As Integer
            Try
                Dim _Entity As New List(Of Common.DataLayer.CLS_FieldValues)
                With Impuestos
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.NumberKeyField))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("TotalImpuestosRetenidos", .TotalImpuestosRetenidos))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("TotalImpuestosTrasladados", .TotalImpuestosTrasladados))
                End With
                Return eBOOK.DataLayer.Functions.UpdateinBook(m_BookName4, _Entity, Nothing, Impuestos.Id, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Inserts a withholding row into book 5. Impuesto and Importe are passed as they are. Base
        ''' and TasaOCuota are converted with ToString and flagged as number key fields, and
        ''' TipoFactor is converted with ToString without a flag.
        ''' </summary>
        Public Function Insert5(ByVal Retencion As CLS_Retencion) As Integer
            Try
                Dim _Entity As New List(Of Common.DataLayer.CLS_FieldValues)
                With Retencion
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("Impuesto", .Impuesto))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("Importe", .Importe))
                    ' OperacionId ties the withholding to its operation. Update5 does not send it,
                    ' so it is set only on insert.
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.NumberKeyField))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("Base", .Base.ToString, eBOOK.DataLayer.ModEnums.FieldType.NumberKeyField))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("TipoFactor", .TipoFactor.ToString))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("TasaOCuota", .TasaOCuota.ToString, eBOOK.DataLayer.ModEnums.FieldType.NumberKeyField))

                End With
                Return eBOOK.DataLayer.Functions.InsertinBook(m_BookName5, _Entity, Nothing, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Mirrors Insert5's field handling, including the ToString conversions and key-field flags
        ''' for Base and TasaOCuota. It adds NUM_DOC from Retencion.Id and leaves out OperacionId,
        ''' so only the tax values of the existing row change.
        ''' </summary>
        Public Function Update5(ByVal Retencion As CLS_Retencion) As Integer
            Try
                Dim _Entity As New List(Of Common.DataLayer.CLS_FieldValues)
                With Retencion
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.NumberKeyField))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("Impuesto", .Impuesto))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("Importe", .Importe))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("Base", .Base.ToString, eBOOK.DataLayer.ModEnums.FieldType.NumberKeyField))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("TipoFactor", .TipoFactor.ToString))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("TasaOCuota", .TasaOCuota.ToString, eBOOK.DataLayer.ModEnums.FieldType.NumberKeyField))

                End With
                Return eBOOK.DataLayer.Functions.UpdateinBook(m_BookName5, _Entity, Nothing, Retencion.Id, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Inserts a transferred-tax row into book 6. Unlike Insert5, TipoFactor and TasaOCuota are
        ''' passed unconverted, and only Base goes through ToString with a number key flag. A
        ''' maintainer aligning these two methods should check how the book stores each column
        ''' first.
        ''' </summary>
        Public Function Insert6(ByVal Traslado As CLS_Traslado) As Integer
            Try
                Dim _Entity As New List(Of Common.DataLayer.CLS_FieldValues)
                With Traslado
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("Impuesto", .Impuesto))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("TipoFactor", .TipoFactor))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("TasaOCuota", .TasaOCuota))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("Importe", .Importe))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.NumberKeyField))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("Base", .Base.ToString, eBOOK.DataLayer.ModEnums.FieldType.NumberKeyField))

                End With
                Return eBOOK.DataLayer.Functions.InsertinBook(m_BookName6, _Entity, Nothing, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Same field set as Insert6 minus OperacionId, plus NUM_DOC from Traslado.Id. The update
        ''' therefore never moves a transfer to another operation.
        ''' </summary>
        Public Function Update6(ByVal Traslado As CLS_Traslado) As Integer
            Try
                Dim _Entity As New List(Of Common.DataLayer.CLS_FieldValues)
                With Traslado
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.NumberKeyField))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("Impuesto", .Impuesto))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("TipoFactor", .TipoFactor))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("TasaOCuota", .TasaOCuota))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("Importe", .Importe))
                    _Entity.Add(New Common.DataLayer.CLS_FieldValues("Base", .Base.ToString, eBOOK.DataLayer.ModEnums.FieldType.NumberKeyField))

                End With
                Return eBOOK.DataLayer.Functions.UpdateinBook(m_BookName6, _Entity, Nothing, Traslado.Id, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Overwrites the exchange-rate, bank-account, certificate, chain and seal fields of the
        ''' payment row PagoId in book 2. The Pago object supplies values only: its own id, if any,
        ''' is not used, and no NUM_DOC key is sent.
        ''' </summary>
        Public Function UpdatePago(ByVal PagoId As Integer, ByVal Pago As CLS_Pago) As Integer
            Try
                Dim _Entity As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With Pago
                    _Entity.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoCambioP", .TipoCambioP))
                    _Entity.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumOperacion", .NumOperacion))
                    _Entity.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RfcEmisorCtaOrd", .RfcEmisorCtaOrd))
                    _Entity.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NomBancoOrdExt", .NomBancoOrdExt))
                    _Entity.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CtaOrdenante", .CtaOrdenante))
                    _Entity.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RfcEmisorCtaBen", .RfcEmisorCtaBen))
                    _Entity.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CtaBeneficiario", .CtaBeneficiario))
                    _Entity.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoCadPago", .TipoCadPago))
                    _Entity.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CertPago", .CertPago))
                    _Entity.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CadPago", .CadPago))
                    _Entity.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SelloPago", .SelloPago))
                End With
                ' IIf returns Object, so CInt converts it back. The method reports the payment id
                ' instead of UpdateinBook's count. For example, with PagoId 57, a result of 1
                ' returns 57, while a result of 0 or a negative value returns 0. Callers can
                ' therefore test the return for zero to detect that nothing was updated.
                Return CInt(IIf((CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookName2, _Entity, Nothing, PagoId, ConnectionString) > 0), PagoId, 0))
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Partial update of a related-document row in book 3. Only TipoCambioDR and NumParcialidad
        ''' are written, so the amounts and identifiers set by Update3 stay untouched. The row is
        ''' chosen by the DocId argument, not by Doc.Id.
        ''' </summary>
        Public Function UpdateParcialidadDoc(ByVal DocId As Integer, ByVal Doc As CLS_DoctoRelacionado) As Integer
            Try
                Dim _Entity As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With Doc
                    _Entity.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoCambioDR", .TipoCambioDR))
                    _Entity.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumParcialidad", .NumParcialidad))
                End With
                ' Unlike UpdatePago, the raw UpdateinBook result is returned, so negative values
                ' reach the caller as they are.
                Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookName3, _Entity, Nothing, DocId, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Sets only the CuentaPago column of payment row PagoId in book 2. CuentaPago is written
        ''' as given, including Nothing or an empty string.
        ''' </summary>
        Public Function UpdatePagoCuenta(ByVal PagoId As Integer, CuentaPago As String) As Integer
            Try
                Dim _Entity As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                _Entity.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CuentaPago", CuentaPago))
                Dim _out = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookName2, _Entity, Nothing, PagoId, ConnectionString)
                ' Clamps the update result to zero or above and returns the count itself rather
                ' than the id. For example, 1 stays 1, while 0 or -1 both become 0.
                Return CInt(IIf((_out > 0), _out, 0))
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Marks payment row PagoId as generated by setting IsGenerated to 1. It also records which
        ''' voucher was produced (ComprobanteId) and in which book (ComprobanteBookId), and stores
        ''' OperacionId as a number key field. Calling it again overwrites these links with the new
        ''' values.
        ''' </summary>
        Public Function UpdatePagoGen(ByVal PagoId As Integer, ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer, ByVal OperacionId As Integer) As Integer
            Try
                Dim _Entity As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                _Entity.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OperacionId", OperacionId, eBOOK.DataLayer.ModEnums.FieldType.NumberKeyField))
                _Entity.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsGenerated", 1))
                _Entity.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ComprobanteId", ComprobanteId))
                _Entity.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ComprobanteBookId", ComprobanteBookId))

                ' Uses the same book 2 as UpdatePago and UpdatePagoCuenta, so all three methods
                ' change different columns of one payment row.
                Dim _out = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookName2, _Entity, Nothing, PagoId, ConnectionString)
                ' Same clamping as UpdatePagoCuenta: a positive count is returned as is, and
                ' anything else becomes 0.
                Return CInt(IIf((_out > 0), _out, 0))
            Catch ex As Exception
                Throw ex
            End Try
        End Function


#End Region

    End Class

End Namespace
