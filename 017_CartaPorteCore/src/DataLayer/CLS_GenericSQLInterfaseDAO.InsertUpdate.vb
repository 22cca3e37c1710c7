' Builds T-SQL text and runs it through SqlHelper to write invoice and payment headers with their
' child rows, write processing feedback back onto those headers, and look up invoice totals and
' related UUIDs. Both insert paths put every statement into a single batch inside one transaction
' and end with a select, so ExecuteScalar returns the new header id. The feedback updates share
' m_EncabezadoSchema, a column-only snapshot of FacturaEncabezado that FillEncabezadoSchema loads
' once. That snapshot decides which optional columns appear in the SET list. GetStringValue and
' GetDecimalValue read positions from an already split, pipe-delimited record and wrap any failure
' with the method name.
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.LogicLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.SAT
Imports eFacturaSAT

Namespace DataLayer
Partial Public Class CLS_GenericSQLInterfaseDAO

    ''' <summary>
    ''' Returns the header id selected at the end of the batch, converted with CInt. The batch runs
    ''' in this order: header insert, capture of its identity, one script per non-null detail, an
    ''' optional script for the first CCE entry, then commit.
    ''' </summary>
    Public Function Insert(ByVal SQLOperationInfo As CLS_InterfaseGenericOperationInfo) As Integer
        Try
            If Not SQLOperationInfo Is Nothing Then
                ' An invoice with no details is rejected before any SQL is built, so a header is
                ' never written on its own.
                If SQLOperationInfo.Detalle Is Nothing OrElse SQLOperationInfo.Detalle.Count <= 0 Then
                    Throw New Exception("La factura que se intenta insertar no contiene detalles.")
                End If
                Dim sbCommand As New StringBuilder
                ' With xact_abort on, SQL Server rolls back the whole transaction when a runtime
                ' error hits any statement in the batch.
                sbCommand.AppendLine("set xact_abort on;")
                sbCommand.AppendLine("begin tran;")

                sbCommand.AppendLine(GetInsertHeaderScript(SQLOperationInfo))
                sbCommand.AppendLine("if @@error > 0")
                sbCommand.AppendLine("rollback tran;")

                sbCommand.AppendLine("declare @IdEncabezado bigint;")
                ' This must run right after the header insert and before any detail insert,
                ' because @@Identity holds the last identity value generated in the session.
                sbCommand.AppendLine("set @IdEncabezado = @@Identity;")

                ' Null entries are skipped, but the position still comes from the loop index. For
                ' entries A, Nothing, C the detail scripts receive positions 1 and 3.
                For ii As Integer = 0 To SQLOperationInfo.Detalle.Count - 1
                    If Not SQLOperationInfo.Detalle(ii) Is Nothing Then
                        sbCommand.AppendLine(GetInsertDetailScript(SQLOperationInfo.Detalle(ii), ii + 1))
                    End If
                Next

                ' Only element 0 of CCE is scripted; any further elements in the list are not
                ' written.
                If Not SQLOperationInfo.CCE Is Nothing AndAlso SQLOperationInfo.CCE.Count > 0 Then
                    If Not SQLOperationInfo.CCE(0) Is Nothing Then
                        sbCommand.AppendLine(GetInsertCCEScript(SQLOperationInfo.CCE(0)))
                    End If
                End If

                sbCommand.AppendLine("if @@error > 0")
                sbCommand.AppendLine("rollback tran;")
                sbCommand.AppendLine("commit tran;")

                ' Because this select is the last statement, ExecuteScalar returns the header id
                ' captured earlier rather than a count.
                sbCommand.AppendLine("select @IdEncabezado;")

                Return CInt(SqlHelper.ExecuteScalar(sbCommand.ToString, Me.ConnectionString))
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' The caller gets a new plain Exception that carries only the prefixed message; the
            ' original exception is not attached.
            Dim sMessage As String = String.Format("CLS_GenericSQLInterfaseDAO.Insert: {0}", ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try

    End Function

    ''' <summary>
    ''' Returns TotalAPagar from the first generated row (IsGenerated = 1, NUM_DOC &gt; 0) that
    ''' matches the UUID. If no row matches, it returns 0.
    ''' </summary>
    Public Function GetTotalFactura(ByVal UUID As String, ByVal serie As String) As Double
        Dim dblTotal As Double

        Dim ObjMaestra As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
        ' The table name is built from the series and then passed to GetHeaderTableName; for serie
        ' "A" the name passed in is "eFact_SA09".
        Dim sTable As String = $"eFact_S{serie}09"
        Dim sTableDetail As String = ObjMaestra.GetHeaderTableName(sTable)
        ' A null UUID becomes an empty string before escaping, so the query still runs and simply
        ' matches nothing.
        Dim sSQLCommand As String = $"Select TotalAPagar from {sTableDetail} where UUID = '{Funciones.sqlEscape(If(UUID, ""))}' And IsGenerated = 1 and NUM_DOC > 0"
        Dim dt As DataTable = SqlHelper.ExecuteDatatable(sSQLCommand, Me.ConnectionString)
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            dblTotal = CDbl(dt.Rows(0)("TotalAPagar"))
        Else

        End If

        ' If nothing matched, dblTotal was never assigned and keeps its default of 0.
        Return dblTotal

    End Function
    ''' <summary>
    ''' Writes every payment in the list inside one transaction. For each payment it inserts a
    ''' header, captures that header's identity and inserts its non-null documents. The returned id
    ''' belongs to the last payment, so a list of three returns the third header's id.
    ''' </summary>
    Public Function InsertPago(ByVal SQLOperationInfo As List(Of CLS_InterphasePago)) As Integer
        Dim sbCommand As StringBuilder

        Try
            If Not SQLOperationInfo Is Nothing Then
                ' Every payment is checked before any SQL is built, so one payment without
                ' documents rejects the whole list and nothing is written.
                For Each objPago As CLS_InterphasePago In SQLOperationInfo
                    If objPago.Documentos Is Nothing OrElse objPago.Documentos.Count <= 0 Then
                        Throw New Exception("El pago que se intenta insertar no contiene detalles.")
                    End If
                Next

                sbCommand = New StringBuilder
                sbCommand.AppendLine("set xact_abort on;")
                sbCommand.AppendLine("begin tran;")
                ' The variable is declared once outside the loop, so each payment's header insert
                ' overwrites it. With an empty list no insert is scripted and the final select
                ' yields NULL.
                sbCommand.AppendLine("declare @IDEncabezado bigint;")

                For Each objPagos As CLS_InterphasePago In SQLOperationInfo
                    sbCommand.AppendLine(GetInsertHeaderScriptPago(objPagos))
                    sbCommand.AppendLine("if @@error > 0")
                    sbCommand.AppendLine("rollback tran;")

                    ' The identity is captured after each header insert, before that payment's
                    ' documents are scripted.
                    sbCommand.AppendLine("set @IDEncabezado = @@Identity;")

                    For ii As Integer = 0 To objPagos.Documentos.Count - 1
                        If Not objPagos.Documentos(ii) Is Nothing Then
                            sbCommand.AppendLine(GetInsertDetailScriptPago(objPagos.Documentos(ii)))
                        End If
                    Next
                    sbCommand.AppendLine("if @@error > 0")
                    sbCommand.AppendLine("rollback tran;")
                Next

                sbCommand.AppendLine("commit tran;")

                sbCommand.AppendLine("select @IDEncabezado;")

                Return CInt(SqlHelper.ExecuteScalar(sbCommand.ToString, Me.ConnectionString))
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            Dim sMessage As String = String.Format("CLS_GenericSQLInterfaseDAO.InsertPago: {0}", ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try
    End Function
    ''' <summary>
    ''' Writes the processing results onto one FacturaEncabezado row chosen by Id and returns the
    ''' affected row count from ExecuteNonQuery. The count is 0 when no row has that Id.
    ''' </summary>
    Public Function UpdateFeedBackInfo(ByVal SQLOperationInfo As CLS_InterfaseGenericOperationInfo) As Integer
        Dim sbCommand As New StringBuilder
        Try
            If Not SQLOperationInfo Is Nothing Then
                With SQLOperationInfo
                    ' Only the first assignment has no leading comma; every later fragment starts
                    ' with one, so optional fragments can be left out without breaking the SET
                    ' list. FacturakFolio is inserted unquoted.
                    sbCommand.AppendLine(String.Format("update FacturaEncabezado set {0} = {1} ", "FacturakFolio", .FacturakFolio))
                    sbCommand.AppendLine(String.Format(",{0} = {1} ", "FacturakProcesado", IIf(.FacturakProcesado, 1, 0)))
                    sbCommand.AppendLine(String.Format(",{0} = '{1}' ", "FacturakSerie", Funciones.sqlEscape(.FacturakSerie)))
                    sbCommand.AppendLine(String.Format(",{0} = '{1}' ", "FacturakSerieFolio", Funciones.sqlEscape(.FacturakSerieFolio)))

                    ' A value equal to the literal #12:00:00 AM# is the DateTime default and
                    ' counts as unset, so the column is left unchanged. Any other value is written
                    ' with a month-first pattern and a 24-hour clock.
                    If .FacturakFhaHoraCFD = #12:00:00 AM# Then
                    Else
                        sbCommand.AppendLine(String.Format(",{0} = '{1}'", "FacturakFhaHoraCFD", Format(.FacturakFhaHoraCFD, "MM/dd/yyyy HH:mm:ss")))
                    End If
                    ' The schema must be loaded before the column checks. If loading failed,
                    ' m_EncabezadoSchema stays Nothing and FacturakError, FacturakErrorMessage and
                    ' FacturakUUID are all left out.
                    FillEncabezadoSchema()
                    If Not m_EncabezadoSchema Is Nothing AndAlso m_EncabezadoSchema.Columns.Contains("FacturakError") Then
                        ' The error flag is written as a quoted '1' or '0', unlike
                        ' FacturakProcesado, which is written without quotes.
                        sbCommand.AppendLine(String.Format(",{0} = '{1}'", "FacturakError", IIf(.IsError, 1, 0)))
                    End If
                    If Not m_EncabezadoSchema Is Nothing AndAlso m_EncabezadoSchema.Columns.Contains("FacturakErrorMessage") Then
                        sbCommand.AppendLine(String.Format(",{0} = '{1}'", "FacturakErrorMessage", Funciones.sqlEscape(.FacturakErrorMessage)))
                    End If
                    sbCommand.AppendLine(String.Format(",{0} = '{1}'", "FacturakXml", Funciones.sqlEscape(.FacturakXml)))
                    If Not m_EncabezadoSchema Is Nothing AndAlso m_EncabezadoSchema.Columns.Contains("FacturakUUID") Then
                        sbCommand.AppendLine(String.Format(",{0} = '{1}' ", "FacturakUUID", Funciones.sqlEscape(.FacturakUUID)))
                    End If

                    sbCommand.AppendLine(String.Format("where {0} = {1} ", "Id", .Id))

                    Return SqlHelper.ExecuteNonQuery(sbCommand.ToString, Me.ConnectionString)
                End With
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' The message includes the SQL built up to the point of failure, so the caller sees
            ' the full statement next to the database error.
            Dim sMessage As String = String.Format("-UpdateFeedBackInfo: En el query: {0} {1} {2}", sbCommand.ToString, vbCrLf, ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try
    End Function
    ''' <summary>
    ''' Follows the same pattern as UpdateFeedBackInfo, but for PagoEncabezado. It also writes
    ''' esEditable and matches rows on Num_Doc equal to Id. The optional-column checks still consult
    ''' the cached FacturaEncabezado schema.
    ''' </summary>
    Public Function UpdateFeedBackPagoInfo(ByVal SQLOperationInfo As CLS_InterfaseGenericOperationInfo) As Integer
        Dim sbCommand As New StringBuilder
        Try
            If Not SQLOperationInfo Is Nothing Then
                With SQLOperationInfo
                    sbCommand.AppendLine(String.Format("update PagoEncabezado set {0} = {1} ", "FacturakFolio", .FacturakFolio))
                    ' If and IIf both give 1 or 0 here; If evaluates only the branch it picks and
                    ' keeps the result typed.
                    sbCommand.AppendLine(String.Format(",{0} = {1} ", "esEditable", If(.esEditable, 1, 0)))
                    sbCommand.AppendLine(String.Format(",{0} = {1} ", "FacturakProcesado", IIf(.FacturakProcesado, 1, 0)))
                    sbCommand.AppendLine(String.Format(",{0} = '{1}' ", "FacturakSerie", Funciones.sqlEscape(.FacturakSerie)))
                    sbCommand.AppendLine(String.Format(",{0} = '{1}' ", "FacturakSerieFolio", Funciones.sqlEscape(.FacturakSerieFolio)))

                    If .FacturakFhaHoraCFD = #12:00:00 AM# Then
                    Else
                        sbCommand.AppendLine(String.Format(",{0} = '{1}'", "FacturakFhaHoraCFD", Format(.FacturakFhaHoraCFD, "MM/dd/yyyy HH:mm:ss")))
                    End If
                    FillEncabezadoSchema()
                    If Not m_EncabezadoSchema Is Nothing AndAlso m_EncabezadoSchema.Columns.Contains("FacturakError") Then
                        sbCommand.AppendLine(String.Format(",{0} = '{1}'", "FacturakError", IIf(.IsError, 1, 0)))
                    End If
                    If Not m_EncabezadoSchema Is Nothing AndAlso m_EncabezadoSchema.Columns.Contains("FacturakErrorMessage") Then
                        sbCommand.AppendLine(String.Format(",{0} = '{1}'", "FacturakErrorMessage", Funciones.sqlEscape(.FacturakErrorMessage)))
                    End If
                    sbCommand.AppendLine(String.Format(",{0} = '{1}'", "FacturakXml", Funciones.sqlEscape(.FacturakXml)))
                    If Not m_EncabezadoSchema Is Nothing AndAlso m_EncabezadoSchema.Columns.Contains("FacturakUUID") Then
                        sbCommand.AppendLine(String.Format(",{0} = '{1}' ", "FacturakUUID", Funciones.sqlEscape(.FacturakUUID)))
                    End If

                    ' The key column is Num_Doc, not Id, even though the value comes from the Id
                    ' property.
                    sbCommand.AppendLine(String.Format("where Num_Doc = {0} ", .Id))

                    Return SqlHelper.ExecuteNonQuery(sbCommand.ToString, Me.ConnectionString)
                End With
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' Error messages from this method carry the "-UpdateFeedBackInfo" prefix, the same as
            ' the invoice version.
            Dim sMessage As String = String.Format("-UpdateFeedBackInfo: En el query: {0} {1} {2}", sbCommand.ToString, vbCrLf, ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try
    End Function
    ''' <summary>
    ''' The condition 1 &gt; 2 is never true, so the query returns no rows but the DataTable still
    ''' carries every column of FacturaEncabezado. The result is cached on the instance. Errors are
    ''' swallowed and leave the field Nothing, so the next call tries again.
    ''' </summary>
    Private Sub FillEncabezadoSchema()
        Try
            If m_EncabezadoSchema Is Nothing Then
                Dim SQLStatement As String = "select * from FacturaEncabezado where 1 > 2;"

                m_EncabezadoSchema = SqlHelper.ExecuteDatatable(SQLStatement, Me.ConnectionString)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as FillEncabezadoSchema, caching FacturaDetalle's columns in m_DetalleSchema.
    ''' </summary>
    Private Sub FillDetalleSchema()
        Try
            If m_DetalleSchema Is Nothing Then
                Dim SQLStatement As String = "select * from FacturaDetalle where 1 > 2;"

                m_DetalleSchema = SqlHelper.ExecuteDatatable(SQLStatement, Me.ConnectionString)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets FacturakProcesado to 1 on one invoice header. An id of zero or less is ignored without
    ''' error or query.
    ''' </summary>
    Public Sub SimpleUpdate(ByVal idFacturaEncabezado As Integer)
        Try
            If idFacturaEncabezado > 0 Then
                Dim SQLStatement As String = String.Format("UPDATE FacturaEncabezado SET FacturakProcesado = 1 WHERE {0} = {1};", "Id", idFacturaEncabezado)
                SqlHelper.ExecuteNonQuery(SQLStatement.ToString, Me.ConnectionString)
            End If
        Catch ex As Exception
            Dim sMessage As String = String.Format("-UpdateFeedBackInfo: {0}", ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when dbENC194 has a row with this UUID and Num_Doc &gt; 0. For null or empty
    ''' input no query runs, and the function ends without a Return, so it yields the Boolean
    ''' default False.
    ''' </summary>
    Public Function GetFolioNumberFactRel(ByVal FactUUIDRel As String) As Boolean

        If Not String.IsNullOrEmpty(FactUUIDRel) Then
            Dim sbCommand As String = $"Select FolioNumber From dbENC194 WHERE UUID = '{Funciones.sqlEscape(FactUUIDRel)}' And Num_Doc > 0;"
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(sbCommand.ToString, Me.ConnectionString)
            Return Not dt Is Nothing AndAlso dt.Rows.Count > 0
        End If
    End Function
    ''' <summary>
    ''' Same as SimpleUpdate, but for PagoEncabezado and matched on Num_Doc.
    ''' </summary>
    Public Sub SimpleUpdatePago(ByVal idPagoEncabezado As Integer)
        Try
            If idPagoEncabezado > 0 Then
                Dim SQLStatement As String = String.Format("UPDATE PagoEncabezado SET FacturakProcesado = 1 WHERE Num_Doc = {0};", idPagoEncabezado)
                SqlHelper.ExecuteNonQuery(SQLStatement.ToString, Me.ConnectionString)
            End If
        Catch ex As Exception
            Dim sMessage As String = String.Format("-UpdateFeedBackInfo: {0}", ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the trimmed element at Position. The array must be non-empty and longer than
    ''' Position. A negative Position passes the length check, and the index error it then raises is
    ''' caught and wrapped like the other failures.
    ''' </summary>
    Public Function GetStringValue(ByVal DataArray() As String, ByVal Position As Integer) As String
        Try
            If Not DataArray Is Nothing AndAlso DataArray.Length > 0 Then
                If DataArray.Length > Position Then
                    Return DataArray(Position).ToString.Trim
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            Dim sMessage As String = String.Format("CLS_GenericSQLInterfaseDAO.GetStringValue: {0}", ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try
    End Function
    ''' <summary>
    ''' Commas are removed before the numeric check, so "1,234.50" becomes "1234.50" and returns
    ''' 1234.5. Blank or whitespace input is accepted and returns 0, because Val of an empty string
    ''' is 0.
    ''' </summary>
    Public Function GetDecimalValue(ByVal DataArray() As String, ByVal Position As Integer) As Decimal
        Try
            If Not DataArray Is Nothing AndAlso DataArray.Length > 0 Then
                If DataArray.Length > Position Then
                    Dim sVal As String = DataArray(Position)
                    If Not String.IsNullOrEmpty(sVal) Then
                        sVal = sVal.Replace(",", "")
                    End If
                    If String.IsNullOrWhiteSpace(sVal) OrElse IsNumeric(sVal) Then
                        ' Val always reads a period as the decimal separator, whatever the current
                        ' culture.
                        Return CDec(Val(sVal.ToString.Trim))
                    Else
                        ' Non-numeric text is reported with its position, then wrapped by the
                        ' catch below with the method-name prefix.
                        Throw New Exception(String.Format("El valor especificado en la posición [{0}] no es numérica.", Position))
                    End If
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            Dim sMessage As String = String.Format("CLS_GenericSQLInterfaseDAO.GetDecimalValue: {0}", ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try
    End Function

End Class
End Namespace
