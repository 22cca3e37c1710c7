' Imports pipe-delimited text invoices from the configured input directory into the database, one
' file at a time. ImportDocuments lists the .txt files and reads each one line by line. Each line
' is split on "|" and dispatched on its first field, filling a CLS_InterfaseGenericOperationInfo
' from header, receiver, delivery, item and totals records. A totals record closes a document: the
' document is passed to Insert and a fresh object is started, so one file can carry several
' documents. A file that is read through is moved into a monthly subfolder, while a failure on one
' file is reported and handled without stopping the remaining files.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.IO
Imports LORVAVEX.PROCNASA

Namespace DataLayer.Interfaces
    ''' <summary>
    ''' Data access for this text import layout; the connection handling and the Insert call used
    ''' below come from CLS_GenericSQLInterfaseDAO.
    ''' </summary>
    Public Class CLS_MelvaTra2012DAO
        Inherits CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Relies on the base class's default connection setup.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Passes the given connection string straight to the base class.
        ''' </summary>
        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub

        ''' <summary>
        ''' Requires gSystemConfig to be set and InputDirectory to be non-empty, otherwise it throws
        ''' before touching any file. Errors inside one file are handled inside the loop, so only
        ''' configuration or directory listing failures reach the outer handler, which rethrows
        ''' them.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                If gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        ' Declared outside the file loop so the per-file error handler can pass a
                        ' destination folder. It stays empty until the first file has been read
                        ' through, and afterwards it holds the folder computed for the most recent
                        ' such file.
                        Dim mOutDirectory As String = ""
                        ' GetFiles searches only the top level here, so files already moved into
                        ' the dated subfolders are not picked up again on the next run.
                        Dim mFilesPaths As String() = Directory.GetFiles(gSystemConfig.InputDirectory, "*.txt")
                        If mFilesPaths IsNot Nothing AndAlso mFilesPaths.Length > 0 Then
                            For Each fpath As String In mFilesPaths
                                Dim fFile As New System.IO.FileInfo(fpath)
                                ' Declared outside the Try so the Catch can close a reader left
                                ' open by a parse or insert failure.
                                Dim fReader As System.IO.StreamReader = Nothing
                                Try
                                    ' The *.txt search pattern can also match longer extensions
                                    ' that begin with .txt, so the extension is checked again
                                    ' case-insensitively; for example "A.TXT" passes, while
                                    ' "a.txtx" is skipped and left where it is.
                                    If [String].Compare(fFile.Extension, ".txt", True) = 0 Then
                                        Dim fFilePath As String = fFile.FullName
                                        ' If the file disappeared after listing, the Else branch
                                        ' throws so the file goes through the error handling
                                        ' below.
                                        If File.Exists(fFilePath) Then
                                            fReader = New StreamReader(fFilePath, System.Text.Encoding.UTF8)
                                            If fReader IsNot Nothing Then
                                                Dim fLine As String = ""
                                                ' Selects the field layout for R and T records: 0 is
                                                ' the layout for files without a START marker, and
                                                ' it becomes 1 once a START line is seen. It is
                                                ' never reset, so after START every later document
                                                ' in the same file uses the second layout.
                                                Dim fTipoCFDI As Integer = 0
                                                ' Accumulates one document and is replaced with a
                                                ' new instance after each T record.
                                                Dim mOperationInfo As New CLS_InterfaseGenericOperationInfo
                                                Dim sValues As String()
                                                ' Reads until end of stream; an empty line splits
                                                ' into a single empty field and matches no case.
                                                While Not fReader.EndOfStream
                                                    fLine = fReader.ReadLine
                                                    ' Field 0 is the record type, and GetStringValue and
                                                    ' GetDecimalValue read fields by zero-based index;
                                                    ' for example "T|100" gives "T" at index 0 and "100"
                                                    ' at index 1.
                                                    sValues = fLine.Split("|"c)
                                                    If fLine IsNot Nothing Then
                                                        ' Record types not listed here, as well as E, EMSR
                                                        ' and Y, are ignored.
                                                        Select Case GetStringValue(sValues, 0)
                                                            Case "START" '                                        Se ingresa el marcador de linea START
                                                                fTipoCFDI = 1
                                                            Case "C" '                                        Se crea la cabecera del documento
                                                                mOperationInfo.Sucursal.Id = 1
                                                                ' Field 3 must equal INGRESO exactly, because this
                                                                ' comparison is case-sensitive, to give series A and
                                                                ' type F. Any other value, including an empty one,
                                                                ' gives NC and CR.
                                                                mOperationInfo.FolioSerie = IIf(GetStringValue(sValues, 3) = "INGRESO", "A", "NC")
                                                                mOperationInfo.FormaPago = GetStringValue(sValues, 2)
                                                                mOperationInfo.TipoComprobante.Descripcion = IIf(GetStringValue(sValues, 3) = "INGRESO", "F", "CR")
                                                                mOperationInfo.NumeroControl = GetStringValue(sValues, 4)
                                                                mOperationInfo.Observaciones2 = GetStringValue(sValues, 5)
                                                                mOperationInfo.Observaciones3 = GetStringValue(sValues, 6)

                                                            ' Alternate header layout: the document kind is
                                                            ' field 6, compared after ToUpper, so "ingreso" also
                                                            ' yields A and F. Payment method and account number
                                                            ' come from fields 7 and 9 here rather than from the
                                                            ' R record.
                                                            Case "CFDI"
                                                                mOperationInfo.Sucursal.Id = 1
                                                                mOperationInfo.FolioSerie = IIf(GetStringValue(sValues, 6).ToUpper = "INGRESO", "A", "NC")
                                                                mOperationInfo.FormaPago = GetStringValue(sValues, 4)
                                                                mOperationInfo.CondicionesPago = GetStringValue(sValues, 5)
                                                                mOperationInfo.MetodoPago = GetStringValue(sValues, 7)
                                                                mOperationInfo.NumCtaPago = GetStringValue(sValues, 9)
                                                                mOperationInfo.TipoComprobante.Descripcion = IIf(GetStringValue(sValues, 6).ToUpper = "INGRESO", "F", "CR")
                                                                mOperationInfo.NumeroControl = GetStringValue(sValues, 3)

                                                            Case "E"
                                                            Case "EMSR"

                                                            Case "R"
                                                                ' Without START, the R record also carries payment
                                                                ' method and account number in fields 11 and 12, and
                                                                ' the tax id is field 10. With START, the tax id is
                                                                ' field 1, the name moves to field 2, and fields 7
                                                                ' and 8 are not read.
                                                                If fTipoCFDI = 0 Then
                                                                    mOperationInfo.Receptor.NombreComercial = GetStringValue(sValues, 1)
                                                                    mOperationInfo.Receptor.RazonSocial = GetStringValue(sValues, 1)
                                                                    mOperationInfo.Receptor.DomicilioFical.Calle = GetStringValue(sValues, 2)
                                                                    mOperationInfo.Receptor.DomicilioFical.noExterior = GetStringValue(sValues, 3)
                                                                    mOperationInfo.Receptor.DomicilioFical.noInterior = GetStringValue(sValues, 4)
                                                                    mOperationInfo.Receptor.DomicilioFical.Colonia = GetStringValue(sValues, 5)
                                                                    mOperationInfo.Receptor.DomicilioFical.Municipio = GetStringValue(sValues, 6)
                                                                    mOperationInfo.Receptor.DomicilioFical.Estado = GetStringValue(sValues, 7)
                                                                    mOperationInfo.Receptor.DomicilioFical.Pais = GetStringValue(sValues, 8)
                                                                    mOperationInfo.Receptor.DomicilioFical.CodigoPostal = GetStringValue(sValues, 9)
                                                                    mOperationInfo.Receptor.Rfc = GetStringValue(sValues, 10)
                                                                    mOperationInfo.MetodoPago = GetStringValue(sValues, 11)
                                                                    mOperationInfo.NumCtaPago = GetStringValue(sValues, 12)
                                                                Else
                                                                    mOperationInfo.Receptor.NombreComercial = GetStringValue(sValues, 2)
                                                                    mOperationInfo.Receptor.RazonSocial = GetStringValue(sValues, 2)
                                                                    mOperationInfo.Receptor.DomicilioFical.Calle = GetStringValue(sValues, 3)
                                                                    mOperationInfo.Receptor.DomicilioFical.noExterior = GetStringValue(sValues, 4)
                                                                    mOperationInfo.Receptor.DomicilioFical.noInterior = GetStringValue(sValues, 5)
                                                                    mOperationInfo.Receptor.DomicilioFical.Colonia = GetStringValue(sValues, 6)
                                                                    mOperationInfo.Receptor.DomicilioFical.Municipio = GetStringValue(sValues, 9)
                                                                    mOperationInfo.Receptor.DomicilioFical.Estado = GetStringValue(sValues, 10)
                                                                    mOperationInfo.Receptor.DomicilioFical.Pais = GetStringValue(sValues, 11)
                                                                    mOperationInfo.Receptor.DomicilioFical.CodigoPostal = GetStringValue(sValues, 12)
                                                                    mOperationInfo.Receptor.Rfc = GetStringValue(sValues, 1)
                                                                End If

                                                            ' Delivery address in the same column order as the
                                                            ' first R layout, plus a reference in field 10.
                                                            Case "ENC"
                                                                mOperationInfo.EntregarA.NombreComercial = GetStringValue(sValues, 1)
                                                                mOperationInfo.EntregarA.RazonSocial = GetStringValue(sValues, 1)
                                                                mOperationInfo.EntregarA.DomicilioFical.Calle = GetStringValue(sValues, 2)
                                                                mOperationInfo.EntregarA.DomicilioFical.noExterior = GetStringValue(sValues, 3)
                                                                mOperationInfo.EntregarA.DomicilioFical.noInterior = GetStringValue(sValues, 4)
                                                                mOperationInfo.EntregarA.DomicilioFical.Colonia = GetStringValue(sValues, 5)
                                                                mOperationInfo.EntregarA.DomicilioFical.Municipio = GetStringValue(sValues, 6)
                                                                mOperationInfo.EntregarA.DomicilioFical.Estado = GetStringValue(sValues, 7)
                                                                mOperationInfo.EntregarA.DomicilioFical.Pais = GetStringValue(sValues, 8)
                                                                mOperationInfo.EntregarA.DomicilioFical.CodigoPostal = GetStringValue(sValues, 9)
                                                                mOperationInfo.EntregarA.DomicilioFical.Referencia = GetStringValue(sValues, 10)
                                                            ' Each P or PTDA line appends one item to the
                                                            ' current document, so item order follows file
                                                            ' order. ValorUnitario is set from field 5 and then
                                                            ' from field 8, so the value from field 8 is the one
                                                            ' kept.
                                                            Case "P"
                                                                Dim mOperationDetalleInfo As New CLS_OperacionDetalleInfo
                                                                mOperationDetalleInfo.Cantidad = GetDecimalValue(sValues, 1)
                                                                mOperationDetalleInfo.Unidades = GetStringValue(sValues, 2)
                                                                mOperationDetalleInfo.Descripcion = GetStringValue(sValues, 3)
                                                                mOperationDetalleInfo.Observaciones = GetStringValue(sValues, 4)
                                                                mOperationDetalleInfo.ValorUnitario = GetDecimalValue(sValues, 5)
                                                                mOperationDetalleInfo.DescuentoImporte = GetDecimalValue(sValues, 6)
                                                                mOperationDetalleInfo.DescuentoPorciento = GetDecimalValue(sValues, 7)
                                                                mOperationDetalleInfo.ValorUnitario = GetDecimalValue(sValues, 8)
                                                                mOperationDetalleInfo.Importe = GetDecimalValue(sValues, 9)
                                                                mOperationInfo.Detalle.Add(mOperationDetalleInfo)
                                                            ' Shorter item layout: the description comes from
                                                            ' field 4 and the notes from field 10, and no
                                                            ' discount fields are set.
                                                            Case "PTDA"
                                                                Dim mOperationDetalleInfo As New CLS_OperacionDetalleInfo
                                                                mOperationDetalleInfo.Cantidad = GetDecimalValue(sValues, 1)
                                                                mOperationDetalleInfo.Unidades = GetStringValue(sValues, 2)
                                                                mOperationDetalleInfo.Descripcion = GetStringValue(sValues, 4)
                                                                mOperationDetalleInfo.Observaciones = GetStringValue(sValues, 10)
                                                                mOperationDetalleInfo.ValorUnitario = GetDecimalValue(sValues, 5)
                                                                mOperationDetalleInfo.Importe = GetDecimalValue(sValues, 6)
                                                                mOperationInfo.Detalle.Add(mOperationDetalleInfo)
                                                            ' The T record ends a document: totals are filled
                                                            ' in, the document is inserted and a new one is
                                                            ' begun. Lines after the last T in a file are never
                                                            ' inserted.
                                                            Case "T"
                                                                If fTipoCFDI = 0 Then
                                                                    mOperationInfo.Subtotal = GetDecimalValue(sValues, 1)
                                                                    mOperationInfo.TasaIva = GetDecimalValue(sValues, 3)
                                                                    mOperationInfo.TotalIva = GetDecimalValue(sValues, 4)
                                                                    mOperationInfo.DescuentoImporte = GetDecimalValue(sValues, 5)
                                                                    mOperationInfo.TotalImporte = GetDecimalValue(sValues, 6)
                                                                    mOperationInfo.Paridad = GetDecimalValue(sValues, 8)
                                                                    ' Only the exact text MXN keeps pesos; every other
                                                                    ' value, including an empty one or lowercase mxn,
                                                                    ' becomes USD.
                                                                    mOperationInfo.Moneda = IIf(GetStringValue(sValues, 9) = "MXN", "MXN", "USD")
                                                                    mOperationInfo.Observaciones1 = GetStringValue(sValues, 10)
                                                                    ' Marks the imported document as not editable and
                                                                    ' stores the source file name with it.
                                                                    mOperationInfo.esEditable = False
                                                                    mOperationInfo.FacturakFileNameTXT = fFile.Name
                                                                Else
                                                                    ' The START layout reads totals from fields 1, 15,
                                                                    ' 16, 23, 24 and 25, and sets neither a discount nor
                                                                    ' Observaciones1.
                                                                    mOperationInfo.Subtotal = GetDecimalValue(sValues, 1)
                                                                    mOperationInfo.TasaIva = GetDecimalValue(sValues, 15)
                                                                    mOperationInfo.TotalIva = GetDecimalValue(sValues, 16)
                                                                    mOperationInfo.TotalImporte = GetDecimalValue(sValues, 23)
                                                                    mOperationInfo.Paridad = GetDecimalValue(sValues, 24)
                                                                    mOperationInfo.Moneda = IIf(GetStringValue(sValues, 25) = "MXN", "MXN", "USD")
                                                                    mOperationInfo.esEditable = False
                                                                    mOperationInfo.FacturakFileNameTXT = fFile.Name
                                                                End If

                                                                ' If Insert throws, the rest of the file is not read
                                                                ' and the Catch below takes over. Documents already
                                                                ' inserted earlier from the same file are not undone
                                                                ' here.
                                                                Me.Insert(mOperationInfo)
                                                                ' A fresh object is needed so the next document does
                                                                ' not inherit this one's items or fields.
                                                                mOperationInfo = New CLS_InterfaseGenericOperationInfo

                                                            Case "Y"

                                                        End Select

                                                    End If
                                                End While
                                                ' The reader is closed before the move because the
                                                ' file cannot be moved while it is still held open.
                                                fReader.Close()
                                                fReader.Dispose()
                                                ' Builds the destination from mod_path_ of the input
                                                ' directory, then an underscore with the four-digit
                                                ' year and two-digit month of the current time, then
                                                ' a trailing A folder.
                                                mOutDirectory = String.Format("{0}{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), "A")
                                                'Mover archivo a subdirectorio para procesado correcto
                                                If Not System.IO.Directory.Exists(mOutDirectory) Then
                                                    ' CreateDirectory also creates any missing parent
                                                    ' folders.
                                                    System.IO.Directory.CreateDirectory(mOutDirectory)
                                                End If
                                                Dim mOutFilePath As String = Path.Combine(mOutDirectory, fFile.Name)
                                                ' File.Move throws when the target already exists,
                                                ' so an older copy with the same name is deleted
                                                ' first. Importing a file with the same name again
                                                ' in the same month therefore replaces the earlier
                                                ' archived copy.
                                                If File.Exists(mOutFilePath) Then
                                                    File.Delete(mOutFilePath)
                                                End If
                                                System.IO.File.Move(fFilePath, mOutFilePath)
                                            End If
                                        Else
                                            Throw New Exception("No encontré la tabla de detalle.")
                                        End If
                                    End If

                                Catch ex As System.Exception
                                    ' Closes the reader if the failure happened while reading, so
                                    ' the file is no longer held open for the calls that follow.
                                    If fReader IsNot Nothing Then
                                        fReader.Close()
                                        fReader.Dispose()
                                    End If
                                    Dim mErrorString As String = "ErrorImportacion:" & fFile.Name & ":" & ex.Message
                                    ex = New CoreException(ex.Message, mErrorString)
                                    ' Receives the bare file name together with the destination
                                    ' folder last computed in this run. After these calls the loop
                                    ' continues with the next file.
                                    CoreException.CoreException_MoverArchivosImportacion_AError(fFile.Name, mOutDirectory)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & fFile.Name, "")
                                    MOD_Interfase.SetNewMensaje(mErrorString)
                                End Try
                            Next
                        End If
                    Else
                        Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                    End If
                Else
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If
            Catch ex As System.Exception
                ' Prefixes the message with a class and method label, writes it to the console and
                ' rethrows it as a plain Exception. The new exception carries only the message
                ' text, not the original exception.
                Dim mStr As String = String.Format("CLS_FilesGenericDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(mStr)
                Throw New Exception(mStr)
            End Try

        End Sub

        ''' <summary>
        ''' Reads everything left in the reader and splits it on the pipe character only. Line
        ''' breaks are not separators, so the last field of one line and the record type of the next
        ''' end up in the same element. Returns Nothing when the reader is Nothing.
        ''' </summary>
        Private Function SplitDataIntoStrings(mFile As System.IO.StreamReader) As String()
            Dim mBinData As String
            Dim mStringData As String()
            mStringData = Nothing
            If mFile IsNot Nothing Then
                mBinData = mFile.ReadToEnd
                If mBinData IsNot Nothing Then
                    mStringData = mBinData.Split(CChar("|"))
                End If

            End If
            Return mStringData
        End Function
    End Class

End Namespace
