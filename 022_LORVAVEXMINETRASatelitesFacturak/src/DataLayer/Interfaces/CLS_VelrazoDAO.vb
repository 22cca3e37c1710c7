' Imports fixed-width text invoices and writes pipe-delimited feedback files. ImportDocuments
' reads each .txt file in the input directory line by line and dispatches on a six-character
' record type. CABFAC fills the header, IMPFAC the tax rate and amount, and each LINFAC adds a
' detail line. It then derives folio and control number, saves through the inherited Insert, and
' archives the file into a monthly "SAP" folder. Field extraction goes through GetStringValue and
' GetDecimalValue, which take 1-based positions. ExecuteFeedBackProcess later writes one output
' line per detail of a stored operation, combining it with the stamped Comprobante data.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer

Namespace DataLayer.Interfaces
''' <summary>
''' CLS_VelrazoDAO.vb
''' </summary>
Public Class CLS_VelrazoDAO
    Inherits CLS_GenericSQLInterfaseDAO

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(SQLConnString As String)
        MyBase.New(SQLConnString)
    End Sub

    Public Sub ImportDocuments()
        Try
            'Valida la informacion de la interface...
            If gSystemConfig IsNot Nothing Then
                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    Dim mOutputDirectory As String = ""
                    ' The "*.txt" pattern also matches longer extensions starting with ".txt"; the
                    ' case-insensitive extension check below skips those files.
                    Dim mArchivosTXT As String() = Directory.GetFiles(gSystemConfig.InputDirectory, "*.txt")
                    If mArchivosTXT IsNot Nothing AndAlso mArchivosTXT.Length > 0 Then
                        For Each mFile As String In mArchivosTXT
                            Dim mFileInfo As New FileInfo(mFile)
                            ' Declared outside the Try so the error handler can close a reader
                            ' left open.
                            Dim mStrReader As StreamReader = Nothing
                            Try
                                If String.Compare(mFileInfo.Extension, ".txt", True) = 0 Then
                                    Dim mInputFullFileName As String = mFileInfo.FullName
                                    If File.Exists(mInputFullFileName) Then
                                        ' Lines are decoded as UTF-8.
                                        mStrReader = New StreamReader(mInputFullFileName, Text.Encoding.UTF8)
                                        If mStrReader IsNot Nothing Then
                                            Dim mLoggedString As String = String.Empty
                                            Dim mTipoRegistro As String = String.Empty
                                            'Proceso de generacion de movimiento...
                                            Dim mMovimiento As New CLS_InterfaseGenericOperationInfo
                                            While Not mStrReader.EndOfStream
                                                mLoggedString = mStrReader.ReadLine()
                                                ' GetStringValue is 1-based, so this is the first
                                                ' six characters of the line.
                                                mTipoRegistro = GetStringValue(mLoggedString, 1, 6)
                                                Select Case mTipoRegistro
                                                    Case "CABFAC"
                                                        mMovimiento.Version = GetStringValue(mLoggedString, 16, 3)
                                                        ' Offsets are written as zero-based start plus one
                                                        ' with length plus one; here the control number is
                                                        ' the 14 characters from position 44, trimmed.
                                                        mMovimiento.NumeroControl = GetStringValue(mLoggedString, 43 + 1, 13 + 1)
                                                        ' CDate parses with the current culture, so the date
                                                        ' text must match the machine's date format.
                                                        mMovimiento.FechaFactura = CDate(GetStringValue(mLoggedString, 63 + 1, 18 + 1))
                                                        mMovimiento.Subtotal = GetDecimalValue(mLoggedString, 388 + 1, 34 + 1)
                                                        mMovimiento.DescuentoImporte = GetDecimalValue(mLoggedString, 423 + 1, 34 + 1)
                                                        mMovimiento.TotalImporte = GetDecimalValue(mLoggedString, 713 + 1, 34 + 1)
                                                        mMovimiento.Paridad = GetDecimalValue(mLoggedString, 748 + 1, 14 + 1)
                                                        mMovimiento.Moneda = GetStringValue(mLoggedString, 764, 3)
                                                        mMovimiento.TipoComprobante.Descripcion = GetStringValue(mLoggedString, 1034, 2)
                                                        mMovimiento.RfcEmisor = GetStringValue(mLoggedString, 1289, 13)
                                                        mMovimiento.Sucursal.Referencia = GetStringValue(mLoggedString, 512, 1) 'Tipo de cliente
                                                        mMovimiento.Receptor.Rfc = GetStringValue(mLoggedString, 2215, 13)
                                                        mMovimiento.Receptor.NombreComercial = GetStringValue(mLoggedString, 2228, 80)
                                                        mMovimiento.Receptor.RazonSocial = GetStringValue(mLoggedString, 2228, 80) 'Toma valores de NombreComercial
                                                        mMovimiento.Receptor.DomicilioFical.Calle = GetStringValue(mLoggedString, 2328, 50)
                                                        mMovimiento.Receptor.DomicilioFical.noExterior = GetStringValue(mLoggedString, 2428, 30)
                                                        mMovimiento.Receptor.DomicilioFical.noInterior = ""
                                                        mMovimiento.Receptor.DomicilioFical.Referencia = ""
                                                        mMovimiento.Receptor.DomicilioFical.Colonia = GetStringValue(mLoggedString, 2498, 50)
                                                        mMovimiento.Receptor.DomicilioFical.Localidad = ""
                                                        mMovimiento.Receptor.DomicilioFical.Municipio = ""
                                                        mMovimiento.Receptor.DomicilioFical.Estado = GetStringValue(mLoggedString, 2638, 30)
                                                        mMovimiento.Receptor.DomicilioFical.Pais = GetStringValue(mLoggedString, 2673, 30)
                                                        mMovimiento.Receptor.DomicilioFical.CodigoPostal = GetStringValue(mLoggedString, 2708, 5)
                                                        ' TotalIva is set from the header here, and an
                                                        ' IMPFAC line read afterwards overwrites it.
                                                        mMovimiento.TotalIva = GetDecimalValue(mLoggedString, 2741, 20)
                                                        mMovimiento.MetodoPago = GetStringValue(mLoggedString, 3076, 3)
                                                        mMovimiento.FormaPago = TranslateFormaPago(GetStringValue(mLoggedString, 3041, 30))
                                                        mMovimiento.UsoCFDI = "G03"
                                                        mMovimiento.FechaFolioFiscalOriginal = New Date(2001, 1, 1)
                                                        mMovimiento.FacturakFileNameTXT = mFileInfo.Name
                                                    Case "IMPFAC"
                                                        ' LINFAC lines copy TasaIva when read, so an IMPFAC
                                                        ' line must come before the detail lines for them to
                                                        ' get the rate.
                                                        mMovimiento.TasaIva = GetDecimalValue(mLoggedString, 24, 10)
                                                        mMovimiento.TotalIva = GetDecimalValue(mLoggedString, 36 + 1, 14 + 1)
                                                    Case "LINFAC"
                                                        Dim mOperacionDetalle As New CLS_OperacionDetalleInfo
                                                        ' The product key is the 8 characters from position
                                                        ' 57 and also serves as the item identification.
                                                        mOperacionDetalle.ClaveProdServ = GetStringValue(mLoggedString, 56 + 1, 7 + 1)
                                                        mOperacionDetalle.Identificacion = mOperacionDetalle.ClaveProdServ
                                                        ' Every line gets unit key "E48", stored as both
                                                        ' ClaveUnidad and Unidades.
                                                        mOperacionDetalle.ClaveUnidad = "E48"
                                                        mOperacionDetalle.Unidades = mOperacionDetalle.ClaveUnidad
                                                        mOperacionDetalle.Descripcion = GetStringValue(mLoggedString, 64 + 1, 599 + 1)
                                                        mOperacionDetalle.Cantidad = GetDecimalValue(mLoggedString, 37 + 1, 14 + 1)
                                                        mOperacionDetalle.Importe = GetDecimalValue(mLoggedString, 1072 + 1, 16 + 1)
                                                        ' The unit price comes from the amount and quantity:
                                                        ' Importe 150 with Cantidad 3 gives 50. A zero
                                                        ' quantity throws and sends the file to error.
                                                        mOperacionDetalle.ValorUnitario = Decimal.Divide(mOperacionDetalle.Importe, mOperacionDetalle.Cantidad)
                                                        mOperacionDetalle.DescuentoImporte = 0.0
                                                        mOperacionDetalle.DescuentoPorciento = 0.0
                                                        mOperacionDetalle.IvaPorciento = mMovimiento.TasaIva
                                                        mOperacionDetalle.IvaImporte = GetDecimalValue(mLoggedString, 1089 + 1, 10 + 1)
                                                        mOperacionDetalle.Observaciones = ""
                                                        mMovimiento.Detalle.Add(mOperacionDetalle)
                                                End Select
                                            End While
                                            ' The reader is closed before the move so the file is
                                            ' not held open when File.Move runs.
                                            mStrReader.Close()
                                            mStrReader.Dispose()

                                            ' The folio is the control number without its first
                                            ' four characters: "ABCD12345" gives "12345". Fewer
                                            ' than four characters throws.
                                            mMovimiento.FolioNumber = mMovimiento.NumeroControl.Substring(4, mMovimiento.NumeroControl.Length - 4)
                                            ' The control number gets "_" plus the current year
                                            ' and two-digit month appended; a file read in March
                                            ' ends in "03". ExecuteFeedBackProcess later cuts the
                                            ' name back at the first "_".
                                            mMovimiento.NumeroControl = String.Format("{0}_{1}{2}", mMovimiento.NumeroControl, DateTime.Now.Year, IIf(DateTime.Now.Month.ToString.Length = 1, "0" & DateTime.Now.Month.ToString, DateTime.Now.Month))
                                            ' Insert runs before the move, so a failing Insert
                                            ' leaves the file in the input folder for the error
                                            ' handler.
                                            Insert(mMovimiento)

                                            ' Same monthly folder scheme as other imports, with an
                                            ' extra "SAP" segment after it.
                                            mOutputDirectory = String.Format("{0}{1}\{2}", Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), "SAP")
                                            If Not Directory.Exists(mOutputDirectory) Then Directory.CreateDirectory(mOutputDirectory)
                                            Dim mOutputFullFileName As String = Path.Combine(mOutputDirectory, mFileInfo.Name)
                                            ' File.Move throws when the target exists, so an older
                                            ' archived copy is deleted first.
                                            If File.Exists(mOutputFullFileName) Then File.Delete(mOutputFullFileName)
                                            File.Move(mInputFullFileName, mOutputFullFileName)
                                        End If
                                    Else
                                        ' A file that disappeared after listing is routed to the
                                        ' error handler like a parse failure.
                                        Throw New Exception("No encontré la tabla de detalle.")
                                    End If
                                End If
                            Catch ex As Exception
                                If mStrReader IsNot Nothing Then
                                    mStrReader.Close()
                                    mStrReader.Dispose()
                                End If
                                Dim mMessage As String = "ErrorImportacion:" & mFileInfo.Name & ":" & ex.Message
                                Dim excep As New CoreException(ex.Message, mMessage)
                                ' Only the file name is passed, and mOutputDirectory is whatever
                                ' the last archived file set, or empty if none in this run has
                                ' been archived yet.
                                CoreException.CoreException_MoverArchivosImportacion_AError(mFileInfo.Name, mOutputDirectory)
                                CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & mFileInfo.Name, "")
                                SetNewMensaje(mMessage)
                            End Try
                        Next mFile
                    End If
                Else
                    Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                End If
            Else
                Throw New Exception("Debe completar la configuración de la interface.")
            End If
        Catch ex As Exception
            Dim mMessage As String = String.Format("CLS_VelrazoDAO.ImportDocuments: {0}", ex.Message)
            Console.WriteLine(mMessage)
            Throw New Exception(mMessage)
        End Try
    End Sub

    Public Function ExecuteFeedBackProcess(GenericSQLOperation As CLS_InterfaseGenericOperationInfo, Comprobante As CLS_ComprobanteInfo) As Integer
        Try
            Dim mRegPos As Integer = 0
            ' If either argument is Nothing no file is written.
            If (GenericSQLOperation IsNot Nothing) AndAlso (Comprobante IsNot Nothing) Then
                'Obtiene el nombre de los archivos
                Dim mOutputDirectory As String = String.Format("{0}", Funciones.mod_path_(gSystemConfig.OutputDirectory))
                ' Name is OutputDirectory + "Velrazo_" + NumeroControl up to the first "_" + "_"
                ' + FolioNumber without its first two characters + ".txt". Example:
                ' "ABCD12345_..." with folio "XY678" gives "Velrazo_ABCD12345_678.txt". A
                ' NumeroControl with no "_" throws. An existing file is overwritten.
                Using mStrWriter2 As New StreamWriter(String.Format("{0}.txt", mOutputDirectory & "Velrazo" & "_" & GenericSQLOperation.NumeroControl.Substring(0, GenericSQLOperation.NumeroControl.IndexOf("_")) & "_" & Comprobante.FolioNumber.Substring(2, Comprobante.FolioNumber.Length - 2)))
                    Dim sb As New Text.StringBuilder()
                    For Each Detalle As CLS_OperacionDetalleInfo In GenericSQLOperation.Detalle
                        ' 1-based position of the detail line, written as its own field.
                        mRegPos += 1

                        ' Each line starts and ends with "|" and repeats the header fields, with
                        ' NumeroControl appearing twice, before the per-detail position,
                        ' description and amount.
                        sb.Clear()
                        sb.Append("|")
                        sb.Append(GenericSQLOperation.NumeroControl)
                        sb.Append("|")
                        sb.Append(Comprobante.CertificateSerialNumber)
                        sb.Append("|")
                        sb.Append(Comprobante.DigitalSeal)
                        sb.Append("|")
                        sb.Append(Comprobante.UUID)
                        sb.Append("|")
                        ' InvoiceDate is written as day, month, year, hour, minute, second with no
                        ' separators.
                        sb.Append(Comprobante.InvoiceDate.ToString("ddMMyyyyHHmmss"))
                        sb.Append("|")
                        sb.Append(Comprobante.CertificadoSAT)
                        sb.Append("|")
                        sb.Append(Comprobante.DigitalSealSAT)
                        sb.Append("|")
                        ' In a custom format "/" is the culture's date separator, so the output
                        ' follows the machine's settings.
                        sb.Append(Comprobante.FechaTimbrado.ToString("dd/MM/yyyy"))
                        sb.Append("|")
                        sb.Append(Comprobante.Total)
                        sb.Append("|")
                        sb.Append("ND")
                        sb.Append("|")
                        sb.Append("")
                        sb.Append("|")
                        sb.Append(GenericSQLOperation.NumeroControl)
                        sb.Append("|")
                        ' The rate field is "16.00" whenever the VAT amount is positive and "0.00"
                        ' otherwise; the actual rate is not read.
                        sb.Append(IIf(Comprobante.Iva > 0, "16.00", "0.00"))
                        sb.Append("|")
                        sb.Append(Comprobante.Iva)
                        sb.Append("|")
                        sb.Append(mRegPos)
                        sb.Append("|")
                        sb.Append("")
                        sb.Append("|")
                        sb.Append(Detalle.Descripcion)
                        sb.Append("|")
                        sb.Append(Detalle.Importe)
                        sb.Append("|")
                        sb.Append("")
                        sb.Append("|")
                        mStrWriter2.WriteLine(sb.ToString)
                    Next
                    mStrWriter2.Close()
                End Using
            End If
        Catch ex As Exception
            Dim mMessage As String = String.Format("CLS_VelrazoDAO.ExecuteFeedBackProcess: {0}", ex.Message)
            Console.WriteLine(mMessage)
            Throw New Exception(mMessage)
        End Try
    End Function

    ''' <summary>
    ''' Reads all remaining lines into an array that starts with 31 slots. When full it grows to
    ''' twice the count (at 31 lines the upper bound becomes 62). The result has lineCount + 1
    ''' elements, so its last element is Nothing: 3 lines give 4 elements. A Nothing reader gives
    ''' one Nothing element.
    ''' </summary>
    Private Function SplitFileIntoStrings(mFile As IO.StreamReader) As String()
        Dim lineCount As Integer = 0
        Dim lineData As String = ""
        Dim rawLines(30) As String

        If mFile IsNot Nothing Then
            lineData = mFile.ReadLine
            While lineData IsNot Nothing
                If lineCount > rawLines.GetUpperBound(0) Then ReDim Preserve rawLines(lineCount * 2)
                rawLines(lineCount) = lineData
                lineCount += 1
                lineData = mFile.ReadLine()
            End While
        End If

        Dim mLines(lineCount) As String

        Dim mTotalLines As Integer = lineCount - 1

        For mLine As Integer = 0 To mTotalLines
            mLines(mLine) = rawLines(mLine)
        Next

        Return mLines
    End Function
    ''' <summary>
    ''' Returns the trimmed substring from a 1-based position. The line must be strictly longer than
    ''' Position, and Mid returns fewer characters when the line ends early: GetStringValue(line, 1,
    ''' 6) on a CABFAC line gives "CABFAC". Errors are rethrown with the method name.
    ''' </summary>
    Public Function GetStringValue(dataString As String, Position As Integer, Length As Integer) As String
        Try
            If (dataString IsNot Nothing) AndAlso (dataString.Length > 0) Then
                If dataString.Length > Position Then
                    Return Mid(dataString, Position, Length).ToString().Trim
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios.")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            Dim mMessage As String = String.Format("CLS_VelrazoDAO.GetStringValue: {0}", ex.Message)
            Console.WriteLine(mMessage)
            Throw New Exception(mMessage)
        End Try
    End Function
    ''' <summary>
    ''' Same position rules as GetStringValue. A blank field gives 0 and text that is not numeric
    ''' throws with the position.
    ''' </summary>
    Public Function GetDecimalValue(dataString As String, Position As Integer, Length As Integer) As Decimal
        Try
            If (dataString IsNot Nothing) AndAlso (dataString.Length > 0) Then
                If dataString.Length > Position Then
                    Dim mValue As String = Mid(dataString, Position, Length)
                    If Not String.IsNullOrEmpty(mValue) Then
                        ' Thousands separators are removed first, so "1,234.50" becomes 1234.50.
                        mValue = mValue.Replace(",", "")
                    End If
                    If String.IsNullOrWhiteSpace(mValue) OrElse IsNumeric(mValue) Then
                        ' Val reads only the leading numeric part, with "." as the decimal point
                        ' in any culture. It gives 0 when there is none, so blank fields
                        ' import as 0.
                        Return CDec(Val(mValue.ToString().Trim))
                    Else
                        Throw New Exception(String.Format("El valor especificado en la posición [{0}] no es numérica.", Position))
                    End If
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios.")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            Dim mMessage As String = String.Format("CLS_VelrazoDAO.GetDecimalValue: {0}", ex.Message)
            Console.WriteLine(mMessage)
            Throw New Exception(mMessage)
        End Try
    End Function

    ''' <summary>
    ''' Maps the payment text, trimmed and case-insensitive, to a two-character code; any other
    ''' text, including blank, gives "99".
    ''' </summary>
    Public Function TranslateFormaPago(FormaPagoVelrazo As String) As String
        Select Case FormaPagoVelrazo.ToUpper.Trim
            Case "TRANSFERENCIA BANCARIA"
                Return "03"
            Case "CHEQUE"
                Return "02"
            Case "EFECTIVO"
                Return "01"
            Case "NO APLICA"
                Return "17"
            Case Else
                Return "99"
        End Select
    End Function
End Class
End Namespace
