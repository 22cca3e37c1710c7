' Imports invoice (.txt) and payment (.pag) text files from the configured input folder, turning
' each pipe-delimited line into fields of an operation or payment object according to its first
' field. ImportDocuments drives the whole run and reads every field by position through
' GetStringValue and GetDecimalValue, which throw when a field is missing or not numeric, so a
' short or malformed line fails its whole file. GetCompanyEmisorRfc supplies the issuer RFC when
' the configuration is not multi-company. Source files are moved into dated archive folders before
' the parsed result is handed to Insert or InsertPago. A failing file is moved to an error
' location, mailed and reported as a message, and the loop continues with the next file; .pag
' files are only read in a run that finds no .txt files.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.BaseObjects
Imports LORVAVEX.PROCNASA
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports System.Text
Imports System.Text.RegularExpressions

Namespace DataLayer.Interfaces

    ''' <summary>
    ''' Keeps no fields of its own: ImportDocuments holds all state in locals, and only
    ''' strFullDirectoryPath and strFileNameTXT keep their values from one file to the next.
    ''' </summary>
    Public Class CLS_VeldavikDAO
        Inherits CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Leaves connection setup to the base class's parameterless constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New()

        End Sub

        ''' <summary>
        ''' Passes the connection string to the base class, which the inherited data access members
        ''' work with.
        ''' </summary>
        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub

        ''' <summary>
        ''' Runs one import pass: settings checks, one configuration load, then either the .txt loop
        ''' or, when no .txt file exists, the .pag loop. Each file's parse, archive and insert
        ''' happen inside its own Try, so one bad file does not stop the others.
        ''' </summary>
        Public Sub ImportDocuments()

            ' Nothing is done when gSystemConfig is missing. Any exception not handled per file,
            ' such as an unreadable input folder, is mailed and reported as a message, and the run ends.
            Try

                If (MOD_General.gSystemConfig IsNot Nothing) Then

                    Dim oCLS_ConfiguracionBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ConfiguracionBAL
                    Dim oCLS_ConfiguracionInfo As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_ConfiguracionInfo

                    ' Loaded once per run. Its InterfaseType decides, for every invoice and
                    ' payment, whether the issuer RFC is read from the file or taken from the
                    ' company record.
                    oCLS_ConfiguracionInfo = oCLS_ConfiguracionBAL.LoadConfiguracionInterfase()

                    ' An empty InputDirectory ends the run without any message, the same as a
                    ' missing configuration.
                    If (Not String.IsNullOrEmpty(MOD_General.gSystemConfig.InputDirectory)) Then

                        ' Declared outside both file loops, so after a file is archived it keeps
                        ' that folder for the following files. The .pag error handler passes
                        ' whatever it holds at that moment.
                        Dim strFullDirectoryPath As String = String.Empty
                        Dim strFolioSerie As String = String.Empty
                        ' Set to the full .txt path once the file passes the extension check. The
                        ' .txt error handler uses only its file-name part.
                        Dim strFileNameTXT As String = String.Empty
                        'seleccionar archivos de importación
                        Dim arrFiles() As String = System.IO.Directory.GetFiles(MOD_General.gSystemConfig.InputDirectory, "*.txt")
                        ' Directory.GetFiles returns an empty array, not Nothing, when nothing
                        ' matches, so the length test decides the branch. Payment files are looked
                        ' at only when the folder holds no .txt file at all.
                        If (arrFiles IsNot Nothing AndAlso arrFiles.Length > 0) Then

                            'recorrer cada uno de los archivos
                            For Each strFile In arrFiles

                                ' Everything below is per file. A fresh operation object and
                                ' detail object are created for each file, so no parsed data
                                ' carries over between files.
                                Dim oFileInfo As New FileInfo(strFile)
                                Dim oStreamReader As StreamReader = Nothing
                                strFolioSerie = String.Empty
                                ' Companion XML path with the same folder and base name, e.g.
                                ' ...\A1.txt gives ...\A1.xml. It is computed before the Try so
                                ' the error handler can move the XML too.
                                Dim strFileXML As String = Replace(oFileInfo.FullName, oFileInfo.Extension, ".xml")

                                ' Any exception for this file, including a parse error from
                                ' GetStringValue or GetDecimalValue or a failure in Insert, lands
                                ' in the handler below. The For Each then moves on to the next
                                ' file.
                                Try
                                    'checamos si tiene la extensión requerida
                                    'solo si termina en .txt para leer su contenido
                                    If String.Compare(oFileInfo.Extension, ".txt", True) = 0 Then

                                        'obtenemos la ruta completa
                                        Dim strFullFileName As String = oFileInfo.FullName
                                        ' Detail line under construction: a CONCEPTO line fills
                                        ' it, and a CONCEPTO_IMPUESTO_TRASLADO line adds it to
                                        ' Detalle and starts a new one.
                                        Dim oCLS_OperacionDetalleInfo As New CLS_OperacionDetalleInfo
                                        strFileNameTXT = strFullFileName

                                        ' A file removed between listing and reading is skipped
                                        ' without any error or message.
                                        If System.IO.File.Exists(strFullFileName) Then

                                            ' The encoding given is Encoding.Default, but this
                                            ' constructor keeps byte-order-mark detection on, so a
                                            ' file that starts with a BOM is read in the encoding
                                            ' the mark names.
                                            oStreamReader = New StreamReader(strFullFileName, System.Text.Encoding.Default)

                                            If (oStreamReader IsNot Nothing) Then

                                                'inicializar variables para almacenamiento de la trama y
                                                'para la obtención de los datos en la operación
                                                Dim strCadena As String = String.Empty
                                                Dim FechaHora As String = String.Empty
                                                Dim arrTrama() As String
                                                ' Counts related UUIDs so that only entries after
                                                ' the first are preceded by a comma. It is reset and
                                                ' reused later for the list of related amounts.
                                                Dim i As Decimal = 1

                                                ' A single operation per file. Every recognized line
                                                ' writes into this same object, so a repeated line
                                                ' type overwrites earlier values. Only
                                                ' CFDI_RELACIONADO lines and detail lines
                                                ' accumulate.
                                                Dim oCLS_InterfaseGenericOperationInfo As New CLS_InterfaseGenericOperationInfo()

                                                'obtener los tokens por caracter | y
                                                'validar el primer token para saber de que tipo de información se trata
                                                While Not oStreamReader.EndOfStream
                                                    ' Split keeps empty fields, so positions stay fixed
                                                    ' even when values are blank. A line with fewer
                                                    ' fields than its case reads makes the getters throw
                                                    ' and fails the file.
                                                    arrTrama = oStreamReader.ReadLine.Split("|")

                                                    With oCLS_InterfaseGenericOperationInfo

                                                        ' A first token that matches no Case, including the
                                                        ' one from a blank line, is ignored.
                                                        Select Case GetStringValue(arrTrama, 0)

                                                            Case "COMPROBANTE"

                                                                ' The branch id is fixed at 1 for every invoice,
                                                                ' whatever the file says.
                                                                .Sucursal.Id = 1
                                                                ' The If operator evaluates only the chosen branch,
                                                                ' so the company lookup runs only outside
                                                                ' multi-company mode. An EMISOR line read later
                                                                ' replaces this value.
                                                                .RfcEmisor = If(oCLS_ConfiguracionInfo.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa, GetStringValue(arrTrama, 1), GetCompanyEmisorRfc())
                                                                .FolioSerie = GetStringValue(arrTrama, 2)
                                                                ' Used to name the archive and error folders. It is
                                                                ' cleared at the start of each file, so a file
                                                                ' without a COMPROBANTE line uses an empty value,
                                                                ' giving a folder named "_".
                                                                strFolioSerie = GetStringValue(arrTrama, 2)
                                                                ' A RECEPTOR line read later replaces this RFC.
                                                                .Receptor.Rfc = GetStringValue(arrTrama, 3)
                                                                .Version = GetStringValue(arrTrama, 4)
                                                                .FormaPago = GetStringValue(arrTrama, 5)
                                                                .CondicionesPago = GetStringValue(arrTrama, 6)
                                                                .Subtotal = GetDecimalValue(arrTrama, 7)
                                                                .ExtraNumerico1 = GetDecimalValue(arrTrama, 8)
                                                                .DescuentoImporte = GetDecimalValue(arrTrama, 9)
                                                                .TotalImporte = GetDecimalValue(arrTrama, 10)
                                                                .MetodoPago = GetStringValue(arrTrama, 11)
                                                                .NumeroOrden = GetStringValue(arrTrama, 12)
                                                                .NumeroRemision = GetStringValue(arrTrama, 13)
                                                                ' Field 14 is not read. The customer key comes from
                                                                ' field 15.
                                                                .Receptor.ClaveCliente = GetStringValue(arrTrama, 15)
                                                                .Moneda = GetStringValue(arrTrama, 16)
                                                                ' A blank field gives 0, and any other text is
                                                                ' converted implicitly on assignment. IIf evaluates
                                                                ' both of its arguments, so field 17 must exist in
                                                                ' either case.
                                                                .Paridad = IIf(GetStringValue(arrTrama, 17) = "", 0, GetStringValue(arrTrama, 17))
                                                                .Observaciones1 = GetStringValue(arrTrama, 18)
                                                                .NumeroControl = GetStringValue(arrTrama, 19)
                                                                ' Field 21 equal to "I" maps to "F". Every other
                                                                ' value, blank included, maps to "CR".
                                                                .TipoComprobante.Descripcion = If(GetStringValue(arrTrama, 21) = "I", "F", "CR")
                                                                .Confirmacion = GetDecimalValue(arrTrama, 22)
                                                                .Exportacion = GetStringValue(arrTrama, 23)
                                                                ' Only the bare file name is stored, without its
                                                                ' folder.
                                                                .FacturakFileNameTXT = oFileInfo.Name

                                                                ' The folio number copies field 19, the same value
                                                                ' as NumeroControl.
                                                                .FolioNumber = .NumeroControl

                                                            Case "CFDI_RELACION"

                                                                .TipoRelacionCFDIRelacionado = GetStringValue(arrTrama, 1)

                                                            Case "CFDI_RELACIONADO"

                                                                ' Each line appends its UUID, e.g. lines carrying A
                                                                ' and then B add "A,B" to whatever the field already
                                                                ' held.
                                                                .UUIDCFDIRelacionado += String.Format("{0}{1}", If(i > 1, ",", ""), GetStringValue(arrTrama, 1))
                                                                i += 1

                                                            Case "EMISOR"

                                                                .RfcEmisor = GetStringValue(arrTrama, 1)

                                                            Case "RECEPTOR"

                                                                .Receptor.Rfc = GetStringValue(arrTrama, 1)
                                                                .Receptor.RazonSocial = GetStringValue(arrTrama, 2)
                                                                .Receptor.ResidenciaFiscal = GetStringValue(arrTrama, 3)
                                                                ' Field 4 is not read, and fields 17 to 19 are
                                                                ' skipped. Field 20 is copied to both the receptor
                                                                ' and the operation.
                                                                .UsoCFDI = GetStringValue(arrTrama, 5)
                                                                .Receptor.DomicilioFical.Calle = GetStringValue(arrTrama, 6)
                                                                .Receptor.DomicilioFical.noExterior = GetStringValue(arrTrama, 7)
                                                                .Receptor.DomicilioFical.noInterior = GetStringValue(arrTrama, 8)
                                                                .Receptor.DomicilioFical.Colonia = GetStringValue(arrTrama, 9)
                                                                .Receptor.DomicilioFical.Localidad = GetStringValue(arrTrama, 10)
                                                                .Receptor.DomicilioFical.Referencia = GetStringValue(arrTrama, 11)
                                                                .Receptor.DomicilioFical.Municipio = GetStringValue(arrTrama, 12)
                                                                .Receptor.DomicilioFical.Estado = GetStringValue(arrTrama, 13)
                                                                .Receptor.DomicilioFical.Pais = GetStringValue(arrTrama, 14)
                                                                .Receptor.DomicilioFical.CodigoPostal = GetStringValue(arrTrama, 15)
                                                                .Receptor.Email = GetStringValue(arrTrama, 16)
                                                                .Receptor.RegimenFiscalReceptor = GetStringValue(arrTrama, 20)
                                                                .RegimenFiscalReceptor = GetStringValue(arrTrama, 20)

                                                            Case "CONCEPTO"
                                                                ' A CONCEPTO line only stores its values. It is
                                                                ' added to Detalle only when a
                                                                ' CONCEPTO_IMPUESTO_TRASLADO line follows, and a
                                                                ' second CONCEPTO read before that line overwrites
                                                                ' the first one's fields.
                                                                oCLS_OperacionDetalleInfo.Id = GetDecimalValue(arrTrama, 1)
                                                                oCLS_OperacionDetalleInfo.ClaveProdServ = GetStringValue(arrTrama, 2)
                                                                oCLS_OperacionDetalleInfo.Identificacion = GetStringValue(arrTrama, 3)
                                                                oCLS_OperacionDetalleInfo.Cantidad = GetStringValue(arrTrama, 4)
                                                                oCLS_OperacionDetalleInfo.ClaveUnidad = GetStringValue(arrTrama, 5)

                                                                With oCLS_OperacionDetalleInfo

                                                                    ' Numeric unit text is replaced with "NO APLICA",
                                                                    ' e.g. "12" gives "NO APLICA" while "Caja" is kept
                                                                    ' as is.
                                                                    .Unidades = If(IsNumeric(GetStringValue(arrTrama, 6)), "NO APLICA", GetStringValue(arrTrama, 6))

                                                                End With

                                                                oCLS_OperacionDetalleInfo.Descripcion = GetStringValue(arrTrama, 7)
                                                                oCLS_OperacionDetalleInfo.ValorUnitario = GetDecimalValue(arrTrama, 8)
                                                                oCLS_OperacionDetalleInfo.Importe = GetDecimalValue(arrTrama, 9)
                                                                oCLS_OperacionDetalleInfo.DescuentoImporte = GetDecimalValue(arrTrama, 10)
                                                                oCLS_OperacionDetalleInfo.Pedimento = GetStringValue(arrTrama, 11)
                                                                oCLS_OperacionDetalleInfo.ObjetoImp = GetStringValue(arrTrama, 12)

                                                            Case "CONCEPTO_IMPUESTO_TRASLADO"

                                                                With oCLS_OperacionDetalleInfo
                                                                    ' A rate below 1 is treated as a fraction and
                                                                    ' scaled, so 0.16 gives 16. A value of 16 stays 16,
                                                                    ' and 0 stays 0. Fields 1 to 4 of this line are not
                                                                    ' read.
                                                                    .IvaPorciento = If(GetDecimalValue(arrTrama, 5) < 1, GetDecimalValue(arrTrama, 5) * 100, GetDecimalValue(arrTrama, 5))
                                                                    .IvaImporte = GetDecimalValue(arrTrama, 6)
                                                                End With

                                                                ' Adding the current object and then replacing it
                                                                ' with a new one keeps each stored detail separate.
                                                                ' Reusing the same instance would let the next
                                                                ' CONCEPTO overwrite the entry already in the list.
                                                                oCLS_InterfaseGenericOperationInfo.Detalle.Add(oCLS_OperacionDetalleInfo)
                                                                oCLS_OperacionDetalleInfo = New CLS_OperacionDetalleInfo()

                                                            Case "IMPUESTOS"

                                                                ' Operation-level totals. A repeated IMPUESTOS or
                                                                ' TRASLADOS line keeps only the last values.
                                                                .ImpLocRetenidoImporte = GetDecimalValue(arrTrama, 1)
                                                                .ImpLocTrasladoImporte = GetDecimalValue(arrTrama, 2)

                                                            Case "TRASLADOS"

                                                                ' Fields 1 and 2 of the TRASLADOS line are not read.
                                                                .TasaIva = GetDecimalValue(arrTrama, 3)
                                                                .TotalIva = GetDecimalValue(arrTrama, 4)

                                                            Case "BANCOS"

                                                                ' Bank data goes into observation fields 11, 12 and
                                                                ' 16 to 24. Fields 13 to 15 are filled by the DPP
                                                                ' and INFO_ADICIONAL lines.
                                                                .Observaciones11 = GetStringValue(arrTrama, 1)
                                                                .Observaciones12 = GetStringValue(arrTrama, 2)
                                                                .Observaciones16 = GetStringValue(arrTrama, 3)
                                                                .Observaciones17 = GetStringValue(arrTrama, 4)
                                                                .Observaciones18 = GetStringValue(arrTrama, 5)
                                                                .Observaciones19 = GetStringValue(arrTrama, 6)
                                                                .Observaciones20 = GetStringValue(arrTrama, 7)
                                                                .Observaciones21 = GetStringValue(arrTrama, 8)
                                                                .Observaciones22 = GetStringValue(arrTrama, 9)
                                                                .Observaciones23 = GetStringValue(arrTrama, 10)
                                                                .Observaciones24 = GetStringValue(arrTrama, 11)

                                                            Case "DPP"
                                                                .Observaciones13 = GetStringValue(arrTrama, 1)
                                                                .Observaciones14 = GetStringValue(arrTrama, 2)

                                                            Case "INFO_ADICIONAL"

                                                                .Observaciones15 = GetStringValue(arrTrama, 1)
                                                                ' Fields 2 to 4 of INFO_ADICIONAL are skipped, and
                                                                ' fields 5 to 13 map to observations 2 to 10.
                                                                .Observaciones2 = GetStringValue(arrTrama, 5)
                                                                .Observaciones3 = GetStringValue(arrTrama, 6)
                                                                .Observaciones4 = GetStringValue(arrTrama, 7)
                                                                .Observaciones5 = GetStringValue(arrTrama, 8)
                                                                .Observaciones6 = GetStringValue(arrTrama, 9)
                                                                .Observaciones7 = GetStringValue(arrTrama, 10)
                                                                .Observaciones8 = GetStringValue(arrTrama, 11)
                                                                .Observaciones9 = GetStringValue(arrTrama, 12)
                                                                .Observaciones10 = GetStringValue(arrTrama, 13)
                                                            Case "IS_EDITABLE"
                                                                ' Only "1" marks the operation editable. Any other
                                                                ' value, blank included, sets it to False.
                                                                .esEditable = If(GetStringValue(arrTrama, 1) = "1", True, False)
                                                        End Select


                                                    End With

                                                End While

                                                ' Closed before the move, because the open handle
                                                ' would keep the file from being moved.
                                                oStreamReader.Close()

                                                'copiar el archivo a la carpeta especificada
                                                strFullDirectoryPath = String.Format("{0}{1}\{2}\_{3}", PROCNASA.Funciones.mod_path_(MOD_General.gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), Format(Now, "_ddMM"), strFolioSerie)

                                                ' CreateDirectory also creates any missing parent
                                                ' levels, so the month and day folders appear on
                                                ' first use.
                                                If Not System.IO.Directory.Exists(strFullDirectoryPath) Then
                                                    System.IO.Directory.CreateDirectory(strFullDirectoryPath)
                                                End If

                                                ' Replace swaps the extension for lower-case ".txt",
                                                ' so A.TXT is archived as A.txt.
                                                Dim NewPathTXT As String = System.IO.Path.Combine(strFullDirectoryPath, Replace(oFileInfo.Name, oFileInfo.Extension, ".txt"))

                                                ' File.Move fails when the target exists, so an
                                                ' earlier archived copy with the same name is
                                                ' deleted first and the reprocessed file replaces
                                                ' it.
                                                If System.IO.File.Exists(NewPathTXT) Then
                                                    System.IO.File.Delete(NewPathTXT)
                                                End If

                                                ' The .txt leaves the input folder before Insert
                                                ' runs. An insert failure therefore finds it in the
                                                ' archive folder, and the error handler checks both
                                                ' places.
                                                System.IO.File.Move(strFullFileName, NewPathTXT)


                                                'armar la lista de montos de los CFDI relacionados
                                                If (oCLS_InterfaseGenericOperationInfo.TipoRelacionCFDIRelacionado = "01") Then
                                                    i = 1

                                                    For Each oDetalleCFDIRelacionado In oCLS_InterfaseGenericOperationInfo.Detalle
                                                        ' Each detail adds (Importe + IvaImporte) * Paridad,
                                                        ' e.g. 100 and 16 at parity 1 give "116", and a
                                                        ' second detail appends ", " plus its own amount. A
                                                        ' blank parity field was stored as 0, so every
                                                        ' amount then comes out as 0.
                                                        oCLS_InterfaseGenericOperationInfo.MontoCFDisRelacionados += String.Format("{0}{1}", If(i > 1, ", ", ""), (oDetalleCFDIRelacionado.Importe + oDetalleCFDIRelacionado.IvaImporte) * oCLS_InterfaseGenericOperationInfo.Paridad)
                                                        i += 1
                                                    Next

                                                End If


                                                'buscar el archivo XML que corresponda con el nombre del documento
                                                If System.IO.File.Exists(strFileXML) Then
                                                    'leer el XML y pasarlo a la propiedad EDICPXML
                                                    oCLS_InterfaseGenericOperationInfo.EDICPXML = System.IO.File.ReadAllText(strFileXML)
                                                    ' The XML is archived in the same folder as its
                                                    ' .txt, replacing any older file with that name.
                                                    Dim sNewPathXML As String = System.IO.Path.Combine(strFullDirectoryPath, System.IO.Path.GetFileName(strFileXML))

                                                    If System.IO.File.Exists(sNewPathXML) Then System.IO.File.Delete(sNewPathXML)

                                                    System.IO.File.Move(strFileXML, sNewPathXML)
                                                End If

                                                ' Called last, after both files are archived. An
                                                ' exception here is handled below like a parse
                                                ' error.
                                                Insert(oCLS_InterfaseGenericOperationInfo)

                                            End If 'if oStreamReader IsNot Nothing Then

                                        End If 'if si existe el archivo

                                    End If 'if sI es la extension correcta

                                Catch ex As Exception

                                    ' The reader is Nothing when the failure happened before it
                                    ' was opened. It may still be open if parsing threw, and a
                                    ' second Close on an already closed reader does no harm.
                                    If oStreamReader IsNot Nothing Then

                                        oStreamReader.Close()
                                        oStreamReader.Dispose()

                                    End If

                                    Dim strFriendlyMessage As String = "ErrorImportacion:" & oFileInfo.Name & ":" & ex.Message
                                    ex = New CoreException(ex.Message, strFriendlyMessage)

                                    'creamos los directorios de error de importación
                                    strFullDirectoryPath = String.Format("{0}{1}\{2}\_{3}\", PROCNASA.Funciones.mod_path_(MOD_General.gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), Format(Now, "_ddMM"), strFolioSerie)
                                    ' Error folder: the InputDirectory path, then error, then
                                    ' _ddMM, then _ followed by the folio series. Unlike the
                                    ' archive it has no year-month level, and an empty folio gives
                                    ' a folder named "_".
                                    Dim strFullDirectoryPathError As String = String.Format("{0}error\{1}\_{2}", PROCNASA.Funciones.mod_path_(MOD_General.gSystemConfig.InputDirectory), Format(Now, "_ddMM"), strFolioSerie)

                                    If Not System.IO.Directory.Exists(strFullDirectoryPathError) Then
                                        System.IO.Directory.CreateDirectory(strFullDirectoryPathError)
                                    End If

                                    'movemos el archivo procesado al directorio de error de importación
                                    Dim sArchivoError As String = IO.Path.GetFileName(strFileNameTXT)

                                    ' A .txt still in the input folder (failure before the move)
                                    ' is moved from there. Otherwise it is taken from the archive
                                    ' folder.
                                    If System.IO.File.Exists(String.Format("{0}{1}", PROCNASA.Funciones.mod_path_(MOD_General.gSystemConfig.InputDirectory), sArchivoError)) Then
                                        strFullDirectoryPath = PROCNASA.Funciones.mod_path_(MOD_General.gSystemConfig.InputDirectory)
                                    End If

                                    ' As with the archive, an existing file of the same name in
                                    ' the error folder is deleted so that the move can succeed.
                                    If System.IO.File.Exists(String.Format("{0}{1}", PROCNASA.Funciones.mod_path_(strFullDirectoryPathError), sArchivoError)) Then
                                        System.IO.File.Delete(String.Format("{0}{1}", PROCNASA.Funciones.mod_path_(strFullDirectoryPathError), sArchivoError))
                                    End If

                                    ' Any exception thrown here is not caught per file, so it
                                    ' reaches the outer handler and ends the run.
                                    System.IO.File.Move(strFullDirectoryPath & sArchivoError, String.Format("{0}{1}", PROCNASA.Funciones.mod_path_(strFullDirectoryPathError), sArchivoError))

                                    ' An XML still under its input path is moved here. Otherwise
                                    ' one already moved into the archive folder is moved from there.
                                    Dim sArchivedXML As String = System.IO.Path.Combine(strFullDirectoryPath, System.IO.Path.GetFileName(strFileXML))
                                    If Not System.IO.File.Exists(strFileXML) AndAlso System.IO.File.Exists(sArchivedXML) Then strFileXML = sArchivedXML
                                    If System.IO.File.Exists(strFileXML) Then
                                        Dim sNewPathXMLError As String = System.IO.Path.Combine(strFullDirectoryPathError, System.IO.Path.GetFileName(strFileXML))

                                        If System.IO.File.Exists(sNewPathXMLError) Then System.IO.File.Delete(sNewPathXMLError)

                                        System.IO.File.Move(strFileXML, sNewPathXMLError)

                                    End If

                                    ' Sent after the files are moved. The mail subject carries
                                    ' only the file name, while the posted message also includes
                                    ' the error text.
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & oFileInfo.Name, "")

                                    MOD_Interfase.SetNewMensaje(strFriendlyMessage)
                                End Try

                            Next

                        Else

                            'Pagos...
                            Dim arrPagosFiles() As String = System.IO.Directory.GetFiles(MOD_General.gSystemConfig.InputDirectory, "*.pag")
                            Dim prodBal As New Complementos.CLS_RecepcionPagosDAO

                            If (arrPagosFiles IsNot Nothing AndAlso arrPagosFiles.Length > 0) Then

                                For Each strFile In arrPagosFiles

                                    ' Number of H headers read so far in this file, so
                                    ' pagos(iNumPagos - 1) is always the latest payment.
                                    Dim iNumPagos As Integer = 0
                                    Dim oFileInfo As New FileInfo(strFile)
                                    Dim oStreamReader As StreamReader = Nothing

                                    Try

                                        'checamos si tiene la extensión requerida
                                        'solo si termina en .pag para leer su contenido
                                        If String.Compare(oFileInfo.Extension, ".pag", True) = 0 Then


                                            Dim strFullFileName As String = oFileInfo.FullName

                                            If System.IO.File.Exists(strFullFileName) Then

                                                oStreamReader = New StreamReader(strFullFileName, System.Text.Encoding.Default)

                                                ' pagos gets one entry per H line, and docs collects
                                                ' D lines until they are attached to the latest
                                                ' payment.
                                                Dim pagos As New List(Of CLS_InterphasePago)

                                                Dim docs As New List(Of CLS_InterphaseDoctoRelacionado)

                                                While Not oStreamReader.EndOfStream

                                                    Dim dataString As String = oStreamReader.ReadLine()
                                                    ' Split keeps empty fields and returns at least one
                                                    ' element, so SplitArray(0) is always present and
                                                    ' positions stay fixed.
                                                    Dim SplitArray() As String = Split(dataString, "|")

                                                    ' Lines that are empty or whitespace-only are
                                                    ' skipped.
                                                    If SplitArray IsNot Nothing AndAlso dataString.Trim <> String.Empty Then

                                                        ' A payment object is created for every line, but it
                                                        ' is kept only when the line is an H header.
                                                        Dim pago As New CLS_InterphasePago

                                                        With pago
                                                            Select Case SplitArray(0)

                                                                Case "H"

                                                                    ' Before a new payment starts, the D lines read
                                                                    ' since the previous H are attached to that payment.
                                                                    ' If the previous payment has no D lines, the whole
                                                                    ' file fails with "Error de formato.". D lines that
                                                                    ' come before the first H stay in docs and end up on
                                                                    ' the first payment.
                                                                    If iNumPagos >= 1 AndAlso docs.Count >= 1 Then
                                                                        pagos(iNumPagos - 1).Documentos = docs
                                                                        docs = New List(Of CLS_InterphaseDoctoRelacionado)
                                                                    ElseIf iNumPagos >= 1 And docs.Count = 0 Then
                                                                        Throw New Exception("Error de formato.")
                                                                    End If

                                                                    .Version = GetStringValue(SplitArray, 1)

                                                                    ' A blank control number fails the whole file, even
                                                                    ' when earlier payments in it were valid.
                                                                    If GetStringValue(SplitArray, 2) <> "" Then
                                                                        .NoDeControl = GetStringValue(SplitArray, 2)

                                                                    Else
                                                                        Throw New Exception("El campo (NoDeControl) es obligatorio")
                                                                    End If

                                                                    .CuentaPago = GetStringValue(SplitArray, 3)
                                                                    ' IIf evaluates both of its arguments, so field 4
                                                                    ' must exist in either mode. The company lookup also
                                                                    ' runs on every H line, even in multi-company mode
                                                                    ' where its result is not used.
                                                                    .EmisorRFC = IIf(oCLS_ConfiguracionInfo.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa, GetStringValue(SplitArray, 4), GetCompanyEmisorRfc())
                                                                    .RFC = GetStringValue(SplitArray, 5)
                                                                    .RazonSocial = GetStringValue(SplitArray, 6)
                                                                    .ReceptorEmail = GetStringValue(SplitArray, 7)
                                                                    .FechaPago = GetStringValue(SplitArray, 8)
                                                                    .FormaDePagoP = GetStringValue(SplitArray, 9)
                                                                    .MonedaP = GetStringValue(SplitArray, 10)
                                                                    .TipoCambioP = GetDecimalValue(SplitArray, 11)
                                                                    .IdSucursal = GetDecimalValue(SplitArray, 12)
                                                                    .NumOperacion = GetStringValue(SplitArray, 13)

                                                                    .RfcEmisorCtaOrd = GetStringValue(SplitArray, 14)
                                                                    .NomBancoOrdExt = GetStringValue(SplitArray, 15)
                                                                    .CtaOrdenante = GetStringValue(SplitArray, 16)
                                                                    .RfcEmisorCtaBen = GetStringValue(SplitArray, 17)
                                                                    .CtaBeneficiario = GetStringValue(SplitArray, 18)
                                                                    .TipoCadPago = GetStringValue(SplitArray, 19)
                                                                    .CertPago = GetStringValue(SplitArray, 20)
                                                                    .CadPago = GetStringValue(SplitArray, 21)
                                                                    .SelloPago = GetStringValue(SplitArray, 22)

                                                                    .Monto = GetDecimalValue(SplitArray, 23)

                                                                    ' Only the bare file name is stored on each payment.
                                                                    .FacturakFileNameTXT = oFileInfo.Name
                                                                    .Estatus = GetStringValue(SplitArray, 24)

                                                                    .Observaciones = GetStringValue(SplitArray, 25)
                                                                    .Observaciones2 = GetStringValue(SplitArray, 26)
                                                                    .Observaciones3 = GetStringValue(SplitArray, 27)
                                                                    .Observaciones4 = GetStringValue(SplitArray, 28)
                                                                    .Observaciones5 = GetStringValue(SplitArray, 29)
                                                                    .Observaciones6 = GetStringValue(SplitArray, 30)
                                                                    .Observaciones7 = GetStringValue(SplitArray, 31)
                                                                    .Observaciones8 = GetStringValue(SplitArray, 32)
                                                                    .Observaciones9 = GetStringValue(SplitArray, 33)
                                                                    .Observaciones10 = GetStringValue(SplitArray, 34)

                                                                    .Extranumerico = GetDecimalValue(SplitArray, 35)
                                                                    .Extranumerico2 = GetDecimalValue(SplitArray, 36)
                                                                    .Extranumerico3 = GetDecimalValue(SplitArray, 37)
                                                                    .Extranumerico4 = GetDecimalValue(SplitArray, 38)
                                                                    .Extranumerico5 = GetDecimalValue(SplitArray, 39)
                                                                    .Extranumerico6 = GetDecimalValue(SplitArray, 40)
                                                                    .Extranumerico7 = GetDecimalValue(SplitArray, 41)
                                                                    .Extranumerico8 = GetDecimalValue(SplitArray, 42)
                                                                    .Extranumerico9 = GetDecimalValue(SplitArray, 43)
                                                                    .Extranumerico10 = GetDecimalValue(SplitArray, 44)
                                                                    .ERPProcesado = GetDecimalValue(SplitArray, 45)
                                                                    .TipoRelacionCFDIRelacionado = GetStringValue(SplitArray, 46)
                                                                    .UUIDCFDIRelacionado = GetStringValue(SplitArray, 47)
                                                                    .RegimenFiscalReceptor = GetStringValue(SplitArray, 48)
                                                                    .CodigoPostalReceptor = GetStringValue(SplitArray, 49)

                                                                    pagos.Add(pago)

                                                                    iNumPagos += 1

                                                                ' Only lines whose first field is "D" become related
                                                                ' documents. Any other first field is ignored.
                                                                Case Else

                                                                    Dim doc As New CLS_InterphaseDoctoRelacionado

                                                                    With doc
                                                                        If SplitArray(0) = "D" Then

                                                                            .IdDocumento = GetStringValue(SplitArray, 1)
                                                                            .NoDeControl = GetStringValue(SplitArray, 2)
                                                                            .Serie = GetStringValue(SplitArray, 3)
                                                                            .Folio = GetStringValue(SplitArray, 4)
                                                                            .MonedaDR = GetStringValue(SplitArray, 5)

                                                                            ' A blank currency fails the whole file, and the
                                                                            ' message names the document's IdDocumento.
                                                                            If String.IsNullOrWhiteSpace(.MonedaDR) Then
                                                                                Throw New Exception($"No se agrego la Moneda de la factura con UUID {.IdDocumento} en el archivo .pag")
                                                                            End If

                                                                            .MetodoDePagoDR = GetStringValue(SplitArray, 6)
                                                                            .TipoCambioDR = GetDecimalValue(SplitArray, 7)
                                                                            .NumParcialidad = GetDecimalValue(SplitArray, 8)
                                                                            .ImpSaldoAnt = GetDecimalValue(SplitArray, 9)
                                                                            .ImpPagado = GetDecimalValue(SplitArray, 10)
                                                                            .ImpSaldoInsoluto = GetDecimalValue(SplitArray, 11)
                                                                            .Observaciones = GetStringValue(SplitArray, 12)
                                                                            .Observaciones2 = GetStringValue(SplitArray, 13)
                                                                            .Observaciones3 = GetStringValue(SplitArray, 14)
                                                                            .Observaciones4 = GetStringValue(SplitArray, 15)
                                                                            .Observaciones5 = GetStringValue(SplitArray, 16)
                                                                            .Observaciones6 = GetStringValue(SplitArray, 17)
                                                                            .Observaciones7 = GetStringValue(SplitArray, 18)
                                                                            .Observaciones8 = GetStringValue(SplitArray, 19)
                                                                            .Observaciones9 = GetStringValue(SplitArray, 20)
                                                                            .Observaciones10 = GetStringValue(SplitArray, 21)
                                                                            .Extranumerico = GetDecimalValue(SplitArray, 22)
                                                                            .Extranumerico2 = GetDecimalValue(SplitArray, 23)
                                                                            .Extranumerico3 = GetDecimalValue(SplitArray, 24)
                                                                            .Extranumerico4 = GetDecimalValue(SplitArray, 25)
                                                                            .Extranumerico5 = GetDecimalValue(SplitArray, 26)
                                                                            .Extranumerico6 = GetDecimalValue(SplitArray, 27)
                                                                            .Extranumerico7 = GetDecimalValue(SplitArray, 28)
                                                                            .Extranumerico8 = GetDecimalValue(SplitArray, 29)
                                                                            .Extranumerico9 = GetDecimalValue(SplitArray, 30)
                                                                            .Extranumerico10 = GetDecimalValue(SplitArray, 31)

                                                                            ' The document is attached to a payment only when
                                                                            ' the next H line or the end of the stream is
                                                                            ' reached.
                                                                            docs.Add(doc)

                                                                        End If
                                                                    End With
                                                            End Select
                                                        End With

                                                    End If

                                                    ' Checked after every line, so the last payment
                                                    ' receives its D lines when the stream ends. A last
                                                    ' H with no D lines is left without documents and
                                                    ' raises no error here.
                                                    If oStreamReader.EndOfStream AndAlso iNumPagos >= 1 AndAlso docs.Count >= 1 Then
                                                        pagos(iNumPagos - 1).Documentos = docs
                                                        docs = New List(Of CLS_InterphaseDoctoRelacionado)
                                                    End If


                                                End While

                                                oStreamReader.Close()
                                                oStreamReader.Dispose()

                                                'copiar el archivo a la carpeta especificada
                                                strFullDirectoryPath = String.Format("{0}{1}\{2}", PROCNASA.Funciones.mod_path_(MOD_General.gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), "PAG")

                                                If Not System.IO.Directory.Exists(strFullDirectoryPath) Then
                                                    System.IO.Directory.CreateDirectory(strFullDirectoryPath)
                                                End If

                                                Dim NewPathPAG As String = System.IO.Path.Combine(strFullDirectoryPath, oFileInfo.Name)

                                                ' An older archived file with the same name is
                                                ' replaced, because File.Move cannot overwrite.
                                                If System.IO.File.Exists(NewPathPAG) Then System.IO.File.Delete(NewPathPAG)

                                                ' Moved before InsertPago, so an insert failure
                                                ' happens after the file has already been archived.
                                                System.IO.File.Move(strFullFileName, NewPathPAG)

                                                ' Every payment of the file is passed in one call.
                                                ' Nothing is inserted for a file whose parsing
                                                ' failed.
                                                InsertPago(pagos)

                                            End If

                                        End If

                                    Catch ex As Exception

                                        If oStreamReader IsNot Nothing Then
                                            oStreamReader.Close()
                                            oStreamReader.Dispose()
                                        End If

                                        Dim strFriendlyMessage As String = "ErrorImportacion:" & oFileInfo.Name & ":" & ex.Message
                                        ex = New CoreException(ex.Message, strFriendlyMessage)

                                        ' strFullDirectoryPath is empty until some .pag file in
                                        ' this run reaches the archive step, and after that it
                                        ' holds that PAG folder. It is passed with the file name
                                        ' to the helper that moves the file to its error location.
                                        CoreException.CoreException_MoverArchivosImportacion_AErrorPago(oFileInfo.Name, strFullDirectoryPath)

                                        CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & oFileInfo.Name, "")

                                        MOD_Interfase.SetNewMensaje(strFriendlyMessage)

                                    End Try

                                Next

                            End If

                        End If

                    End If

                End If 'if gSystemConfig IsNot Nothing


            Catch ex As Exception

                ' Run-level failures carry no file name. The same text is both mailed and posted.
                Dim strRunMessage As String = "ErrorImportacion:" & ex.Message
                CoreException.CoreException_EnviarCorreoError(strRunMessage, "")
                MOD_Interfase.SetNewMensaje(strRunMessage)

            End Try


        End Sub

        ''' <summary>
        ''' Fixed-width read: Mid takes Length characters starting at the 1-based Position, and the
        ''' result is trimmed, e.g. "ABCDE" at 2 with length 3 gives "BCD". A range running past the
        ''' end just returns fewer characters.
        ''' </summary>
        Public Function GetStringValue(ByVal dataString As String, ByVal Position As Integer, ByVal Length As Integer) As String

            Try

                If (dataString IsNot Nothing AndAlso dataString.Length > 0) Then

                    ' A Position equal to or beyond the text length throws. Position 0 passes this
                    ' test, but Mid rejects it, and that error is wrapped the same way.
                    If (dataString.Length > Position) Then

                        Return Mid(dataString, Position, Length).ToString().Trim()

                    Else

                        Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios.")

                    End If

                Else

                    Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")

                End If

            Catch ex As Exception

                ' Every failure is written to the console and rethrown as a plain Exception with a
                ' method prefix. The original exception is not attached, so its type and stack
                ' trace are lost.
                Dim strMensajeError As String = String.Format("CLS_VelrazoDAO.GetStringValue: {0}", ex.Message)
                Console.WriteLine(strMensajeError)
                Throw New Exception(strMensajeError)

            End Try

        End Function

        ''' <summary>
        ''' Reads one field of a split line by its 0-based index, trimmed, e.g. index 1 of "A| B |C"
        ''' gives "B" and index 3 throws.
        ''' </summary>
        Public Function GetStringValue(ByVal DataArray() As String, ByVal Position As Integer) As String

            Try

                If (DataArray IsNot Nothing AndAlso DataArray.Length > 0) Then

                    If (DataArray.Length > Position) Then

                        ' Trimming removes padding around pipes, so "  x " is returned as "x".
                        Return DataArray(Position).ToString.Trim()

                    Else

                        Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")

                    End If

                Else

                    Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")

                End If

            Catch ex As Exception

                ' Callers in ImportDocuments do not catch this, so it fails the file being read.
                Dim strMensajeError As String = String.Format("CLS_GenericSQLInterfaseDAO.GetStringValue: {0}", ex.Message)
                Console.WriteLine(strMensajeError)
                Throw New Exception(strMensajeError)

            End Try

        End Function

        ''' <summary>
        ''' Thousands commas are removed before parsing. Too short an array throws, and so does
        ''' non-empty text that is not a number.
        ''' </summary>
        Public Function GetDecimalValue(ByVal DataArray() As String, ByVal Position As Integer) As Decimal

            Try

                If (DataArray IsNot Nothing AndAlso DataArray.Length > 0) Then

                    If (DataArray.Length > Position) Then
                        ' The field is read untrimmed. Padding is allowed by the parse check and
                        ' then removed before Val.
                        Dim str As String = DataArray(Position)

                        If Not String.IsNullOrEmpty(str) Then
                            ' Removes every comma, not only thousands separators, so "1,5" becomes
                            ' "15" rather than 1.5.
                            str = str.Replace(",", "")
                        End If

                        Dim decParsed As Decimal
                        ' Float style accepts a sign, surrounding spaces, a decimal point and an
                        ' exponent, so "-3.5" and "1e2" pass. Whitespace-only text passes too. The
                        ' parsed value is not used; the result comes from Val.
                        If String.IsNullOrWhiteSpace(str) OrElse Decimal.TryParse(str, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, decParsed) Then

                            ' Val reads the number with a period as decimal mark. Only empty text
                            ' or a well-formed number gets here. E.g. "1,234.50" becomes 1234.5
                            ' after the comma strip, and "" becomes 0.
                            Return CDec(Val(str.ToString.Trim))

                        Else

                            ' The message gives the 0-based field position, which is what appears
                            ' in the posted import error.
                            Throw New Exception(String.Format("El valor especificado en la posición [{0}] no es numérica.", Position))

                        End If

                    Else

                        Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")

                    End If

                Else

                    Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")

                End If

            Catch ex As Exception

                ' This wrapping includes the not-numeric error, so an invalid amount fails the
                ' whole file in ImportDocuments.
                Dim strMensajeError As String = String.Format("CLS_GenericSQLInterfaseDAO.GetDecimalValue: {0}", ex.Message)
                Console.WriteLine(strMensajeError)
                Throw New Exception(strMensajeError)

            End Try

        End Function


        ''' <summary>
        ''' FormD splits accented letters into a base letter and a combining mark, and the regex
        ''' then removes every character outside ASCII letters, digits, space and | _ ; . @ % -.
        ''' E.g. "Peña, S.A." gives "Pena S.A.". A Nothing argument throws on Normalize.
        ''' </summary>
        Public Function Eliminar_Acentos(ByVal Str As String) As String

            'Reemplazar los acentos

            Dim newString As String = Str.Normalize(NormalizationForm.FormD)

            ' The hyphen at the end of the class is literal, so "-" is kept. Characters with no
            ' ASCII base, such as "ß", are removed entirely.
            newString = New Regex("[^a-zA-Z0-9 |_;.@% -]").Replace(newString, "")

            Return newString

        End Function

        ''' <summary>
        ''' Returns the RFC of the company record. It is called for each COMPROBANTE line outside
        ''' multi-company mode and for every payment header.
        ''' </summary>
        Private Function GetCompanyEmisorRfc() As String

            Dim strRet As String = String.Empty

            Try

                ' A new business object is built on each call, using the system connection string
                ' rather than this DAO's own connection.
                Dim oCLS_CompaniaBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {
                    .ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
                }

                Dim cp As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = oCLS_CompaniaBAL.GetCompaniaInfo
                ' No company record leaves the RFC empty.
                If cp IsNot Nothing Then
                    strRet = cp.Rfc
                End If

            Catch ex As Exception
                ' Any failure also gives an empty RFC instead of an error, so the invoice or
                ' payment continues with a blank issuer.
                strRet = String.Empty
            End Try

            Return strRet

        End Function

    End Class

End Namespace
