' Saves partial updates to an operation record kept in an eBOOK book. Each method copies chosen
' properties of a CLS_OperacionInfo into a list of field/value pairs and writes only those columns
' to the row given by BookId and Id. Booleans are stored as numeric 1/0 and dates are tagged with
' the Fecha field type. Most methods write through UpdateinBook and return its result. One
' UpdateStatusGenerado overload instead builds a parameterized SQL UPDATE on the caller's
' connection and transaction.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Writes only the UUID column. The return value is the record's Id when the book update
    ''' reports a positive result, and 0 otherwise.
    ''' </summary>
    Public Overridable Function UpdateUUID(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try

            Dim BookId As Integer = OperacionInfo.BookId
            Dim NewList As New List(Of CLS_FieldValues)

            With OperacionInfo
                NewList.Add(New CLS_FieldValues("UUID", .UUID))
            End With

            ' Passes the class ConnectionString explicitly, unlike the status methods further
            ' down, which pass no connection string.
            Dim Response = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookId, NewList, Nothing, OperacionInfo.Id, ConnectionString)
            ' Example: Response 1 with Id 57 returns 57, while Response 0 returns 0. IIf yields an
            ' Object, which is converted to the Integer return type.
            Return IIf(Response > 0, OperacionInfo.Id, 0)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes the full "generated" state in one call: folio, invoice date, the linked comprobante
    ''' book and id, the status flags, UUID and Version. ConnString overrides the class connection
    ''' only when it holds non-whitespace text, so "" or "  " fall back to ConnectionString.
    ''' </summary>
    Public Function UpdateStatusGenerado(ByVal OperacionInfo As CLS_OperacionInfo, Optional ConnString As String = "") As Integer
        Try
            Dim NewList As New List(Of CLS_FieldValues)

            NewList.Add(New CLS_FieldValues("FolioSerie", OperacionInfo.FolioSerie))
            NewList.Add(New CLS_FieldValues("FolioNumber", OperacionInfo.FolioNumber))
            NewList.Add(New CLS_FieldValues("InvoiceDate", OperacionInfo.InvoiceDate, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha))
            NewList.Add(New CLS_FieldValues("ComprobanteBookId", OperacionInfo.CfdBookId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
            NewList.Add(New CLS_FieldValues("ComprobanteId", OperacionInfo.CfdId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
            ' Each flag becomes 1 or 0 and is tagged Numerico, the same pattern used for every Is*
            ' field in this file.
            NewList.Add(New CLS_FieldValues("IsGenerated", IIf(OperacionInfo.IsGenerated, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))

            NewList.Add(New CLS_FieldValues("UUID", OperacionInfo.UUID))
            ' FechaTimbrado is written only when it is later than 1950-01-01. An unset Date
            ' (0001-01-01) leaves the stored stamp date as it was instead of overwriting it.
            If OperacionInfo.FechaTimbrado > New Date(1950, 1, 1) Then
                NewList.Add(New CLS_FieldValues("FechaTimbrado", OperacionInfo.FechaTimbrado, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha))
            End If
            NewList.Add(New CLS_FieldValues("IsProgramado", IIf(OperacionInfo.IsProgramado, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
            NewList.Add(New CLS_FieldValues("IsPaid", IIf(OperacionInfo.IsPaid, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
            NewList.Add(New CLS_FieldValues("IsCancelled", IIf(OperacionInfo.IsCancelled, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
            NewList.Add(New CLS_FieldValues("IsCancelledonSAT", IIf(OperacionInfo.IsCancelledonSAT, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))

            ' Version is added without a field type, like the folio and UUID text fields. Among
            ' the methods here, only this overload writes it.
            NewList.Add(New CLS_FieldValues("Version", OperacionInfo.Version))

            Dim Response = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(OperacionInfo.BookId, NewList, Nothing, OperacionInfo.Id, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, ConnectionString))
            Return Response

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Writes the same fields as the other overload except Version, which is left untouched here,
    ''' on the caller's transaction, so its commit or rollback covers this update.
    ''' </summary>
    Public Function UpdateStatusGenerado(ByVal OperacionInfo As CLS_OperacionInfo, ByVal Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As Integer

        Try
            Dim NewList As New List(Of CLS_FieldValues)

            NewList.Add(New CLS_FieldValues("FolioSerie", OperacionInfo.FolioSerie))
            NewList.Add(New CLS_FieldValues("FolioNumber", OperacionInfo.FolioNumber))
            NewList.Add(New CLS_FieldValues("InvoiceDate", OperacionInfo.InvoiceDate, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha))
            NewList.Add(New CLS_FieldValues("ComprobanteBookId", OperacionInfo.CfdBookId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
            NewList.Add(New CLS_FieldValues("ComprobanteId", OperacionInfo.CfdId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
            NewList.Add(New CLS_FieldValues("IsGenerated", IIf(OperacionInfo.IsGenerated, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))

            NewList.Add(New CLS_FieldValues("UUID", OperacionInfo.UUID))
            If OperacionInfo.FechaTimbrado > New Date(1950, 1, 1) Then
                NewList.Add(New CLS_FieldValues("FechaTimbrado", OperacionInfo.FechaTimbrado, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha))
            End If
            NewList.Add(New CLS_FieldValues("IsProgramado", IIf(OperacionInfo.IsProgramado, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
            NewList.Add(New CLS_FieldValues("IsPaid", IIf(OperacionInfo.IsPaid, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
            NewList.Add(New CLS_FieldValues("IsCancelled", IIf(OperacionInfo.IsCancelled, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
            NewList.Add(New CLS_FieldValues("IsCancelledonSAT", IIf(OperacionInfo.IsCancelledonSAT, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))

            ' The header table name is resolved through CLS_MAESTRA on the class ConnectionString,
            ' not on the transaction's connection, so this lookup runs outside the caller's
            ' transaction.
            Dim HeaderTableName As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(OperacionInfo.BookId)
            ' Builds "update <table> set [FolioSerie] = @p0, [FolioNumber] = @p1, … where NUM_DOC
            ' = @Id". The Select index numbers the placeholders in list order. There are 12 fields
            ' when FechaTimbrado is included and 11 (@p0..@p10) when it is skipped.
            Using Command As New SqlClient.SqlCommand(String.Format("update {0} set {1} where NUM_DOC = @Id", HeaderTableName, String.Join(", ", NewList.Select(Function(Field, Index) String.Format("[{0}] = @p{1}", Field.FieldName, Index)))), Transaction.Connection, Transaction.Transaction)
                ' Parameters.Count before each add is 0, 1, 2…, so the names match the Select
                ' indexes only because the parameters are added in the same list order and before
                ' @Id. Nothing values become DBNull. The FieldType tags are not read on this path,
                ' because AddWithValue infers the type from each value.
                NewList.ForEach(Sub(Field) Command.Parameters.AddWithValue("@p" & Command.Parameters.Count, If(Field.Value, DBNull.Value)))
                ' @Id is added last so it does not shift the @pN numbering used above.
                Command.Parameters.AddWithValue("@Id", OperacionInfo.Id)
                ' Returns the affected row count from ExecuteNonQuery. Commit or rollback is left
                ' to the caller's transaction.
                Return Command.ExecuteNonQuery()
            End Using

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Records local cancellation through IsCancelled and CancelledOn only. The SAT columns are
    ''' left unchanged.
    ''' </summary>
    Public Function UpdateStatusCancelado(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try

            Dim NewList As New List(Of CLS_FieldValues)

            NewList.Add(New CLS_FieldValues("IsCancelled", IIf(OperacionInfo.IsCancelled, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
            NewList.Add(New CLS_FieldValues("CancelledOn", OperacionInfo.CancelledOn, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha))
            Dim Response = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(OperacionInfo.BookId, NewList, Nothing, OperacionInfo.Id)
            Return Response

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Counterpart of UpdateStatusCancelado for the SAT columns only. The local IsCancelled and
    ''' CancelledOn values are not touched.
    ''' </summary>
    Public Function UpdateStatusCanceladoOnSATCFDI(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try

            Dim NewList As New List(Of CLS_FieldValues)

            NewList.Add(New CLS_FieldValues("IsCancelledonSAT", IIf(OperacionInfo.IsCancelledonSAT, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
            NewList.Add(New CLS_FieldValues("CancelledOnSAT", OperacionInfo.CancelledOnSAT, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha))

            Dim Response = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(OperacionInfo.BookId, NewList, Nothing, OperacionInfo.Id)
            Return Response

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes the local and SAT cancellation columns together from the SAT values. After this call,
    ''' IsCancelled mirrors IsCancelledonSAT and CancelledOn mirrors CancelledOnSAT.
    ''' </summary>
    Public Function UpdateStatusCanceladoCFDI(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            ' A missing OperacionInfo or a non-positive Id or BookId stops the method before any
            ' list is built or write is attempted.
            If OperacionInfo Is Nothing OrElse OperacionInfo.Id <= 0 OrElse OperacionInfo.BookId <= 0 Then
                Throw New Exception("No se recibieron los parámetros correctos, no es posible cancelar en la base de datos.")
            End If

            Dim NewList As New List(Of CLS_FieldValues)

            ' Both the local and SAT flags are filled from the SAT flag (and the dates from
            ' CancelledOnSAT), so IsCancelled itself is ignored here.
            NewList.Add(New CLS_FieldValues("IsCancelled", IIf(OperacionInfo.IsCancelledonSAT, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
            NewList.Add(New CLS_FieldValues("CancelledOn", OperacionInfo.CancelledOnSAT, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha))

            NewList.Add(New CLS_FieldValues("IsCancelledonSAT", IIf(OperacionInfo.IsCancelledonSAT, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
            NewList.Add(New CLS_FieldValues("CancelledOnSAT", OperacionInfo.CancelledOnSAT, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha))

            Dim Response = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(OperacionInfo.BookId, NewList, Nothing, OperacionInfo.Id)
            Return Response

        Catch ex As Exception
            ' Any failure, including the parameter check above, surfaces as a plain Exception. Its
            ' message is prefixed with the method name.
            Throw New Exception($"UpdateStatusCanceladoCFDI: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Writes the scheduling and payment state: the IsProgramado and IsPaid flags plus the PaidOn
    ''' date.
    ''' </summary>
    Public Function UpdateStatusPagado(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            Dim NewList As New List(Of CLS_FieldValues)
            NewList.Add(New CLS_FieldValues("IsProgramado", IIf(OperacionInfo.IsProgramado, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
            NewList.Add(New CLS_FieldValues("IsPaid", IIf(OperacionInfo.IsPaid, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
            NewList.Add(New CLS_FieldValues("PaidOn", OperacionInfo.PaidOn, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha))

            Dim Response = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(OperacionInfo.BookId, NewList, Nothing, OperacionInfo.Id)
            Return Response

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' EsCancelacion selects exactly one column to write. False writes cxcFolioPoliza and true
    ''' writes cxcFolioPolizaCanc, so the other folio is never changed by the same call.
    ''' </summary>
    Public Function UpdateFolioPolizaCXC(ByVal OperacionInfo As CLS_OperacionInfo, ByVal EsCancelacion As Boolean) As Integer
        Try
            Dim NewList As New List(Of CLS_FieldValues)

            If Not EsCancelacion Then
                NewList.Add(New CLS_FieldValues("cxcFolioPoliza", OperacionInfo.cxcFolioPoliza))
            Else
                NewList.Add(New CLS_FieldValues("cxcFolioPolizaCanc", OperacionInfo.cxcFolioPolizaCanc))
            End If

            Dim Response = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(OperacionInfo.BookId, NewList, Nothing, OperacionInfo.Id)
            Return Response
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes only the PDFFile value, through the same book update used by the status methods.
    ''' </summary>
    Public Function UpdatePDFFile(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            Dim NewList As New List(Of CLS_FieldValues)
            NewList.Add(New CLS_FieldValues("PDFFile", OperacionInfo.PDFFile))

            Dim Response = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(OperacionInfo.BookId, NewList, Nothing, OperacionInfo.Id)
            Return Response

        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
