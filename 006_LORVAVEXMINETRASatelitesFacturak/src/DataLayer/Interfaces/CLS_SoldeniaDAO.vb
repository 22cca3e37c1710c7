' Imports invoice text files from the configured input directory and turns each one into a generic
' operation record. ImportDocuments lists the .txt files, opens each as UTF-8 and passes the
' reader to ReadDataFromFile. That method fills a hashtable of "section.FIELD" header values and a
' list of line items. ImportDocuments maps those keys onto a CLS_InterfaseGenericOperationInfo,
' moves the file into a monthly archive subfolder, and only then hands the record to the inherited
' Insert. A failure on one file is reported and the loop moves to the next file, while missing
' configuration ends the whole run with an exception.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.Base.SystemCore
Imports LORVAVEX.MINETRA.CoreFoundation.Base.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.Base.eBOOK.SqlClient.SqlHelper
Imports LORVAVEX.MINETRA.DataAccess.SqlClient


Namespace DataLayer.Interfaces


    Public Class CLS_SoldeniaInterfaseSalesDAO
        Inherits CLS_GenericSQLInterfaseDAO


        ' Constructors
        Public Sub New()

            ' Both constructors only forward to CLS_GenericSQLInterfaseDAO, which decides the
            ' connection used by Insert.
            MyBase.New()
        End Sub

        Public Sub New(ByVal SQLConnString As String)

            MyBase.New(SQLConnString)
        End Sub


        ''' <summary>
        ''' Requires gSystemConfig with a non-empty InputDirectory; otherwise it throws before any
        ''' file is read.
        ''' </summary>
        Public Overloads Sub ImportDocuments()
            Dim op As EntityObjects.CLS_InterfaseGenericOperationInfo = Nothing
            Try
                If (Not gSystemConfig Is Nothing) Then

                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then

                        ' Declared outside the loop, so it keeps the archive folder of the
                        ' previous file; if the first file fails before the folder is computed,
                        ' the error handler receives an empty string.
                        Dim mSun As String = ""
                        Dim aDirectories As String() = System.IO.Directory.GetFiles(gSystemConfig.InputDirectory, "*.txt")

                        If ((Not aDirectories Is Nothing) AndAlso (aDirectories.Length > 0)) Then

                            For Each mDirName As String In aDirectories

                                Dim mFileInfo As New System.IO.FileInfo(mDirName)
                                Dim mFileStream As StreamReader = Nothing
                                ' Reset for each file so an empty header or an early failure can't
                                ' cause the previous file's record to be inserted again.
                                op = Nothing

                                Try


                                    ' Case-insensitive, so only files whose extension is exactly
                                    ' .txt in any letter case are processed, whatever the search
                                    ' pattern returned.
                                    If String.Compare(mFileInfo.Extension, ".txt", True) = 0 Then

                                        ' Open the file
                                        Dim mFilePath As String = mFileInfo.FullName
                                        If File.Exists(mFilePath) Then

                                            mFileStream = New StreamReader(mFilePath, Text.Encoding.UTF8)

                                            If mFileStream IsNot Nothing Then

                                                'Import the data
                                                Dim HeaderHash As New Hashtable
                                                Dim ItemsDetailList As New List(Of CLS_OperacionDetalleInfo)

                                                ' Results come back only through the two
                                                ' collections; the function's return value is not
                                                ' used here.
                                                ReadDataFromFile(mFileStream,
                                                                 HeaderHash,
                                                                 ItemsDetailList)

                                                ' A file with no header lines produces no record,
                                                ' but it is still closed and moved to the archive
                                                ' folder.
                                                If (HeaderHash IsNot Nothing) AndAlso
                                                           (HeaderHash.Count > 0) Then

                                                    op = New EntityObjects.CLS_InterfaseGenericOperationInfo

                                                    With op

                                                        ' Keys follow ReadDataFromFile's format: lowercase
                                                        ' section, a dot, uppercase field name; a missing
                                                        ' key gives Nothing from the Hashtable.
                                                        .TipoComprobante.Descripcion = HeaderHash.Item("cfd.TIPODECOMPROBANTE")
                                                        .FolioSerie = HeaderHash.Item("cfd.SERIE")
                                                        ' Branch 1, currency MXN and parity "1" are written
                                                        ' for every imported file regardless of its content.
                                                        .Sucursal.Id = 1
                                                        .FormaPago = HeaderHash.Item("cfd.FORMADEPAGO")
                                                        .CondicionesPago = HeaderHash.Item("cfd.CONDICIONESDEPAGO")
                                                        .MetodoPago = HeaderHash.Item("cfd.METODODEPAGO")
                                                        .MotivoDescuento = ""
                                                        .Moneda = "MXN" 'Definida en Pesos
                                                        .Paridad = "1"
                                                        .NumeroControl = HeaderHash.Item("cfd.MENSAJEPDF") ' Campo en el que se mete una leyenda alfanumérica que viene en la factura y nunca se cambia.
                                                        .Receptor.ClaveCliente = HeaderHash.Item("cfd.NUMCLIENTE")
                                                        .Receptor.Rfc = HeaderHash.Item("receptor.RFC")
                                                        ' NombreComercial and RazonSocial both take the same
                                                        ' RAZONSOCIAL value, as Localidad and Municipio both
                                                        ' take DELEG below.
                                                        .Receptor.NombreComercial = HeaderHash.Item("receptor.RAZONSOCIAL")
                                                        .Receptor.RazonSocial = HeaderHash.Item("receptor.RAZONSOCIAL")
                                                        .Receptor.DomicilioFical.Calle = HeaderHash.Item("receptor.CALLE")
                                                        .Receptor.DomicilioFical.noExterior = HeaderHash.Item("receptor.NUMEXT")
                                                        .Receptor.DomicilioFical.noInterior = HeaderHash.Item("receptor.NUMINT")
                                                        .Receptor.DomicilioFical.Referencia = ""
                                                        .Receptor.DomicilioFical.Colonia = HeaderHash.Item("receptor.COLONIA")
                                                        .Receptor.DomicilioFical.Localidad = HeaderHash.Item("receptor.DELEG")
                                                        .Receptor.DomicilioFical.Municipio = HeaderHash.Item("receptor.DELEG")
                                                        .Receptor.DomicilioFical.Estado = HeaderHash.Item("receptor.ESTADO")
                                                        .Receptor.DomicilioFical.Pais = HeaderHash.Item("receptor.PAIS")
                                                        .Receptor.DomicilioFical.CodigoPostal = HeaderHash.Item("receptor.CP")

                                                        .Receptor.Email = HeaderHash.Item("receptor.EMAIL1")
                                                        .EntregarA.NombreComercial = ""
                                                        .EntregarA.RazonSocial = ""
                                                        .EntregarA.DomicilioFical.Calle = ""
                                                        .EntregarA.DomicilioFical.Estado = ""
                                                        ' Subtotal, discount, VAT and total come from the
                                                        ' file's header values, not from summing the detail
                                                        ' lines.
                                                        .Subtotal = HeaderHash.Item("cfd.SUBTOTAL")
                                                        .DescuentoPorciento = 0
                                                        .DescuentoImporte = HeaderHash.Item("cfd.DESCUENTO")
                                                        .IvaRetenido = 0
                                                        .IsrRetenido = 0
                                                        .TasaIva = HeaderHash.Item("impuesto_trasladado.TASA")
                                                        .TotalIva = HeaderHash.Item("impuesto_trasladado.IMPORTE")
                                                        .ISHPorciento = 0
                                                        .ISHImporte = 0
                                                        .TotalImporte = HeaderHash.Item("cfd.TOTAL")
                                                        .Estatus = ""
                                                        ' Observaciones1 repeats the NUMCLIENTE value
                                                        ' already stored in Receptor.ClaveCliente;
                                                        ' Observaciones2 carries RUTA.
                                                        .Observaciones1 = HeaderHash.Item("cfd.NUMCLIENTE")
                                                        .Observaciones2 = HeaderHash.Item("cfd.RUTA")
                                                        .Observaciones3 = ""
                                                        .Observaciones4 = ""
                                                        .Observaciones5 = ""
                                                        .ExtraNumerico1 = 0
                                                        .ExtraNumerico2 = 0
                                                        .ExtraNumerico3 = 0
                                                        .ExtraNumerico4 = 0
                                                        .ExtraNumerico5 = 0
                                                        .esEditable = False

                                                        .IepsPorciento = 0
                                                        .IepsImporte = 0
                                                        .ISHPorciento = 0
                                                        .ISHImporte = 0
                                                        ' Stores the bare file name, which is also the name
                                                        ' the file keeps in the archive folder.
                                                        .FacturakFileNameTXT = mFileInfo.Name
                                                        .Observaciones6 = ""
                                                        .Observaciones7 = ""
                                                        .Observaciones8 = ""
                                                        .Observaciones9 = ""
                                                        .Observaciones10 = ""
                                                        .ExtraNumerico6 = 0
                                                        .ExtraNumerico7 = 0
                                                        .ExtraNumerico8 = 0
                                                        .ExtraNumerico9 = 0
                                                        .ExtraNumerico10 = 0

                                                        op.Detalle = ItemsDetailList
                                                    End With

                                                End If

                                                ' The reader is closed before the move because the
                                                ' open file handle would otherwise block File.Move.
                                                mFileStream.Close()
                                                mFileStream.Dispose()

                                                ' Archive folder: the result of mod_path_ on the
                                                ' input directory, then an underscore with the
                                                ' current four-digit year and two-digit month, then
                                                ' a subfolder "A"; every file imported in the same
                                                ' month lands in the same folder.
                                                mSun = String.Format("{0}{1}\{2}",
                                                                PROCNASA.Funciones.mod_path_(gSystemConfig.InputDirectory),
                                                                Format(Now, "_yyyyMM"),
                                                                "A"
                                                                )

                                                If Not Directory.Exists(mSun) Then
                                                    Directory.CreateDirectory(mSun)
                                                End If

                                                Dim destFile As String = System.IO.Path.Combine(mSun, mFileInfo.Name)
                                                ' A same-named file already archived this month is
                                                ' removed first because File.Move fails when the
                                                ' destination exists.
                                                If File.Exists(destFile) Then
                                                    File.Delete(destFile)
                                                End If

                                                System.IO.File.Move(mFilePath, destFile)
                                                ' mueve los archivos al directorio especificado

                                                '--------------------- saver 
                                                If op IsNot Nothing Then
                                                    ' Insert runs after the move, so if it throws, the
                                                    ' file is already archived when the error handler
                                                    ' runs.
                                                    Insert(op)
                                                End If
                                                '--------------------- saver 

                                            End If
                                        Else
                                            ' Reached when the listed file no longer exists at
                                            ' open time; the exception goes to the per-file
                                            ' handler below.
                                            Throw New Exception("No encontré la tabla de detalle.")
                                        End If
                                    End If

                                Catch ex As Exception
                                    ' The reader may still be open when parsing or mapping failed,
                                    ' so it is released before the error handler touches the file.
                                    If Not mFileStream Is Nothing Then
                                        mFileStream.Close()
                                        mFileStream.Dispose()
                                    End If

                                    ' The exception is not rethrown: after the file is handed to
                                    ' the error mover, mail is sent and the message is recorded,
                                    ' the For Each continues with the next file.
                                    Dim mMsg As String = "ErrorImportacion:" & mFileInfo.Name & ":" & ex.Message
                                    ex = New CoreException(ex.Message, mMsg)
                                    CoreException.CoreException_MoverArchivosImportacion_AError(mFileInfo.Name, mSun)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & mFileInfo.Name, "")
                                    MOD_Interfase.SetNewMensaje(mMsg)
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
                ' Configuration errors and failures from listing the directory end here; the
                ' message is written to the console and rethrown with a prefix.
                Dim mMsg As String = String.Format("CLS_FilesGenericDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(mMsg)
                Throw New Exception(mMsg)
            End Try
        End Sub

        ''' <summary>
        ''' Consumes the whole reader and splits the text on "|", keeping empty pieces. Example:
        ''' "a|b||c" gives four items, the third empty. A Nothing reader returns Nothing.
        ''' </summary>
        Private Overloads Function SplitDataIntoStrings(ByVal mFile As StreamReader) As String()

            ' Split the string using the pipe character
            Dim mFileString As String
            Dim mStringArray As String() = Nothing

            If mFile IsNot Nothing Then
                ' Read to the end of the file
                mFileString = mFile.ReadToEnd

                ' Split the string
                If mFileString IsNot Nothing Then
                    mStringArray = mFileString.Split("|"c)
                End If

            End If

            Return mStringArray

        End Function


        ''' <summary>
        ''' Parses in two phases: key lines grouped under bracketed section headers go into
        ''' HeaderHash until the "[CONCEPTO]" header. After that, each bracketed line opens a new
        ''' detail item filled from the key lines below it.
        ''' </summary>
        Private Function ReadDataFromFile(ByVal HeaderFileStream As StreamReader,
                                          ByRef HeaderHash As Hashtable,
                                          ByRef DetailsList As List(Of CLS_OperacionDetalleInfo)) As Integer
            'Read a String from the file
            Dim item As String = ""
            Dim rowItems As String()
            Dim strField As String
            Dim strFieldValue As String
            ' Key lines that appear before any bracketed header are stored under the "data."
            ' prefix.
            Dim myCurrentSection As String = "data"
            Dim dtlDetail As CLS_OperacionDetalleInfo = Nothing


            ' Read the file.
            Do While Not HeaderFileStream.EndOfStream


                item = HeaderFileStream.ReadLine()


                ' Blank lines are skipped. A line is a section header when it starts with "[" or
                ' ends with "]".
                If item.Trim().Length = 0 Then
                    Continue Do
                End If
                If (Not item.StartsWith("[") AndAlso Not item.EndsWith("]")) Then
                    ' Example: "serie;A" under "[CFD]" is stored as key "cfd.SERIE" with value
                    ' "A"; segments after the second are ignored, a line without ";" fails at
                    ' rowItems(1), and a repeated key in one section makes Hashtable.Add throw,
                    ' either of which aborts this file.
                    rowItems = item.Split(";")
                    strField = String.Format("{0}.{1}", myCurrentSection.ToLower, rowItems(0).ToString.ToUpper)
                    strFieldValue = rowItems(1).ToString
                    HeaderHash.Add(strField, strFieldValue)
                Else
                    ' Strips the first and last characters, so "[Receptor]" becomes section
                    ' "receptor".
                    myCurrentSection = Mid(item, 2, Len(item) - 2).ToLower
                End If

                ' Stops right after the "[CONCEPTO]" header is read, leaving item holding that
                ' line so the second loop opens its first detail from it.
                If (myCurrentSection = "concepto") Then
                    Exit Do
                End If
            Loop

            ' Handles the line read in the previous pass and reads the next one at the bottom.
            ' Because EndOfStream is checked first, the file's last line is left unprocessed for
            ' the code after the loop. Example: "[CONCEPTO]", "CODIGO;X1", "[CONCEPTO]",
            ' "IMPORTE;10" gives two details, and 10 is applied afterwards to the second.
            Do While Not HeaderFileStream.EndOfStream
                If (Not item.StartsWith("[") AndAlso Not item.EndsWith("]")) Then
                    rowItems = item.Split(";")
                    ' Unrecognised keys, blank lines included, fall through the Select and are
                    ' ignored.
                    Select Case rowItems(0).ToString.ToUpper
                        Case "CODIGO" : dtlDetail.Codigo = GetStringValue(rowItems, 1)
                        Case "CANTIDAD" : dtlDetail.Cantidad = GetDecimalValue(rowItems, 1)
                        Case "UNIDAD" : dtlDetail.Unidades = GetStringValue(rowItems, 1)
                        Case "DESCRIPCION" : dtlDetail.Descripcion = GetStringValue(rowItems, 1)
                        Case "PRECIO" : dtlDetail.ValorUnitario = (GetDecimalValue(rowItems, 1))
                        Case "IMPORTE" : dtlDetail.Importe = GetDecimalValue(rowItems, 1)
                        Case "PRECPUB" : dtlDetail.ExtraNumerico1 = GetDecimalValue(rowItems, 1)
                        Case "CVTA" : dtlDetail.Observaciones = GetStringValue(rowItems, 1)
                    End Select
                Else
                    ' Any bracketed line, whatever its name, starts a new detail item, which is
                    ' added to the list before its fields are filled.
                    dtlDetail = New CLS_OperacionDetalleInfo
                    If dtlDetail IsNot Nothing Then
                        DetailsList.Add(dtlDetail)
                    End If
                End If
                item = HeaderFileStream.ReadLine()
            Loop

            '-------------------------------------------
            ' Todos los datos para un mismo encabezado comparten el mismo total y se toma el total ubicado al final del archivo
            rowItems = item.Split(";")
            ' The last line's second field becomes the last detail's Importe, whatever its field
            ' name. If the file ends right after "[CONCEPTO]", no detail exists and this line
            ' is skipped.
            If dtlDetail IsNot Nothing Then
                dtlDetail.Importe = GetDecimalValue(rowItems, 1)
            End If
            '------------------------------------------

        End Function

    End Class

    ''' <summary>
    ''' Second DAO over the same generic SQL base; its constructors forward to the base exactly as
    ''' the sales DAO's do.
    ''' </summary>
    Public Class CLS_AlmacenInterfaseDAO
        Inherits CLS_GenericSQLInterfaseDAO

        ' Constructors
        Public Sub New()

            MyBase.New()

        End Sub

        Public Sub New(ByVal SQLConnString As String)

            MyBase.New(SQLConnString)
        End Sub


        Public Overloads Sub ImportDocuments()

            Try
                If (Not gSystemConfig Is Nothing) Then


                End If

            Catch ex As Exception
            End Try
        End Sub

    End Class

End Namespace
