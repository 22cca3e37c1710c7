' Imports plain-text invoice files from the configured input directory, building one
' CLS_InterfaseGenericOperationInfo per file from "key=value" lines plus pipe-delimited blocks,
' and passes it to the inherited Insert. After a successful insert the file is moved into a
' monthly "A" subfolder next to the input directory. When a file fails, the stream is closed, the
' file is handed to the error mover, an error mail is sent, a message is recorded, and the loop
' goes on to the next file. Configuration errors and failures outside the per-file handler are
' rethrown with a prefix. SplitDataIntoStrings splits a whole stream on "|".
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer.Interfaces
''' <summary>
''' Parsing uses the inherited helpers GetStringValue and GetDecimalValue to read array elements by
''' index, and the inherited Insert and SetNewMensaje to store results and report errors.
''' </summary>
Public Class CLS_ZenroZoDAO
    Inherits CLS_GenericSQLInterfaseDAO

    ''' <summary>
    ''' Leaves the connection setup entirely to the base class default constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Hands the given connection string to the base class unchanged.
    ''' </summary>
    Public Sub New(ByVal SQLConnString As String)
        MyBase.New(SQLConnString)
    End Sub

    ''' <summary>
    ''' Needs gSystemConfig set with a non-empty InputDirectory; otherwise the thrown exception
    ''' reaches the outer catch and is rethrown with the method prefix. Returns quietly when no
    ''' matching files exist.
    ''' </summary>
    Public Sub ImportDocuments()
        Try
            If gSystemConfig Is Nothing Then Throw New Exception("Debe completar la configuración de la interface.")
            If String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then Throw New Exception("Debe indicar el directorio de entrada de la interface.")

            ' Declared outside the file loop, so the per-file catch gets the path built for the
            ' last file that succeeded, or "" if none has, when the current file fails before its
            ' own path is computed.
            Dim lDestinationPath As String = ""

            ''' Inicia el proceso de importacion
            Dim lstFiles() As String = IO.Directory.GetFiles(gSystemConfig.InputDirectory, "*.txt")
            ' Directory.GetFiles returns an empty array, not Nothing, when nothing matches, so the
            ' length test is the case that actually ends the method here.
            If lstFiles Is Nothing OrElse lstFiles.Length <= 0 Then Exit Sub
            For Each mFile As String In lstFiles
                Dim ofile As New System.IO.FileInfo(mFile)
                Dim lstream As System.IO.StreamReader = Nothing
                Dim ltipodoc As String = ""
                Dim lRow As Double = 1
                Try
                    ' A three-letter pattern like "*.txt" can also match longer extensions such as
                    ' ".txtx", so this case-insensitive comparison keeps only files whose
                    ' extension is exactly ".txt".
                    If String.Compare(ofile.Extension, ".txt", True) <> 0 Then Continue For

                    Dim lFullFileName As String = ofile.FullName
                    ' If the file vanished between listing and opening, the Else branch throws,
                    ' and the per-file catch handles it like any other failure.
                    If IO.File.Exists(lFullFileName) Then
                        lstream = New StreamReader(lFullFileName, Text.Encoding.UTF8)

                        If lstream Is Nothing Then Continue For
                        'Leemos el archivo
                        Dim row As String = ""
                        Dim STR() As String
                        Dim STR2() As String
                        Dim STRBACKUP As String = ""
                        Dim i As Integer = 0

                        ' All keys in one file go into this single object, so a key that appears
                        ' twice keeps its last value.
                        Dim lOperation As New CLS_InterfaseGenericOperationInfo
                        Do While Not lstream.EndOfStream
                            row = lstream.ReadLine()

                            If row Is Nothing Then Continue Do
                            ' Only index 1 is used after splitting on "=", so any text after a
                            ' second "=" is dropped: "re:nombre=A=B" stores "A".
                            STR = row.Split("=")

                            ' Keys that have no matching Case, and listed Cases with empty bodies,
                            ' are read and ignored.
                            Select Case GetStringValue(STR, 0)
                                Case "tipoDocumento"
                                    ' Gives "F" when the value starts with "Factura" and "CR"
                                    ' otherwise. A later com:tipoDeComprobante line overwrites
                                    ' this result.
                                    lOperation.TipoComprobante.Descripcion = IIf(Mid(GetStringValue(STR, 1), 1, 7) = "Factura", "F", "CR")
                                Case "cantidadConLetra"
                                    lOperation.Observaciones10 = GetStringValue(STR, 1)
                                Case "tipoUsuario"
                                    lOperation.Observaciones9 = GetStringValue(STR, 1)
                                Case "membresia"
                                    lOperation.Observaciones8 = GetStringValue(STR, 1)
                                Case "aplicarFactura"
                                    lOperation.Observaciones7 = GetStringValue(STR, 1)
                                Case "suOrden"
                                    lOperation.Observaciones6 = GetStringValue(STR, 1)
                                Case "leyendaPago"
                                Case "RFC"
                                    ' RFC, clubRFC and em:rfc all write RfcEmisor, so whichever
                                    ' comes last in the file wins. The Sucursal lookup below reads
                                    ' RfcEmisor at that moment, so the issuer RFC must appear
                                    ' before the Sucursal line.
                                    lOperation.RfcEmisor = GetStringValue(STR, 1)
                                Case "clubRazon"
                                Case "clubNombre"
                                Case "clubDireccion1"
                                Case "clubDireccion2"
                                Case "clubTelefonos"
                                Case "clubRFC"
                                    lOperation.RfcEmisor = GetStringValue(STR, 1)
                                Case "clubAviso1"
                                Case "clubAviso2"
                                Case "clubAviso3"
                                Case "clubAviso4"
                                Case "clubAviso5"
                                Case "tipoFactura"
                                    ltipodoc = GetStringValue(STR, 1)
                                Case "subTotal"
                                Case "iva"
                                Case "importeTotal"

                                Case "com:folio"
                                    lOperation.FolioNumber = GetStringValue(STR, 1)
                                    ' Joins the serie read so far with the folio, so com:serie
                                    ' must come before com:folio. With serie "A" and folio "123"
                                    ' the control number is "A123".
                                    lOperation.NumeroControl = lOperation.FolioSerie.Trim() & lOperation.FolioNumber.Trim
                                Case "com:serie"
                                    ' A blank serie is stored as "SinSerie", which turns folio
                                    ' "123" into control number "SinSerie123".
                                    If GetStringValue(STR, 1).Trim = "" Then
                                        lOperation.FolioSerie = "SinSerie"
                                    Else
                                        lOperation.FolioSerie = GetStringValue(STR, 1).Trim
                                    End If
                                Case "com:fecha"
                                    lOperation.Observaciones5 = GetStringValue(STR, 1)
                                Case "com:total"
                                Case "com:subTotal"
                                Case "com:descuento"
                                Case "com:motivoDescuento"
                                Case "com:formaDePago"
                                    lOperation.FormaPago = GetStringValue(STR, 1)
                                Case "com:condicionesDePago"
                                    lOperation.CondicionesPago = GetStringValue(STR, 1)
                                Case "com:tipoDeComprobante"
                                    ' Only the exact value "ingreso" maps to "F"; any other value
                                    ' maps to "CR".
                                    lOperation.TipoComprobante.Descripcion = IIf(GetStringValue(STR, 1) = "ingreso", "F", "CR")
                                Case "com:noAprobacion"
                                Case "com:anoAprobacion"
                                Case "com:noCertificado"
                                Case "com:metodoDePago"
                                    lOperation.MetodoPago = GetStringValue(STR, 1)
                                Case "com:NumCtaPago"
                                    lOperation.NumCtaPago = GetStringValue(STR, 1)
                                Case "com:version"
                                Case "com:LugarExpedicion"
                                Case "com:TipoCambio"
                                    lOperation.Paridad = GetStringValue(STR, 1)
                                Case "com:Moneda"
                                    ' Only "MXP" becomes "MXN"; any other value, for example
                                    ' "EUR", is stored as "USD".
                                    lOperation.Moneda = IIf(GetStringValue(STR, 1) = "MXP", "MXN", "USD")
                                Case "com:FolioFiscalOrig"
                                Case "com:SerieFiscalOrig"
                                Case "com:FechaFolioFiscalOrig"
                                Case "com:MontoFolioFiscalOrig"
                                Case "Sucursal"
                                    'Buscando la sucursal
                                    Dim DatabaseString() As String
                                    Dim HIJOSTR() As String
                                    Dim ii As Integer
                                    ' Scans every project configuration whose trimmed RfcCompany
                                    ' equals the current RfcEmisor. Its SucursalDatabase is split
                                    ' on "|" into "id,name" pairs, and each pair whose name
                                    ' matches the value case-insensitively sets Sucursal.Id, so a
                                    ' later match overwrites an earlier one. Example:
                                    ' "5,Centro|7,Norte" with value "norte" gives Id "7". With no
                                    ' match, Id is left as it was. An entry without a comma makes
                                    ' HIJOSTR(1) throw, which fails the whole file.
                                    For Each oSucConfig As CLS_ConfiguracionInfo In CLS_ConfiguracionBAL.GetProjectConfigurationList
                                        If lOperation.RfcEmisor = oSucConfig.RfcCompany.Trim Then
                                            DatabaseString = (oSucConfig.SucursalDatabase.Split("|"))
                                            For ii = 0 To DatabaseString.Count - 1
                                                HIJOSTR = (DatabaseString(ii)).Split(",")
                                                If UCase(HIJOSTR(1)) = UCase(GetStringValue(STR, 1)) Then
                                                    lOperation.Sucursal.Id = HIJOSTR(0)
                                                End If
                                            Next
                                        End If

                                    Next

                                Case "AnioDoc"
                                Case "MesDoc"
                                Case "Mail"
                                    ' Receptor.Email holds the mail address taken from the file.
                                    lOperation.Receptor.Email = GetStringValue(STR, 1)
                                Case "Printer"
                                Case "em:rfc"
                                    lOperation.RfcEmisor = GetStringValue(STR, 1)
                                Case "em:nombre"
                                Case "em:calle"
                                Case "em:noExterior"
                                Case "em:noInterior"
                                Case "em:colonia"
                                Case "em:localidad"
                                Case "em:municipio"
                                Case "em:estado"
                                Case "em:pais"
                                Case "em:codigoPostal"
                                Case "em:telefono"
                                Case "em:www"
                                Case "ex:calle"
                                    ' The "ex:" keys fill the branch address on Sucursal,
                                    ' separately from the branch Id lookup.
                                    lOperation.Sucursal.Calle = GetStringValue(STR, 1)
                                Case "ex:noExterior"
                                    lOperation.Sucursal.NoExterior = GetStringValue(STR, 1)
                                Case "ex:noInterior"
                                    lOperation.Sucursal.NoInterior = GetStringValue(STR, 1)
                                Case "ex:colonia"
                                    lOperation.Sucursal.Colonia = GetStringValue(STR, 1)
                                Case "ex:referencia"
                                Case "ex:municipio"
                                    lOperation.Sucursal.Municipio = GetStringValue(STR, 1)
                                Case "ex:estado"
                                    lOperation.Sucursal.Estado = GetStringValue(STR, 1)
                                Case "ex:pais"
                                    lOperation.Sucursal.Pais = GetStringValue(STR, 1)
                                Case "ex:codigoPostal"
                                    lOperation.Sucursal.CodigoPostal = GetStringValue(STR, 1)
                                Case "re:rfc"
                                    lOperation.Receptor.Rfc = GetStringValue(STR, 1)
                                Case "re:nombre"
                                    ' A single name value fills both the trade name and the legal
                                    ' name of the receiver.
                                    lOperation.Receptor.NombreComercial = GetStringValue(STR, 1)
                                    lOperation.Receptor.RazonSocial = GetStringValue(STR, 1)
                                Case "re:calle"
                                    lOperation.Receptor.DomicilioFical.Calle = GetStringValue(STR, 1)
                                Case "re:noExterior"
                                    lOperation.Receptor.DomicilioFical.noExterior = GetStringValue(STR, 1)
                                Case "re:noInterior"
                                    lOperation.Receptor.DomicilioFical.noInterior = GetStringValue(STR, 1)
                                Case "re:colonia"
                                    lOperation.Receptor.DomicilioFical.Colonia = GetStringValue(STR, 1)
                                Case "re:localidad"
                                    lOperation.Receptor.DomicilioFical.Localidad = GetStringValue(STR, 1)
                                Case "re:referencia"
                                    lOperation.Receptor.DomicilioFical.Referencia = GetStringValue(STR, 1)
                                Case "re:municipio"
                                    lOperation.Receptor.DomicilioFical.Municipio = GetStringValue(STR, 1)
                                Case "re:estado"
                                    lOperation.Receptor.DomicilioFical.Estado = GetStringValue(STR, 1)
                                Case "re:pais"
                                    lOperation.Receptor.DomicilioFical.Pais = GetStringValue(STR, 1)
                                Case "re:codigoPostal"
                                    lOperation.Receptor.DomicilioFical.CodigoPostal = GetStringValue(STR, 1)
                                Case "re:telefono"
                                Case "ent:nombre"
                                    ' The "ent:" keys fill the delivery party, using the same
                                    ' address structure as the receiver.
                                    lOperation.EntregarA.NombreComercial = GetStringValue(STR, 1)
                                Case "ent:calle"
                                    lOperation.EntregarA.DomicilioFical.Calle = GetStringValue(STR, 1)
                                Case "ent:noExterior"
                                    lOperation.EntregarA.DomicilioFical.noExterior = GetStringValue(STR, 1)
                                Case "ent:colonia"
                                    lOperation.EntregarA.DomicilioFical.Colonia = GetStringValue(STR, 1)
                                Case "ent:localidad"
                                    lOperation.EntregarA.DomicilioFical.Localidad = GetStringValue(STR, 1)
                                Case "ent:municipio"
                                    lOperation.EntregarA.DomicilioFical.Municipio = GetStringValue(STR, 1)
                                Case "ent:estado"
                                    lOperation.EntregarA.DomicilioFical.Estado = GetStringValue(STR, 1)
                                Case "ent:pais"
                                    lOperation.EntregarA.DomicilioFical.Pais = GetStringValue(STR, 1)
                                Case "ent:codigoPostal"
                                    lOperation.EntregarA.DomicilioFical.CodigoPostal = GetStringValue(STR, 1)
                                Case "ent:telefono"
                                Case "imp:totalDeImpuestosTrasladados"
                                    ' Tax totals are copied as read, with no check against the
                                    ' detail lines.
                                    lOperation.TotalIva = GetStringValue(STR, 1)
                                Case "imp:totalDeImpuestosRetenidos"
                                    lOperation.IvaRetenido = GetStringValue(STR, 1)
                                Case "des:porcentajeDeDescuentoFinanciero"
                                Case "des:descuentoFinanciero"
                                Case "des:porcentajeDeDescuentoTotal"
                                Case "des:importeDescuentoTotal"
                                    ' The total discount amount is kept in the generic
                                    ' ExtraNumerico1 field.
                                    lOperation.ExtraNumerico1 = GetStringValue(STR, 1)
                                Case "tot:subtotalSinDescuentos"
                                Case "tot:subtotalConDescuentosSinIva"
                                Case "tot:totalMx"
                                    ' The total comes from the file, while Subtotal is computed
                                    ' from the detail lines below, so the two are not checked
                                    ' against each other.
                                    lOperation.TotalImporte = GetStringValue(STR, 1)
                                Case "tot:cantidadConLetra"
                                Case "#IniImpuestosTraslados"
                                    ' Block lines are read straight from the stream and skip the
                                    ' outer Select, and are split on "|" rather than "=".
                                    STRBACKUP = lstream.ReadLine()
                                    STR2 = STRBACKUP.Split("|")
                                    ' TasaIva is overwritten on each block line, so the rate from
                                    ' the last line before the end marker is kept. If the end
                                    ' marker is missing, ReadLine returns Nothing at end of stream
                                    ' and Split throws, which fails the file.
                                    Do While GetStringValue(STR2, 0) <> "#FinImpuestosTraslados"
                                        lOperation.TasaIva = GetStringValue(STR2, 1)
                                        STRBACKUP = lstream.ReadLine()
                                        STR2 = STRBACKUP.Split("|")
                                    Loop
                                Case "#InicioDetalle"
                                    ' Detail lines put the marker slot at index 0, then
                                    ' description, quantity, units, an observation and the unit
                                    ' value at indexes 1 to 5.
                                    Dim Subtotal As Double = 0
                                    STRBACKUP = lstream.ReadLine()
                                    STR2 = STRBACKUP.Split("|")
                                    Do Until GetStringValue(STR2, 0) = "#FinDetalle"
                                        Dim row1 As New CLS_OperacionDetalleInfo

                                        row1.Descripcion = GetStringValue(STR2, 1)
                                        row1.Cantidad = GetDecimalValue(STR2, 2)
                                        row1.Unidades = GetStringValue(STR2, 3)
                                        row1.ValorUnitario = GetDecimalValue(STR2, 5)
                                        ' Importe is computed here rather than read from the file:
                                        ' quantity 2 and unit value 10.5 give 21, and that is what
                                        ' Subtotal accumulates.
                                        row1.Importe = row1.Cantidad * row1.ValorUnitario
                                        row1.Observaciones10 = GetStringValue(STR2, 4)
                                        Subtotal += row1.Importe
                                        ' If "#FinDetalle" is missing, the same end-of-stream
                                        ' failure as in the tax block applies.
                                        lOperation.Detalle.Add(row1)
                                        STRBACKUP = lstream.ReadLine()
                                        STR2 = STRBACKUP.Split("|")
                                    Loop

                                    ' Subtotal is assigned after the block ends, so a second
                                    ' detail block replaces the first block's sum while its rows
                                    ' still append to Detail.
                                    lOperation.Subtotal = Subtotal
                            End Select
                        Loop

                        ' Insert runs once per file, after all lines are consumed. A file with no
                        ' recognized keys still inserts an operation with default values.
                        Call Insert(lOperation)
                        lOperation = New CLS_InterfaseGenericOperationInfo
                        ' The stream is closed before the move because an open read handle would
                        ' block File.Move on the same file.
                        lstream.Close()
                        lstream.Dispose()

                        ' The folder is built from the input directory passed through mod_path_,
                        ' then "_" plus the current year and month, then a fixed "A" subfolder.
                        lDestinationPath = String.Format("{0}{1}\{2}", LORVAVEX.PROCNASA.Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), "A")
                        If Not IO.Directory.Exists(lDestinationPath) Then IO.Directory.CreateDirectory(lDestinationPath)

                        Dim lDestinationFileName As String = Path.Combine(lDestinationPath, ofile.Name)
                        ' File.Move fails if the target exists, so an earlier copy with the same
                        ' name is deleted first and the new file replaces it.
                        If IO.File.Exists(lDestinationFileName) Then IO.File.Delete(lDestinationFileName)
                        IO.File.Move(lFullFileName, lDestinationFileName)
                    Else
                        Throw New Exception("No encontré la tabla de detalle.")
                    End If

                Catch ex As Exception

                    ' The stream is released here so the error handler can move the file.
                    If Not lstream Is Nothing Then
                        lstream.Close()
                        lstream.Dispose()
                    End If

                    Dim lstError As String = "ErrorImportacion:" & ofile.Name & ":" & ex.Message
                    ex = New CoreException(ex.Message, lstError)
                    ' Gets lDestinationPath as it stands, which may be the previous file's archive
                    ' path or "".
                    CoreException.CoreException_MoverArchivosImportacion_AError(ofile.Name, lDestinationPath)
                    CoreException.CoreException_EnviarCorreoError(String.Concat("ErrorImportacion:", ofile.Name), "")
                    ' SetNewMensaje is the last step for a failed file; the error is not rethrown,
                    ' so the For Each continues.
                    SetNewMensaje(lstError)
                End Try
            Next

        Catch ex As Exception
            ' Only failures outside the per-file handler arrive here, such as the configuration
            ' checks or an unreadable input directory.
            Dim lstError As String = String.Format("CLS_FilesGenericDAO.ImportDocuments: {0}", ex.Message)
            Console.WriteLine(lstError)
            Throw New Exception(lstError)
        End Try
    End Sub
    ''' <summary>
    ''' Reads everything left in the stream and splits it on "|". It returns Nothing only when the
    ''' reader is Nothing; an empty stream gives a one-element array holding "".
    ''' </summary>
    Private Function SplitDataIntoStrings(ByVal mFile As StreamReader) As String()
        Dim lstFileData As String = Nothing
        Dim lverticalarr() As String = Nothing

        If Not mFile Is Nothing Then
            lstFileData = mFile.ReadToEnd()
            If Not lstFileData Is Nothing Then lverticalarr = lstFileData.Split("|")
        End If

        Return lverticalarr
    End Function
End Class
End Namespace
