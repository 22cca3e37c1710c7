' Turns pipe-delimited text files into lists of CLS_gMaestraInfo and then moves each file into a
' monthly "processed" folder. Each line is split on "|", and only lines whose field 1 is "3.3" or
' "3.2" produce a record. ImportTxtFile reads 23 fields with plain conversions.
' ImportTxtFileBrinoTix reads 44 fields and passes them through the validation helpers, which
' truncate, check required values and check numeric ranges. While a BrinoTix file is being read,
' the fields StrData and msgerror hold the current line, so every validation error names the
' failing record. Any error aborts the whole file, and a file that fails is left where it was.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.PROCNASA.[GLOBAL]

Namespace BusinessLayer.Zalrevik
Public Class CLS_ImportTxtFileBAL
    ''' <summary>
    ''' Filled from CONFIG.SystemConnectionString only when that setting is not blank; otherwise it
    ''' stays Nothing.
    ''' </summary>
    Public Property ConnectionString As String
    Private StrData As String = ""
    ''' <summary>
    ''' Rebuilt for each BrinoTix line before that line's fields are validated.
    ''' StringRequiredValidation and IntValidation prefix their messages with it, so outside that
    ''' loop it still holds the last line read.
    ''' </summary>
    Private msgerror As String = ""

    Public Sub New()
        If Not String.IsNullOrWhiteSpace(CONFIG.SystemConnectionString) Then
            ConnectionString = CONFIG.SystemConnectionString
        End If

    End Sub

    ''' <summary>
    ''' Returns the parsed records. One bad line throws, so the caller gets no partial list and the
    ''' file is not moved.
    ''' </summary>
    Public Function ImportTxtFile(ByVal FilePath As String, ByVal ProcessedPath As String, ByVal ErrorPath As String) As List(Of CLS_gMaestraInfo)
        Dim ComprobanteInfo As New List(Of CLS_gMaestraInfo)
        ' A null or empty path returns an empty list without touching the disk. A path to a file
        ' that does not exist also returns an empty list, without an error.
        If String.IsNullOrEmpty(FilePath) Then
            Return ComprobanteInfo
        End If

        Dim file As New IO.FileInfo(FilePath)
        Dim Path = file.FullName
        Dim sr As IO.StreamReader = Nothing
        Try

            If IO.File.Exists(FilePath) Then
                ' Read with the system default encoding rather than a fixed one, so accented text
                ' depends on the machine's code page.
                sr = New IO.StreamReader(Path, System.Text.Encoding.Default)

                If Not sr Is Nothing Then
                    While Not sr.EndOfStream
                        Dim s As String = sr.ReadLine
                        If s IsNot Nothing Then
                            ' Field 0 is whatever precedes the first "|", so data starts at index
                            ' 1.
                            Dim arr = s.Split("|")

                            ' The line must split into at least 26 parts, which means at least 25
                            ' separators. With 25 separators, 26 - 2 = 24 passes; with 24
                            ' separators, 25 - 2 = 23 fails. Only indexes 1 to 23 are read.
                            If (arr.Length - 2) < 24 Then
                                Throw New Exception("El layout no cuenta con el formato adecuado.")
                            End If
                            ' Lines with any other version, such as headers, are skipped silently.
                            If arr(1) = "3.3" Or arr(1) = "3.2" Then
                                ' Dates go through Convert.ToDateTime and so follow the current
                                ' culture. Cancelado is true for any non-zero value, so a blank
                                ' field becomes 0 and therefore false.
                                ComprobanteInfo.Add(New CLS_gMaestraInfo With {
                                                   .Version = GetStringValue(arr, 1),
                                                   .TipoComprobante = GetStringValue(arr, 2),
                                                   .Folio = GetStringValue(arr, 3),
                                                   .Serie = GetStringValue(arr, 4),
                                                   .uuid = GetStringValue(arr, 5),
                                                   .Origen = GetStringValue(arr, 6),
                                                   .FechaTimbrado = Convert.ToDateTime(GetStringValue(arr, 7)),
                                                   .RazonSocialEmisor = GetStringValue(arr, 8),
                                                   .RazonSocialReceptor = GetStringValue(arr, 9),
                                                   .RFCEmisor = GetStringValue(arr, 10),
                                                   .RFCReceptor = GetStringValue(arr, 11),
                                                   .FechaFacturacion = Convert.ToDateTime(GetStringValue(arr, 12)),
                                                   .FormaDePago = GetStringValue(arr, 13),
                                                   .MetodoDePago = GetStringValue(arr, 14),
                                                   .Moneda = GetStringValue(arr, 15),
                                                   .TipoDeCambio = Convert.ToDouble(GetDecimalValue(arr, 16)),
                                                   .Subtotal = Convert.ToDouble(GetDecimalValue(arr, 17)),
                                                   .Iva = Convert.ToDouble(GetDecimalValue(arr, 18)),
                                                   .Total = Convert.ToDouble(GetDecimalValue(arr, 19)),
                                                   .Cancelado = Convert.ToBoolean(GetDecimalValue(arr, 20)),
                                                   .ClaveNomina = GetStringValue(arr, 21),
                                                   .TipoNomina = GetStringValue(arr, 22),
                                                   .PeriodicidadPago = GetStringValue(arr, 23)
                                                           })
                            End If
                        End If

                    End While
                    ' The reader must be closed before the file can be moved; the second Close in
                    ' Finally does no harm.
                    sr.Close()

                    ' Processed files go into a subfolder named "_" plus the current year and
                    ' month (yyyyMM), so each month gets its own folder.
                    ProcessedPath &= String.Format("\{0}", Format(Now, "_yyyyMM"))
                    If Not IO.Directory.Exists(ProcessedPath) Then IO.Directory.CreateDirectory(ProcessedPath)

                    Dim processedFile As String = IO.Path.Combine(ProcessedPath, file.Name)
                    ' File.Move fails if the target exists, so a same-named file from an earlier
                    ' run is deleted and replaced.
                    If System.IO.File.Exists(processedFile) Then System.IO.File.Delete(processedFile)
                    System.IO.File.Move(Path, processedFile)
                End If
            End If
        Catch ex As Exception
            ' Only the message is carried forward, so callers see neither the original exception
            ' type nor its stack.
            Throw New Exception(ex.Message)

        Finally
            If sr IsNot Nothing Then sr.Close()
        End Try
        Return ComprobanteInfo
    End Function

    ''' <summary>
    ''' Returns the trimmed field at Position. It throws when the array is empty or too short, so a
    ''' missing column stops the line instead of yielding Nothing.
    ''' </summary>
    Function GetStringValue(ByVal DataArray As String(), ByVal Position As Integer) As String
        Try
            If DataArray Is Nothing OrElse DataArray.Length <= 0 Then
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            Else
                If DataArray.Length <= Position Then Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
            End If

            Return DataArray(Position).ToString().Trim()
        Catch ex As Exception

            Dim Message As String = String.Format("CLS_GenericSQLInterfaseDAO.GetStringValue: {0}", ex.Message)
            Console.WriteLine(Message)
            ' The message is logged to the console here, and then its text travels up through the
            ' import method's catch.
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Commas are stripped as thousands separators, so "1,234.50" becomes 1234.5. Val reads only
    ''' the leading numeric part with a period as the decimal point, whatever the culture: "12abc"
    ''' is rejected as non-numeric and "" gives 0.
    ''' </summary>
    Function GetDecimalValue(ByVal DataArray As String(), ByVal Position As Integer) As Decimal
        Try
            If DataArray Is Nothing OrElse DataArray.Length <= 0 Then
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            Else
                If DataArray.Length <= Position Then Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
            End If

            Dim v As String = DataArray(Position)

            If Not String.IsNullOrEmpty(v) Then
                v = v.Replace(",", "")
            End If

            ' Blank or whitespace-only values pass this check and come out as 0, so an empty
            ' amount is never reported as missing.
            If Not (String.IsNullOrWhiteSpace(v) OrElse IsNumeric(v)) Then Throw New Exception(String.Format("El valor especificado en la posición [{0}] no es numérica.", Position))
            Return Val(v.ToString().Trim())

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_GenericSQLInterfaseDAO.GetDecimalValue: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function


#Region "BrinoTix"
    ''' <summary>
    ''' Same flow as ImportTxtFile, with 44 data columns, stricter per-field validation and optional
    ''' Observaciones and ExtraNumerico fields.
    ''' </summary>
    Public Function ImportTxtFileBrinoTix(ByVal FilePath As String, ByVal ProcessedPath As String, ByVal ErrorPath As String) As List(Of CLS_gMaestraInfo)

        Dim ComprobanteInfo As New List(Of CLS_gMaestraInfo)

        If String.IsNullOrEmpty(FilePath) Then
            Return ComprobanteInfo
        End If

        Dim file As New IO.FileInfo(FilePath)
        Dim Path = file.FullName
        Dim sr As IO.StreamReader = Nothing
        Try

            If IO.File.Exists(FilePath) Then
                sr = New IO.StreamReader(Path, System.Text.Encoding.Default)

                If Not sr Is Nothing Then
                    While Not sr.EndOfStream
                        StrData = sr.ReadLine
                        ' Set before any field is read, so every validation message for this line
                        ' starts with the raw record.
                        msgerror = "Fallo el registro: " + StrData + " " + vbNewLine
                        If StrData IsNot Nothing Then
                            Dim arr = StrData.Split("|")
                            ' Requires at least 46 parts, so indexes up to 45 exist. Index 24 is
                            ' never read, and Observaciones start at index 25.
                            If (arr.Length - 2) < 44 Then
                                Throw New Exception(msgerror + "El layout no cuenta con el formato adecuado.")
                            End If
                            If arr(1) = "3.3" Or arr(1) = "3.2" Then
                                ' Over-long text is cut to its limit rather than rejected; a
                                ' seven-character Folio keeps its first six characters. The
                                ' amounts are converted from Decimal to String for IntValidation,
                                ' which returns them as strings.
                                ComprobanteInfo.Add(New CLS_gMaestraInfo With {
                                                   .Version = StringRequiredValidation(GetStringValue(arr, 1), 10, True, 0, "Version"),
                                                   .TipoComprobante = StringRequiredValidation(GetStringValue(arr, 2), 40, True, 2, "TipoComprobante"),
                                                   .Folio = StringRequiredValidation(GetStringValue(arr, 3), 6, True, 0, "Folio"),
                                                   .Serie = StringRequiredValidation(GetStringValue(arr, 4), 10, False),
                                                   .uuid = StringRequiredValidation(GetStringValue(arr, 5), 50, True, 0, "UUID"),
                                                   .Origen = StringRequiredValidation(GetStringValue(arr, 6), 50, True, 0, "Origen"),
                                                   .FechaTimbrado = ParseDate(GetStringValue(arr, 7)),
                                                   .RazonSocialEmisor = StringRequiredValidation(GetStringValue(arr, 8), 250, True, 0, "RazonSocialEmisor"),
                                                   .RazonSocialReceptor = StringRequiredValidation(GetStringValue(arr, 9), 250, True, 0, "RazonSocialReceptor"),
                                                   .RFCEmisor = StringRequiredValidation(GetStringValue(arr, 10), 13, True, 0, "RFCEmisor"),
                                                   .RFCReceptor = StringRequiredValidation(GetStringValue(arr, 11), 13, True, 0, "RFCReceptor"),
                                                   .FechaFacturacion = ParseDate(GetStringValue(arr, 12)),
                                                   .FormaDePago = StringRequiredValidation(GetStringValue(arr, 13), 50, True, 0, "FormaDePago"),
                                                   .MetodoDePago = StringRequiredValidation(GetStringValue(arr, 14), 50, True, 0, "MetodoDePago"),
                                                   .Moneda = StringRequiredValidation(GetStringValue(arr, 15), 30, True, 0, "Moneda"),
                                                   .TipoDeCambio = IntValidation(GetDecimalValue(arr, 16), True, "TipoDeCambio"),
                                                   .Subtotal = IntValidation(GetDecimalValue(arr, 17), True, "SubTotal"),
                                                   .Iva = IntValidation(GetDecimalValue(arr, 18), True, "Iva"),
                                                   .Total = IntValidation(GetDecimalValue(arr, 19), True, "Total"),
                                                   .Cancelado = Convert.ToBoolean(GetDecimalValue(arr, 20)),
                                                   .ClaveNomina = StringRequiredValidation(GetStringValue(arr, 21), 50, False),
                                                   .TipoNomina = StringRequiredValidation(GetStringValue(arr, 22), 50, False),
                                                   .PeriodicidadPago = StringRequiredValidation(GetStringValue(arr, 23), 50, False),
                                                   .Observaciones1 = StringRequiredValidation(GetStringValue(arr, 25), 50, False),
                                                   .Observaciones2 = StringRequiredValidation(GetStringValue(arr, 26), 50, False),
                                                   .Observaciones3 = StringRequiredValidation(GetStringValue(arr, 27), 50, False),
                                                   .Observaciones4 = StringRequiredValidation(GetStringValue(arr, 28), 50, False),
                                                   .Observaciones5 = StringRequiredValidation(GetStringValue(arr, 29), 50, False),
                                                   .Observaciones6 = StringRequiredValidation(GetStringValue(arr, 30), 50, False),
                                                   .Observaciones7 = StringRequiredValidation(GetStringValue(arr, 31), 50, False),
                                                   .Observaciones8 = StringRequiredValidation(GetStringValue(arr, 32), 50, False),
                                                   .Observaciones9 = StringRequiredValidation(GetStringValue(arr, 33), 50, False),
                                                   .Observaciones10 = StringRequiredValidation(GetStringValue(arr, 34), 50, False),
                                                   .ExtraNumerico1 = IntValidation(GetStringValue(arr, 35), False),
                                                   .ExtraNumerico2 = IntValidation(GetStringValue(arr, 36), False),
                                                   .ExtraNumerico3 = IntValidation(GetStringValue(arr, 37), False),
                                                   .ExtraNumerico4 = IntValidation(GetStringValue(arr, 38), False),
                                                   .ExtraNumerico5 = IntValidation(GetStringValue(arr, 39), False),
                                                   .ExtraNumerico6 = IntValidation(GetStringValue(arr, 40), False),
                                                   .ExtraNumerico7 = IntValidation(GetStringValue(arr, 41), False),
                                                   .ExtraNumerico8 = IntValidation(GetStringValue(arr, 42), False),
                                                   .ExtraNumerico9 = IntValidation(GetStringValue(arr, 43), False),
                                                   .ExtraNumerico10 = IntValidation(GetStringValue(arr, 44), False)
                                                           })

                            End If
                        End If

                    End While
                    sr.Close()

                    ' Same monthly "_yyyyMM" subfolder and overwrite rule as ImportTxtFile.
                    ProcessedPath &= String.Format("\{0}", Format(Now, "_yyyyMM"))
                    If Not IO.Directory.Exists(ProcessedPath) Then IO.Directory.CreateDirectory(ProcessedPath)

                    Dim processedFile As String = IO.Path.Combine(ProcessedPath, file.Name)
                    If System.IO.File.Exists(processedFile) Then System.IO.File.Delete(processedFile)
                    System.IO.File.Move(Path, processedFile)
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)

        Finally
            If sr IsNot Nothing Then sr.Close()
        End Try
        Return ComprobanteInfo
    End Function

    ''' <summary>
    ''' Blank required fields throw with the field name, and blank optional fields come back
    ''' unchanged. The length arrives as a String and converts implicitly to the Short that
    ''' StringLenghtValidation expects.
    ''' </summary>
    Public Function StringRequiredValidation(ByVal value As String, ByVal length As String, ByVal EsObligatorio As Boolean, Optional ByVal position As Integer = 0, Optional ByVal name As String = "") As Object
        If Not String.IsNullOrWhiteSpace(value) Then
            'validaciones adicionales posibles:
            '1. Tipo de comprobante esperado ingreso/egreso/traslado/nomina/pagos
            '2. revisar expresion regular para validacion de cadena
            If position = 2 Then
                ' Only the call with position 2 (TipoComprobante) checks the value. The match
                ' ignores case, so "Ingreso" passes and is stored as written; "pagos" is rejected.
                Select Case value.ToLower
                    Case "ingreso"
                    Case "egreso"
                    Case "traslado"
                    Case "pago"
                    Case "nomina"
                    Case Else
                       Throw New Exception(msgerror + "Los tipos de comprobantes permitidos son ingreso,egreso,traslado,pago,nomina")
                End Select
            End If
            ' The check on the comprobante type runs before truncation, so the full text must be
            ' one of the allowed words.
            Return StringLenghtValidation(value, length)
        Else
            If EsObligatorio = True Then
                Throw New Exception(msgerror + "El campo " + name + " no debe estar vacio")
            Else
                Return value
            End If
        End If

    End Function
    ''' <summary>
    ''' Checks that a non-blank value is numeric and between 0 and 999999999999999999.99, then
    ''' returns the original text. For example, "-5" fails the range check and "abc" fails the
    ''' numeric check.
    ''' </summary>
    Public Function IntValidation(ByVal value As String, ByVal EsObligatorio As Boolean, Optional ByVal name As String = "") As String
        If Not String.IsNullOrWhiteSpace(value) Then
            If Not IsNumeric(value) Then
                Throw New Exception(msgerror + "Los campos extra numéricos sólo permiten números")
            End If
            ' Amounts that were blank in the file arrive here as "0", so the required check
            ' accepts them; negative totals are rejected.
            If CDbl(value) < 0 Or CDbl(value) > 999999999999999999.99 Then
                Throw New Exception(msgerror + "Los campos extra numéricos deben estar en el rango de 0 a 999999999999999999.99")
            End If

            Return value
        Else
            If EsObligatorio = True Then
                Throw New Exception(msgerror + "El campo " + name + " no debe estar vacio")
            Else
                ' Optional extra numeric fields that are blank are returned as the empty string,
                ' not converted to a number.
                Return value
            End If
        End If

    End Function
    ''' <summary>
    ''' Keeps the first lenght characters, so "ABCDEFG" with 6 gives "ABCDEF". Shorter values are
    ''' returned unchanged, and value must not be Nothing.
    ''' </summary>
    Public Function StringLenghtValidation(ByVal value As String, ByVal lenght As Short) As String
        If value.Length > lenght Then
            Return value.Substring(0, lenght)
        End If
        Return value
    End Function
    ''' <summary>
    ''' Tries the compact and the dashed 24-hour formats in turn. The time part, including seconds,
    ''' is required in both.
    ''' </summary>
    Public Function ParseDate(ByVal value As String)
        Dim formats As String() = {"yyyyMMdd HH:mm:ss", "yyyy-MM-dd HH:mm:ss"}
        Dim format As String
        For Each format In formats
            Try
                ' A Nothing provider makes ParseExact use the current culture; each failed attempt
                ' is swallowed so that the next format can be tried.
                Return DateTime.ParseExact(value.Trim(), format.Trim(), Nothing)
            Catch ex As Exception
            End Try
        Next
        ' Reached only when no format matches. Unlike the other validations, this message does not
        ' include the failing record.
        Throw New Exception("Ha ocurrido un error al transformar la fecha")
    End Function
#End Region
End Class
End Namespace
