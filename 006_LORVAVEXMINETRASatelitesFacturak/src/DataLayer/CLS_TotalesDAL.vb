' Saves and reads payment-totals records for the book "eFact_TotalesPago" through a generic book
' layer. The constructor takes the connection string from CONFIG and asks CLS_MAESTRA for the
' book's table names. Insert and Update flatten a CLS_TotalesPagoInfo into field/value pairs and
' pass them to Functions. The read methods query the header table with plain SQL and map each row
' back through the private GetEntityObject(DataRow). Every method rethrows failures as a new
' Exception whose message gets a method label, so callers see only the message text.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace DataLayer
    Public Class CLS_TotalesDAL
        ''' <summary>
        ''' Created only when CONFIG supplies a non-blank connection string, otherwise it stays
        ''' Nothing.
        ''' </summary>
        Dim MaestraDal As CLS_MAESTRA
        ''' <summary>
        ''' The same name is the key for the table-name lookup and for InsertinBook/UpdateinBook, so
        ''' both paths refer to one book.
        ''' </summary>
        Public Const BookName As String = "eFact_TotalesPago"
        ''' <summary>
        ''' Every SELECT uses this name. Being ReadOnly, it can only be set in the constructor, so
        ''' it will not change if a caller assigns ConnectionString later.
        ''' </summary>
        ReadOnly HeaderTableName As String
        ReadOnly DetailTableName As String
        Public Property ConnectionString As String
        Sub New()
            ' A new instance has no value in the auto-property yet, so this check passes at
            ' construction, and the real decision is the CONFIG test below.
            If Me.ConnectionString Is Nothing OrElse String.IsNullOrWhiteSpace(Me.ConnectionString) Then
                ' With a blank CONFIG string, ConnectionString, MaestraDal and both table names
                ' all stay Nothing.
                If Not String.IsNullOrWhiteSpace(CONFIG.SystemConnectionString) Then
                    Me.ConnectionString = CONFIG.SystemConnectionString
                    ' The table-name lookups run against the same connection the data methods will
                    ' use.
                    Me.MaestraDal = New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
                    Me.HeaderTableName = Me.MaestraDal.GetHeaderTableName(BookName)
                    Me.DetailTableName = Me.MaestraDal.GetDetailTableName(BookName)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns whatever InsertinBook returns for the new record. A null argument is thrown
        ''' inside the Try, so it reaches the caller as "Insert: No recibí...".
        ''' </summary>
        Public Function Insert(ByVal TotalesInfo As CLS_TotalesPagoInfo) As Integer
            Try
                If TotalesInfo IsNot Nothing Then

                    ' The names here must match the columns GetEntityObject reads back. NUM_DOC is
                    ' not sent, so the book layer sets the record number. Every value travels as
                    ' text tagged FIELD_LONG, including the decimal totals. Decimal.ToString
                    ' follows the current culture, so 1234.5 becomes "1234,5" under a
                    ' comma-decimal culture.
                    Dim Header As New List(Of CLS_FieldValues) From
                    {
                        New CLS_FieldValues("OperacionId", TotalesInfo.OperacionId.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("BookId", TotalesInfo.BookId.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalRetencionesIVA", TotalesInfo.TotalRetencionesIVA.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalRetencionesISR", TotalesInfo.TotalRetencionesISR.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalRetencionesIEPS", TotalesInfo.TotalRetencionesIEPS.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalTrasladosBaseIVA16", TotalesInfo.TotalTrasladosBaseIVA16.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalTrasladosBaseIVA8", TotalesInfo.TotalTrasladosBaseIVA8.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalTrasladosBaseIVA0", TotalesInfo.TotalTrasladosBaseIVA0.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalTrasladosBaseIVAExento", TotalesInfo.TotalTrasladosBaseIVAExento.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalTrasladosImpuestoIVA16", TotalesInfo.TotalTrasladosImpuestoIVA16.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalTrasladosImpuestoIVA8", TotalesInfo.TotalTrasladosImpuestoIVA8.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalTrasladosImpuestoIVA0", TotalesInfo.TotalTrasladosImpuestoIVA0.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("MontoTotalPagos", TotalesInfo.MontoTotalPagos.ToString, ModEnums.FieldType.FIELD_LONG)
                     }

                    ' Detail rows are Nothing because a totals record has only a header row.
                    Return Functions.InsertinBook(BookName, Header, Nothing, Me.ConnectionString)
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                ' Only the message is kept. The original exception type and stack trace are not
                ' attached.
                Throw New Exception($"Insert: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Sends the same field list as Insert and picks the row by TotalesInfo.Id. Id is filled
        ''' from NUM_DOC only by the read methods, so an instance built by hand needs Id set before
        ''' calling this.
        ''' </summary>
        Public Function Update(ByVal TotalesInfo As CLS_TotalesPagoInfo) As Integer
            Try
                If TotalesInfo IsNot Nothing Then

                    Dim Header As New List(Of CLS_FieldValues) From
                    {
                        New CLS_FieldValues("OperacionId", TotalesInfo.OperacionId.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("BookId", TotalesInfo.BookId.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalRetencionesIVA", TotalesInfo.TotalRetencionesIVA.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalRetencionesISR", TotalesInfo.TotalRetencionesISR.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalRetencionesIEPS", TotalesInfo.TotalRetencionesIEPS.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalTrasladosBaseIVA16", TotalesInfo.TotalTrasladosBaseIVA16.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalTrasladosBaseIVA8", TotalesInfo.TotalTrasladosBaseIVA8.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalTrasladosBaseIVA0", TotalesInfo.TotalTrasladosBaseIVA0.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalTrasladosBaseIVAExento", TotalesInfo.TotalTrasladosBaseIVAExento.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalTrasladosImpuestoIVA16", TotalesInfo.TotalTrasladosImpuestoIVA16.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalTrasladosImpuestoIVA8", TotalesInfo.TotalTrasladosImpuestoIVA8.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("TotalTrasladosImpuestoIVA0", TotalesInfo.TotalTrasladosImpuestoIVA0.ToString, ModEnums.FieldType.FIELD_LONG),
                        New CLS_FieldValues("MontoTotalPagos", TotalesInfo.MontoTotalPagos.ToString, ModEnums.FieldType.FIELD_LONG)
                     }

                    ' TotalesInfo.Id is the only key passed. OperacionId is written as data, not
                    ' used for matching.
                    Return Functions.UpdateinBook(BookName, Header, Nothing, TotalesInfo.Id, Me.ConnectionString)
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Throw New Exception($"Update: {ex.Message}")
            End Try
        End Function


        ''' <summary>
        ''' Any column that is DBNull is skipped, and that property keeps the default of a new
        ''' CLS_TotalesPagoInfo. A missing column makes Row.Item throw, and that error surfaces with
        ''' a "GetEntityObject:" prefix.
        ''' </summary>
        Private Function GetEntityObject(ByVal Row As DataRow) As CLS_TotalesPagoInfo
            Try
                Dim ret As New CLS_TotalesPagoInfo()
                ' The three id columns go through Convert.ToInt32. A stored value above
                ' Int32.MaxValue, such as 3000000000, throws OverflowException.
                If Not IsDBNull(Row.Item("NUM_DOC")) Then ret.Id = Convert.ToInt32(Row.Item("NUM_DOC"))
                If Not IsDBNull(Row.Item("OperacionId")) Then ret.OperacionId = Convert.ToInt32(Row.Item("OperacionId"))
                If Not IsDBNull(Row.Item("BookId")) Then ret.BookId = Convert.ToInt32(Row.Item("BookId"))


                ' The money columns are read as Decimal, whatever type they were sent as on
                ' insert.
                If Not IsDBNull(Row.Item("TotalRetencionesIVA")) Then ret.TotalRetencionesIVA = Convert.ToDecimal(Row.Item("TotalRetencionesIVA"))
                If Not IsDBNull(Row.Item("TotalRetencionesISR")) Then ret.TotalRetencionesISR = Convert.ToDecimal(Row.Item("TotalRetencionesISR"))
                If Not IsDBNull(Row.Item("TotalRetencionesIEPS")) Then ret.TotalRetencionesIEPS = Convert.ToDecimal(Row.Item("TotalRetencionesIEPS"))
                If Not IsDBNull(Row.Item("TotalTrasladosBaseIVA16")) Then ret.TotalTrasladosBaseIVA16 = Convert.ToDecimal(Row.Item("TotalTrasladosBaseIVA16"))
                If Not IsDBNull(Row.Item("TotalTrasladosBaseIVA8")) Then ret.TotalTrasladosBaseIVA8 = Convert.ToDecimal(Row.Item("TotalTrasladosBaseIVA8"))
                If Not IsDBNull(Row.Item("TotalTrasladosBaseIVA0")) Then ret.TotalTrasladosBaseIVA0 = Convert.ToDecimal(Row.Item("TotalTrasladosBaseIVA0"))
                If Not IsDBNull(Row.Item("TotalTrasladosBaseIVAExento")) Then ret.TotalTrasladosBaseIVAExento = Convert.ToDecimal(Row.Item("TotalTrasladosBaseIVAExento"))
                If Not IsDBNull(Row.Item("TotalTrasladosImpuestoIVA16")) Then ret.TotalTrasladosImpuestoIVA16 = Convert.ToDecimal(Row.Item("TotalTrasladosImpuestoIVA16"))
                If Not IsDBNull(Row.Item("TotalTrasladosImpuestoIVA8")) Then ret.TotalTrasladosImpuestoIVA8 = Convert.ToDecimal(Row.Item("TotalTrasladosImpuestoIVA8"))
                If Not IsDBNull(Row.Item("TotalTrasladosImpuestoIVA0")) Then ret.TotalTrasladosImpuestoIVA0 = Convert.ToDecimal(Row.Item("TotalTrasladosImpuestoIVA0"))
                If Not IsDBNull(Row.Item("MontoTotalPagos")) Then ret.MontoTotalPagos = Convert.ToDecimal(Row.Item("MontoTotalPagos"))

                Return ret
            Catch ex As Exception
                Throw New Exception($"GetEntityObject: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' The Long Id is built straight into the SQL text. The NUM_DOC &gt; 0 filter means an Id
        ''' of 0 or -5 always returns Nothing, as does an Id with no matching row.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Long) As CLS_TotalesPagoInfo
            Try
                Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable($"SELECT TOP 1 * FROM {Me.HeaderTableName} WHERE NUM_DOC = {Id} AND NUM_DOC > 0;", Me.ConnectionString)
                If dt Is Nothing OrElse dt.Rows.Count <= 0 Then
                    Return Nothing
                End If
                ' Only the first row is mapped. NUM_DOC is the record number, so at most one row
                ' is expected.
                Return GetEntityObject(dt.Rows.Item(0))
            Catch ex As Exception
                Throw New Exception($"GetEntityObject: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Errors from this method are labelled "GetEntityObject", not with its own name.
        ''' </summary>
        Public Function GetEntityObjectByOperationId(ByVal OperationId As Long) As CLS_TotalesPagoInfo
            Try
                ' The {"OperacionId"} hole just inserts the literal column name. TOP 1 has no
                ' ORDER BY, so if several rows share an OperacionId, the query does not fix which
                ' one comes back.
                Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable($"SELECT TOP 1 * FROM {Me.HeaderTableName} WHERE {"OperacionId"} = {OperationId} AND NUM_DOC > 0;", Me.ConnectionString)
                If dt Is Nothing OrElse dt.Rows.Count <= 0 Then
                    Return Nothing
                End If
                Return GetEntityObject(dt.Rows.Item(0))
            Catch ex As Exception
                Throw New Exception($"GetEntityObject: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Loads every header row with a positive NUM_DOC. When there are none it returns Nothing,
        ''' not an empty list, so callers must test for Nothing before looping.
        ''' </summary>
        Public Function GetEntityObjects() As List(Of CLS_TotalesPagoInfo)
            Try
                Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable($"SELECT * FROM {Me.HeaderTableName} WHERE NUM_DOC > 0;", Me.ConnectionString)
                If dt Is Nothing OrElse dt.Rows.Count <= 0 Then
                    Return Nothing
                End If
                Dim ret As New List(Of CLS_TotalesPagoInfo)
                ' Each row goes through the same DataRow mapper, so DBNull handling and Int32
                ' overflow act the same as for single reads.
                For Each row As DataRow In dt.Rows
                    ret.Add(GetEntityObject(row))
                Next
                Return ret
            Catch ex As Exception
                ' A failure on any row drops the whole list, and only the wrapped message reaches
                ' the caller.
                Throw New Exception($"GetEntityObject: {ex.Message}")
            End Try
        End Function
    End Class
End Namespace
