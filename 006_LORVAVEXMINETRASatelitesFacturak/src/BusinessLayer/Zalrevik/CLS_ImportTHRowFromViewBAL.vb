' Maps one row of an invoice view onto a CLS_gMaestraInfo record, and provides helpers that read
' trimmed strings or decimals out of pipe-delimited field arrays. ImportRowFromView first turns a
' null VERSION into an empty string. It then fills each field of a new record from named columns,
' using empty strings, zero, False or Nothing for database nulls, and picks the periodicity and
' XML columns by view type. The two array helpers share one error path: they write a labelled
' message to the console and throw a new Exception carrying it. The constructor only copies the
' configured system connection string when one is set.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace BusinessLayer.Zalrevik
''' <summary>
''' Holds no state besides ConnectionString, and each method works only from its arguments, so one
''' instance can map any number of rows in turn.
''' </summary>
Public Class CLS_ImportTHRowFromViewBAL

    ''' <summary>
    ''' Left as Nothing when the configured value is null, empty or whitespace; callers may assign
    ''' it after construction.
    ''' </summary>
    Public Property ConnectionString As String

    Public Sub New()
        ' A blank configuration value is not copied, so the property keeps Nothing rather than an
        ' empty or whitespace string.
        If Not String.IsNullOrWhiteSpace(CONFIG.SystemConnectionString) Then
            ConnectionString = CONFIG.SystemConnectionString
        End If
    End Sub


    ''' <summary>
    ''' Returns a list with one record for a non-null row, and an empty list when RowFromView is
    ''' Nothing. It returns Nothing when any read or conversion throws, for example when a column
    ''' named below is absent from the row's table or a value cannot be cast to its property type.
    ''' Callers therefore have to test for Nothing as well as for Count = 0.
    ''' </summary>
    Public Function ImportRowFromView(ByVal RowFromView As DataRow, ByVal TypeView As CLS_ImportTHFromView_Info.Vistas) As List(Of CLS_gMaestraInfo)
        ' Created before the null check, so a Nothing row still yields an empty, non-null list.
        Dim Rows As New List(Of CLS_gMaestraInfo)
        If Not RowFromView Is Nothing Then
            Try
                ' Writes back into the caller's DataRow, so the row itself is changed. Doing this
                ' first means the version comparison and the Version assignment below see an empty
                ' string instead of DBNull.
                If IsDBNull(RowFromView("VERSION")) Then
                    RowFromView("VERSION") = ""
                End If

                ' Or evaluates both comparisons. A row with VERSION "3.3" or "3.2" takes this
                ' branch. Anything else, including the empty string set above, takes the Else
                ' branch, which maps the same columns with the same defaults.
                If RowFromView("VERSION") = "3.3" Or RowFromView("VERSION") = "3.2" Then ' Version 3.3 y 3.2
                    Dim RowGMaestra As New CLS_gMaestraInfo
                    With RowGMaestra
                        ' Needs no DBNull check, because a null VERSION was already replaced with
                        ' an empty string.
                        .Version = RowFromView("VERSION")

                        ' Every column below follows one pattern: copy the value when present,
                        ' otherwise store a neutral default, which is an empty string for text
                        ' columns.
                        If Not IsDBNull(RowFromView("TIPO_COMPROBANTE")) Then
                            .TipoComprobante = RowFromView("TIPO_COMPROBANTE")
                        Else
                            .TipoComprobante = ""
                        End If

                        If Not IsDBNull(RowFromView("FACTURA")) Then
                            .Folio = RowFromView("FACTURA")
                        Else
                            .Folio = ""
                        End If

                        If Not IsDBNull(RowFromView("SERIE")) Then
                            .Serie = RowFromView("SERIE")
                        Else
                            .Serie = ""
                        End If

                        If Not IsDBNull(RowFromView("UUID")) Then
                            .uuid = RowFromView("UUID")
                        Else
                            .uuid = ""
                        End If

                        If Not IsDBNull(RowFromView("ORIGEN")) Then
                            .Origen = RowFromView("ORIGEN")
                        Else
                            .Origen = ""
                        End If

                        If Not IsDBNull(RowFromView("FECHA_TIMBRADO")) Then
                            ' Convert.ToDateTime accepts a DateTime column as well as a parsable
                            ' string. A null leaves the property at Nothing, which is the default
                            ' of the property's type.
                            .FechaTimbrado = Convert.ToDateTime(RowFromView("FECHA_TIMBRADO"))
                        Else
                            .FechaTimbrado = Nothing
                        End If

                        If Not IsDBNull(RowFromView("NOMBRE_EMISOR")) Then
                            .RazonSocialEmisor = RowFromView("NOMBRE_EMISOR")
                        Else
                            .RazonSocialEmisor = ""
                        End If

                        If Not IsDBNull(RowFromView("NOMBRE_RECEPTOR")) Then
                            .RazonSocialReceptor = RowFromView("NOMBRE_RECEPTOR")
                        Else
                            .RazonSocialReceptor = ""
                        End If

                        If Not IsDBNull(RowFromView("RFC_EMISOR")) Then
                            .RFCEmisor = RowFromView("RFC_EMISOR")
                        Else
                            .RFCEmisor = ""
                        End If

                        If Not IsDBNull(RowFromView("RFC_RECEPTOR")) Then
                            .RFCReceptor = RowFromView("RFC_RECEPTOR")
                        Else
                            .RFCReceptor = ""
                        End If

                        If Not IsDBNull(RowFromView("FECHA_FACTURACION")) Then
                            .FechaFacturacion = Convert.ToDateTime(RowFromView("FECHA_FACTURACION"))
                        Else
                            .FechaFacturacion = Nothing
                        End If

                        If Not IsDBNull(RowFromView("FORMA_PAGO")) Then
                            .FormaDePago = RowFromView("FORMA_PAGO")
                        Else
                            .FormaDePago = ""
                        End If

                        If Not IsDBNull(RowFromView("METODO_PAGO")) Then
                            .MetodoDePago = RowFromView("METODO_PAGO")
                        Else
                            .MetodoDePago = ""
                        End If

                        If Not IsDBNull(RowFromView("MONEDA")) Then
                            .Moneda = RowFromView("MONEDA")
                        Else
                            .Moneda = ""
                        End If

                        If Not IsDBNull(RowFromView("TIPO_CAMBIO")) Then
                            ' Numeric columns default to 0R when null. A missing exchange rate,
                            ' subtotal, tax or total therefore reads as zero, and later code
                            ' cannot tell it apart from a real zero.
                            .TipoDeCambio = RowFromView("TIPO_CAMBIO")
                        Else
                            .TipoDeCambio = 0R
                        End If

                        If Not IsDBNull(RowFromView("SUBTOTAL")) Then
                            .Subtotal = RowFromView("SUBTOTAL")
                        Else
                            .Subtotal = 0R
                        End If

                        If Not IsDBNull(RowFromView("IVA")) Then
                            .Iva = RowFromView("IVA")
                        Else
                            .Iva = 0R
                        End If

                        If Not IsDBNull(RowFromView("TOTAL")) Then
                            .Total = RowFromView("TOTAL")
                        Else
                            .Total = 0R
                        End If

                        If Not IsDBNull(RowFromView("CANCELADO")) Then
                            ' A null cancellation flag is treated as not cancelled.
                            .Cancelado = RowFromView("CANCELADO")
                        Else
                            .Cancelado = False
                        End If

                        If Not IsDBNull(RowFromView("CLAVE_NOMINA")) Then
                            .ClaveNomina = RowFromView("CLAVE_NOMINA")
                        Else
                            .ClaveNomina = ""
                        End If

                        If Not IsDBNull(RowFromView("TIPO_NOMINA")) Then
                            .TipoNomina = RowFromView("TIPO_NOMINA")
                        Else
                            .TipoNomina = ""
                        End If

                        ' The view types expose periodicity and XML under different column names,
                        ' and this switch chooses which pair to read.
                        Select Case TypeView

                            ' Emitidos reads PERIODICIDAD_NOMINA and XML_CADENA.
                            Case CLS_ImportTHFromView_Info.Vistas.Emitidos

                                If Not IsDBNull(RowFromView("PERIODICIDAD_NOMINA")) Then
                                    .PeriodicidadPago = RowFromView("PERIODICIDAD_NOMINA")
                                Else
                                    .PeriodicidadPago = ""
                                End If

                                If Not IsDBNull(RowFromView("XML_CADENA")) Then
                                    .XML = RowFromView("XML_CADENA")
                                Else
                                    .XML = ""
                                End If

                            ' Recibidos reads PERIODICIDAD_PAGO and XML_VALUE instead. These
                            ' columns must exist in the row's table, otherwise the read throws and
                            ' the method returns Nothing.
                            Case CLS_ImportTHFromView_Info.Vistas.Recibidos

                                If Not IsDBNull(RowFromView("PERIODICIDAD_PAGO")) Then
                                    .PeriodicidadPago = RowFromView("PERIODICIDAD_PAGO")
                                Else
                                    .PeriodicidadPago = ""
                                End If

                                If Not IsDBNull(RowFromView("XML_VALUE")) Then
                                    .XML = RowFromView("XML_VALUE")
                                Else
                                    .XML = ""
                                End If

                            ' Any other enum value falls back to the Emitidos column names. A view
                            ' type whose table lacks those columns therefore makes the import
                            ' return Nothing.
                            Case Else

                                If Not IsDBNull(RowFromView("PERIODICIDAD_NOMINA")) Then
                                    .PeriodicidadPago = RowFromView("PERIODICIDAD_NOMINA")
                                Else
                                    .PeriodicidadPago = ""
                                End If

                                If Not IsDBNull(RowFromView("XML_CADENA")) Then
                                    .XML = RowFromView("XML_CADENA")
                                Else
                                    .XML = ""
                                End If

                        End Select
                    End With
                    ' Only one record is added, so a successful call returns a list with Count 1.
                    Rows.Add(RowGMaestra)
                Else ' Otras versiones
                    ' Rows with any other version are mapped with the same columns and defaults as
                    ' the branch above, so a change to one branch normally has to be made in the
                    ' other too.
                    Dim RowGMaestra As New CLS_gMaestraInfo
                    With RowGMaestra
                        ' VERSION was replaced with an empty string earlier if it was null, so
                        ' this condition always holds here and Version always receives the row's
                        ' value.
                        If Not IsDBNull(RowFromView("VERSION")) Then
                            .Version = RowFromView("VERSION")
                        End If

                        If Not IsDBNull(RowFromView("TIPO_COMPROBANTE")) Then
                            .TipoComprobante = RowFromView("TIPO_COMPROBANTE")
                        Else
                            .TipoComprobante = ""
                        End If

                        If Not IsDBNull(RowFromView("FACTURA")) Then
                            .Folio = RowFromView("FACTURA")
                        Else
                            .Folio = ""
                        End If

                        If Not IsDBNull(RowFromView("SERIE")) Then
                            .Serie = RowFromView("SERIE")
                        Else
                            .Serie = ""
                        End If

                        If Not IsDBNull(RowFromView("UUID")) Then
                            .uuid = RowFromView("UUID")
                        Else
                            .uuid = ""
                        End If

                        If Not IsDBNull(RowFromView("ORIGEN")) Then
                            .Origen = RowFromView("ORIGEN")
                        Else
                            .Origen = ""
                        End If

                        If Not IsDBNull(RowFromView("FECHA_TIMBRADO")) Then
                            .FechaTimbrado = Convert.ToDateTime(RowFromView("FECHA_TIMBRADO"))
                        Else
                            .FechaTimbrado = Nothing
                        End If

                        If Not IsDBNull(RowFromView("NOMBRE_EMISOR")) Then
                            .RazonSocialEmisor = RowFromView("NOMBRE_EMISOR")
                        Else
                            .RazonSocialEmisor = ""
                        End If

                        If Not IsDBNull(RowFromView("NOMBRE_RECEPTOR")) Then
                            .RazonSocialReceptor = RowFromView("NOMBRE_RECEPTOR")
                        Else
                            .RazonSocialReceptor = ""
                        End If

                        If Not IsDBNull(RowFromView("RFC_EMISOR")) Then
                            .RFCEmisor = RowFromView("RFC_EMISOR")
                        Else
                            .RFCEmisor = ""
                        End If

                        If Not IsDBNull(RowFromView("RFC_RECEPTOR")) Then
                            .RFCReceptor = RowFromView("RFC_RECEPTOR")
                        Else
                            .RFCReceptor = ""
                        End If

                        If Not IsDBNull(RowFromView("FECHA_FACTURACION")) Then
                            .FechaFacturacion = Convert.ToDateTime(RowFromView("FECHA_FACTURACION"))
                        Else
                            .FechaFacturacion = Nothing
                        End If

                        If Not IsDBNull(RowFromView("FORMA_PAGO")) Then
                            .FormaDePago = RowFromView("FORMA_PAGO")
                        Else
                            .FormaDePago = ""
                        End If

                        If Not IsDBNull(RowFromView("METODO_PAGO")) Then
                            .MetodoDePago = RowFromView("METODO_PAGO")
                        Else
                            .MetodoDePago = ""
                        End If

                        If Not IsDBNull(RowFromView("MONEDA")) Then
                            .Moneda = RowFromView("MONEDA")
                        Else
                            .Moneda = ""
                        End If

                        If Not IsDBNull(RowFromView("TIPO_CAMBIO")) Then
                            .TipoDeCambio = RowFromView("TIPO_CAMBIO")
                        Else
                            .TipoDeCambio = 0R
                        End If

                        If Not IsDBNull(RowFromView("SUBTOTAL")) Then
                            .Subtotal = RowFromView("SUBTOTAL")
                        Else
                            .Subtotal = 0R
                        End If

                        If Not IsDBNull(RowFromView("IVA")) Then
                            .Iva = RowFromView("IVA")
                        Else
                            .Iva = 0R
                        End If

                        If Not IsDBNull(RowFromView("TOTAL")) Then
                            .Total = RowFromView("TOTAL")
                        Else
                            .Total = 0R
                        End If

                        If Not IsDBNull(RowFromView("CANCELADO")) Then
                            .Cancelado = RowFromView("CANCELADO")
                        Else
                            .Cancelado = False
                        End If

                        If Not IsDBNull(RowFromView("CLAVE_NOMINA")) Then
                            .ClaveNomina = RowFromView("CLAVE_NOMINA")
                        Else
                            .ClaveNomina = ""
                        End If

                        If Not IsDBNull(RowFromView("TIPO_NOMINA")) Then
                            .TipoNomina = RowFromView("TIPO_NOMINA")
                        Else
                            .TipoNomina = ""
                        End If

                        ' Same column selection by view type as in the first branch: Recibidos
                        ' uses PERIODICIDAD_PAGO and XML_VALUE, and every other value uses
                        ' PERIODICIDAD_NOMINA and XML_CADENA.
                        Select Case TypeView
                            Case CLS_ImportTHFromView_Info.Vistas.Emitidos

                                If Not IsDBNull(RowFromView("PERIODICIDAD_NOMINA")) Then
                                    .PeriodicidadPago = RowFromView("PERIODICIDAD_NOMINA")
                                Else
                                    .PeriodicidadPago = ""
                                End If

                                If Not IsDBNull(RowFromView("XML_CADENA")) Then
                                    .XML = RowFromView("XML_CADENA")
                                Else
                                    .XML = ""
                                End If

                            Case CLS_ImportTHFromView_Info.Vistas.Recibidos
                                If Not IsDBNull(RowFromView("PERIODICIDAD_PAGO")) Then
                                    .PeriodicidadPago = RowFromView("PERIODICIDAD_PAGO")
                                Else
                                    .PeriodicidadPago = ""
                                End If

                                If Not IsDBNull(RowFromView("XML_VALUE")) Then
                                    .XML = RowFromView("XML_VALUE")
                                Else
                                    .XML = ""
                                End If

                            Case Else
                                If Not IsDBNull(RowFromView("PERIODICIDAD_NOMINA")) Then
                                    .PeriodicidadPago = RowFromView("PERIODICIDAD_NOMINA")
                                Else
                                    .PeriodicidadPago = ""
                                End If

                                If Not IsDBNull(RowFromView("XML_CADENA")) Then
                                    .XML = RowFromView("XML_CADENA")
                                Else
                                    .XML = ""
                                End If
                        End Select
                    End With
                    Rows.Add(RowGMaestra)
                End If
            Catch ex As Exception
                ' Any exception is absorbed and reported only as a Nothing result. Its message and
                ' type are neither logged nor rethrown, so a missing column and a bad cast look
                ' the same to the caller.
                Return Nothing
            End Try
        End If
        ' Reached with an empty list when RowFromView is Nothing, or with the single mapped
        ' record.
        Return Rows
    End Function

    ''' <summary>
    ''' Returns the trimmed element at Position from an array made by splitting a record on |.
    ''' Example: for {"A", " 12 "}, Position 1 returns "12", and Position 2 fails the length check.
    ''' A negative Position or a Nothing element also throws, and every failure ends in the Catch
    ''' below.
    ''' </summary>
    Public Function GetStringValue(ByVal DataArray() As String, ByVal Position As Integer) As String
        Try
            If Not DataArray Is Nothing AndAlso DataArray.Length > 0 Then
                ' For a non-negative Position, Length > Position means the index is in range: a
                ' length of 3 allows positions 0 to 2.
                If DataArray.Length > Position Then
                    Return DataArray(Position).ToString().Trim()
                Else 'Si el array no tiene la longitud necesaria para obtener el valor de la posicion solicitada
                    ' Thrown inside the Try, so it is caught below and thrown again with the
                    ' method label in front.
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else 'Si el array es nulo o no cuenta con datos
                ' A Nothing or zero-length array is rejected before any index is read.
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            ' The message gets a fixed label, is printed to the console and is thrown as a plain
            ' Exception. Callers receive only the text, not the original exception type or stack
            ' trace.
            Dim ErrorMsg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetStringValue: {0}", ex.Message)
            Console.WriteLine(ErrorMsg)
            Throw New Exception(ErrorMsg)
        End Try
    End Function

    ''' <summary>
    ''' Converts the element at Position to Decimal after removing commas. Val reads the longest
    ''' leading number and skips spaces, so "1,234.50" becomes "1234.50" and then 1234.5, "12abc"
    ''' yields 12, and "abc" yields 0.
    ''' </summary>
    Public Function GetDecimalValue(ByVal DataArray() As String, ByVal Position As Integer) As Decimal
        Try
            If Not DataArray Is Nothing AndAlso DataArray.Length > 0 Then
                If DataArray.Length > Position Then
                    Dim Value As String = DataArray(Position)
                    ' Every comma is removed, not only thousands separators, so a value written as
                    ' "12,5" becomes "125" and is read as 125.
                    If Not String.IsNullOrEmpty(Value) Then
                        'Elimina el separador de miles
                        Value = Value.Replace(",", "")
                    End If
                    If IsNumeric(Val(Value)) Then
                        ' Val returns a Double, which is converted implicitly to the Decimal
                        ' return type. Fractions that a Double cannot hold exactly can therefore
                        ' differ slightly from the text.
                        Return Val(Value.ToString().Trim())
                    Else ' Si el valor especificado no es númerico
                        Throw New Exception(String.Format("El valor especificado en la posición [{0}] no es numérica.", Position))
                    End If
                Else 'Si el array no tiene la longitud necesaria para obtener el valor de la posicion solicitada
                    ' Same length rule as GetStringValue: Position has to be smaller than the
                    ' number of pipe-separated values.
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else 'Si el array es nulo o no cuenta con datos
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            ' Same wrapping as GetStringValue, but with this method's label, so console output
            ' shows which helper failed and at which position when the value was rejected.
            Dim ErrorMsg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetDecimalValue: {0}", ex.Message)
            Console.WriteLine(ErrorMsg)
            Throw New Exception(ErrorMsg)
        End Try
    End Function
End Class
End Namespace
