' Imports pipe-delimited text files from the configured input directory and stores each document
' they describe. ImportDocuments lists the .txt files, reads each one line by line and dispatches
' on the first field of each line. Each record fills part of one shared operation object: header,
' receiver, delivery address, detail lines and finally totals. The "T" record hands that object to
' Insert and starts a new one. A START line switches the R and T records to an alternate column
' layout for the rest of the file. Each file is then moved to a monthly archive folder, or
' reported through CoreException and SetNewMensaje if reading it fails.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA

Namespace DataLayer.Interfaces
    ''' <summary>
    ''' Data-access class for this interface; connection handling, Insert and the field readers
    ''' GetStringValue and GetDecimalValue come from the base class.
    ''' </summary>
    Public Class CLS_MelvaTra2012DAO
        Inherits CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Constructor por defaul para la clase
        ''' </summary>
        Public Sub New()
            ' Default construction delegates entirely to the base class.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructor requerido por la interfase
        ''' </summary>
        ''' <param name="SQLConnString">Cadena de conexion a SQL</param>
        Public Sub New(SQLConnString As String)
            ' The connection string is passed to the base class unchanged.
            MyBase.New(SQLConnString)
        End Sub

        ''' <summary>
        ''' Processes every matching file in the input directory; errors inside one file are caught
        ''' per file, so the remaining files are still processed.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                ' Missing configuration or an empty input directory throws here, which the outer
                ' handler at the end rewraps with the method prefix.
                If gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        Dim tmpPath As String = ""
                        ' Only the top level of the directory is searched; with no files, the loop
                        ' is skipped and nothing happens.
                        Dim tmpFiles As String() = IO.Directory.GetFiles(gSystemConfig.InputDirectory, "*.txt")
                        If tmpFiles IsNot Nothing AndAlso tmpFiles.Length > 0 Then
                            For Each tmpFile In tmpFiles
                                Dim tmpFileInfo As New IO.FileInfo(tmpFile)
                                Dim mFile As IO.StreamReader = Nothing
                                Try
                                    ' A three-character extension pattern in GetFiles can also
                                    ' match longer extensions such as ".txtx", so the exact,
                                    ' case-insensitive comparison keeps only real .txt files.
                                    If String.Compare(tmpFileInfo.Extension, ".txt", True) = 0 Then
                                        Dim FilePath = tmpFileInfo.FullName
                                        ' A file removed between listing and opening falls to the
                                        ' Else below and is handled by the per-file catch like any
                                        ' other read error.
                                        If IO.File.Exists(FilePath) Then
                                            ' Read as UTF-8; the reader is closed explicitly
                                            ' before the move below and again in the catch if
                                            ' reading fails.
                                            mFile = New IO.StreamReader(FilePath, System.Text.Encoding.UTF8)
                                            If mFile IsNot Nothing Then
                                                Dim tmpRecords As String()
                                                Dim tmpContent As String = ""
                                                ' Layout switch: 0 until a START line is seen, then
                                                ' 1 for the rest of the file, because nothing resets
                                                ' it back.
                                                Dim tmpTablaDetalle As Integer = 0
                                                ' One operation object accumulates fields across
                                                ' lines until a "T" record stores it.
                                                Dim item As New CLS_InterfaseGenericOperationInfo
                                                While mFile.EndOfStream = False
                                                    tmpContent = mFile.ReadLine
                                                    ' Field 0 is the record type and the later fields
                                                    ' are read by position; missing positions are left
                                                    ' to GetStringValue and GetDecimalValue.
                                                    tmpRecords = tmpContent.Split("|"c)
                                                    If tmpContent IsNot Nothing Then
                                                        Select Case GetStringValue(tmpRecords, 0)
                                                            Case "START"
                                                                tmpTablaDetalle = 1
                                                            ' For example "C|x|CONTADO|INGRESO|123|o2|o3" gives
                                                            ' FormaPago "CONTADO", series "A", type "F", control
                                                            ' number "123" and observations "o2" and "o3"; any
                                                            ' word other than exactly "INGRESO" in field 3 gives
                                                            ' series "NC" and type "CR".
                                                            Case "C" 'Identificador de cabecera
                                                                ' The branch id is always set to 1 for imported
                                                                ' documents.
                                                                item.Sucursal.Id = 1
                                                                item.FolioSerie = IIf(GetStringValue(tmpRecords, 3) = "INGRESO", "A", "NC")
                                                                item.FormaPago = GetStringValue(tmpRecords, 2)
                                                                item.TipoComprobante.Descripcion = IIf(GetStringValue(tmpRecords, 3) = "INGRESO", "F", "CR")
                                                                item.NumeroControl = GetStringValue(tmpRecords, 4)
                                                                item.Observaciones2 = GetStringValue(tmpRecords, 5)
                                                                item.Observaciones3 = GetStringValue(tmpRecords, 6)
                                                            ' Same mapping idea as "C" but with other positions:
                                                            ' the voucher kind is in field 6 and compared after
                                                            ' ToUpper, so "ingreso" also counts; control number
                                                            ' is field 3, payment form 4, conditions 5, method
                                                            ' 7, account 9.
                                                            Case "CFDI" 'Identificador de cabecera PAY
                                                                item.Sucursal.Id = 1
                                                                item.FolioSerie = IIf(GetStringValue(tmpRecords, 6).ToUpper = "INGRESO", "A", "NC")
                                                                item.FormaPago = GetStringValue(tmpRecords, 4)
                                                                item.CondicionesPago = GetStringValue(tmpRecords, 5)
                                                                item.MetodoPago = GetStringValue(tmpRecords, 7)
                                                                item.NumCtaPago = GetStringValue(tmpRecords, 9)
                                                                item.TipoComprobante.Descripcion = IIf(GetStringValue(tmpRecords, 6).ToUpper = "INGRESO", "F", "CR")
                                                                item.NumeroControl = GetStringValue(tmpRecords, 3)
                                                            Case "R"
                                                                ' Layout 0 (no START): name in field 1, address in
                                                                ' fields 2 to 9, RFC in 10, then payment method and
                                                                ' account in 11 and 12, which overwrite any values
                                                                ' set by a CFDI record.
                                                                If tmpTablaDetalle = 0 Then
                                                                    item.Receptor.NombreComercial = GetStringValue(tmpRecords, 1)
                                                                    item.Receptor.RazonSocial = GetStringValue(tmpRecords, 1)
                                                                    item.Receptor.DomicilioFical.Calle = GetStringValue(tmpRecords, 2)
                                                                    item.Receptor.DomicilioFical.noExterior = GetStringValue(tmpRecords, 3)
                                                                    item.Receptor.DomicilioFical.noInterior = GetStringValue(tmpRecords, 4)
                                                                    item.Receptor.DomicilioFical.Colonia = GetStringValue(tmpRecords, 5)
                                                                    item.Receptor.DomicilioFical.Municipio = GetStringValue(tmpRecords, 6)
                                                                    item.Receptor.DomicilioFical.Estado = GetStringValue(tmpRecords, 7)
                                                                    item.Receptor.DomicilioFical.Pais = GetStringValue(tmpRecords, 8)
                                                                    item.Receptor.DomicilioFical.CodigoPostal = GetStringValue(tmpRecords, 9)
                                                                    item.Receptor.Rfc = GetStringValue(tmpRecords, 10)

                                                                    item.MetodoPago = GetStringValue(tmpRecords, 11)
                                                                    item.NumCtaPago = GetStringValue(tmpRecords, 12)
                                                                Else
                                                                    ' Layout 1 (after START): RFC moves to field 1, name
                                                                    ' to field 2, street parts to 3 to 6, and fields 7
                                                                    ' and 8 are skipped before municipality, state,
                                                                    ' country and postal code in 9 to 12.
                                                                    item.Receptor.NombreComercial = GetStringValue(tmpRecords, 2)
                                                                    item.Receptor.RazonSocial = GetStringValue(tmpRecords, 2)
                                                                    item.Receptor.DomicilioFical.Calle = GetStringValue(tmpRecords, 3)
                                                                    item.Receptor.DomicilioFical.noExterior = GetStringValue(tmpRecords, 4)
                                                                    item.Receptor.DomicilioFical.noInterior = GetStringValue(tmpRecords, 5)
                                                                    item.Receptor.DomicilioFical.Colonia = GetStringValue(tmpRecords, 6)
                                                                    item.Receptor.DomicilioFical.Municipio = GetStringValue(tmpRecords, 9)
                                                                    item.Receptor.DomicilioFical.Estado = GetStringValue(tmpRecords, 10)
                                                                    item.Receptor.DomicilioFical.Pais = GetStringValue(tmpRecords, 11)
                                                                    item.Receptor.DomicilioFical.CodigoPostal = GetStringValue(tmpRecords, 12)
                                                                    item.Receptor.Rfc = GetStringValue(tmpRecords, 1)
                                                                End If
                                                            ' Delivery-to address uses the same positions as the
                                                            ' layout-0 receiver, plus a reference in field 10.
                                                            Case "ENC"
                                                                item.EntregarA.NombreComercial = GetStringValue(tmpRecords, 1)
                                                                item.EntregarA.RazonSocial = GetStringValue(tmpRecords, 1)
                                                                item.EntregarA.DomicilioFical.Calle = GetStringValue(tmpRecords, 2)
                                                                item.EntregarA.DomicilioFical.noExterior = GetStringValue(tmpRecords, 3)
                                                                item.EntregarA.DomicilioFical.noInterior = GetStringValue(tmpRecords, 4)
                                                                item.EntregarA.DomicilioFical.Colonia = GetStringValue(tmpRecords, 5)
                                                                item.EntregarA.DomicilioFical.Municipio = GetStringValue(tmpRecords, 6)
                                                                item.EntregarA.DomicilioFical.Estado = GetStringValue(tmpRecords, 7)
                                                                item.EntregarA.DomicilioFical.Pais = GetStringValue(tmpRecords, 8)
                                                                item.EntregarA.DomicilioFical.CodigoPostal = GetStringValue(tmpRecords, 9)
                                                                item.EntregarA.DomicilioFical.Referencia = GetStringValue(tmpRecords, 10)
                                                            ' Each "P" line appends one detail line to the
                                                            ' current document; quantity in field 1, unit 2,
                                                            ' description 3, notes 4, discounts 6 and 7, amount
                                                            ' 9.
                                                            Case "P"
                                                                Dim mDetalle As New CLS_OperacionDetalleInfo
                                                                mDetalle.Cantidad = LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_GenericSQLInterfaseDAO.GetDecimalValue(tmpRecords, 1)
                                                                mDetalle.Unidades = GetStringValue(tmpRecords, 2)
                                                                mDetalle.Descripcion = GetStringValue(tmpRecords, 3)
                                                                mDetalle.Observaciones = GetStringValue(tmpRecords, 4)
                                                                mDetalle.ValorUnitario = LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_GenericSQLInterfaseDAO.GetDecimalValue(tmpRecords, 5)
                                                                mDetalle.DescuentoImporte = LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_GenericSQLInterfaseDAO.GetDecimalValue(tmpRecords, 6)
                                                                mDetalle.DescuentoPorciento = LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_GenericSQLInterfaseDAO.GetDecimalValue(tmpRecords, 7)
                                                                mDetalle.ValorUnitario = GetDecimalValue(tmpRecords, 8)
                                                                mDetalle.Importe = GetDecimalValue(tmpRecords, 9)
                                                                item.Detalle.Add(mDetalle)
                                                            ' The PTDA detail layout reads description from
                                                            ' field 4, unit value 5, amount 6 and notes 10; no
                                                            ' discount fields are read.
                                                            Case "PTDA"
                                                                Dim mDetalle As New CLS_OperacionDetalleInfo
                                                                mDetalle.Cantidad = LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_GenericSQLInterfaseDAO.GetDecimalValue(tmpRecords, 1)
                                                                mDetalle.Unidades = GetStringValue(tmpRecords, 2)
                                                                mDetalle.Descripcion = GetStringValue(tmpRecords, 4)
                                                                mDetalle.Observaciones = GetStringValue(tmpRecords, 10)
                                                                mDetalle.ValorUnitario = GetDecimalValue(tmpRecords, 5)
                                                                mDetalle.Importe = GetDecimalValue(tmpRecords, 6)
                                                                item.Detalle.Add(mDetalle)
                                                            Case "T"
                                                                ' Totals in layout 0: subtotal 1, tax rate 3, tax 4,
                                                                ' discount 5, total 6, exchange rate 8, currency 9,
                                                                ' observation 10.
                                                                If tmpTablaDetalle = 0 Then
                                                                    item.Subtotal = GetDecimalValue(tmpRecords, 1)
                                                                    item.TasaIva = GetDecimalValue(tmpRecords, 3)
                                                                    item.TotalIva = GetDecimalValue(tmpRecords, 4)
                                                                    item.DescuentoImporte = GetDecimalValue(tmpRecords, 5)
                                                                    item.TotalImporte = GetDecimalValue(tmpRecords, 6)
                                                                    item.Paridad = GetDecimalValue(tmpRecords, 8)
                                                                    ' Only an exact "MXN" keeps pesos; any other text,
                                                                    ' including an empty field, is stored as "USD".
                                                                    item.Moneda = IIf(GetStringValue(tmpRecords, 9) = "MXN", "MXN", "USD")
                                                                    item.Observaciones1 = GetStringValue(tmpRecords, 10)
                                                                    item.esEditable = False
                                                                    ' The source file name is recorded on each stored
                                                                    ' document, so several documents from one file share
                                                                    ' it.
                                                                    item.FacturakFileNameTXT = tmpFileInfo.Name
                                                                Else
                                                                    ' Totals in layout 1 are spread further right: tax
                                                                    ' rate 15, tax 16, total 23, exchange rate 24,
                                                                    ' currency 25; no discount or first observation is
                                                                    ' read.
                                                                    item.Subtotal = GetDecimalValue(tmpRecords, 1)
                                                                    item.TasaIva = GetDecimalValue(tmpRecords, 15)
                                                                    item.TotalIva = GetDecimalValue(tmpRecords, 16)
                                                                    item.TotalImporte = GetDecimalValue(tmpRecords, 23)
                                                                    item.Paridad = GetDecimalValue(tmpRecords, 24)
                                                                    item.Moneda = IIf(GetStringValue(tmpRecords, 25) = "MXN", "MXN", "USD")
                                                                    item.esEditable = False
                                                                    item.FacturakFileNameTXT = tmpFileInfo.Name
                                                                End If

                                                                ' The totals record ends a document: it is stored,
                                                                ' then replaced by a fresh object. Lines after the
                                                                ' last "T" in a file are therefore never stored.
                                                                Insert(item)
                                                                item = New CLS_InterfaseGenericOperationInfo
                                                        End Select
                                                    End If
                                                End While

                                                ' Closing releases the file handle, which the move
                                                ' below needs.
                                                mFile.Close()
                                                mFile.Dispose()

                                                'Moviendo archivo
                                                tmpPath = String.Format("{0}{1}\{2}", PROCNASA.Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), "A")
                                                If Not IO.Directory.Exists(tmpPath) Then
                                                    IO.Directory.CreateDirectory(tmpPath)
                                                End If

                                                Dim tmpDestinFileName As String = IO.Path.Combine(tmpPath, tmpFileInfo.Name)
                                                ' File.Move throws when the destination exists, so
                                                ' an earlier archived file with the same name is
                                                ' deleted and replaced.
                                                If IO.File.Exists(tmpDestinFileName) Then
                                                    IO.File.Delete(tmpDestinFileName)
                                                End If
                                                IO.File.Move(FilePath, tmpDestinFileName)
                                            End If
                                        Else
                                            Throw New Exception("No encontré la tabla de detalle.")
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' The reader may still be open if the failure happened while
                                    ' reading, so it is closed here before the file is handed to
                                    ' the error handling.
                                    If Not mFile Is Nothing Then
                                        mFile.Close()
                                        mFile.Dispose()
                                    End If
                                    ' Message format is "ErrorImportacion:" plus the file name, a
                                    ' colon and the exception text.
                                    Dim tmp_new_error As String = "ErrorImportacion:" & tmpFileInfo.Name & ":" & ex.Message
                                    Dim er As Exception = New CoreException(ex.Message, tmp_new_error)
                                    ' Error handling for one file: the file is passed to
                                    ' CoreException with the current archive path, an error mail
                                    ' is requested, and the message is recorded through
                                    ' SetNewMensaje, after which the loop moves on to the next
                                    ' file.
                                    CoreException.CoreException_MoverArchivosImportacion_AError(tmpFileInfo.Name, tmpPath)

                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & tmpFileInfo.Name, "")
                                    SetNewMensaje(tmp_new_error)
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
                ' Errors reaching here carry the method prefix, are written to the console and
                ' rethrown as a new exception holding only that text.
                Dim tmp_error As String = String.Format("CLS_FilesGenericDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(tmp_error)
                Throw New Exception(tmp_error)
            End Try
        End Sub

        Private Function SplitDataIntoStrings(ByVal mFile As System.IO.StreamReader) As String()
            Dim result As String() = Nothing
            If Not mFile Is Nothing Then
                Dim strFileCompleteContent As String = mFile.ReadToEnd
                If strFileCompleteContent IsNot Nothing Then
                    result = strFileCompleteContent.Split("|"c)
                End If
            End If
            Return result
        End Function

    End Class
End Namespace
