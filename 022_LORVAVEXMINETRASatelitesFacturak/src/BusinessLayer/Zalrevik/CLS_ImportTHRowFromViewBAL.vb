' Turns one row read from a database view of invoice records into a gMaestra entity, and offers
' helpers that pull a trimmed string or a decimal out of an array of split fields.
' ImportRowFromView first normalises the VERSION column and uses it to pick one of two
' construction styles. Both styles copy the same columns, putting "", 0, False or Nothing in place
' of DBNull, and then choose the periodicity and XML columns by view type. The constructor copies
' the global system connection string into ConnectionString only when that value is non-blank. The
' value helpers log any failure to the console and rethrow it, while ImportRowFromView hides
' failures by returning Nothing.
Namespace BusinessLayer.Zalrevik
Public Class CLS_ImportTHRowFromViewBAL

    ''' <summary>
    ''' Stays Nothing when the global configuration value is null, empty or whitespace, because the
    ''' constructor then skips the assignment.
    ''' </summary>
    Public Property ConnectionString As String

    Sub New()

        If String.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) = False Then
            ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If

    End Sub

    ''' <summary>
    ''' There are three outcomes. A list with exactly one entity means success, an empty list means
    ''' RowFromView was Nothing, and Nothing means a column read or conversion threw, so callers
    ''' must tell an empty list apart from Nothing. For example, a Recibidos row with no XML_VALUE
    ''' column, or a FECHA_FACTURACION value that cannot convert to a date, ends in Nothing.
    ''' </summary>
    Public Function ImportRowFromView(RowFromView As DataRow, TypeView As Entity.CLS_ImportTHFromView_Info.Vistas) As List(Of Entity.CLS_gMaestraInfo)
        Dim Result As New List(Of Entity.CLS_gMaestraInfo)
        Dim ThereIsNoError As Boolean = True

        If RowFromView Is Nothing = False Then

            Try
                ' The DBNull check writes "" into the caller's own row, so the DataRow passed in
                ' is changed. This makes the version comparison below work on a string, and such
                ' rows fall to the second branch.
                If IsDBNull(RowFromView.Item("VERSION")) Then
                    RowFromView.Item("VERSION") = ""
                End If

                ' Only the exact strings "3.3" and "3.2" take this branch; values such as "3.0",
                ' "3.30" or "" go to the else branch. Both branches copy the same columns with the
                ' same defaults, so moving a column means editing both.
                If RowFromView.Item("VERSION") = "3.3" Or RowFromView.Item("VERSION") = "3.2" Then
                    'version >= 3.0 (3.2 y 3.3)

                    Dim NewGMaestraFromView As New Entity.CLS_gMaestraInfo With {
                        .Version = RowFromView.Item("VERSION"),
                        .TipoComprobante = If(IsDBNull(RowFromView.Item("TIPO_COMPROBANTE")) = False, RowFromView.Item("TIPO_COMPROBANTE"), ""),
                        .Folio = If(IsDBNull(RowFromView.Item("FACTURA")) = False, RowFromView.Item("FACTURA"), ""),
                        .Serie = If(IsDBNull(RowFromView.Item("SERIE")) = False, RowFromView.Item("SERIE"), ""),
                        .uuid = If(IsDBNull(RowFromView.Item("UUID")) = False, RowFromView.Item("UUID"), ""),
                        .Origen = If(IsDBNull(RowFromView.Item("ORIGEN")) = False, RowFromView.Item("ORIGEN"), ""),
                        .FechaTimbrado = If(IsDBNull(RowFromView.Item("FECHA_TIMBRADO")) = False, Convert.ToDateTime(RowFromView.Item("FECHA_TIMBRADO")), Nothing),
                        .RazonSocialEmisor = If(IsDBNull(RowFromView.Item("NOMBRE_EMISOR")) = False, RowFromView.Item("NOMBRE_EMISOR"), ""),
                        .RazonSocialReceptor = If(IsDBNull(RowFromView.Item("NOMBRE_RECEPTOR")) = False, RowFromView.Item("NOMBRE_RECEPTOR"), ""),
                        .RFCEmisor = If(IsDBNull(RowFromView.Item("RFC_EMISOR")) = False, RowFromView.Item("RFC_EMISOR"), ""),
                        .RFCReceptor = If(IsDBNull(RowFromView.Item("RFC_RECEPTOR")) = False, RowFromView.Item("RFC_RECEPTOR"), ""),
                        .FechaFacturacion = If(IsDBNull(RowFromView.Item("FECHA_FACTURACION")) = False, Convert.ToDateTime(RowFromView.Item("FECHA_FACTURACION")), Nothing),
                        .FormaDePago = If(IsDBNull(RowFromView.Item("FORMA_PAGO")) = False, RowFromView.Item("FORMA_PAGO"), ""),
                        .MetodoDePago = If(IsDBNull(RowFromView.Item("METODO_PAGO")) = False, RowFromView.Item("METODO_PAGO"), ""),
                        .Moneda = If(IsDBNull(RowFromView.Item("MONEDA")) = False, RowFromView.Item("MONEDA"), ""),
                        .TipoDeCambio = If(IsDBNull(RowFromView.Item("TIPO_CAMBIO")) = False, RowFromView.Item("TIPO_CAMBIO"), 0),
                        .Subtotal = If(IsDBNull(RowFromView.Item("SUBTOTAL")) = False, RowFromView.Item("SUBTOTAL"), 0),
                        .Iva = If(IsDBNull(RowFromView.Item("IVA")) = False, RowFromView.Item("IVA"), 0),
                        .Total = If(IsDBNull(RowFromView.Item("TOTAL")) = False, RowFromView.Item("TOTAL"), 0),
                        .Cancelado = If(IsDBNull(RowFromView.Item("CANCELADO")) = False, RowFromView.Item("CANCELADO"), False),
                        .ClaveNomina = If(IsDBNull(RowFromView.Item("CLAVE_NOMINA")) = False, RowFromView.Item("CLAVE_NOMINA"), ""),
                        .TipoNomina = If(IsDBNull(RowFromView.Item("TIPO_NOMINA")) = False, RowFromView.Item("TIPO_NOMINA"), "")
                    }

                    ' Emitidos, and any view value not listed, read PERIODICIDAD_NOMINA and
                    ' XML_CADENA. Only Recibidos reads PERIODICIDAD_PAGO and XML_VALUE, so the row
                    ' must carry the column pair that matches its view type.
                    Select Case TypeView
                        Case Entity.CLS_ImportTHFromView_Info.Vistas.Emitidos
                            With NewGMaestraFromView
                                .PeriodicidadPago = If(IsDBNull(RowFromView.Item("PERIODICIDAD_NOMINA")) = False, RowFromView.Item("PERIODICIDAD_NOMINA"), "")
                                .XML = If(IsDBNull(RowFromView.Item("XML_CADENA")) = False, RowFromView.Item("XML_CADENA"), "")
                            End With
                        Case Entity.CLS_ImportTHFromView_Info.Vistas.Recibidos
                            With NewGMaestraFromView
                                .PeriodicidadPago = If(IsDBNull(RowFromView.Item("PERIODICIDAD_PAGO")) = False, RowFromView.Item("PERIODICIDAD_PAGO"), "")
                                .XML = If(IsDBNull(RowFromView.Item("XML_VALUE")) = False, RowFromView.Item("XML_VALUE"), "")
                            End With
                        Case Else
                            With NewGMaestraFromView
                                .PeriodicidadPago = If(IsDBNull(RowFromView.Item("PERIODICIDAD_NOMINA")) = False, RowFromView.Item("PERIODICIDAD_NOMINA"), "")
                                .XML = If(IsDBNull(RowFromView.Item("XML_CADENA")) = False, RowFromView.Item("XML_CADENA"), "")
                            End With
                    End Select

                    ' Exactly one entity is added per row. Any exception raised before this point
                    ' means nothing is added, because the catch returns Nothing.
                    With Result
                        .Add(NewGMaestraFromView)
                    End With


                Else
                    'version <= 2.2 (2.2)
                    Dim NewGMaestraFromView As New Entity.CLS_gMaestraInfo

                    With NewGMaestraFromView
                        ' A DBNull VERSION was already replaced with "" above, so this test passes
                        ' and such rows get an empty Version.
                        If IsDBNull(RowFromView.Item("VERSION")) = False Then .Version = RowFromView.Item("VERSION")
                        .TipoComprobante = If(IsDBNull(RowFromView.Item("TIPO_COMPROBANTE")) = False, RowFromView.Item("TIPO_COMPROBANTE"), "")
                        .Folio = If(IsDBNull(RowFromView.Item("FACTURA")) = False, RowFromView.Item("FACTURA"), "")
                        .Serie = If(IsDBNull(RowFromView.Item("SERIE")) = False, RowFromView.Item("SERIE"), "")
                        .uuid = If(IsDBNull(RowFromView.Item("UUID")) = False, RowFromView.Item("UUID"), "")
                        .Origen = If(IsDBNull(RowFromView.Item("ORIGEN")) = False, RowFromView.Item("ORIGEN"), "")
                        ' Convert.ToDateTime accepts a DateTime or a parseable date string. A
                        ' DBNull column assigns Nothing, which becomes the type's default value if
                        ' the property is a value type.
                        .FechaTimbrado = If(IsDBNull(RowFromView.Item("FECHA_TIMBRADO")) = False, Convert.ToDateTime(RowFromView.Item("FECHA_TIMBRADO")), Nothing)
                        .RazonSocialEmisor = If(IsDBNull(RowFromView.Item("NOMBRE_EMISOR")) = False, RowFromView.Item("NOMBRE_EMISOR"), "")
                        .RazonSocialReceptor = If(IsDBNull(RowFromView.Item("NOMBRE_RECEPTOR")) = False, RowFromView.Item("NOMBRE_RECEPTOR"), "")
                        .RFCEmisor = If(IsDBNull(RowFromView.Item("RFC_EMISOR")) = False, RowFromView.Item("RFC_EMISOR"), "")
                        .RFCReceptor = If(IsDBNull(RowFromView.Item("RFC_RECEPTOR")) = False, RowFromView.Item("RFC_RECEPTOR"), "")
                        .FechaFacturacion = If(IsDBNull(RowFromView.Item("FECHA_FACTURACION")) = False, Convert.ToDateTime(RowFromView.Item("FECHA_FACTURACION")), Nothing)
                        .FormaDePago = If(IsDBNull(RowFromView.Item("FORMA_PAGO")) = False, RowFromView.Item("FORMA_PAGO"), "")
                        .MetodoDePago = If(IsDBNull(RowFromView.Item("METODO_PAGO")) = False, RowFromView.Item("METODO_PAGO"), "")
                        .Moneda = If(IsDBNull(RowFromView.Item("MONEDA")) = False, RowFromView.Item("MONEDA"), "")
                        ' The amounts are assigned late-bound from the column values, and a DBNull
                        ' amount becomes 0 instead of failing.
                        .TipoDeCambio = If(IsDBNull(RowFromView.Item("TIPO_CAMBIO")) = False, RowFromView.Item("TIPO_CAMBIO"), 0)
                        .Subtotal = If(IsDBNull(RowFromView.Item("SUBTOTAL")) = False, RowFromView.Item("SUBTOTAL"), 0)
                        .Iva = If(IsDBNull(RowFromView.Item("IVA")) = False, RowFromView.Item("IVA"), 0)
                        .Total = If(IsDBNull(RowFromView.Item("TOTAL")) = False, RowFromView.Item("TOTAL"), 0)
                        ' A DBNull CANCELADO is treated as not cancelled.
                        .Cancelado = If(IsDBNull(RowFromView.Item("CANCELADO")) = False, RowFromView.Item("CANCELADO"), False)
                        .ClaveNomina = If(IsDBNull(RowFromView.Item("CLAVE_NOMINA")) = False, RowFromView.Item("CLAVE_NOMINA"), "")
                        .TipoNomina = If(IsDBNull(RowFromView.Item("TIPO_NOMINA")) = False, RowFromView.Item("TIPO_NOMINA"), "")

                        ' This uses the same view-type mapping as the first branch, so the two
                        ' Select blocks must stay in step.
                        Select Case TypeView
                            Case Entity.CLS_ImportTHFromView_Info.Vistas.Emitidos
                                .PeriodicidadPago = If(IsDBNull(RowFromView.Item("PERIODICIDAD_NOMINA")) = False, RowFromView.Item("PERIODICIDAD_NOMINA"), "")
                                .XML = If(IsDBNull(RowFromView.Item("XML_CADENA")) = False, RowFromView.Item("XML_CADENA"), "")
                            Case Entity.CLS_ImportTHFromView_Info.Vistas.Recibidos
                                .PeriodicidadPago = If(IsDBNull(RowFromView.Item("PERIODICIDAD_PAGO")) = False, RowFromView.Item("PERIODICIDAD_PAGO"), "")
                                .XML = If(IsDBNull(RowFromView.Item("XML_VALUE")) = False, RowFromView.Item("XML_VALUE"), "")
                            Case Else
                                .PeriodicidadPago = If(IsDBNull(RowFromView.Item("PERIODICIDAD_NOMINA")) = False, RowFromView.Item("PERIODICIDAD_NOMINA"), "")
                                .XML = If(IsDBNull(RowFromView.Item("XML_CADENA")) = False, RowFromView.Item("XML_CADENA"), "")
                        End Select
                    End With
                    Result.Add(NewGMaestraFromView)
                End If
            Catch ex As Exception
                ' The exception is dropped without logging, and the half-built entity and the list
                ' are discarded.
                Return Nothing
            End Try

        End If

        ' Reached on success with one item, or with an empty list when RowFromView was Nothing.
        Return Result

    End Function

    ''' <summary>
    ''' Returns the element at Position with surrounding spaces removed. For example, {"A", " B "}
    ''' with Position 1 gives "B", and with Position 2 it fails the length check. A negative
    ''' Position passes that check, and the index itself throws; the catch wraps that exception like
    ''' the others.
    ''' </summary>
    Public Function GetStringValue(DataArray As String(), Position As Integer) As String
        Try
            ' A Nothing or zero-length array is rejected before the position is tested, and this
            ' produces a different message from an index that is too large.
            If DataArray Is Nothing = False AndAlso DataArray.Length > 0 Then
                If DataArray.Length > Position Then
                    Return DataArray(Position).ToString.Trim
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            ' The catch logs to the console and then throws a new Exception whose message starts
            ' with the fixed prefix. Only the message text of the inner exception is kept, not its
            ' type or stack trace.
            Dim message As String = String.Format("CLS_GenericSQLInterfaseDAO.GetStringValue: {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function
    ''' <summary>
    ''' Parses the element at Position as a decimal, using the same array and position checks as
    ''' GetStringValue. Commas are stripped before parsing, so "1,234.50" becomes "1234.50" and
    ''' returns 1234.5. A blank field returns 0.
    ''' </summary>
    Public Function GetDecimalValue(DataArray As String(), Position As Integer) As Decimal
        Try
            If DataArray Is Nothing = False AndAlso DataArray.Length > 0 Then
                If DataArray.Length > Position Then
                    Dim Value As String = DataArray(Position)
                    If String.IsNullOrEmpty(Value) = False Then
                        ' Commas are treated as thousands separators and removed. A value that
                        ' uses a comma as its decimal mark, such as "12,5", becomes "125".
                        Value = Value.Replace(",", "")
                    End If

                    ' Val reads only the leading numeric characters, uses "." as the decimal
                    ' separator whatever the culture, and returns 0 when none are found. A blank
                    ' field gives 0, while text such as "abc" or "12abc" is rejected as non-numeric.
                    If String.IsNullOrWhiteSpace(Value) OrElse IsNumeric(Value) Then
                        ' Val returns a Double, which CDec then converts, so precision is limited
                        ' to what a Double holds. For example, "1234.50" gives 1234.5.
                        Return CDec(Val(Value.ToString.Trim))
                    Else
                        ' The message reports the zero-based position so the failing field can be
                        ' found in the source line.
                        Throw New Exception(String.Format("El valor especificado en la posición [{0}] no es numérica.", Position))
                    End If
                Else
                    ' This is reached when Position is at or beyond the array length, meaning the
                    ' line had fewer separated fields than expected.
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            ' Every error, including the ones thrown above, is logged once and rethrown with this
            ' prefix in front of the original message.
            Dim message As String = String.Format("CLS_GenericSQLInterfaseDAO.GetDecimalValue: {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function

End Class
End Namespace
