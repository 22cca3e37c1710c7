' Writes the results of Facturak processing back to invoice header rows (FacturaEncabezado) and
' payment header rows (PagoEncabezado), and reads trimmed text or decimal values out of string
' arrays split on '|'. Each update builds one UPDATE statement as text and runs it through
' SqlHelper.ExecuteNonQuery on the shared ConnectionString. Both feedback updates first call
' FillEncabezadoSchema, which caches FacturaEncabezado's column list in m_EncabezadoSchema; the
' optional error and UUID columns are written only when that cached list contains them. Every
' failure path writes a message to the console and throws a new Exception that carries only the
' original message text.
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Namespace DataLayer.Interfaces
Partial Public Class CLS_GenericSQLInterfaseDAO

    ''' <summary>
    ''' Builds a single UPDATE for the FacturaEncabezado row whose Id matches, and returns whatever
    ''' ExecuteNonQuery returns. A Nothing argument throws inside the Try, so it is caught and
    ''' rethrown with the prefixed message while the query text is still empty.
    ''' </summary>
    Public Function UpdateFeedBackInfo(ByVal SQLOperationInfo As EntityObjects.CLS_InterfaseGenericOperationInfo) As Integer
        Dim sqlString As New System.Text.StringBuilder
        Try
            If Not SQLOperationInfo Is Nothing Then
                With SQLOperationInfo
                    ' This SET item must stay first because it is the only one without a leading
                    ' comma; each later item begins with ",". FacturakFolio is inserted unquoted,
                    ' so it goes into the SQL as a bare literal.
                    sqlString.AppendLine(String.Format("update FacturaEncabezado set {0} = {1} ", "FacturakFolio", .FacturakFolio))
                    ' The Boolean becomes the literal 1 or 0; for example, True gives
                    ' ",FacturakProcesado = 1".
                    sqlString.AppendLine(String.Format(",{0} = {1} ", "FacturakProcesado", IIf(.FacturakProcesado, 1, 0)))
                    sqlString.AppendLine(String.Format(",{0} = '{1}' ", "FacturakSerie", PROCNASA.Funciones.sqlEscape(.FacturakSerie)))
                    sqlString.AppendLine(String.Format(",{0} = '{1}' ", "FacturakSerieFolio", PROCNASA.Funciones.sqlEscape(.FacturakSerieFolio)))
                    ' When the value converts to Date.MinValue, the date column is left out and
                    ' keeps its stored value. Any other date is written month first with a 24-hour
                    ' clock, in MM/dd/yyyy HH:mm:ss form.
                    If CDate(.FacturakFhaHoraCFD) <> Date.MinValue Then sqlString.AppendLine(String.Format(",{0} = '{1}'", "FacturakFhaHoraCFD", Format(.FacturakFhaHoraCFD, "MM/dd/yyyy HH:mm:ss")))
                    'Procesa el schema 
                    FillEncabezadoSchema()
                    ' FillEncabezadoSchema swallows its own errors, so m_EncabezadoSchema can
                    ' still be Nothing here; in that case FacturakError and FacturakErrorMessage
                    ' are left out of the statement.
                    If Not m_EncabezadoSchema Is Nothing Then
                        ' Unlike FacturakProcesado, the error flag is written inside quotes, as
                        ' '1' or '0'.
                        If m_EncabezadoSchema.Columns.Contains("FacturakError") Then sqlString.AppendLine(String.Format(",{0} = '{1}'", "FacturakError", IIf(.IsError, 1, 0)))
                        If m_EncabezadoSchema.Columns.Contains("FacturakErrorMessage") Then sqlString.AppendLine(String.Format(",{0} = '{1}'", "FacturakErrorMessage", PROCNASA.Funciones.sqlEscape(.FacturakErrorMessage)))
                    End If
                    ' FacturakXml is written on every call, whatever the schema holds.
                    sqlString.AppendLine(String.Format(",{0} = '{1}'", "FacturakXml", PROCNASA.Funciones.sqlEscape(.FacturakXml)))
                    If Not m_EncabezadoSchema Is Nothing Then
                        ' FacturakUUID is set only when the cached FacturaEncabezado schema has
                        ' that column.
                        If m_EncabezadoSchema.Columns.Contains("FacturakUUID") Then sqlString.AppendLine(String.Format(",{0} = '{1}' ", "FacturakUUID", PROCNASA.Funciones.sqlEscape(.FacturakUUID)))
                    End If
                    ' The WHERE clause comes last and compares Id to an unquoted value, so exactly
                    ' one statement is sent.
                    sqlString.AppendLine(String.Format("where {0} = {1} ", "Id", .Id))
                End With
                ' Execution happens only after the whole string is built. An error from the
                ' database reaches the Catch with the complete query text available.
                Return PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sqlString.ToString, ConnectionString)
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' The message embeds the query built so far, then a line break, then the original
            ' message. It is printed to the console and thrown as a plain Exception, so the
            ' original exception type is not passed on.
            Dim errMessage As String = String.Format("-UpdateFeedBackInfo: En el query: {0} {1} {2}", sqlString.ToString, vbCrLf, ex.Message)
            Console.WriteLine(errMessage)
            Throw New Exception(errMessage)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Follows the same steps as UpdateFeedBackInfo, but targets PagoEncabezado, adds esEditable,
    ''' and matches rows on Num_Doc. The optional columns are still chosen from the cached
    ''' FacturaEncabezado schema, not from PagoEncabezado's.
    ''' </summary>
    Public Function UpdateFeedBackPagoInfo(ByVal SQLOperationInfo As EntityObjects.CLS_InterfaseGenericOperationInfo) As Integer
        Dim sqlString As New System.Text.StringBuilder
        Try
            If Not SQLOperationInfo Is Nothing Then
                With SQLOperationInfo
                    sqlString.AppendLine(String.Format("update PagoEncabezado set {0} = {1} ", "FacturakFolio", .FacturakFolio))
                    ' esEditable uses the short-circuit If operator, but the result is the same as
                    ' the IIf lines: 1 for True, 0 for False.
                    sqlString.AppendLine(String.Format(",{0} = {1} ", "esEditable", If(.esEditable, 1, 0)))
                    sqlString.AppendLine(String.Format(",{0} = {1} ", "FacturakProcesado", IIf(.FacturakProcesado, 1, 0)))
                    sqlString.AppendLine(String.Format(",{0} = '{1}' ", "FacturakSerie", PROCNASA.Funciones.sqlEscape(.FacturakSerie)))
                    sqlString.AppendLine(String.Format(",{0} = '{1}' ", "FacturakSerieFolio", PROCNASA.Funciones.sqlEscape(.FacturakSerieFolio)))
                    If CDate(.FacturakFhaHoraCFD) <> Date.MinValue Then sqlString.AppendLine(String.Format(",{0} = '{1}'", "FacturakFhaHoraCFD", Format(.FacturakFhaHoraCFD, "MM/dd/yyyy HH:mm:ss")))
                    'Procesa el schema 
                    FillEncabezadoSchema()
                    If Not m_EncabezadoSchema Is Nothing Then
                        If m_EncabezadoSchema.Columns.Contains("FacturakError") Then sqlString.AppendLine(String.Format(",{0} = '{1}'", "FacturakError", IIf(.IsError, 1, 0)))
                        If m_EncabezadoSchema.Columns.Contains("FacturakErrorMessage") Then sqlString.AppendLine(String.Format(",{0} = '{1}'", "FacturakErrorMessage", PROCNASA.Funciones.sqlEscape(.FacturakErrorMessage)))
                    End If
                    sqlString.AppendLine(String.Format(",{0} = '{1}'", "FacturakXml", PROCNASA.Funciones.sqlEscape(.FacturakXml)))
                    If Not m_EncabezadoSchema Is Nothing Then
                        If m_EncabezadoSchema.Columns.Contains("FacturakUUID") Then sqlString.AppendLine(String.Format(",{0} = '{1}' ", "FacturakUUID", PROCNASA.Funciones.sqlEscape(.FacturakUUID)))
                    End If
                    ' The entity's Id value is compared against Num_Doc, unquoted.
                    sqlString.AppendLine(String.Format("where Num_Doc = {0} ", .Id))
                End With
                Return PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sqlString.ToString, ConnectionString)
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' The error text begins with the same "-UpdateFeedBackInfo" prefix that the invoice
            ' update uses.
            Dim errMessage As String = String.Format("-UpdateFeedBackInfo: En el query: {0} {1} {2}", sqlString.ToString, vbCrLf, ex.Message)
            Console.WriteLine(errMessage)
            Throw New Exception(errMessage)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Loads an empty DataTable whose columns mirror FacturaEncabezado. The condition 1 &gt; 2 is
    ''' never true, so no rows are fetched. The table is cached, so the query runs only until one
    ''' attempt succeeds. Errors are swallowed, and the field stays Nothing so the next caller tries
    ''' again.
    ''' </summary>
    Private Sub FillEncabezadoSchema()
        Try
            If m_EncabezadoSchema Is Nothing Then
				Dim SqlSchemaEncabezado = "select * from FacturaEncabezado where 1 > 2;"
				m_EncabezadoSchema = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(SqlSchemaEncabezado, ConnectionString)
            End If
        Catch ex As Exception

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Caches the FacturaDetalle column list in m_DetalleSchema in the same way: one zero-row
    ''' query, errors swallowed, and a retry while the field is Nothing.
    ''' </summary>
    Private Sub FillDetalleSchema()
        Try
            If m_DetalleSchema Is Nothing Then
				Dim SqlSchemaDetalle = "select * from FacturaDetalle where 1 > 2;"
				m_DetalleSchema = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(SqlSchemaDetalle, ConnectionString)
            End If
        Catch ex As Exception

        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Sets only the processed flag on the invoice header with that Id. An Id of zero or less sends
    ''' nothing and returns without error.
    ''' </summary>
    Public Sub SimpleUpdate(ByVal idFacturaEncabezado As Integer)
        Try
            If idFacturaEncabezado > 0 Then
                Dim sqlQuery = String.Format("UPDATE FacturaEncabezado SET FacturakProcesado = 1 WHERE {0} = {1};", "Id", idFacturaEncabezado).ToString
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sqlQuery, Connectionstring)
            End If
        Catch ex As Exception
            ' The wrapped message has no query text, only the prefix and the original message.
            Dim errMessage As String = String.Format("-UpdateFeedBackInfo: {0}", ex.Message)
            Console.WriteLine(errMessage)
            Throw New Exception(errMessage)
        End Try
    End Sub

    'Function que busca el folio del cfd que se esta relacionando
    Public Function GetFolioNumberFactRel(ByVal FactUUIDRel As String) As Boolean
        ' Returns True when dbENC194 has at least one row with that UUID and a positive Num_Doc.
        ' The FolioNumber value itself is not returned. For a Nothing or empty UUID, no query runs
        ' and the function falls through to its default result, False.
        If Not String.IsNullOrEmpty(FactUUIDRel) Then
            Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("Select FolioNumber From dbENC194 WHERE UUID = '{0}' And Num_Doc > 0;", PROCNASA.Funciones.sqlEscape(FactUUIDRel)).ToString, Connectionstring)
            Return dt IsNot Nothing AndAlso dt.Rows.Count > 0
        End If
    End Function

    ''' <summary>
    ''' Same as SimpleUpdate, but for PagoEncabezado keyed by Num_Doc; a value of zero or less is
    ''' ignored.
    ''' </summary>
    Public Sub SimpleUpdatePago(ByVal idPagoEncabezado As Integer)
        Try
            If idPagoEncabezado > 0 Then
                Dim sqlQuery = String.Format("UPDATE PagoEncabezado SET FacturakProcesado = 1 WHERE Num_Doc = {0};", idPagoEncabezado).ToString
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sqlQuery, Connectionstring)
            End If
        Catch ex As Exception
            Dim errMessage As String = String.Format("-UpdateFeedBackInfo: {0}", ex.Message)
            Console.WriteLine(errMessage)
            Throw New Exception(errMessage)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the trimmed element at Position. For example, { "A", " 12 " } with Position 1 gives
    ''' "12". A Nothing or empty array, or a Position greater than or equal to Length, throws. That
    ''' exception, and any indexing error, is rewrapped with the method-name prefix.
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
            Dim errMessage As String = String.Format("CLS_GenericSQLInterfaseDAO.GetStringValue: {0}", ex.Message)
            Console.WriteLine(errMessage)
            Throw New Exception(errMessage)
        End Try
    End Function

    ''' <summary>
    ''' Behaves like the two-argument overload, but when IsMandatory is True an element that trims
    ''' to empty is rejected. For example, "   " at Position 2 throws the "posición 2 es
    ''' obligatorio" message.
    ''' </summary>
    Public Function GetStringValue(ByVal DataArray() As String, ByVal Position As Integer, ByVal IsMandatory As Boolean) As String
        Try
            If Not DataArray Is Nothing AndAlso DataArray.Length > 0 Then
                If DataArray.Length > Position Then
                    If IsMandatory Then
                        If String.IsNullOrEmpty(DataArray(Position).ToString.Trim) OrElse DataArray(Position).ToArray.Length = 0 Then
                            Throw New Exception(String.Format("El valor en la posición {0} es obligatorio, favor de agregar el valor correspondiente.", Position))
                        End If
                    End If
                    Return DataArray(Position).ToString.Trim
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            Dim errMessage As String = String.Format("CLS_GenericSQLInterfaseDAO.GetStringValue: {0}", ex.Message)
            Console.WriteLine(errMessage)
            Throw New Exception(errMessage)
        End Try
    End Function

    ''' <summary>
    ''' Strips commas before the numeric test. For example, "1,234.50" becomes "1234.50", which
    ''' passes IsNumeric and yields 1234.5. Val returns a Double, which is converted to the Decimal
    ''' result.
    ''' </summary>
    Public Function GetDecimalValue(ByVal DataArray() As String, ByVal Position As Integer) As Decimal
        Try
            If Not DataArray Is Nothing AndAlso DataArray.Length > 0 Then
                If DataArray.Length > Position Then
                    Dim ValorNumerico As String = DataArray(Position)
                    If Not String.IsNullOrEmpty(ValorNumerico) Then
                        ' Removing every comma also means text such as "1,2" becomes "12", not a
                        ' fraction.
                        ValorNumerico = ValorNumerico.Replace(",", "")
                    End If
                    If String.IsNullOrWhiteSpace(ValorNumerico) OrElse IsNumeric(ValorNumerico) Then
                        ' Val uses the period as decimal separator regardless of culture. An
                        ' empty field gives 0; text such as "12abc" is refused above.
                        Return Val(ValorNumerico.ToString.Trim)
                    Else
                        Throw New Exception(String.Format("El valor especificado en la posición [{0}] no es numérica.", Position))
                    End If
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            Dim errMessage As String = String.Format("CLS_GenericSQLInterfaseDAO.GetDecimalValue: {0}", ex.Message)
            Console.WriteLine(errMessage)
            Throw New Exception(errMessage)
        End Try

    End Function

    ''' <summary>
    ''' Parses the same way as the two-argument overload. When IsMandatory is True, a parsed value
    ''' of zero counts as missing, so "", "0" and "0.00" all throw the mandatory-field message.
    ''' </summary>
    Public Function GetDecimalValue(ByVal DataArray() As String, ByVal Position As Integer, ByVal IsMandatory As Boolean) As Decimal
        Try
            If Not DataArray Is Nothing AndAlso DataArray.Length > 0 Then
                If DataArray.Length > Position Then
                    Dim ValorNumerico As String = DataArray(Position)
                    If Not String.IsNullOrEmpty(ValorNumerico) Then
                        ValorNumerico = ValorNumerico.Replace(",", "")
                    End If
                    If String.IsNullOrWhiteSpace(ValorNumerico) OrElse IsNumeric(ValorNumerico) Then
                        ' Val can return 0 for whitespace-only text as well as for a literal zero,
                        ' so both cases are rejected here when the field is mandatory.
                        If IsMandatory And Val(ValorNumerico.ToString.Trim) = 0 Then
                            Throw New Exception(String.Format("El campo de la posición {0} es obligatorio, favor de agregar el valor corespondiente.", Position))
                        End If
                        Return Val(ValorNumerico.ToString.Trim)
                    Else
                        Throw New Exception(String.Format("El valor especificado en la posición [{0}] no es numérica.", Position))
                    End If
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            Dim errMessage As String = String.Format("CLS_GenericSQLInterfaseDAO.GetDecimalValue: {0}", ex.Message)
            Console.WriteLine(errMessage)
            Throw New Exception(errMessage)
        End Try

    End Function

End Class
End Namespace
