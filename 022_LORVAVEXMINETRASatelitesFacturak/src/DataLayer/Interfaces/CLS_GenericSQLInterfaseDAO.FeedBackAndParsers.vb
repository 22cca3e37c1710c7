' Writes the results of invoice stamping back to the FacturaEncabezado and PagoEncabezado tables,
' and parses fields out of pipe-separated input lines. The update methods build their UPDATE
' statements as text, one clause per line, and run them through SqlHelper against
' ConnectionString. The error flag, error message and UUID columns are only written when
' m_EncabezadoSchema, an empty result set cached by FillEncabezadoSchema, lists them. That schema
' must be loaded before the update methods run, or those columns are left out. Failures are logged
' to the console and rethrown as a plain Exception whose message carries the query text built so
' far.
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer.Interfaces
Partial Public Class CLS_GenericSQLInterfaseDAO

#Region "Declarations"
#End Region

#Region "Methods"
    ''' <summary>
    ''' Builds "update FacturaEncabezado set ... where Id = n" and returns the Integer that
    ''' ExecuteNonQuery reports. The first SET assignment has no leading comma and every later one
    ''' starts with one, so a new column must go after that first line and before the WHERE line. A
    ''' Nothing argument throws, and the Catch below wraps that error with an empty query.
    ''' </summary>
    Public Function UpdateFeedBackInfo(SQLOperationInfo As CLS_InterfaseGenericOperationInfo) As Integer
        Dim query As New StringBuilder
        Try
            If SQLOperationInfo IsNot Nothing Then
                With SQLOperationInfo
                    ' Numeric values such as the folio and Id go in unquoted. String values are
                    ' passed through sqlEscape and wrapped in single quotes.
                    query.AppendLine([String].Format("update FacturaEncabezado set {0} = {1} ", FieldsFacturaEncabezado.FacturakFolio.ToString, .FacturakFolio))
                    ' Converts the Boolean to the literal 1 or 0 for the bit column.
                    query.AppendLine([String].Format(",{0} = {1} ", FieldsFacturaEncabezado.FacturakProcesado.ToString, IIf(.FacturakProcesado, 1, 0)))
                    query.AppendLine([String].Format(",{0} = '{1}' ", FieldsFacturaEncabezado.FacturakSerie.ToString, LORVAVEX.PROCNASA.Funciones.sqlEscape(.FacturakSerie)))
                    query.AppendLine([String].Format(",{0} = '{1}' ", FieldsFacturaEncabezado.FacturakSerieFolio.ToString, LORVAVEX.PROCNASA.Funciones.sqlEscape(.FacturakSerieFolio)))
                    ' New Date(0) is Date.MinValue and means "no stamp date". In that case the
                    ' column is left out and its stored value stays unchanged.
                    If .FacturakFhaHoraCFD = New Date(0) Then
                    Else
                        ' Writes the timestamp as a quoted month/day/year string with a 24-hour
                        ' clock. It relies on the server reading dates in that order.
                        query.AppendLine([String].Format(",{0} = '{1}'", FieldsFacturaEncabezado.FacturakFhaHoraCFD.ToString, Format(.FacturakFhaHoraCFD, "MM/dd/yyyy HH:mm:ss")))
                    End If
                    ' Optional columns are added only when the cached schema proves the table has
                    ' them. This lets the same code run against databases with and without these
                    ' columns.
                    If m_EncabezadoSchema IsNot Nothing Then
                        If m_EncabezadoSchema.Columns.Contains(FieldsFacturaEncabezado.FacturakError.ToString) Then
                            ' The error flag is written as the quoted text '1' or '0', unlike
                            ' FacturakProcesado above, which is unquoted.
                            query.AppendLine([String].Format(",{0} = '{1}'", FieldsFacturaEncabezado.FacturakError.ToString, IIf(.IsError, 1, 0)))
                        End If
                    End If
                    If m_EncabezadoSchema IsNot Nothing Then
                        If m_EncabezadoSchema.Columns.Contains(FieldsFacturaEncabezado.FacturakErrorMessage.ToString) Then
                            query.AppendLine([String].Format(",{0} = '{1}'", FieldsFacturaEncabezado.FacturakErrorMessage.ToString, LORVAVEX.PROCNASA.Funciones.sqlEscape(.FacturakErrorMessage)))
                        End If
                    End If
                    query.AppendLine([String].Format(",{0} = '{1}'", FieldsFacturaEncabezado.FacturakXml.ToString, LORVAVEX.PROCNASA.Funciones.sqlEscape(.FacturakXml)))
                    If m_EncabezadoSchema IsNot Nothing Then
                        If m_EncabezadoSchema.Columns.Contains(FieldsFacturaEncabezado.FacturakUUID.ToString) Then
                            query.AppendLine([String].Format(",{0} = '{1}' ", FieldsFacturaEncabezado.FacturakUUID.ToString, LORVAVEX.PROCNASA.Funciones.sqlEscape(.FacturakUUID)))
                        End If
                    End If
                    ' Only the row whose Id matches is changed. If no row matches, nothing is
                    ' updated and the result is zero.
                    query.AppendLine([String].Format("where {0} = {1} ", FieldsFacturaEncabezado.Id.ToString, .Id))
                    Return SqlHelper.ExecuteNonQuery(query.ToString, ConnectionString)
                End With
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' The message includes the partial query, so the log shows how far the statement got
            ' before failing.
            Dim msg As String = [String].Format("-UpdateFeedBackInfo: En el query: {0} {1} {2}", query.ToString, vbNewLine, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Mirrors UpdateFeedBackInfo for the PagoEncabezado table. It adds esEditable and matches rows
    ''' on Num_Doc instead of Id. Column names still come from FieldsFacturaEncabezado, so the
    ''' payment table must use the same names. Whether the optional columns are included is decided
    ''' by the invoice header schema, not by the payment table.
    ''' </summary>
    Public Function UpdateFeedBackPagoInfo(SQLOperationInfo As CLS_InterfaseGenericOperationInfo) As Integer
        Dim query As New StringBuilder
        Try
            If SQLOperationInfo IsNot Nothing Then
                With SQLOperationInfo
                    query.AppendLine([String].Format("update PagoEncabezado set {0} = {1} ", FieldsFacturaEncabezado.FacturakFolio.ToString, .FacturakFolio))
                    ' esEditable becomes 1 or 0 just like the processed flag. If() evaluates only
                    ' the chosen branch, while IIf evaluates both.
                    query.AppendLine([String].Format(",{0} = {1} ", FieldsPagoEncabezado.esEditable.ToString, If(.esEditable, 1, 0)))
                    query.AppendLine([String].Format(",{0} = {1} ", FieldsFacturaEncabezado.FacturakProcesado.ToString, IIf(.FacturakProcesado, 1, 0)))

                    query.AppendLine([String].Format(",{0} = '{1}' ", FieldsFacturaEncabezado.FacturakSerie.ToString, LORVAVEX.PROCNASA.Funciones.sqlEscape(.FacturakSerie)))
                    query.AppendLine([String].Format(",{0} = '{1}' ", FieldsFacturaEncabezado.FacturakSerieFolio.ToString, LORVAVEX.PROCNASA.Funciones.sqlEscape(.FacturakSerieFolio)))
                    If .FacturakFhaHoraCFD = New Date(0) Then
                    Else
                        query.AppendLine([String].Format(",{0} = '{1}'", FieldsFacturaEncabezado.FacturakFhaHoraCFD.ToString, Format(.FacturakFhaHoraCFD, "MM/dd/yyyy HH:mm:ss")))
                    End If
                    If m_EncabezadoSchema IsNot Nothing Then
                        If m_EncabezadoSchema.Columns.Contains(FieldsFacturaEncabezado.FacturakError.ToString) Then
                            query.AppendLine([String].Format(",{0} = '{1}'", FieldsFacturaEncabezado.FacturakError.ToString, IIf(.IsError, 1, 0)))
                        End If
                    End If
                    If m_EncabezadoSchema IsNot Nothing Then
                        If m_EncabezadoSchema.Columns.Contains(FieldsFacturaEncabezado.FacturakErrorMessage.ToString) Then
                            query.AppendLine([String].Format(",{0} = '{1}'", FieldsFacturaEncabezado.FacturakErrorMessage.ToString, LORVAVEX.PROCNASA.Funciones.sqlEscape(.FacturakErrorMessage)))
                        End If
                    End If
                    query.AppendLine([String].Format(",{0} = '{1}'", FieldsFacturaEncabezado.FacturakXml.ToString, LORVAVEX.PROCNASA.Funciones.sqlEscape(.FacturakXml)))
                    If m_EncabezadoSchema IsNot Nothing Then
                        If m_EncabezadoSchema.Columns.Contains(FieldsFacturaEncabezado.FacturakUUID.ToString) Then
                            query.AppendLine([String].Format(",{0} = '{1}' ", FieldsFacturaEncabezado.FacturakUUID.ToString, LORVAVEX.PROCNASA.Funciones.sqlEscape(.FacturakUUID)))
                        End If
                    End If
                    ' The operation info's Id is treated as the payment document number here.
                    query.AppendLine([String].Format("where Num_Doc = {0} ", .Id))
                    Return SqlHelper.ExecuteNonQuery(query.ToString, ConnectionString)
                End With
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            Dim msg As String = [String].Format("-UpdateFeedBackInfo: En el query: {0} {1} {2}", query.ToString, vbNewLine, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' "where 1 &gt; 2" is never true, so the query returns no rows but still yields the table's
    ''' columns for the Contains checks above. The result is cached after the first success. An
    ''' error leaves the field Nothing, and the update methods then skip every optional column.
    ''' </summary>
    Private Sub FillEncabezadoSchema()
        Try
            If m_EncabezadoSchema Is Nothing Then
                Dim query As String = "select * from FacturaEncabezado where 1 > 2;"
                m_EncabezadoSchema = SqlHelper.ExecuteDatatable(query, ConnectionString)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Loads FacturaDetalle's column list into m_DetalleSchema with the same empty-result query,
    ''' caching and silent failure as FillEncabezadoSchema.
    ''' </summary>
    Private Sub FillDetalleSchema()
        Try
            If m_DetalleSchema Is Nothing Then
                Dim query As String = "select * from FacturaDetalle where 1 > 2;"
                m_DetalleSchema = SqlHelper.ExecuteDatatable(query, ConnectionString)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Marks one invoice header as processed without touching any other column. An id of zero or
    ''' below does nothing and raises no error.
    ''' </summary>
    Public Sub SimpleUpdate(idFacturaEncabezado As Integer)
        Try
            If idFacturaEncabezado > 0 Then
                Dim query As String
                ' FieldsFacturaEncabezado.Id is inserted by String.Format, so the column name
                ' comes from that member's formatted text.
                query = [String].Format("UPDATE FacturaEncabezado SET FacturakProcesado = 1 WHERE {0} = {1};", FieldsFacturaEncabezado.Id, idFacturaEncabezado)
                SqlHelper.ExecuteNonQuery(query.ToString, ConnectionString)
            End If
        Catch ex As Exception
            Dim msg As String = [String].Format("-UpdateFeedBackInfo: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when dbENC194 holds at least one row with the given UUID and a positive
    ''' Num_Doc. A null or empty UUID returns False without querying. Database errors are not caught
    ''' here and reach the caller unchanged.
    ''' </summary>
    Public Function GetFolioNumberFactRel(ByVal FactUUIDRel As String) As Boolean
        Dim RelFactBool As Boolean
        If Not String.IsNullOrEmpty(FactUUIDRel) Then

            Dim query As String
            query = [String].Format("Select FolioNumber From dbENC194 WHERE UUID = '{0}' And Num_Doc > 0;", LORVAVEX.PROCNASA.Funciones.sqlEscape(FactUUIDRel))
            Dim dt As System.Data.DataTable = SqlHelper.ExecuteDatatable(query.ToString, ConnectionString)
            ' A Nothing table and an empty table both give False.
            RelFactBool = dt IsNot Nothing AndAlso dt.Rows.Count > 0
        End If

        Return RelFactBool
    End Function
    ''' <summary>
    ''' Same as SimpleUpdate for PagoEncabezado, keyed on Num_Doc. Non-positive ids are skipped.
    ''' </summary>
    Public Sub SimpleUpdatePago(idPagoEncabezado As Integer)
        Try
            If idPagoEncabezado > 0 Then
                Dim query As String
                query = [String].Format("UPDATE PagoEncabezado SET FacturakProcesado = 1 WHERE Num_Doc = {0};", idPagoEncabezado)
                SqlHelper.ExecuteNonQuery(query.ToString, ConnectionString)
            End If
        Catch ex As Exception
            Dim msg As String = [String].Format("-UpdateFeedBackInfo: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub


#Region "Parsers de datos"

    ''' <summary>
    ''' Returns the trimmed field at the zero-based Position. The array length must exceed Position:
    ''' with three fields, positions 0 to 2 work and 3 throws. A null or empty array throws a
    ''' different message. Every error, including an index error from a negative Position, is
    ''' rethrown with this method's name in front.
    ''' </summary>
    Public Function GetStringValue(ByVal DataArray As String(), ByVal Position As Integer) As String
        Try
            If DataArray IsNot Nothing AndAlso DataArray.Length > 0 Then
                If DataArray.Length > Position Then
                    Return DataArray(Position).ToString.Trim()
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            Dim msg As String = [String].Format("CLS_GenericSQLInterfaseDAO.GetStringValue: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' With IsMandatory, the check rejects only a field with no characters at all. A field of only
    ''' spaces has a non-zero character count, passes, and comes back as an empty string after
    ''' trimming.
    ''' </summary>
    Public Function GetStringValue(ByVal DataArray As String(), ByVal Position As Integer, ByVal IsMandatory As Boolean) As String
        Try
            If DataArray IsNot Nothing AndAlso DataArray.Length > 0 Then
                If DataArray.Length > Position Then
                    If IsMandatory AndAlso String.IsNullOrEmpty(DataArray(Position).ToString.Trim) AndAlso DataArray(Position).ToArray.Length = 0 Then
                        Throw New Exception([String].Format("El valor en la posición {0} es obligatorio, favor de agregar el valor correspondiente.", Position))
                    End If
                    Return DataArray(Position).ToString.Trim()
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            Dim msg As String = [String].Format("CLS_GenericSQLInterfaseDAO.GetStringValue: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Commas are removed as thousands separators, so "1,234.50" becomes "1234.50" and returns
    ''' 1234.5. Val reads only the leading numeric part, so "12abc" gives 12 and "abc" or "" gives
    ''' 0. Its Double result converts implicitly to Decimal.
    ''' </summary>
    Public Function GetDecimalValue(ByVal DataArray As String(), ByVal Position As Integer) As Decimal
        Try
            If DataArray IsNot Nothing AndAlso DataArray.Length > 0 Then
                If DataArray.Length > Position Then
                    Dim valor As String = DataArray(Position)
                    If Not String.IsNullOrEmpty(valor) Then
                        valor = valor.Replace(",", "")
                    End If
                    If IsNumeric(Val(valor)) Then
                        Return Val(valor.ToString.Trim)
                    Else
                        Throw New Exception([String].Format("El valor especificado en la posición [{0}] no es numérica.", Position))
                    End If
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            Dim msg As String = [String].Format("CLS_GenericSQLInterfaseDAO.GetDecimalValue: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' With IsMandatory, any value that Val reads as zero is rejected, whether "0", "0.00", blank
    ''' or non-numeric text. A legitimate zero cannot pass a mandatory field.
    ''' </summary>
    Public Function GetDecimalValue(ByVal DataArray As String(), ByVal Position As Integer, ByVal IsMandatory As Boolean) As Decimal
        Try
            If DataArray IsNot Nothing AndAlso DataArray.Length > 0 Then
                If DataArray.Length > Position Then
                    Dim valor As String = DataArray(Position)
                    If Not String.IsNullOrEmpty(valor) Then
                        valor = valor.Replace(",", "")
                    End If
                    If IsNumeric(Val(valor)) Then
                        If IsMandatory And Val(valor.ToString.Trim) = 0 Then
                            Throw New Exception(String.Format("El campo de la posición {0} es obligatorio, favor de agregar el valor corespondiente.", Position))
                        Else
                            Return Val(valor.ToString.Trim)
                        End If
                    Else
                        Throw New Exception([String].Format("El valor especificado en la posición [{0}] no es numérica.", Position))
                    End If
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            ' The rethrown exception carries only the combined message text, not the original
            ' exception type.
            Dim msg As String = [String].Format("CLS_GenericSQLInterfaseDAO.GetDecimalValue: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

#End Region

#End Region

End Class
End Namespace
