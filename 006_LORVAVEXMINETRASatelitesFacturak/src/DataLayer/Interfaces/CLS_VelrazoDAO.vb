' Imports invoice text files from the configured input directory and writes per-invoice feedback
' files to the output directory. ImportDocuments reads each .txt file as fixed-width records
' tagged by a six-character code and builds one operation with its detail lines from it. It then
' hands the operation to Insert and moves the file into a dated processed folder; a file that
' fails goes to error handling and the loop goes on. GetStringValue, GetDecimalValue and
' TranslateFormaPago cut and convert the fields. ExecuteFeedBackProcess later turns an imported
' operation plus its stamped comprobante into a pipe-delimited text file, relying on the
' control-number suffix added at import.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.Funciones

Namespace DataLayer.Interfaces

    Public Class CLS_VelrazoDAO
        Inherits CLS_GenericSQLInterfaseDAO

#Region "Constructores"

        Public Sub New()
            'Creo una nueva instancia
        End Sub

        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub

#End Region

        ''' <summary>
        ''' Throws when the configuration or its input directory is missing. Errors inside one file
        ''' are handled for that file alone and never stop the remaining files, which are processed
        ''' in the order Directory.GetFiles returns them.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                If MOD_General.gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(MOD_General.gSystemConfig.InputDirectory) Then
                        ' Declared outside the file loop, so it keeps its value from one file to
                        ' the next. It stays empty until some file reaches the move step, and the
                        ' error path passes whatever value it holds at that moment.
                        Dim ArchoProcesadoDirectorio As String = ""
                        ' Directory.GetFiles throws if the input directory does not exist, and
                        ' that lands in the outer handler.
                        Dim LayoutFilesArray() As String = Directory.GetFiles(MOD_General.gSystemConfig.InputDirectory, "*.txt")
                        If LayoutFilesArray IsNot Nothing AndAlso LayoutFilesArray.Length > 0 Then
                            For Each LayoutFile As String In LayoutFilesArray
                                Dim myFileInfo As New FileInfo(LayoutFile)
                                Dim myReader As StreamReader = Nothing
                                Try
                                    ' A three-letter pattern such as *.txt also matches longer
                                    ' extensions like .txt1 in Directory.GetFiles. This
                                    ' case-insensitive check keeps only true .txt files; others
                                    ' are skipped without error.
                                    If String.Compare(myFileInfo.Extension, ".txt", True) = 0 Then
                                        Dim FilePath As String = myFileInfo.FullName
                                        ' A file removed after the listing throws here and goes
                                        ' through the per-file error handling.
                                        If File.Exists(FilePath) Then
                                            myReader = New StreamReader(FilePath, System.Text.Encoding.UTF8)
                                            If myReader IsNot Nothing Then
                                                Dim ReadingLine As String = String.Empty
                                                Dim ReadingCode As String = String.Empty
                                                ' One operation per file: several CABFAC lines
                                                ' overwrite the same header fields, while every
                                                ' LINFAC line adds to the same Detalle list.
                                                Dim DocAux As CLS_InterfaseGenericOperationInfo = New CLS_InterfaseGenericOperationInfo
                                                While Not myReader.EndOfStream
                                                    ReadingLine = myReader.ReadLine

                                                    ' Columns 1 to 6 carry the record type; lines with
                                                    ' any other code are read and ignored. A blank or
                                                    ' one-character line makes GetStringValue throw,
                                                    ' which fails the whole file.
                                                    ReadingCode = GetStringValue(ReadingLine, 1, 6)
                                                    If ReadingCode = "CABFAC" Then
                                                        ' Field offsets are 1-based Mid positions with fixed
                                                        ' widths. A line no longer than a field's start
                                                        ' position makes the file fail.
                                                        DocAux.Version = GetStringValue(ReadingLine, 16, 3)
                                                        DocAux.NumeroControl = GetStringValue(ReadingLine, 44, 14)
                                                        ' CDate parses the 19-character date with the
                                                        ' current culture; an unparsable value throws and
                                                        ' fails the file.
                                                        DocAux.FechaFactura = CDate(GetStringValue(ReadingLine, 64, 19))
                                                        DocAux.Subtotal = GetDecimalValue(ReadingLine, 389, 35)
                                                        DocAux.DescuentoImporte = GetDecimalValue(ReadingLine, 424, 35)
                                                        DocAux.TotalImporte = GetDecimalValue(ReadingLine, 714, 35)
                                                        DocAux.Paridad = GetDecimalValue(ReadingLine, 749, 15)
                                                        DocAux.Moneda = GetStringValue(ReadingLine, 764, 3)
                                                        DocAux.TipoComprobante.Descripcion = GetStringValue(ReadingLine, 1034, 2)
                                                        DocAux.RfcEmisor = GetStringValue(ReadingLine, 1289, 13)

                                                        DocAux.Sucursal.Referencia = GetStringValue(ReadingLine, 512, 1)
                                                        DocAux.Receptor.Rfc = GetStringValue(ReadingLine, 2215, 13)
                                                        DocAux.Receptor.NombreComercial = GetStringValue(ReadingLine, 2228, 80)
                                                        ' Both names come from the same 80-character field.
                                                        DocAux.Receptor.RazonSocial = GetStringValue(ReadingLine, 2228, 80)

                                                        DocAux.Receptor.DomicilioFical.Calle = GetStringValue(ReadingLine, 2328, 50)
                                                        DocAux.Receptor.DomicilioFical.noExterior = GetStringValue(ReadingLine, 2428, 30)
                                                        DocAux.Receptor.DomicilioFical.noInterior = ""
                                                        DocAux.Receptor.DomicilioFical.Referencia = ""
                                                        DocAux.Receptor.DomicilioFical.Colonia = GetStringValue(ReadingLine, 2498, 50)
                                                        DocAux.Receptor.DomicilioFical.Localidad = ""
                                                        DocAux.Receptor.DomicilioFical.Municipio = ""
                                                        DocAux.Receptor.DomicilioFical.Estado = GetStringValue(ReadingLine, 2638, 30)
                                                        DocAux.Receptor.DomicilioFical.Pais = GetStringValue(ReadingLine, 2673, 30)
                                                        DocAux.Receptor.DomicilioFical.CodigoPostal = GetStringValue(ReadingLine, 2708, 5)

                                                        ' Overwritten if an IMPFAC line follows, since that
                                                        ' record also sets TotalIva.
                                                        DocAux.TotalIva = GetDecimalValue(ReadingLine, 2741, 20)

                                                        DocAux.MetodoPago = GetStringValue(ReadingLine, 3076, 3)
                                                        ' The 30-character payment description is mapped to
                                                        ' a two-digit code by TranslateFormaPago.
                                                        DocAux.FormaPago = TranslateFormaPago(GetStringValue(ReadingLine, 3041, 30))
                                                        ' Fixed value, not read from the file.
                                                        DocAux.UsoCFDI = "G03"

                                                        DocAux.FechaFolioFiscalOriginal = New Date(2001, 1, 1)
                                                        ' Keeps the source file name on the operation; the
                                                        ' file itself is moved only after Insert.
                                                        DocAux.FacturakFileNameTXT = myFileInfo.Name
                                                    ElseIf ReadingCode = "IMPFAC" Then
                                                        ' TasaIva must be read before the LINFAC lines,
                                                        ' because each detail line copies the rate current
                                                        ' when it is read. Lines above the IMPFAC record
                                                        ' keep whatever rate DocAux held before.
                                                        DocAux.TasaIva = GetDecimalValue(ReadingLine, 24, 10)
                                                        DocAux.TotalIva = GetDecimalValue(ReadingLine, 37, 15)
                                                    ElseIf ReadingCode = "LINFAC" Then
                                                        Dim NewDetalle As New CLS_OperacionDetalleInfo
                                                        ' The product code doubles as the line's
                                                        ' identification, and the fixed unit key doubles as
                                                        ' its unit text.
                                                        NewDetalle.ClaveProdServ = GetStringValue(ReadingLine, 57, 8)
                                                        NewDetalle.Identificacion = NewDetalle.ClaveProdServ
                                                        NewDetalle.ClaveUnidad = "E48"
                                                        NewDetalle.Unidades = NewDetalle.ClaveUnidad
                                                        NewDetalle.Descripcion = GetStringValue(ReadingLine, 65, 600)
                                                        NewDetalle.Cantidad = GetDecimalValue(ReadingLine, 38, 15)
                                                        NewDetalle.Importe = GetDecimalValue(ReadingLine, 1073, 17)
                                                        ' The unit value is derived: Importe 150 with
                                                        ' Cantidad 3 gives 50. A Cantidad of 0 raises a
                                                        ' DivideByZeroException and the file fails.
                                                        NewDetalle.ValorUnitario = NewDetalle.Importe / NewDetalle.Cantidad
                                                        NewDetalle.DescuentoImporte = 0
                                                        NewDetalle.DescuentoPorciento = 0
                                                        NewDetalle.IvaPorciento = DocAux.TasaIva
                                                        NewDetalle.IvaImporte = GetDecimalValue(ReadingLine, 1090, 11)
                                                        NewDetalle.Observaciones = ""
                                                        DocAux.Detalle.Add(NewDetalle)
                                                    End If
                                                End While
                                                ' The reader must be closed before File.Move below,
                                                ' since the open handle would block moving the file.
                                                myReader.Close()
                                                myReader.Dispose()

                                                ' Drops the first four characters of the control
                                                ' number, so "ABCD00001234" gives folio "00001234".
                                                ' A control number shorter than four characters
                                                ' throws and fails the file.
                                                DocAux.FolioNumber = DocAux.NumeroControl.Substring(4, DocAux.NumeroControl.Length - 4)
                                                ' Appends "_" plus the year and a two-digit month,
                                                ' padding months 1-9 with a leading zero (month 7
                                                ' gives "07"). ExecuteFeedBackProcess later cuts
                                                ' this suffix off at the first "_".
                                                DocAux.NumeroControl = String.Format("{0}_{1}{2}", DocAux.NumeroControl, Now.Year, IIf(Now.Month.ToString.Length = 1, "0" & Now.Month.ToString, Now.Month))

                                                ' Runs before the move, so a file whose insert fails
                                                ' is not moved to the processed folder; it goes
                                                ' through the error handling below instead.
                                                Insert(DocAux)

                                                'Move the file to the processed directory
                                                ArchoProcesadoDirectorio = $"{mod_path_(MOD_General.gSystemConfig.InputDirectory)}{Format(Now, "_yyyyMM")}\SAP"
                                                If Not Directory.Exists(ArchoProcesadoDirectorio) Then
                                                    Directory.CreateDirectory(ArchoProcesadoDirectorio)
                                                End If

                                                Dim NewFilePath As String = Path.Combine(ArchoProcesadoDirectorio, myFileInfo.Name)
                                                ' File.Move throws if the target exists, so an
                                                ' earlier copy with the same name is deleted and
                                                ' replaced.
                                                If File.Exists(NewFilePath) Then
                                                    File.Delete(NewFilePath)
                                                End If
                                                File.Move(FilePath, NewFilePath)
                                            End If
                                        Else
                                            Throw New Exception("No encontré la tabla de detalle.")
                                        End If
                                    End If
                                Catch MyEx As Exception
                                    ' This per-file handler closes the reader if it is still open,
                                    ' then passes the file name to the error-file move and
                                    ' error-mail helpers and posts the message. It does not
                                    ' rethrow, so the loop carries on with the next file.
                                    If myReader IsNot Nothing Then
                                        myReader.Close()
                                        myReader.Dispose()
                                    End If
                                    Dim MensajeError As String = "ErrorImportacion:" & myFileInfo.Name & ":" & MyEx.Message
                                    MyEx = New CoreException(MyEx.Message, MensajeError)
                                    CoreException.CoreException_MoverArchivosImportacion_AError(myFileInfo.Name, ArchoProcesadoDirectorio)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & myFileInfo.Name, "")
                                    MOD_Interfase.SetNewMensaje(MensajeError)
                                End Try
                            Next
                        End If
                    Else
                        Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                    End If
                Else
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If
            Catch ex As Exception
                ' Only configuration and directory-listing failures get here; the message is
                ' logged and rethrown with the method name.
                Dim ErrorMessage As String = String.Format("CLS_VelrazoDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
        End Sub

        ''' <summary>
        ''' Writes one pipe-delimited line per detail line to
        ''' "Velrazo_&lt;control&gt;_&lt;folio&gt;.txt" in the output directory and replaces any
        ''' existing file with that name. Nothing is written when either argument is Nothing, and an
        ''' operation without detail lines gives an empty file.
        ''' </summary>
        Public Function ExecuteFeedBackProcess(ByVal GenericSQLOperation As CLS_InterfaseGenericOperationInfo, ByVal Comprobante As CLS_ComprobanteInfo) As Integer
            Try
                If GenericSQLOperation IsNot Nothing AndAlso Comprobante IsNot Nothing Then
                    Dim Line As Integer = 0
                    ' Requires MOD_General.gSystemConfig to be set, since its OutputDirectory is
                    ' read directly.
                    Dim OutputDirectory As String = $"{mod_path_(MOD_General.gSystemConfig.OutputDirectory)}"
                    ' The name uses the control number up to the first "_" and the folio without
                    ' its first two characters. For example, "ABCD00001234_YYYYMM" with folio
                    ' "AB1234" gives Velrazo_ABCD00001234_1234. A control number without "_" or a
                    ' folio under two characters throws.
                    Dim OutputArchivo As String = $"{OutputDirectory}Velrazo_{GenericSQLOperation.NumeroControl.Substring(0, GenericSQLOperation.NumeroControl.IndexOf("_"))}_{Comprobante.FolioNumber.Substring(2, Comprobante.FolioNumber.Length - 2)}"
                    Using myWriter As New StreamWriter($"{OutputArchivo}.txt")
                        Dim FeedBackHeader As New StringBuilder
                        For Each myDetalle As CLS_OperacionDetalleInfo In GenericSQLOperation.Detalle
                            ' Line numbers start at 1 and follow the order of Detalle.
                            Line = Line + 1
                            FeedBackHeader.Clear()
                            ' Every line begins and ends with "|" and repeats the comprobante
                            ' header fields before the per-line columns.
                            FeedBackHeader.Append("|")
                            FeedBackHeader.Append(GenericSQLOperation.NumeroControl) 'ID_DOCUMENTO_CONTROL
                            FeedBackHeader.Append("|") 'CERTIFICADO
                            FeedBackHeader.Append(Comprobante.CertificateSerialNumber)
                            FeedBackHeader.Append("|")   'SELLO
                            FeedBackHeader.Append(Comprobante.DigitalSeal)
                            FeedBackHeader.Append("|")   'NO_FOLIO_FISCAL
                            FeedBackHeader.Append(Comprobante.UUID)
                            FeedBackHeader.Append("|")
                            ' InvoiceDate is written as day, month, year, hours, minutes and
                            ' seconds with no separators.
                            FeedBackHeader.Append(Comprobante.InvoiceDate.ToString("ddMMyyyyHHmmss"))
                            FeedBackHeader.Append("|")  'NO_CERTIFICADO_SAT
                            FeedBackHeader.Append(Comprobante.CertificadoSAT)
                            FeedBackHeader.Append("|")  'SELLO_CDFI
                            FeedBackHeader.Append(Comprobante.DigitalSealSAT)
                            FeedBackHeader.Append("|")  'FECHA_TIMBRADO
                            ' The "/" in this format is replaced by the current culture's date
                            ' separator.
                            FeedBackHeader.Append(Comprobante.FechaTimbrado.ToString("dd/MM/yyyy"))
                            FeedBackHeader.Append("|") 'IMP_TOTAL
                            ' Decimals appended directly use the current culture's number format,
                            ' so the decimal mark depends on the machine's settings.
                            FeedBackHeader.Append(Comprobante.Total)
                            FeedBackHeader.Append("|")
                            FeedBackHeader.Append("ND")
                            FeedBackHeader.Append("|")
                            FeedBackHeader.Append("")
                            FeedBackHeader.Append("|") 'SERIE_FOLIO_NOTA 
                            FeedBackHeader.Append(GenericSQLOperation.NumeroControl)
                            FeedBackHeader.Append("|")
                            ' The rate column is "16.00" whenever Iva is positive and "0.00"
                            ' otherwise; it is not taken from the detail lines.
                            FeedBackHeader.Append(IIf(Comprobante.Iva > 0, "16.00", "0.00"))
                            FeedBackHeader.Append("|")
                            FeedBackHeader.Append(Comprobante.Iva)
                            FeedBackHeader.Append("|")
                            FeedBackHeader.Append(Line)
                            FeedBackHeader.Append("|")
                            FeedBackHeader.Append("")
                            FeedBackHeader.Append("|")
                            FeedBackHeader.Append(myDetalle.Descripcion)
                            FeedBackHeader.Append("|")
                            FeedBackHeader.Append(myDetalle.Importe)
                            FeedBackHeader.Append("|")
                            FeedBackHeader.Append("")
                            FeedBackHeader.Append("|")
                            myWriter.WriteLine(FeedBackHeader.ToString())
                        Next
                        myWriter.Close()
                    End Using
                End If
            Catch ex As Exception
                Dim ErrorMessage As String = String.Format("CLS_VelrazoDAO.ExecuteFeedBackProcess: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
        End Function

        Private Function SplitFileIntoStrings(ByVal mFile As StreamReader) As String()
            Dim i As Integer = 0
            Dim Line As String = ""
            Dim result As String() = New String(30) {}

            If mFile IsNot Nothing Then
                Line = mFile.ReadLine()

                While Not (Line Is Nothing)
                    result(i) = Line
                    Line = mFile.ReadLine
                    i = i + 1
                End While
            End If

            Dim final As String() = New String(i) {}
            For j As Integer = 0 To (i - 1)
                final(j) = result(j)
            Next

            Return final
        End Function

        ''' <summary>
        ''' Cuts Length characters from the 1-based Position with Mid and trims them; if fewer than
        ''' Length remain, Mid returns what is left. For example, position 1 with length 6 on a
        ''' CABFAC line gives "CABFAC".
        ''' </summary>
        Public Function GetStringValue(ByVal dataString As String, ByVal Position As Integer, ByVal Length As Integer) As String
            Try
                If Not dataString Is Nothing AndAlso dataString.Length > 0 Then
                    ' The line must be strictly longer than Position, so a six-character line
                    ' cannot be read at position 6. Every failure is logged and rethrown with this
                    ' method's name.
                    If dataString.Length > Position Then
                        Return Mid(dataString, Position, Length).ToString.Trim
                    Else
                        Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios.")
                    End If
                Else
                    Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
                End If
            Catch ex As Exception
                Dim ErrorMessage As String = String.Format("CLS_VelrazoDAO.GetStringValue: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
        End Function

        ''' <summary>
        ''' Uses the same position rules as GetStringValue; commas are stripped and Val parses the
        ''' rest.
        ''' </summary>
        Public Function GetDecimalValue(ByVal dataString As String, ByVal Position As Integer, ByVal Length As Integer) As Decimal
            Try
                If Not dataString Is Nothing AndAlso dataString.Length > 0 Then
                    If dataString.Length > Position Then
                        Dim valorString As String = Mid(dataString, Position, Length)
                        If Not String.IsNullOrEmpty(valorString) Then
                            ' Commas are removed as thousands separators, so "  1,234.50" becomes
                            ' "  1234.50", which yields 1234.5.
                            valorString = valorString.Replace(",", "")
                        End If
                        If IsNumeric(Val(valorString)) Then
                            ' Val ignores blanks, reads a period as the decimal mark whatever the
                            ' culture, and stops at the first character it cannot use. An
                            ' all-blank or non-numeric field therefore yields 0 instead of an
                            ' error.
                            Return CDec(Val(valorString.ToString.Trim))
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
                Dim ErrorMessage As String = String.Format("CLS_VelrazoDAO.GetDecimalValue: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
        End Function

        ''' <summary>
        ''' Maps a payment description to a two-digit code after upper-casing and trimming, so "
        ''' cheque " matches "CHEQUE" and gives "02".
        ''' </summary>
        Public Function TranslateFormaPago(ByVal FormaPagoVelrazo As String) As String
            'Transferencia bancaria
            'Cheque
            'Efectivo
            'No aplica
            Select Case FormaPagoVelrazo.ToUpper.Trim
                Case "TRANSFERENCIA BANCARIA"
                    Return "03"
                Case "CHEQUE"
                    Return "02"
                Case "EFECTIVO"
                    Return "01"
                Case "NO APLICA"
                    Return "17"
                ' Any other text, including an empty field, gives "99".
                Case Else
                    Return "99"
            End Select
        End Function

    End Class

End Namespace
