' Turns pipe-delimited invoice exports into lists of CLS_gMaestraInfo and then files the source
' away. Each import reads the file line by line, splits each line on the pipe and checks the field
' count. It keeps only rows whose field 1 is 3.3 or 3.2 and fills one entity per row through
' GetStringValue and GetDecimalValue. ImportTxtFileBrinoTix also runs fields through
' StringRequiredValidation, IntValidation and ParseDate, whose errors quote the current row
' through the shared msgerror field. After a clean read the file moves into a monthly processed
' subfolder; any failure aborts the import, leaves the file in place and discards the partial
' list.
Option Strict Off
Imports System.Text
Namespace BusinessLayer.Zalrevik
''' <summary>
''' State between calls is limited to StrData and msgerror, which ImportTxtFileBrinoTix overwrites
''' on every line it reads.
''' </summary>
Public Class CLS_ImportTxtFileBAL


    ''' <summary>
    ''' Set from the global system connection string at construction when that value is non-blank;
    ''' otherwise it stays Nothing.
    ''' </summary>
    Public Property ConnectionString As String
    ''' <summary>
    ''' Last raw line read by ImportTxtFileBrinoTix; ImportTxtFile does not update it.
    ''' </summary>
    Private StrData As String = ""
    ''' <summary>
    ''' Error prefix quoting the current ImportTxtFileBrinoTix line, prepended by the validation
    ''' helpers; it starts empty, so before any such line it adds nothing.
    ''' </summary>
    Private msgerror As String = ""

    Sub New()

        If Not String.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

    Public Function ImportTxtFile(FilePath As String, ProcessedPath As String, ErrorPath As String) As List(Of Facturak.Entity.CLS_gMaestraInfo)
        Dim listresult As List(Of Facturak.Entity.CLS_gMaestraInfo) = New List(Of Facturak.Entity.CLS_gMaestraInfo)
        If Not String.IsNullOrEmpty(FilePath) Then

            ' FullName resolves a relative FilePath against the current directory, so the reader
            ' and the later move both act on that absolute path.
            Dim fileinfoname As System.IO.FileInfo = New System.IO.FileInfo(FilePath)
            Dim StrInputDirectory As String = fileinfoname.FullName
            Dim stReader As System.IO.StreamReader = Nothing
            Try
                'Si existe el archivo entonces:
                If System.IO.File.Exists(FilePath) Then
                    'Abrimos el archivo como un flujo
                    stReader = New System.IO.StreamReader(StrInputDirectory, System.Text.Encoding.Default)

                    'Si el flujo no contiene nada (nulo) entonces, abortamos el proceso
                    If stReader IsNot Nothing Then

                        Dim DataArray As String()
                        Dim StrProcessedPath As String
                        'Recorremos todas las lineas del archivo
                        While Not stReader.EndOfStream
                            'Leemos una linea del flujo de datos
                            Dim ImportLine As String = stReader.ReadLine
                            'Puede ser que, a pesar que no estemos al final de archivo
                            'la linea de datos se encuentra vacia (ya sabemos que pasa).

                            If ImportLine IsNot Nothing Then
                                'Chamos todos los valores en un arreglo separados por (|)
                                DataArray = ImportLine.Split("|")
                                ' Requires at least 26 pipe-separated pieces (Length minus 2 must
                                ' reach 24). A line that splits into 20 pieces throws and aborts
                                ' the whole file, and so does a blank line, which splits into a
                                ' single element.
                                If DataArray.Length - 2 < 24 Then
                                    Throw New Exception("El layout no cuenta con el formato adecuado.")
                                End If
                                ' The comparison is exact and untrimmed, so rows with any other
                                ' value in field 1 are skipped without error; field 0 is never
                                ' read.
                                If DataArray(1) = "3.3" Or DataArray(1) = "3.2" Then
                                    Dim eFacturak = New Entity.CLS_gMaestraInfo
                                    eFacturak.Version = GetStringValue(DataArray, 1)
                                    eFacturak.TipoComprobante = GetStringValue(DataArray, 2)
                                    eFacturak.Folio = GetStringValue(DataArray, 3)
                                    eFacturak.Serie = GetStringValue(DataArray, 4)
                                    eFacturak.uuid = GetStringValue(DataArray, 5)
                                    eFacturak.Origen = GetStringValue(DataArray, 6)
                                    ' Convert.ToDateTime parses with the current culture, so the
                                    ' accepted date layout depends on machine settings; an
                                    ' unparseable value aborts the import.
                                    eFacturak.FechaTimbrado = Convert.ToDateTime(GetStringValue(DataArray, 7))
                                    eFacturak.RazonSocialEmisor = GetStringValue(DataArray, 8)
                                    eFacturak.RazonSocialReceptor = GetStringValue(DataArray, 9)
                                    eFacturak.RFCEmisor = GetStringValue(DataArray, 10)
                                    eFacturak.RFCReceptor = GetStringValue(DataArray, 11)
                                    eFacturak.FechaFacturacion = Convert.ToDateTime(GetStringValue(DataArray, 12))
                                    eFacturak.FormaDePago = GetStringValue(DataArray, 13)
                                    eFacturak.MetodoDePago = GetStringValue(DataArray, 14)
                                    eFacturak.Moneda = GetStringValue(DataArray, 15)
                                    ' GetDecimalValue strips commas and keeps the leading number,
                                    ' so "1,250.75" becomes 1250.75 before conversion.
                                    eFacturak.TipoDeCambio = Convert.ToDouble(GetDecimalValue(DataArray, 16))
                                    eFacturak.Subtotal = Convert.ToDouble(GetDecimalValue(DataArray, 17))
                                    eFacturak.Iva = Convert.ToDouble(GetDecimalValue(DataArray, 18))
                                    eFacturak.Total = Convert.ToDouble(GetDecimalValue(DataArray, 19))
                                    ' Any nonzero number marks the row cancelled: "1" or "2" gives
                                    ' True, while "0" or an empty field gives False.
                                    eFacturak.Cancelado = Convert.ToBoolean(GetDecimalValue(DataArray, 20))
                                    eFacturak.ClaveNomina = GetStringValue(DataArray, 21)
                                    eFacturak.TipoNomina = GetStringValue(DataArray, 22)
                                    eFacturak.PeriodicidadPago = GetStringValue(DataArray, 23)

                                    'Enlistamos el objeto para poder realizar la inserción a bd
                                    listresult.Add(eFacturak)
                                End If


                            End If

                        End While
                        ' Closed before the move because an open reader keeps the file locked and
                        ' File.Move would fail; the second Close in Finally then does nothing.
                        stReader.Close()
                        'Verificamos si la ruta de procesado existe para el mes actual
                        StrProcessedPath = String.Format("{0}\{1}", ProcessedPath, Format(Now, "_yyyyMM"))
                        ' The target folder is ProcessedPath plus a backslash, an underscore and
                        ' the current clock's year and month as yyyyMM. It is created on first use
                        ' each month, and the month comes from the time of the move, not from the
                        ' invoices.
                        If Not System.IO.Directory.Exists(StrProcessedPath) Then
                            System.IO.Directory.CreateDirectory(StrProcessedPath)
                        End If
                        Dim StrProcessedTemporaryInputDirectory As String = System.IO.Path.Combine(StrProcessedPath, fileinfoname.Name)
                        If System.IO.File.Exists(StrProcessedTemporaryInputDirectory) Then
                            ' File.Move refuses an existing destination, so a same-named file
                            ' already processed this month is deleted and replaced.
                            System.IO.File.Delete(StrProcessedTemporaryInputDirectory)
                        End If
                        System.IO.File.Move(StrInputDirectory, StrProcessedTemporaryInputDirectory)

                    End If
                End If

            Catch ex As System.Exception
                ' Callers get a plain Exception carrying only the original message. The list built
                ' so far is not returned and the source file stays where it was.
                Throw New Exception(ex.Message)

            Finally
                If stReader IsNot Nothing Then stReader.Close()
            End Try

        End If
        ' Reached only without an exception; the list is empty when no row carried version 3.3 or
        ' 3.2.
        Return listresult
    End Function

    ''' <summary>
    ''' Returns the trimmed field at Position; for the fields {"", " 3.3 "}, position 1 gives "3.3".
    ''' A null or empty array, or a Position past the end, throws. The catch rewraps every failure
    ''' with a method prefix and writes it to the console before rethrowing.
    ''' </summary>
    Public Function GetStringValue(ByVal DataArray As String(), ByVal Position As Integer) As String
        GetStringValue = ""
        Try
            If DataArray IsNot Nothing AndAlso DataArray.Length > 0 Then
                If DataArray.Length > Position Then
                    'Obtén el valor de la posición que desees enviar al Stored Procedure.
                    GetStringValue = DataArray(Position).ToString.Trim
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As System.Exception
            GetStringValue = String.Format("CLS_GenericSQLInterfaseDAO.GetStringValue: {0}", ex.Message)
            Console.WriteLine(GetStringValue)
            Throw New Exception(GetStringValue)
        End Try
    End Function
    ''' <summary>
    ''' Reads the field at Position with Val after removing commas. Val skips blanks, always treats
    ''' the period as the decimal separator and stops at the first character that cannot belong to a
    ''' number, so "1,234.5 MXN" becomes 1234.5, while "abc" or "" becomes 0. Out-of-range positions
    ''' throw, wrapped and echoed to the console as in GetStringValue.
    ''' </summary>
    Public Function GetDecimalValue(ByVal DataArray As String(), ByVal Position As Integer) As Decimal
        GetDecimalValue = 0.0
        Try
            If DataArray IsNot Nothing AndAlso DataArray.Length > 0 Then
                If DataArray.Length > Position Then
                    Dim ValueToTest As String

                    'Obtén el valor de la posición que desees enviar al Stored Procedure.

                    ValueToTest = DataArray(Position)
                    If Not String.IsNullOrEmpty(ValueToTest) Then
                        ValueToTest = ValueToTest.Replace(",", "")
                    End If
                    If IsNumeric(Val(ValueToTest)) Then
                        GetDecimalValue = CDec(Val(ValueToTest.ToString.Trim))
                    Else
                        Throw New Exception(String.Format("El valor especificado en la posición [{0}] no es numérica.", Position))
                    End If
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As System.Exception
            Dim msgex As String = String.Format("CLS_GenericSQLInterfaseDAO.GetDecimalValue: {0}", ex.Message)
            Console.WriteLine(msgex)
            Throw New Exception(msgex)
        End Try
    End Function

    ''' <summary>
    ''' Follows the same read, filter and move flow as ImportTxtFile, but for a wider layout and
    ''' with every field validated. Required text must be non-blank and is cut to its column width,
    ''' amounts must lie between 0 and 999999999999999999.99, and dates must match a ParseDate
    ''' format. The first bad field aborts the whole file.
    ''' </summary>
    Public Function ImportTxtFileBrinoTix(FilePath As String, ProcessedPath As String, ErrorPath As String) As List(Of Facturak.Entity.CLS_gMaestraInfo)
        Dim listresult As List(Of Facturak.Entity.CLS_gMaestraInfo) = New List(Of Facturak.Entity.CLS_gMaestraInfo)
        If Not String.IsNullOrEmpty(FilePath) Then

            Dim fileinfoname As System.IO.FileInfo = New System.IO.FileInfo(FilePath)
            Dim StrInputDirectory As String = fileinfoname.FullName
            Dim stReader As System.IO.StreamReader = Nothing
            Try
                'Si existe el archivo entonces:
                If System.IO.File.Exists(FilePath) Then
                    'Abrimos el archivo como un flujo
                    stReader = New System.IO.StreamReader(StrInputDirectory, System.Text.Encoding.Default)

                    'Si el flujo no contiene nada (nulo) entonces, abortamos el proceso
                    If stReader IsNot Nothing Then
                        Dim DataArray As String()
                        Dim StrProcessedPath As String

                        'Recorremos todas las lineas del archivo
                        While Not stReader.EndOfStream
                            'Leemos una linea del flujo de datos
                            StrData = stReader.ReadLine()
                            ' Rebuilt for every line, so validation errors from this row start
                            ' with "Fallo el registro:" followed by the raw line.
                            msgerror = "Fallo el registro: " & StrData & " " & vbNewLine
                            'Puede ser que, a pesar que no estemos al final de archivo
                            'la linea de datos se encuentra vacia (ya sabemos que pasa).
                            If StrData IsNot Nothing Then

                                'Chamos todos los valores en un arreglo separados por (|)
                                DataArray = StrData.Split("|")
                                ' Needs at least 46 pieces. Index 24 is not mapped, and fields 25
                                ' to 44 feed the Observaciones and ExtraNumerico columns.
                                If DataArray.Length - 2 < 44 Then
                                    Throw New Exception(msgerror & "El layout no cuenta con el formato adecuado.")
                                End If
                                If DataArray(1) = "3.3" Or DataArray(1) = "3.2" Then
                                    Dim eFacturak = New Entity.CLS_gMaestraInfo

                                    eFacturak.Version = StringRequiredValidation(GetStringValue(DataArray, 1), 10, True, , "Version")
                                    ' Position 2 switches on the type check, so only ingreso,
                                    ' egreso, traslado, pago or nomina pass, compared
                                    ' case-insensitively.
                                    eFacturak.TipoComprobante = StringRequiredValidation(GetStringValue(DataArray, 2), 40, True, 2, "TipoComprobante")
                                    ' Folio is cut to 6 characters, so "1234567" is stored as
                                    ' "123456".
                                    eFacturak.Folio = StringRequiredValidation(GetStringValue(DataArray, 3), 6, True, , "Folio")
                                    ' Serie is optional: a blank value stays empty and anything
                                    ' longer than 10 characters is truncated.
                                    eFacturak.Serie = StringRequiredValidation(GetStringValue(DataArray, 4), 10, False)
                                    eFacturak.uuid = StringRequiredValidation(GetStringValue(DataArray, 5), 50, True,, "UUID")
                                    eFacturak.Origen = StringRequiredValidation(GetStringValue(DataArray, 6), 50, True, , "Origen")
                                    ' ParseDate failures carry their own message without the
                                    ' msgerror row prefix.
                                    eFacturak.FechaTimbrado = ParseDate(GetStringValue(DataArray, 7))
                                    eFacturak.RazonSocialEmisor = StringRequiredValidation(GetStringValue(DataArray, 8), 250, True, , "RazonSocialEmisor")
                                    eFacturak.RazonSocialReceptor = StringRequiredValidation(GetStringValue(DataArray, 9), 250, True, , "RazonSocialReceptor")
                                    eFacturak.RFCEmisor = StringRequiredValidation(GetStringValue(DataArray, 10), 13, True, , "RFCEmisor")
                                    eFacturak.RFCReceptor = StringRequiredValidation(GetStringValue(DataArray, 11), 13, True, , "RFCReceptor")
                                    eFacturak.FechaFacturacion = ParseDate(GetStringValue(DataArray, 12))
                                    eFacturak.FormaDePago = StringRequiredValidation(GetStringValue(DataArray, 13), 50, True, , "FormaDePago")
                                    eFacturak.MetodoDePago = StringRequiredValidation(GetStringValue(DataArray, 14), 50, True, , "MetodoDePago")
                                    eFacturak.Moneda = StringRequiredValidation(GetStringValue(DataArray, 15), 30, True, , "Moneda")
                                    ' The decimal from GetDecimalValue is turned back into text
                                    ' for the range check. A blank amount therefore arrives as "0"
                                    ' and passes the required check, while "-3" fails the range
                                    ' check.
                                    eFacturak.TipoDeCambio = IntValidation(CStr(GetDecimalValue(DataArray, 16)), True, "TipoDeCambio")
                                    eFacturak.Subtotal = IntValidation(CStr(GetDecimalValue(DataArray, 17)), True, "SubTotal")
                                    eFacturak.Iva = IntValidation(CStr(GetDecimalValue(DataArray, 18)), True, "Iva")
                                    eFacturak.Total = IntValidation(CStr(GetDecimalValue(DataArray, 19)), True, "Total")
                                    eFacturak.Cancelado = Convert.ToBoolean(GetDecimalValue(DataArray, 20))
                                    eFacturak.ClaveNomina = StringRequiredValidation(GetStringValue(DataArray, 21), 50, False)
                                    eFacturak.TipoNomina = StringRequiredValidation(GetStringValue(DataArray, 22), 50, False)
                                    eFacturak.PeriodicidadPago = StringRequiredValidation(GetStringValue(DataArray, 23), 50, False)
                                    eFacturak.Observaciones1 = StringRequiredValidation(GetStringValue(DataArray, 25), 50, False)
                                    eFacturak.Observaciones2 = StringRequiredValidation(GetStringValue(DataArray, 26), 50, False)
                                    eFacturak.Observaciones3 = StringRequiredValidation(GetStringValue(DataArray, 27), 50, False)
                                    eFacturak.Observaciones4 = StringRequiredValidation(GetStringValue(DataArray, 28), 50, False)
                                    eFacturak.Observaciones5 = StringRequiredValidation(GetStringValue(DataArray, 29), 50, False)
                                    eFacturak.Observaciones6 = StringRequiredValidation(GetStringValue(DataArray, 30), 50, False)
                                    eFacturak.Observaciones7 = StringRequiredValidation(GetStringValue(DataArray, 31), 50, False)
                                    eFacturak.Observaciones8 = StringRequiredValidation(GetStringValue(DataArray, 32), 50, False)
                                    eFacturak.Observaciones9 = StringRequiredValidation(GetStringValue(DataArray, 33), 50, False)
                                    eFacturak.Observaciones10 = StringRequiredValidation(GetStringValue(DataArray, 34), 50, False)
                                    ' Extra numeric fields are checked on the raw trimmed text:
                                    ' blank is allowed, and anything non-numeric or outside the
                                    ' range throws with msgerror.
                                    eFacturak.ExtraNumerico1 = IntValidation(GetStringValue(DataArray, 35), False)
                                    eFacturak.ExtraNumerico2 = IntValidation(GetStringValue(DataArray, 36), False)
                                    eFacturak.ExtraNumerico3 = IntValidation(GetStringValue(DataArray, 37), False)
                                    eFacturak.ExtraNumerico4 = IntValidation(GetStringValue(DataArray, 38), False)
                                    eFacturak.ExtraNumerico5 = IntValidation(GetStringValue(DataArray, 39), False)
                                    eFacturak.ExtraNumerico6 = IntValidation(GetStringValue(DataArray, 40), False)
                                    eFacturak.ExtraNumerico7 = IntValidation(GetStringValue(DataArray, 41), False)
                                    eFacturak.ExtraNumerico8 = IntValidation(GetStringValue(DataArray, 42), False)
                                    eFacturak.ExtraNumerico9 = IntValidation(GetStringValue(DataArray, 43), False)
                                    eFacturak.ExtraNumerico10 = IntValidation(GetStringValue(DataArray, 44), False)
                                    listresult.Add(eFacturak)
                                End If
                            End If
                        End While
                        stReader.Close()
                        'Verificamos si la ruta de procesado existe para el mes actual
                        StrProcessedPath = String.Format("{0}\{1}", ProcessedPath, Format(Now, "_yyyyMM"))
                        If Not System.IO.Directory.Exists(StrProcessedPath) Then
                            System.IO.Directory.CreateDirectory(StrProcessedPath)
                        End If
                        Dim StrProcessedTemporaryInputDirectory As String = System.IO.Path.Combine(StrProcessedPath, fileinfoname.Name)
                        If System.IO.File.Exists(StrProcessedTemporaryInputDirectory) Then
                            System.IO.File.Delete(StrProcessedTemporaryInputDirectory)
                        End If
                        System.IO.File.Move(StrInputDirectory, StrProcessedTemporaryInputDirectory)

                    End If
                End If

            Catch ex As System.Exception
                ' Messages from the validation helpers already begin with msgerror; rewrapping
                ' keeps only that text.
                Throw New Exception(ex.Message)

            Finally
                If stReader IsNot Nothing Then stReader.Close()
            End Try

        End If
        Return listresult
    End Function

    ''' <summary>
    ''' Non-blank values get the optional type check and are truncated to length. Blank values throw
    ''' when EsObligatorio is set and otherwise come back unchanged. Under Option Strict Off the
    ''' String length converts to Short on the call below, and the function, which declares no
    ''' return type, returns Object.
    ''' </summary>
    Function StringRequiredValidation(value As String, length As String, EsObligatorio As Boolean, Optional ByVal position As Integer = 0, Optional name As String = "")
        If Not String.IsNullOrWhiteSpace(value) Then
            If position = 2 Then
                Dim tipocome = value.ToLower()
                ' ToLower keeps accents, so "Nómina" is rejected while "NOMINA" passes.
                If tipocome <> "ingreso" AndAlso tipocome <> "egreso" AndAlso tipocome <> "traslado" AndAlso tipocome <> "pago" AndAlso tipocome <> "nomina" Then
                    Throw New Exception(msgerror & "Los tipos de comprobantes permitidos son ingreso,egreso,traslado,pago,nomina")
                End If
            End If
            Return StringLenghtValidation(value, length)
        Else
            If EsObligatorio Then
                Throw New Exception(msgerror & "El campo " & name & " no debe estar vacio")
            Else
                Return value
            End If
        End If
    End Function

    ''' <summary>
    ''' Accepts decimals as well as integers: IsNumeric and CDbl parse with the current culture, so
    ''' "12.5" passes and 0 is the lowest value allowed. On success the original text is returned
    ''' unconverted.
    ''' </summary>
    Function IntValidation(value As String, EsObligatorio As Boolean, Optional name As String = "") As String
        If Not String.IsNullOrWhiteSpace(value) Then
            If Not IsNumeric(value) Then
                Throw New Exception(msgerror & "Los campos extra numéricos sólo permiten números")
            ElseIf CDbl(value) < 0.0 Or CDbl(value) > 999999999999999999.99 Then
                Throw New Exception(msgerror & "Los campos extra numéricos deben estar en el rango de 0 a 999999999999999999.99")
            Else
                Return value
            End If
        Else
            If EsObligatorio Then
                Throw New Exception(msgerror & "El campo " & name & " no debe estar vacio")
            Else
                Return value
            End If
        End If
    End Function

    ''' <summary>
    ''' Keeps the first lenght characters, so with lenght 13 a 14-character RFC loses its last
    ''' character; shorter values are returned intact. Callers pass only non-blank values, so value
    ''' is never Nothing here.
    ''' </summary>
    Function StringLenghtValidation(value As String, lenght As Short) As String
        If value.Length > lenght Then
            Return value.Substring(0, lenght)
        Else
            Return value
        End If
    End Function

    ''' <summary>
    ''' Tries each format in order with ParseExact and the current culture, and the first match
    ''' wins; a failed attempt is swallowed and the next format is tried. If neither matches, for
    ''' example a date without seconds, a generic exception is thrown. The result is returned as an
    ''' Object holding a DateTime.
    ''' </summary>
    Function ParseDate(value As String)
        Dim Formats As Object = New String() {"yyyyMMdd HH:mm:ss", "yyyy-MM-dd HH:mm:ss"}
        For Each Format As String In Formats
            Try
                Return DateTime.ParseExact(value.Trim, Format.Trim, Nothing)
            Catch Ex As Exception
                'Continuamos intentando convertirla
            End Try
        Next
        Throw New Exception("Ha ocurrido un error al transformar la fecha")
    End Function

End Class
End Namespace
