' These methods save status changes for an operation record: folio and stamping data,
' cancellation, payment, policy folio and PDF path. Each one builds a list of column, value and
' type triples from a CLS_OperacionInfo and passes it to UpdateinBook, with BookId and Id
' selecting the row. One overload of UpdateStatusGenerado writes its own SQL against the header
' table instead, running on a connection and transaction supplied by the caller. Boolean flags are
' stored as numeric 1 or 0.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums

Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Imports LORVAVEX.PROCNASA.DataAccess

Imports CFDLib


Partial Public Class CLS_OperacionDAO
       Inherits CLS_BaseDataObject


       ''' <summary>
       ''' Writes only the UUID column. It returns OperacionInfo.Id when UpdateinBook gives a
       ''' positive result and 0 otherwise, so callers get the record id rather than UpdateinBook's
       ''' raw result.
       ''' </summary>
       Public Overridable Function UpdateUUID(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
           Try
               Dim BookId As Integer = OperacionInfo.BookId
               Dim ListOfValues As New List(Of CLS_FieldValues) From {
                   New CLS_FieldValues("UUID", OperacionInfo.UUID, FieldType.Caracter)
               }
               ' The third UpdateinBook argument is omitted and keeps its default, while the DAO's
               ' own ConnectionString is passed explicitly.
               UpdateUUID = IIf(UpdateinBook(BookId, ListOfValues, , OperacionInfo.Id, ConnectionString) > 0, OperacionInfo.Id, 0)
           Catch ex As Exception
               Throw ex
           End Try
       End Function


       ''' <summary>
       ''' Writes the full generated-invoice state in one UpdateinBook call and returns
       ''' UpdateinBook's result unchanged.
       ''' </summary>
       Public Function UpdateStatusGenerado(ByVal OperacionInfo As CLS_OperacionInfo, Optional ByVal ConnString As String = "") As Integer
           Try
               Dim ListOfValues As New List(Of CLS_FieldValues)
               ListOfValues.Add(New CLS_FieldValues("FolioSerie", OperacionInfo.FolioSerie, FieldType.Caracter))
               ListOfValues.Add(New CLS_FieldValues("FolioNumber", OperacionInfo.FolioNumber, FieldType.Caracter))
               ListOfValues.Add(New CLS_FieldValues("InvoiceDate", OperacionInfo.InvoiceDate, FieldType.Fecha))
               ListOfValues.Add(New CLS_FieldValues("ComprobanteBookId", OperacionInfo.CfdBookId, FieldType.Numerico))
               ListOfValues.Add(New CLS_FieldValues("ComprobanteId", OperacionInfo.CfdId, FieldType.Numerico))
               ListOfValues.Add(New CLS_FieldValues("IsGenerated", IIf(OperacionInfo.IsGenerated, 1, 0), FieldType.Numerico))
               ListOfValues.Add(New CLS_FieldValues("UUID", OperacionInfo.UUID, FieldType.Caracter))
               ' FechaTimbrado is written only when it is later than 1 January 1950. An unset Date
               ' such as 01/01/0001 fails this test and is left out of the list, so the stored
               ' column is not overwritten.
               If OperacionInfo.FechaTimbrado > #01/01/1950# Then
                   ListOfValues.Add(New CLS_FieldValues("FechaTimbrado", OperacionInfo.FechaTimbrado, FieldType.Fecha))
               End If
               ListOfValues.Add(New CLS_FieldValues("IsProgramado", IIf(OperacionInfo.IsProgramado, 1, 0), FieldType.Numerico))
               ListOfValues.Add(New CLS_FieldValues("IsPaid", IIf(OperacionInfo.IsPaid, 1, 0), FieldType.Numerico))
               ListOfValues.Add(New CLS_FieldValues("IsCancelled", IIf(OperacionInfo.IsCancelled, 1, 0), FieldType.Numerico))
               ListOfValues.Add(New CLS_FieldValues("IsCancelledonSAT", IIf(OperacionInfo.IsCancelledonSAT, 1, 0), FieldType.Numerico))
               ListOfValues.Add(New CLS_FieldValues("Version", OperacionInfo.Version, FieldType.Caracter))
               ' A non-blank ConnString overrides the DAO's ConnectionString. For example, an
               ' empty string or "  " falls back to ConnectionString.
               UpdateStatusGenerado = UpdateinBook(OperacionInfo.BookId, ListOfValues, , OperacionInfo.Id, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, ConnectionString))
           Catch ex As Exception
               Throw ex
           End Try
       End Function


       ''' <summary>
       ''' Writes the same fields as the overload above except Version, and runs on the caller's
       ''' transaction, so its commit or rollback covers this update.
       ''' </summary>
       Public Function UpdateStatusGenerado(ByVal OperacionInfo As CLS_OperacionInfo, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer 'Si necesito manda mi transaccion
           Try
               Dim ListOfValues As New List(Of CLS_FieldValues)
               ListOfValues.Add(New CLS_FieldValues("FolioSerie", OperacionInfo.FolioSerie, FieldType.Caracter))
               ListOfValues.Add(New CLS_FieldValues("FolioNumber", OperacionInfo.FolioNumber, FieldType.Caracter))
               ListOfValues.Add(New CLS_FieldValues("InvoiceDate", OperacionInfo.InvoiceDate, FieldType.Fecha))
               ListOfValues.Add(New CLS_FieldValues("ComprobanteBookId", OperacionInfo.CfdBookId, FieldType.Numerico))
               ListOfValues.Add(New CLS_FieldValues("ComprobanteId", OperacionInfo.CfdId, FieldType.Numerico))
               ListOfValues.Add(New CLS_FieldValues("IsGenerated", IIf(OperacionInfo.IsGenerated, 1, 0), FieldType.Numerico))
               ListOfValues.Add(New CLS_FieldValues("UUID", OperacionInfo.UUID, FieldType.Caracter))
               If OperacionInfo.FechaTimbrado > #01/01/1950# Then
                   ListOfValues.Add(New CLS_FieldValues("FechaTimbrado", OperacionInfo.FechaTimbrado, FieldType.Fecha))
               End If
               ListOfValues.Add(New CLS_FieldValues("IsProgramado", IIf(OperacionInfo.IsProgramado, 1, 0), FieldType.Numerico))
               ListOfValues.Add(New CLS_FieldValues("IsPaid", IIf(OperacionInfo.IsPaid, 1, 0), FieldType.Numerico))
               ListOfValues.Add(New CLS_FieldValues("IsCancelled", IIf(OperacionInfo.IsCancelled, 1, 0), FieldType.Numerico))
               ListOfValues.Add(New CLS_FieldValues("IsCancelledonSAT", IIf(OperacionInfo.IsCancelledonSAT, 1, 0), FieldType.Numerico))
               ' The header table name is looked up through a new CLS_MAESTRA on the DAO's
               ' ConnectionString, so this lookup runs outside the caller's transaction.
               Dim HeaderTableName As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(OperacionInfo.BookId)
               ' The SET clause pairs each bracketed column with a parameter numbered by its
               ' position in ListOfValues, and NUM_DOC matches the row to OperacionInfo.Id. For
               ' example, FolioSerie becomes [FolioSerie] = @p0 and UUID becomes @p6. When
               ' FechaTimbrado is skipped, IsProgramado takes @p7 instead of @p8.
               Using Command As New SqlClient.SqlCommand(String.Format("update {0} set {1} where NUM_DOC = @Id", HeaderTableName, String.Join(", ", ListOfValues.Select(Function(Field, Index) String.Format("[{0}] = @p{1}", Field.FieldName, Index)))), Transaction.Connection, Transaction.Transaction)
                   ' Each name is built from Parameters.Count at the moment of adding, so it
                   ' matches the Select index only because fields are added in list order and
                   ' before @Id. Nothing values become DBNull because SqlClient does not send a
                   ' parameter whose value is Nothing.
                   ListOfValues.ForEach(Sub(Field) Command.Parameters.AddWithValue("@p" & Command.Parameters.Count, If(Field.Value, DBNull.Value)))
                   ' @Id is added last so that it does not shift the @pN numbering used in the SET
                   ' clause.
                   Command.Parameters.AddWithValue("@Id", OperacionInfo.Id)
                   ' Returns the row count from ExecuteNonQuery, whereas the other overload
                   ' returns UpdateinBook's result.
                   UpdateStatusGenerado = Command.ExecuteNonQuery()
               End Using
           Catch ex As Exception
               Throw ex
           End Try
       End Function

       ''' <summary>
       ''' Writes IsCancelled, and also CancelledOn when the record is cancelled. No connection
       ''' string is passed, so UpdateinBook uses its own default.
       ''' </summary>
       Public Function UpdateStatusCancelado(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
           Try
               Dim ListOfValues As New List(Of CLS_FieldValues)
               'Actualizar campos
               ListOfValues.Add(New CLS_FieldValues("IsCancelled", IIf(OperacionInfo.IsCancelled, 1, 0), FieldType.Numerico))
               ' Comparing with Nothing compares against the default Date, 01/01/0001, so a date
               ' at that minimum is not written. A value that CDate cannot convert throws, and the
               ' exception reaches the Catch.
               If OperacionInfo.IsCancelled AndAlso CDate(OperacionInfo.CancelledOn) <> Nothing Then ListOfValues.Add(New CLS_FieldValues("CancelledOn", OperacionInfo.CancelledOn, FieldType.Fecha))
               UpdateStatusCancelado = UpdateinBook(OperacionInfo.BookId, ListOfValues, , OperacionInfo.Id)
           Catch ex As Exception
               Throw ex
           End Try
       End Function

       ''' <summary>
       ''' Writes only the SAT cancellation flag and its date, leaving IsCancelled untouched.
       ''' </summary>
       Public Function UpdateStatusCanceladoOnSATCFDI(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
           Try
               Dim ListOfValues As New List(Of CLS_FieldValues)
               'Actualizar campos
               ListOfValues.Add(New CLS_FieldValues("IsCancelledonSAT", IIf(OperacionInfo.IsCancelledonSAT, 1, 0), FieldType.Numerico))
               ' The blank check comes before CDate because CDate throws on an empty or whitespace
               ' string. With that check, a flagged record without a date still updates the flag.
               If OperacionInfo.IsCancelledonSAT AndAlso Not String.IsNullOrWhiteSpace(OperacionInfo.CancelledOnSAT) AndAlso CDate(OperacionInfo.CancelledOnSAT) <> Nothing Then ListOfValues.Add(New CLS_FieldValues("CancelledOnSAT", OperacionInfo.CancelledOnSAT, FieldType.Fecha))
               UpdateStatusCanceladoOnSATCFDI = UpdateinBook(OperacionInfo.BookId, ListOfValues, , OperacionInfo.Id)
           Catch ex As Exception
               Throw ex
           End Try
       End Function

       ''' <summary>
       ''' Applies both cancellation states, local and SAT, in a single UpdateinBook call so that
       ''' both columns change together.
       ''' </summary>
       Public Function UpdateStatusCanceladoCFDI(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
           Try
               ' This guard runs before any field is built. Its exception is also caught below, so
               ' it reaches the caller with the method-name prefix added.
               If OperacionInfo Is Nothing OrElse OperacionInfo.Id <= 0 OrElse OperacionInfo.BookId <= 0 Then Throw New Exception("No se recibieron los parámetros correctos, no es posible cancelar en la base de datos.")
               Dim ListOfValues As New List(Of CLS_FieldValues)
               'Actualizar campos
               ListOfValues.Add(New CLS_FieldValues("IsCancelled", IIf(OperacionInfo.IsCancelled, 1, 0), FieldType.Numerico))
               ' Same date rule as UpdateStatusCancelado: CancelledOn is written only when the
               ' record is cancelled and the converted date is not the default Date.
               If OperacionInfo.IsCancelled AndAlso CDate(OperacionInfo.CancelledOn) <> Nothing Then ListOfValues.Add(New CLS_FieldValues("CancelledOn", OperacionInfo.CancelledOn, FieldType.Fecha))
               'Actualizar campos
               ListOfValues.Add(New CLS_FieldValues("IsCancelledonSAT", IIf(OperacionInfo.IsCancelledonSAT, 1, 0), FieldType.Numerico))
               ' Same blank-then-convert order as UpdateStatusCanceladoOnSATCFDI, so an empty
               ' CancelledOnSAT leaves the stored date alone.
               If OperacionInfo.IsCancelledonSAT AndAlso Not String.IsNullOrWhiteSpace(OperacionInfo.CancelledOnSAT) AndAlso CDate(OperacionInfo.CancelledOnSAT) <> Nothing Then ListOfValues.Add(New CLS_FieldValues("CancelledOnSAT", OperacionInfo.CancelledOnSAT, FieldType.Fecha))
               UpdateStatusCanceladoCFDI = UpdateinBook(OperacionInfo.BookId, ListOfValues, , OperacionInfo.Id)
           Catch ex As Exception
               ' The new exception carries only the prefixed message text, for example
               ' "UpdateStatusCanceladoCFDI: No se recibieron…".
               Throw New Exception($"UpdateStatusCanceladoCFDI: {ex.Message}")
           End Try
       End Function

       ''' <summary>
       ''' Unlike the cancellation dates, PaidOn is always written, whatever IsPaid holds.
       ''' </summary>
       Public Function UpdateStatusPagado(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
           Try
               Dim ListOfValues As New List(Of CLS_FieldValues)
               'Actualizar campos
               ListOfValues.Add(New CLS_FieldValues("IsProgramado", IIf(OperacionInfo.IsProgramado, 1, 0), FieldType.Numerico))
               ListOfValues.Add(New CLS_FieldValues("IsPaid", IIf(OperacionInfo.IsPaid, 1, 0), FieldType.Numerico))
               ListOfValues.Add(New CLS_FieldValues("PaidOn", OperacionInfo.PaidOn, FieldType.Fecha))
               UpdateStatusPagado = UpdateinBook(OperacionInfo.BookId, ListOfValues, , OperacionInfo.Id)
           Catch ex As Exception
               Throw ex
           End Try
       End Function

       ''' <summary>
       ''' Writes exactly one policy-folio column, chosen by EsCancelacion.
       ''' </summary>
       Public Function UpdateFolioPolizaCXC(ByVal OperacionInfo As CLS_OperacionInfo, EsCancelacion As Boolean) As Integer
           Try
               Dim ListOfValues As New List(Of CLS_FieldValues)
               'Actualizar campos
               If EsCancelacion = 0 Then
                   ListOfValues.Add(New CLS_FieldValues("cxcFolioPoliza", OperacionInfo.cxcFolioPoliza, FieldType.Caracter))
               Else
                   ListOfValues.Add(New CLS_FieldValues("cxcFolioPolizaCanc", OperacionInfo.cxcFolioPolizaCanc, FieldType.Caracter))
               End If

               ' Only the chosen column is in the list, so the other folio column keeps its stored
               ' value.
               UpdateFolioPolizaCXC = UpdateinBook(OperacionInfo.BookId, ListOfValues, , OperacionInfo.Id)
           Catch ex As Exception
               Throw ex
           End Try
       End Function

       ''' <summary>
       ''' Writes only PDFFile, storing the text as given, and returns UpdateinBook's result
       ''' unchanged.
       ''' </summary>
       Public Function UpdatePDFFile(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
           Try
               Dim ListOfValues As New List(Of CLS_FieldValues)
               'Actualizar campos
               ListOfValues.Add(New CLS_FieldValues("PDFFile", OperacionInfo.PDFFile, FieldType.Caracter))

               UpdatePDFFile = UpdateinBook(OperacionInfo.BookId, ListOfValues, , OperacionInfo.Id)
           Catch ex As Exception
               Throw ex
           End Try
       End Function

   End Class
