' Writes the linked comprobante's ID and book ID onto an existing operation record in its book,
' returning the operation's Id when the update succeeds and 0 otherwise.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    Public Overridable Function UpdateOperacionComprobante(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try

            Dim BookName As String = String.Format("{0}{1}", m_BookNamePrefix, OperacionInfo.TipoComprobante.TipoCfd.ToString)
            BookName = String.Format("{0}{1}{2}", BookName, OperacionInfo.FechaFactura.ToString("yy"), OperacionInfo.FechaFactura.ToString("MM"))

            Dim intResult As Integer

            Dim BookId As Integer = OperacionInfo.BookId
            Dim FieldsValue As New List(Of CLS_FieldValues)
            With OperacionInfo
                ' Both IDs are converted to strings but tagged as Numeric, so the field type, not
                ' the string, sets how each value is written.
                FieldsValue.Add(New CLS_FieldValues("ComprobanteID", CStr(.CfdId), ModEnums.FieldType.Numeric))
                FieldsValue.Add(New CLS_FieldValues("ComprobanteBookID", CStr(.CfdBookId), ModEnums.FieldType.Numeric))
            End With

            intResult = Functions.UpdateinBook(BookId, FieldsValue, Nothing, OperacionInfo.Id, ConnectionString)

            ' For example, a result of 1 for operation Id 42 returns 42, while a result of 0 or
            ' less returns 0.
            Return CInt(IIf(intResult > 0, OperacionInfo.Id, 0))
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
