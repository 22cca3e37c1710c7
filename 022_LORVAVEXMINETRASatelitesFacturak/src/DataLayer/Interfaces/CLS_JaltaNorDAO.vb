' Reads each pipe-delimited .txt file in the configured input folder line by line and turns it
' into one or more CLS_InterfaseGenericOperationInfo records, which are stored through the
' inherited Insert. Field 0 of each line picks the record kind. Header, receiver and delivery
' lines fill the current operation, each product line adds a detail, and a totals line closes the
' operation, inserts it and starts an empty one, so one file can carry several documents in a row.
' A fully read file is moved to a monthly archive subfolder. A file that fails is passed to
' CoreException to be moved and reported by e-mail, its message goes to SetNewMensaje, and the
' loop goes on to the next file.
Imports System.IO
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer.Interfaces
''' <summary>
''' Pipe-delimited text importer built on CLS_GenericSQLInterfaseDAO, whose Insert and gSystemConfig
''' settings it relies on.
''' </summary>
Public Class CLS_JaltaNorDAO
    Inherits CLS_GenericSQLInterfaseDAO

#Region "Constructor"
    ''' <summary>
    ''' Constructor por default
    ''' </summary>
    ''' <remarks>Usado para cuando el connection string no está definido en la ejecución o se utilizan componentes remotos</remarks>
    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Constructor que decide cual connectionstring usar
    ''' </summary>
    ''' <param name="SQLConnString">Cadena de conexión al SQL Server</param>
    ''' <remarks>Usado para cuando el connection string se controla en esta capa</remarks>
    Public Sub New(ByVal SQLConnString As String)
        MyBase.New(SQLConnString)

    End Sub
#End Region

#Region "Métodos Públicos"

    ''' <summary>
    ''' Needs gSystemConfig with a non-empty InputDirectory, or the whole run stops. Once files are
    ''' being read, errors are handled one file at a time, so one bad file does not block the rest.
    ''' </summary>
    Public Sub ImportDocuments()
        Try
            If gSystemConfig IsNot Nothing Then
                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    ' Holds "" until the archive path is built after a successful read, so a file
                    ' that fails before that point gives the error mover an empty folder.
                    Dim ErrorDirectory As String = ""

                    ' Lists only the top level of the input folder; subfolders are not searched.
                    Dim files = Directory.GetFiles(gSystemConfig.InputDirectory, "*.txt")
                    If files IsNot Nothing AndAlso files.Length > 0 Then
                        For Each fileName In files
                            Dim fi As FileInfo = New FileInfo(fileName)
                            Dim reader As StreamReader = Nothing
                            Try
                                ' Keeps only files whose extension is exactly ".txt", ignoring
                                ' case, even if the wildcard search matched more.
                                If String.Compare(fi.Extension, ".txt", True) = 0 Then
                                    Dim filePath As String = fi.FullName
                                    ' A file that disappears between the listing and this check
                                    ' raises an exception, which the per-file catch below handles.
                                    If File.Exists(filePath) Then
                                        reader = New StreamReader(filePath, System.Text.Encoding.UTF8)
                                        If reader IsNot Nothing Then
                                            Dim mDataArray As String()
                                            Dim temp As String = ""
                                            ' A single operation collects fields from consecutive
                                            ' lines until a "T" line inserts it and replaces it
                                            ' with a fresh instance.
                                            Dim op As New CLS_InterfaseGenericOperationInfo
                                            While Not reader.EndOfStream
                                                temp = reader.ReadLine
                                                ' Split keeps empty fields in place, so "a||b" gives
                                                ' three fields with an empty middle one, and
                                                ' positions stay fixed for the index reads below.
                                                mDataArray = temp.Split("|"c)
                                                If temp IsNot Nothing Then
                                                    ' "Y" and "E" lines match but set nothing, and any
                                                    ' other tag falls through the Select unmatched, so
                                                    ' such lines are skipped.
                                                    Select Case GetStringValue(mDataArray, 0)
                                                        Case "Y"
                                                        Case "C"
                                                            '|C|INGRESO|
                                                            op.Sucursal.Id = 1 'Enviar a que sucursal pertenece
                                                            ' When field 3 is "INGRESO" the series is "A"; any
                                                            ' other value, including an empty one, gives "NC".
                                                            op.FolioSerie = IIf(GetStringValue(mDataArray, 3) = "INGRESO", "A", "NC")
                                                            op.FormaPago = GetStringValue(mDataArray, 2)
                                                            ' Same test as the series: "INGRESO" gives voucher
                                                            ' type "F", anything else gives "CR".
                                                            op.TipoComprobante.Descripcion = IIf(GetStringValue(mDataArray, 3) = "INGRESO", "F", "CR")
                                                            op.NumeroControl = GetStringValue(mDataArray, 4)
                                                            op.Observaciones1 = GetStringValue(mDataArray, 5)
                                                            op.Observaciones2 = GetStringValue(mDataArray, 6)
                                                        Case "E"
                                                        Case "R"
                                                            ' Field 1 fills both the trade name and the legal
                                                            ' name. Fields 10 and 11 hold the RFC and the client
                                                            ' key.
                                                            op.Receptor.NombreComercial = GetStringValue(mDataArray, 1)
                                                            op.Receptor.RazonSocial = GetStringValue(mDataArray, 1)
                                                            op.Receptor.DomicilioFical.Calle = GetStringValue(mDataArray, 2)
                                                            op.Receptor.DomicilioFical.noExterior = GetStringValue(mDataArray, 3)
                                                            op.Receptor.DomicilioFical.noInterior = GetStringValue(mDataArray, 4)
                                                            op.Receptor.DomicilioFical.Colonia = GetStringValue(mDataArray, 5)
                                                            op.Receptor.DomicilioFical.Municipio = GetStringValue(mDataArray, 6)
                                                            op.Receptor.DomicilioFical.Estado = GetStringValue(mDataArray, 7)
                                                            op.Receptor.DomicilioFical.Pais = GetStringValue(mDataArray, 8)
                                                            op.Receptor.DomicilioFical.CodigoPostal = GetStringValue(mDataArray, 9)
                                                            op.Receptor.Rfc = GetStringValue(mDataArray, 10)
                                                            op.Receptor.ClaveCliente = GetStringValue(mDataArray, 11)
                                                        Case "ENC"
                                                            ' Uses the same field layout as the "R" line through
                                                            ' field 9, but field 10 becomes the address
                                                            ' reference, and no RFC or client key is read.
                                                            op.EntregarA.NombreComercial = GetStringValue(mDataArray, 1)
                                                            op.EntregarA.RazonSocial = GetStringValue(mDataArray, 1)
                                                            op.EntregarA.DomicilioFical.Calle = GetStringValue(mDataArray, 2)
                                                            op.EntregarA.DomicilioFical.noExterior = GetStringValue(mDataArray, 3)
                                                            op.EntregarA.DomicilioFical.noInterior = GetStringValue(mDataArray, 4)
                                                            op.EntregarA.DomicilioFical.Colonia = GetStringValue(mDataArray, 5)
                                                            op.EntregarA.DomicilioFical.Municipio = GetStringValue(mDataArray, 6)
                                                            op.EntregarA.DomicilioFical.Estado = GetStringValue(mDataArray, 7)
                                                            op.EntregarA.DomicilioFical.Pais = GetStringValue(mDataArray, 8)
                                                            op.EntregarA.DomicilioFical.CodigoPostal = GetStringValue(mDataArray, 9)
                                                            op.EntregarA.DomicilioFical.Referencia = GetStringValue(mDataArray, 10)
                                                        Case "P"
                                                            '|P|1|Sonografia de abdomen | | | |700,00|700,00||
                                                            Dim det As New CLS_OperacionDetalleInfo
                                                            det.Cantidad = GetDecimalValue(mDataArray, 1)
                                                            det.Descripcion = GetStringValue(mDataArray, 2)
                                                            det.Observaciones = GetStringValue(mDataArray, 3)
                                                            det.ValorUnitario = GetDecimalValue(mDataArray, 4)
                                                            det.DescuentoImporte = GetDecimalValue(mDataArray, 5)
                                                            det.DescuentoPorciento = GetDecimalValue(mDataArray, 6)
                                                            ' Field 7 is written to ValorUnitario after field 4,
                                                            ' so field 7's value is the one the detail keeps.
                                                            det.ValorUnitario = GetDecimalValue(mDataArray, 7)
                                                            det.Importe = GetDecimalValue(mDataArray, 8)
                                                            op.Detalle.Add(det)
                                                        Case "T"
                                                            '|T|700,00||112,00||-112,00|812,00|17||582,00|1.00|MXN||
                                                            op.Subtotal = GetDecimalValue(mDataArray, 1)
                                                            op.TasaIva = GetDecimalValue(mDataArray, 3)
                                                            op.TotalIva = GetDecimalValue(mDataArray, 4)
                                                            op.DescuentoImporte = GetDecimalValue(mDataArray, 5)
                                                            op.TotalImporte = GetDecimalValue(mDataArray, 6)
                                                            op.Paridad = GetDecimalValue(mDataArray, 8)
                                                            ' Only the exact text "MXN" keeps pesos; any other
                                                            ' value, blank included, is stored as "USD".
                                                            op.Moneda = IIf(GetStringValue(mDataArray, 9) = "MXN", "MXN", "USD")
                                                            ' Replaces the Observaciones1 value that the "C"
                                                            ' line set earlier.
                                                            op.Observaciones1 = GetStringValue(mDataArray, 10)

                                                            ' A totals line ends a document: it is marked
                                                            ' non-editable, tagged with its source file name and
                                                            ' inserted. Lines after the last "T" are never
                                                            ' inserted.
                                                            op.esEditable = False
                                                            op.FacturakFileNameTXT = fi.Name
                                                            Me.Insert(op)
                                                            ' A fresh instance keeps the fields and details of
                                                            ' the inserted document out of the next one.
                                                            op = New CLS_InterfaseGenericOperationInfo()
                                                    End Select
                                                End If
                                            End While

                                            ' The reader is closed before the move because
                                            ' File.Move cannot move a file that is still open.
                                            reader.Close()
                                            reader.Dispose()

                                            'Mover el archivo a su respectivo directorio succiones
                                            ErrorDirectory = String.Format("{0}{1}\{2}", LORVAVEX.PROCNASA.Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), "A")
                                            If Not Directory.Exists(ErrorDirectory) Then
                                                Directory.CreateDirectory(ErrorDirectory)
                                            End If
                                            Dim destpath As String = Path.Combine(ErrorDirectory, fi.Name)
                                            ' File.Move throws when the destination exists, so an
                                            ' earlier file with the same name in this month's
                                            ' folder is deleted first.
                                            If File.Exists(destpath) Then
                                                File.Delete(destpath)
                                            End If

                                            File.Move(filePath, destpath)
                                        End If
                                    Else
                                        Throw New Exception("No encontré la tabla de detalle.")
                                    End If
                                End If
                            Catch ex As Exception
                                ' Closes the reader if the failure happened mid-read, which
                                ' releases the file so the error mover can take it.
                                If reader IsNot Nothing Then
                                    reader.Close()
                                    reader.Dispose()
                                End If

                                Dim msg As String = "ErrorImportacion:" & fi.Name & ":" & ex.Message
                                ' The exception is wrapped but not rethrown, so after the
                                ' notifications the loop goes on with the next file.
                                ex = New CoreException(ex.Message, msg)

                                CoreException.CoreException_MoverArchivosImportacion_AError(fi.Name, ErrorDirectory)
                                CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & fi.Name, "")
                                SetNewMensaje(msg)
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
            ' Only configuration and folder-listing failures reach here. The message gets a prefix
            ' and is thrown again as a plain Exception.
            Dim msg As String = String.Format("CLS_FilesGenericDAO.ImportDocuments: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Sub

    ''' <summary>
    ''' Reads everything left in the stream and splits it on "|" into one flat array, with line
    ''' breaks left inside the fields. Returns Nothing when the reader is Nothing.
    ''' </summary>
    Private Function SplitDataIntoStrings(ByVal mFile As StreamReader) As String()
        Dim fileData As String
        Dim mDataArray As String() = Nothing

        If mFile IsNot Nothing Then
            fileData = mFile.ReadToEnd()
            If fileData IsNot Nothing Then
                mDataArray = fileData.Split("|"c)

            End If
        End If
        Return mDataArray
    End Function

#End Region

End Class
End Namespace
