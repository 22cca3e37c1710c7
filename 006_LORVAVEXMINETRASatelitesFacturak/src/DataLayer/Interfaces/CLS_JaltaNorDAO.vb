' Imports pipe-delimited text files from the configured input directory as operation records, one
' file at a time. ImportDocuments reads each .txt file line by line and acts on the first field of
' each line. C, R and ENC lines fill the header, receiver and delivery address of the current
' operation, and P lines add detail rows. A T line fills the totals, passes the operation to the
' inherited Insert and starts a fresh one. After a file is read it is moved into a monthly archive
' subfolder. A failure in one file is moved aside, mailed and recorded without stopping the
' others, while missing configuration aborts the whole run with a wrapped exception.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.Funciones

Namespace DataLayer.Interfaces
    ''' <summary>
    ''' Needs gSystemConfig with an InputDirectory before ImportDocuments is called, and uses the
    ''' inherited Insert and SetNewMensaje for output and messages.
    ''' </summary>
    Public Class CLS_JaltaNorDAO
        Inherits CLS_GenericSQLInterfaseDAO

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Hands the SQL connection string to the base class unchanged; this class keeps no
        ''' connection state of its own.
        ''' </summary>
        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub
        ''' <summary>
        ''' One file may hold several documents, each closed by its own T line. Lines after the last
        ''' T of a file are read but never inserted, since only a T line calls Insert. The method
        ''' throws only for missing configuration or for failures outside the per-file Try, such as
        ''' an input directory that cannot be listed.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                If gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        Dim FinalDirectory As String = ""
                        ' Without a SearchOption only top-level files are listed, in the order the
                        ' file system returns them.
                        Dim mFilesArray() As String = IO.Directory.GetFiles(gSystemConfig.InputDirectory, "*.txt")
                        If mFilesArray IsNot Nothing AndAlso mFilesArray.Length > 0 Then
                            For Each fileName As String In mFilesArray
                                Dim mFileInfo As New IO.FileInfo(fileName)
                                Dim mFileReader As IO.StreamReader = Nothing
                                Try
                                    ' The extension is checked again, ignoring case, because a
                                    ' three-letter pattern such as *.txt also matches longer
                                    ' extensions like .txt1, and those files are skipped here.
                                    If String.Compare(mFileInfo.Extension, ".txt", True) = 0 Then
                                        Dim mFilePath As String = mFileInfo.FullName
                                        If IO.File.Exists(mFilePath) Then
                                            ' The file is read as UTF-8 and fields are split on
                                            ' the pipe character, so a value that itself contains
                                            ' '|' shifts every later field of that line.
                                            mFileReader = New IO.StreamReader(mFilePath, Text.Encoding.UTF8)
                                            If mFileReader IsNot Nothing Then
                                                Dim strLine As String = "", strValues() As String
                                                ' One operation object collects the lines of the
                                                ' current document until its T line; C, R, ENC and P
                                                ' lines all write into this same instance.
                                                Dim gOperationInfo As CLS_InterfaseGenericOperationInfo = New CLS_InterfaseGenericOperationInfo
                                                Do While Not mFileReader.EndOfStream
                                                    strLine = mFileReader.ReadLine()
                                                    strValues = strLine.Split("|")
                                                    If strLine IsNot Nothing Then
                                                        ' Field 0 is the record type; any other tag,
                                                        ' including a blank line, matches no case and
                                                        ' changes nothing.
                                                        Select Case GetStringValue(strValues, 0)
                                                            Case "C"
                                                                ' Every imported document gets branch Id 1, whatever
                                                                ' the file contains.
                                                                gOperationInfo.Sucursal.Id = 1
                                                                ' Field 3 picks the document kind: exactly "INGRESO"
                                                                ' gives series A and type F, and any other text,
                                                                ' including an empty field, gives series NC and type
                                                                ' CR.
                                                                gOperationInfo.FolioSerie = IIf(GetStringValue(strValues, 3) = "INGRESO", "A", "NC")
                                                                gOperationInfo.FormaPago = GetStringValue(strValues, 2)
                                                                gOperationInfo.TipoComprobante.Descripcion = IIf(GetStringValue(strValues, 3) = "INGRESO", "F", "CR")
                                                                gOperationInfo.NumeroControl = GetStringValue(strValues, 4)
                                                                gOperationInfo.Observaciones1 = GetStringValue(strValues, 5)
                                                                gOperationInfo.Observaciones2 = GetStringValue(strValues, 6)
                                                            Case "R"
                                                                ' Field 1 fills both the trade name and the legal
                                                                ' name. Fields 2 to 9 fill the fiscal address, then
                                                                ' field 10 the RFC and field 11 the client key.
                                                                gOperationInfo.Receptor.NombreComercial = GetStringValue(strValues, 1)
                                                                gOperationInfo.Receptor.RazonSocial = GetStringValue(strValues, 1)
                                                                gOperationInfo.Receptor.DomicilioFical.Calle = GetStringValue(strValues, 2)
                                                                gOperationInfo.Receptor.DomicilioFical.noExterior = GetStringValue(strValues, 3)
                                                                gOperationInfo.Receptor.DomicilioFical.noInterior = GetStringValue(strValues, 4)
                                                                gOperationInfo.Receptor.DomicilioFical.Colonia = GetStringValue(strValues, 5)
                                                                gOperationInfo.Receptor.DomicilioFical.Municipio = GetStringValue(strValues, 6)
                                                                gOperationInfo.Receptor.DomicilioFical.Estado = GetStringValue(strValues, 7)
                                                                gOperationInfo.Receptor.DomicilioFical.Pais = GetStringValue(strValues, 8)
                                                                gOperationInfo.Receptor.DomicilioFical.CodigoPostal = GetStringValue(strValues, 9)
                                                                gOperationInfo.Receptor.Rfc = GetStringValue(strValues, 10)
                                                                gOperationInfo.Receptor.ClaveCliente = GetStringValue(strValues, 11)
                                                            Case "ENC"
                                                                ' Same layout as the R line, except that field 10 is
                                                                ' a delivery reference and there is no client key.
                                                                gOperationInfo.EntregarA.NombreComercial = GetStringValue(strValues, 1)
                                                                gOperationInfo.EntregarA.RazonSocial = GetStringValue(strValues, 1)
                                                                gOperationInfo.EntregarA.DomicilioFical.Calle = GetStringValue(strValues, 2)
                                                                gOperationInfo.EntregarA.DomicilioFical.noExterior = GetStringValue(strValues, 3)
                                                                gOperationInfo.EntregarA.DomicilioFical.noInterior = GetStringValue(strValues, 4)
                                                                gOperationInfo.EntregarA.DomicilioFical.Colonia = GetStringValue(strValues, 5)
                                                                gOperationInfo.EntregarA.DomicilioFical.Municipio = GetStringValue(strValues, 6)
                                                                gOperationInfo.EntregarA.DomicilioFical.Estado = GetStringValue(strValues, 7)
                                                                gOperationInfo.EntregarA.DomicilioFical.Pais = GetStringValue(strValues, 8)
                                                                gOperationInfo.EntregarA.DomicilioFical.CodigoPostal = GetStringValue(strValues, 9)
                                                                gOperationInfo.EntregarA.DomicilioFical.Referencia = GetStringValue(strValues, 10)
                                                            Case "P"
                                                                ' A new detail object is made for each P line, so
                                                                ' Detalle gets one row per P line in file order.
                                                                Dim mOperationDetail As New CLS_OperacionDetalleInfo
                                                                mOperationDetail.Cantidad = GetDecimalValue(strValues, 1)
                                                                mOperationDetail.Descripcion = GetStringValue(strValues, 2)
                                                                mOperationDetail.Observaciones = GetStringValue(strValues, 3)
                                                                mOperationDetail.ValorUnitario = GetDecimalValue(strValues, 4)
                                                                mOperationDetail.DescuentoImporte = GetDecimalValue(strValues, 5)
                                                                mOperationDetail.DescuentoPorciento = GetDecimalValue(strValues, 6)
                                                                mOperationDetail.ValorUnitario = GetDecimalValue(strValues, 7)
                                                                mOperationDetail.Importe = GetDecimalValue(strValues, 8)
                                                                gOperationInfo.Detalle.Add(mOperationDetail)
                                                            Case "T"
                                                                ' Observaciones1 from field 10 of the T line
                                                                ' replaces the value that the C line set.
                                                                gOperationInfo.Subtotal = GetDecimalValue(strValues, 1)
                                                                gOperationInfo.TasaIva = GetDecimalValue(strValues, 3)
                                                                gOperationInfo.TotalIva = GetDecimalValue(strValues, 4)
                                                                gOperationInfo.DescuentoImporte = GetDecimalValue(strValues, 5)
                                                                gOperationInfo.TotalImporte = GetDecimalValue(strValues, 6)

                                                                gOperationInfo.Paridad = GetDecimalValue(strValues, 8)

                                                                ' Only the exact text "MXN" keeps pesos; any other
                                                                ' value, including an empty field, is stored as USD.
                                                                gOperationInfo.Moneda = IIf(GetStringValue(strValues, 9) = "MXN", "MXN", "USD")
                                                                gOperationInfo.Observaciones1 = GetStringValue(strValues, 10)

                                                                ' The record is marked non-editable and tagged with
                                                                ' the source file name only, without the directory.
                                                                gOperationInfo.esEditable = False
                                                                gOperationInfo.FacturakFileNameTXT = mFileInfo.Name

                                                                ' After Insert the object is replaced rather than
                                                                ' cleared, so later lines never change the instance
                                                                ' that was just inserted.
                                                                Me.Insert(gOperationInfo)
                                                                gOperationInfo = New CLS_InterfaseGenericOperationInfo
                                                        End Select
                                                    End If
                                                Loop
                                                ' The reader is closed before the move because an
                                                ' open StreamReader keeps the file in use, and
                                                ' File.Move would then fail.
                                                mFileReader.Close()
                                                mFileReader.Dispose()
                                                ' Archive path: the input directory as returned by
                                                ' mod_path_, then an underscore with the four-digit
                                                ' year and two-digit month of the current time, then
                                                ' subfolder A. The folder is created the first time
                                                ' it is needed in a month.
                                                FinalDirectory = String.Format("{0}{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), "A")
                                                If Not IO.Directory.Exists(FinalDirectory) Then
                                                    IO.Directory.CreateDirectory(FinalDirectory)
                                                End If
                                                Dim newFileName As String = IO.Path.Combine(FinalDirectory, mFileInfo.Name)
                                                ' File.Move throws when the target exists, so an
                                                ' earlier file with the same name in this month's
                                                ' folder is deleted and replaced.
                                                If IO.File.Exists(newFileName) Then IO.File.Delete(newFileName)
                                                IO.File.Move(mFilePath, newFileName)
                                            End If
                                        Else
                                            Throw New Exception("No encontré la tabla de detalle.")
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' If the failure happened while reading, the reader is closed
                                    ' here so the file can be moved to the error location.
                                    If mFileReader IsNot Nothing Then
                                        mFileReader.Close()
                                        mFileReader.Dispose()
                                    End If
                                    ' MsgEx carries the file name and the failure text. It becomes
                                    ' the CoreException detail and the message given to
                                    ' SetNewMensaje, and the loop then goes on with the next file.
                                    Dim MsgEx As String = "ErrorImportacion:" + mFileInfo.Name + ":" + ex.Message
                                    ex = New CoreException(ex.Message, MsgEx)
                                    ' Documents already inserted from earlier T lines in this file
                                    ' stay inserted, even though the file is moved aside as
                                    ' failed.
                                    CoreException.CoreException_MoverArchivosImportacion_AError(mFileInfo.Name, FinalDirectory)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" + mFileInfo.Name, "")
                                    SetNewMensaje(MsgEx)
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
                ' Failures outside the per-file handling are prefixed with a method label, written
                ' to the console and rethrown as one exception to the caller.
                Dim msg As String = String.Format("CLS_FilesGenericDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Reads everything left in the reader as one string and splits it on '|', so line breaks
        ''' stay inside the pieces. A Nothing reader gives Nothing.
        ''' </summary>
        Private Function SplitDataIntoStrings(ByVal mFile As IO.StreamReader) As String()
            Dim mRValue As String() = Nothing
            If mFile IsNot Nothing Then
                Dim mStrData As String = mFile.ReadToEnd
                If mStrData IsNot Nothing Then
                    mRValue = mStrData.Split("|")
                End If
            End If
            Return mRValue
        End Function
    End Class
End Namespace
