' Imports sales documents from .txt files in the configured input directory. Each file is parsed
' into a header hashtable keyed "section.FIELD" and a list of detail lines, then mapped onto a
' CLS_InterfaseGenericOperationInfo. The file is archived into a monthly subfolder before the
' document is passed to Insert. ReadDataFromFile reads header sections until it meets a [concepto]
' section; after that, every bracketed line starts a new detail item. A failure in one file is
' reported through the CoreException helpers and SetNewMensaje, and the loop moves on to the next
' file.
Imports System.IO

Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.Tools
Imports LORVAVEX.PROCNASA.Funciones

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace DataLayer.Interfaces
Partial Public Class CLS_SoldeniaInterfaseSalesDAO
    Inherits CLS_GenericSQLInterfaseDAO

    Public Sub New()
    End Sub
    Public Sub New(ByVal SQLConnString As String)
        MyBase.New(SQLConnString)
    End Sub
    ''' <summary>
    ''' Configuration is checked first: a missing gSystemConfig or a blank InputDirectory throws
    ''' before any file is read. The outer handler then prefixes the message, writes it to the
    ''' console and rethrows it.
    ''' </summary>
    Public Sub ImportDocuments()
        Dim TextDocument As CLS_InterfaseGenericOperationInfo = Nothing
        Try
            If gSystemConfig IsNot Nothing Then
                If (Not String.IsNullOrEmpty(gSystemConfig.InputDirectory)) Then
                    Dim LastError As String = ""
                    Dim bakFileTo As String = "", DirectoryFileMoveTo As String = ""
                    ' Only the top level of the input directory is searched.
                    Dim arrayFiles() As String = Directory.GetFiles(gSystemConfig.InputDirectory, "*.txt")
                    Dim FileInfo As FileInfo, HeaderFileStream As StreamReader
                    Dim HeaderFileName As String
                    If arrayFiles IsNot Nothing AndAlso arrayFiles.Length > 0 Then
                        For Each FileName As String In arrayFiles
                            FileInfo = New FileInfo(FileName)
                            HeaderFileStream = Nothing
                            ' Reset for each file, so that the catch and Insert only ever see this
                            ' file's reader and document.
                            TextDocument = Nothing
                            ' Directory.GetFiles with a three-letter extension pattern also
                            ' returns names whose extension merely starts with .txt. The
                            ' case-insensitive comparison inside therefore keeps only exact .txt
                            ' files, and any other file is left where it is.
                            Try
                                ' Solo se procesan TXT de Soldenia
                                If String.Compare(FileInfo.Extension, ".txt", True) = 0 Then
                                    HeaderFileName = FileInfo.FullName
                                    If File.Exists(HeaderFileName) Then
                                        HeaderFileStream = New StreamReader(HeaderFileName, System.Text.Encoding.UTF8)
                                        If HeaderFileStream IsNot Nothing Then
                                            Dim HeaderHash As New Hashtable()
                                            Dim DetailsList As New List(Of CLS_OperacionDetalleInfo)
                                            ' Fills both collections in place. A file with no
                                            ' header lines leaves HeaderHash empty, so no document
                                            ' is built and nothing is inserted, although the file
                                            ' is still archived.
                                            ReadDataFromFile(HeaderFileStream, HeaderHash, DetailsList)
                                            If HeaderHash IsNot Nothing AndAlso HeaderHash.Count > 0 Then
                                                TextDocument = New CLS_InterfaseGenericOperationInfo
                                                With TextDocument
                                                    ' Keys are the lower-cased section name plus the
                                                    ' upper-cased field name, so a TipoDeComprobante
                                                    ' line under [CFD] is read as
                                                    ' "cfd.TIPODECOMPROBANTE". A missing key gives
                                                    ' Nothing through CStr. CDec turns a missing key
                                                    ' into 0 and throws on non-numeric text, which sends
                                                    ' the file to the error path.
                                                    .TipoComprobante.Descripcion = CStr(HeaderHash("cfd.TIPODECOMPROBANTE"))
                                                    .FolioSerie = CStr(HeaderHash("cfd.SERIE"))
                                                    ' Every imported document is assigned branch 1.
                                                    .Sucursal.Id = 1
                                                    .FormaPago = CStr(HeaderHash("cfd.FORMADEPAGO"))
                                                    .CondicionesPago = CStr(HeaderHash("cfd.CONDICIONESDEPAGO"))
                                                    .MetodoPago = CStr(HeaderHash("cfd.METODODEPAGO"))
                                                    .MotivoDescuento = ""
                                                    ' Currency is fixed to MXN with an exchange rate of
                                                    ' 1, whatever the file contains.
                                                    .Moneda = "MXN"
                                                    .Paridad = CDec("1")
                                                    .NumeroControl = CStr(HeaderHash("cfd.MENSAJEPDF"))
                                                    .Receptor.ClaveCliente = CStr(HeaderHash("cfd.NUMCLIENTE"))
                                                    .Receptor.Rfc = CStr(HeaderHash("receptor.RFC"))
                                                    .Receptor.NombreComercial = CStr(HeaderHash("receptor.RAZONSOCIAL"))
                                                    ' RAZONSOCIAL fills both the trade name and the
                                                    ' legal name, and DELEG below fills both locality
                                                    ' and municipality.
                                                    .Receptor.RazonSocial = CStr(HeaderHash("receptor.RAZONSOCIAL"))
                                                    .Receptor.DomicilioFical.Calle = CStr(HeaderHash("receptor.CALLE"))
                                                    .Receptor.DomicilioFical.noExterior = CStr(HeaderHash("receptor.NUMEXT"))
                                                    .Receptor.DomicilioFical.noInterior = CStr(HeaderHash("receptor.NUMINT"))
                                                    .Receptor.DomicilioFical.Referencia = ""
                                                    .Receptor.DomicilioFical.Colonia = CStr(HeaderHash("receptor.COLONIA"))
                                                    .Receptor.DomicilioFical.Localidad = CStr(HeaderHash("receptor.DELEG"))
                                                    .Receptor.DomicilioFical.Municipio = CStr(HeaderHash("receptor.DELEG"))
                                                    .Receptor.DomicilioFical.Estado = CStr(HeaderHash("receptor.ESTADO"))
                                                    .Receptor.DomicilioFical.Pais = CStr(HeaderHash("receptor.PAIS"))
                                                    .Receptor.DomicilioFical.CodigoPostal = CStr(HeaderHash("receptor.CP"))
                                                    .Receptor.Email = CStr(HeaderHash("receptor.EMAIL1"))
                                                    .EntregarA.NombreComercial = ""
                                                    .EntregarA.RazonSocial = ""
                                                    .EntregarA.DomicilioFical.Calle = ""
                                                    .EntregarA.DomicilioFical.Estado = ""
                                                    .Subtotal = CDec(HeaderHash("cfd.SUBTOTAL"))
                                                    .DescuentoPorciento = 0
                                                    .DescuentoImporte = CDec(HeaderHash("cfd.DESCUENTO"))
                                                    .IvaRetenido = 0
                                                    .IsrRetenido = 0
                                                    .TasaIva = CDec(HeaderHash("impuesto_trasladado.TASA"))
                                                    .TotalIva = CDec(HeaderHash("impuesto_trasladado.IMPORTE"))
                                                    .ISHPorciento = 0
                                                    .ISHImporte = 0
                                                    .TotalImporte = CDec(HeaderHash("cfd.TOTAL"))
                                                    .Estatus = ""
                                                    ' NUMCLIENTE is stored both as the customer key and
                                                    ' in Observaciones1, and RUTA goes to
                                                    ' Observaciones2.
                                                    .Observaciones1 = CStr(HeaderHash("cfd.NUMCLIENTE"))
                                                    .Observaciones2 = CStr(HeaderHash("cfd.RUTA"))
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
                                                    ' Keeps the source file name on the document, since
                                                    ' the file itself is moved away before Insert runs.
                                                    .FacturakFileNameTXT = FileInfo.Name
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
                                                End With
                                                ' Details are attached only when a header exists;
                                                ' with an empty header the collected details are
                                                ' dropped.
                                                TextDocument.Detalle = DetailsList
                                            End If
                                            ' The reader is closed before the move because the
                                            ' open reader still holds the file.
                                            HeaderFileStream.Close()
                                            HeaderFileStream.Dispose()
                                            ' The archive folder is the result of mod_path_ on the
                                            ' input directory, followed by an underscore, the
                                            ' current four-digit year and two-digit month, and
                                            ' then a subfolder A. It is created on first use.
                                            DirectoryFileMoveTo = String.Format("{0}{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), "A")
                                            If Not Directory.Exists(DirectoryFileMoveTo) Then
                                                Directory.CreateDirectory(DirectoryFileMoveTo)
                                            End If
                                            bakFileTo = System.IO.Path.Combine(DirectoryFileMoveTo, FileInfo.Name)
                                            ' File.Move fails when the target exists, so an
                                            ' earlier archived file with the same name is
                                            ' replaced.
                                            If File.Exists(bakFileTo) Then
                                                File.Delete(bakFileTo)
                                            End If
                                            ' The file is archived before Insert runs, so if
                                            ' Insert throws, the catch handles a file that already
                                            ' sits in the archive folder.
                                            File.Move(HeaderFileName, bakFileTo)
                                            If TextDocument IsNot Nothing Then
                                                Insert(TextDocument)
                                            End If
                                        End If
                                    Else
                                        ' Reached when a listed file is gone by the time it is
                                        ' opened; the per-file catch below handles it like any
                                        ' other failure.
                                        Throw New Exception("No encontré la tabla de detalle.")
                                    End If
                                End If
                            Catch ex As Exception
                                ' Per-file failures end here and the loop continues with the next
                                ' file. The reader is closed if still open and the file is handed
                                ' to the error-move helper with the current archive folder. An
                                ' error mail is also requested, and the text
                                ' "ErrorImportacion:<name>:<message>" is passed to SetNewMensaje.
                                If HeaderFileStream IsNot Nothing Then
                                    HeaderFileStream.Close()
                                    HeaderFileStream.Dispose()
                                End If
                                LastError = "ErrorImportacion:" + FileInfo.Name + ":" + ex.Message
                                ex = New CoreException(ex.Message, LastError)
                                CoreException.CoreException_MoverArchivosImportacion_AError(FileInfo.Name, DirectoryFileMoveTo)
                                CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" + FileInfo.Name, "")
                                SetNewMensaje(LastError)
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
            ' Only configuration errors, failures listing the directory and exceptions from the
            ' error helpers themselves reach here, since each file's errors are handled inside the
            ' loop.
            Dim msg As String = String.Format("CLS_FilesGenericDAO.ImportDocuments: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

    ''' <summary>
    ''' Reads everything left in the stream and splits it on "|". An exhausted stream gives one
    ''' empty element, and a Nothing reader gives Nothing.
    ''' </summary>
    Private Function SplitDataIntoStrings(ByVal mFile As StreamReader) As String()
        SplitDataIntoStrings = Nothing
        If mFile IsNot Nothing Then
            Dim DataText As String = mFile.ReadToEnd
            If DataText IsNot Nothing Then
                Return DataText.Split("|")
            Else
                Return Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' Two-phase parser whose results are delivered through the caller's HeaderHash and
    ''' DetailsList. Phase one stores header pairs until a section named concepto is entered. Phase
    ''' two starts from that [concepto] line and builds detail items until the stream ends. A file
    ''' with no concepto section yields no details.
    ''' </summary>
    Private Function ReadDataFromFile(ByVal HeaderFileStream As StreamReader,
                                      ByRef HeaderHash As Hashtable,
                                      ByRef DetailsList As List(Of CLS_OperacionDetalleInfo)) As Integer
        Dim item() As String
        Dim line As String = ""
        Dim key As String
        Dim value As String
        ' Header lines that appear before any section are keyed under "data".
        Dim currentEntity As String = "data"

        Dim detailModel As CLS_OperacionDetalleInfo = Nothing
        ' Registros del encabezado
        While Not HeaderFileStream.EndOfStream AndAlso currentEntity <> "concepto"
            line = HeaderFileStream.ReadLine()
            ' Blank lines are skipped. A line is a section line when it starts with "[" or ends
            ' with "]".
            If line.Trim().Length = 0 Then
                Continue While
            End If
            If Not line.StartsWith("[") AndAlso Not line.EndsWith("]") Then
                ' Leyendo el registro de datos
                item = line.Split(";")
                ' A line "Rfc;ABC" in section receptor becomes key "receptor.RFC" with value
                ' "ABC", and text after a second ";" is ignored. A line without ";" fails on
                ' item(1), and a repeated key makes Hashtable.Add throw; either one aborts the
                ' file.
                key = String.Format("{0}.{1}", currentEntity.ToLower(), item(0).ToString().ToUpper)
                value = item(1).ToString()
                HeaderHash.Add(key, value)
            Else
                ' Strips the first and last characters, so "[Receptor]" (length 10) gives
                ' Mid(line, 2, 8) = "Receptor", then "receptor". When the new name is concepto,
                ' the header loop stops and this line stays in line for the detail loop.
                currentEntity = Mid(line, 2, Len(line) - 2).ToLower
            End If
        End While

        ' Registros del detalle
        While line IsNot Nothing AndAlso currentEntity = "concepto"
            ' Runs until ReadLine returns Nothing at the end of the stream. currentEntity never
            ' changes here, so every later line with both brackets is treated as another detail
            ' item. Blank lines and unknown keys fall through the Select without effect.
            If Not (line.StartsWith("[") AndAlso line.EndsWith("]")) Then
                ' Leyendo el registro de datos
                item = line.Split(";")
                ' Field names are matched regardless of case by upper-casing them, and values are
                ' read from index 1 through GetStringValue and GetDecimalValue.
                Select Case item(0).ToString().ToUpper()
                    Case "CODIGO"
                        detailModel.Codigo = GetStringValue(item, 1)
                    Case "CANTIDAD"
                        detailModel.Cantidad = GetDecimalValue(item, 1)
                    Case "UNIDAD"
                        detailModel.Unidades = GetStringValue(item, 1)
                    Case "DESCRIPCION"
                        detailModel.Descripcion = GetStringValue(item, 1)
                    Case "PRECIO"
                        detailModel.ValorUnitario = GetDecimalValue(item, 1)
                    Case "IMPORTE"
                        detailModel.Importe = GetDecimalValue(item, 1)
                    Case "PRECPUB"
                        detailModel.ExtraNumerico1 = GetDecimalValue(item, 1)
                    Case "CVTA"
                        detailModel.Observaciones = GetStringValue(item, 1)
                End Select
            Else
                ' Leyendo nuevo registro del detalle
                detailModel = New CLS_OperacionDetalleInfo
                ' The first pass always comes here, because line still holds the [concepto] line
                ' that ended the header loop, so detailModel exists before any field is assigned.
                If detailModel IsNot Nothing Then
                    DetailsList.Add(detailModel)
                End If
            End If
            ' Siguiente línea del archivo
            line = HeaderFileStream.ReadLine()
        End While

    End Function

End Class
End Namespace
