' Reads every .txt file in the configured input directory and turns each file into one
' CLS_InterfaseGenericOperationInfo record. Each file is read line by line as key=value pairs. The
' #IniImpuestosTraslados and #InicioDetalle blocks are read inline as pipe-separated rows until
' their closing marker. After the whole file is parsed, the record goes to the inherited Insert
' and the file is moved into a monthly "A" subfolder. If a file fails, its reader is closed, error
' helpers move the file and send mail, and the message is recorded; the loop then goes on to the
' next file. Some keys depend on earlier ones: com:folio reads FolioSerie, and Sucursal reads
' RfcEmisor.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.LogicLayer.Interfaces
Imports LORVAVEX.PROCNASA

Namespace DataLayer.Interfaces
    ''' <summary>
    ''' Implementación de DataAccessObject desde archivos planos para Zenrozo
    ''' </summary>
Public Class CLS_ZenroZoDAO
    Inherits CLS_GenericSQLInterfaseDAO

#Region " Constructotrs "

    ''' <summary>
    ''' Builds the DAO with the base class's parameterless setup.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Hands the connection string to the base class unchanged.
    ''' </summary>
    Public Sub New(ByVal SQLConnString As String)
        MyBase.New(SQLConnString)
    End Sub

#End Region

#Region " Importar "
    ''' <summary>
    ''' Import documents from file
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ImportDocuments()
        ' The outer Try catches the configuration errors thrown below and anything that escapes
        ' the per-file handler, and rethrows it with a method-prefixed message.
        Try
            If gSystemConfig IsNot Nothing Then
                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then

                    Dim strDestPath As String = ""
                    ' On Windows, a search pattern with a three-character extension also matches
                    ' longer extensions that start with those characters. The exact extension
                    ' check further down filters those out.
                    Dim FileList() As String = IO.Directory.GetFiles(gSystemConfig.InputDirectory, "*.txt")
                    If FileList IsNot Nothing AndAlso FileList.Length > 0 Then
                        For Each FileName As String In FileList
                            ' FileInfo supplies the extension for the filter, the full path to
                            ' open and move, and the bare name used for the destination and in
                            ' error messages.
                            Dim finfo As New IO.FileInfo(FileName)
                            ' Declared outside the inner Try so the Catch can close a reader that
                            ' was opened before the failure.
                            Dim imReader As IO.StreamReader = Nothing
                            Try
                                If String.Compare(finfo.Extension, ".txt", True) = 0 Then
                                    Dim strSourceFilePath As String = finfo.FullName
                                    If IO.File.Exists(strSourceFilePath) Then
                                        imReader = New IO.StreamReader(strSourceFilePath, System.Text.Encoding.UTF8)
                                        If imReader IsNot Nothing Then
                                            Dim arObjects As String()
                                            Dim line As String = ""
                                            Dim datosLinea As String()
                                            ' One record per file. Every recognized line writes
                                            ' into it, so a key that appears twice keeps its last
                                            ' value.
                                            Dim interfaseDatos As New CLS_InterfaseGenericOperationInfo
                                            While Not imReader.EndOfStream
                                                line = imReader.ReadLine
                                                If line IsNot Nothing Then
                                                    ' Splits on every "=", but only element 1 is used as
                                                    ' the value. A value that itself contains "=" is cut
                                                    ' at that point, so "Mail=a=b" yields "a".
                                                    arObjects = line.Split("=")
                                                    ' Keys listed with empty bodies are consumed and
                                                    ' ignored on purpose, the same as unknown keys
                                                    ' falling into Case Else.
                                                    Select Case GetStringValue(arObjects, 0)
                                                        'Encabezado-------------------------------------------------------------------
                                                        Case "tipoDocumento"
                                                            ' Only the first seven characters are compared.
                                                            ' "Factura Electronica" gives "F", while any other
                                                            ' text, such as "Nota de credito", gives "CR". A
                                                            ' later com:tipoDeComprobante line overwrites this
                                                            ' value.
                                                            interfaseDatos.TipoComprobante.Descripcion = CStr(IIf(Mid(GetStringValue(arObjects, 1), 1, 7) = "Factura", "F", "CR"))
                                                        Case "cantidadConLetra"
                                                            ' The header keys cantidadConLetra, tipoUsuario,
                                                            ' membresia, aplicarFactura and suOrden are stored
                                                            ' as raw text in Observaciones10 down to
                                                            ' Observaciones6.
                                                            interfaseDatos.Observaciones10 = GetStringValue(arObjects, 1)
                                                        Case "tipoUsuario"
                                                            interfaseDatos.Observaciones9 = GetStringValue(arObjects, 1)
                                                        Case "membresia"
                                                            interfaseDatos.Observaciones8 = GetStringValue(arObjects, 1)
                                                        Case "aplicarFactura"
                                                            interfaseDatos.Observaciones7 = GetStringValue(arObjects, 1)
                                                        Case "suOrden"
                                                            interfaseDatos.Observaciones6 = GetStringValue(arObjects, 1)
                                                        Case "leyendaPago"
                                                        Case "RFC"
                                                            ' RFC, clubRFC and em:rfc all write RfcEmisor, so
                                                            ' whichever appears last in the file wins. That
                                                            ' value is what the Sucursal lookup compares
                                                            ' against.
                                                            interfaseDatos.RfcEmisor = GetStringValue(arObjects, 1)
                                                        Case "clubRazon", "clubNombre"
                                                        Case "clubDireccion1", "clubDireccion2"
                                                        Case "clubTelefonos"
                                                        Case "clubRFC"
                                                            interfaseDatos.RfcEmisor = GetStringValue(arObjects, 1)
                                                        Case "clubAviso1", "clubAviso2", "clubAviso3", "clubAviso4", "clubAviso5"
                                                        Case "tipoFactura"
                                                            ' The value is read but the result is discarded, so
                                                            ' tipoFactura has no effect on the record.
                                                            GetStringValue(arObjects, 1)
                                                        Case "subTotal"
                                                        Case "iva"
                                                        Case "importeTotal"

                                                            'ahora sigue la tabla de detalle y PROCESO APARTE
                                                            'Documento------------------------------------------------------------------------------
                                                        Case "com:folio"
                                                            ' NumeroControl is the serie followed by the folio,
                                                            ' as they stand at this moment. Serie "A" with folio
                                                            ' "123" gives "A123", and a blank serie gives
                                                            ' "SinSerie123". For this to work, com:serie must
                                                            ' come before com:folio in the file.
                                                            interfaseDatos.FolioNumber = GetStringValue(arObjects, 1)
                                                            interfaseDatos.NumeroControl = interfaseDatos.FolioSerie.Trim & interfaseDatos.FolioNumber.Trim
                                                        Case "com:serie"
                                                            ' A blank or whitespace-only serie is replaced by
                                                            ' "SinSerie", so NumeroControl always carries a
                                                            ' serie prefix when the serie line precedes the
                                                            ' folio.
                                                            If GetStringValue(arObjects, 1).Trim = "" Then
                                                                interfaseDatos.FolioSerie = "SinSerie"
                                                            Else
                                                                interfaseDatos.FolioSerie = GetStringValue(arObjects, 1).Trim
                                                            End If
                                                        Case "com:fecha"
                                                            ' The issue date is kept as the raw text from the
                                                            ' file, without parsing.
                                                            interfaseDatos.Observaciones5 = GetStringValue(arObjects, 1)
                                                        Case "com:total"
                                                        Case "com:subTotal"
                                                        Case "com:descuento"
                                                        Case "com:motivoDescuento"
                                                        Case "com:formaDePago"
                                                            interfaseDatos.FormaPago = GetStringValue(arObjects, 1)
                                                        Case "com:condicionesDePago"
                                                            interfaseDatos.CondicionesPago = GetStringValue(arObjects, 1)
                                                        Case "com:tipoDeComprobante"
                                                            ' Only the exact value "ingreso" maps to "F"; every
                                                            ' other value maps to "CR". This replaces any value
                                                            ' set earlier by tipoDocumento.
                                                            interfaseDatos.TipoComprobante.Descripcion = CStr(IIf(GetStringValue(arObjects, 1) = "ingreso", "F", "CR"))
                                                        Case "com:noAprobacion"
                                                        Case "com:anoAprobacion"
                                                        Case "com:noCertificado"
                                                        Case "com:metodoDePago"
                                                            interfaseDatos.MetodoPago = GetStringValue(arObjects, 1)
                                                        Case "com:NumCtaPago"
                                                            interfaseDatos.NumCtaPago = GetStringValue(arObjects, 1)
                                                        Case "com:version"
                                                        Case "com:LugarExpedicion"
                                                        Case "com:TipoCambio"
                                                            ' CDec parses with the current culture. A
                                                            ' non-numeric value throws, which sends the whole
                                                            ' file to the per-file error handling.
                                                            interfaseDatos.Paridad = CDec(GetStringValue(arObjects, 1))
                                                        Case "com:Moneda"
                                                            ' Only the exact text "MXP" yields "MXN". Every
                                                            ' other value, including an empty one, yields "USD".
                                                            interfaseDatos.Moneda = CStr(IIf(GetStringValue(arObjects, 1) = "MXP", "MXN", "USD"))
                                                        Case "com:FolioFiscalOrig"
                                                        Case "com:SerieFiscalOrig"
                                                        Case "com:FechaFolioFiscalOrig"
                                                        Case "com:MontoFolioFiscalOrig"
                                                            'Sucursal. ------------------------------------------------------------------------------
                                                        Case "Sucursal"
                                                            ' Each SucursalDatabase entry is "id,name" and
                                                            ' entries are separated by "|". For example,
                                                            ' "1,Centro|2,Norte" with Sucursal=norte sets
                                                            ' Sucursal.Id to 2.
                                                            Dim sucursales As String()
                                                            Dim sucursal As String()

                                                            ' Only configurations whose trimmed RfcCompany
                                                            ' equals RfcEmisor are searched, so an RFC line must
                                                            ' come before the Sucursal line. If nothing matches,
                                                            ' Sucursal.Id keeps its previous value. If several
                                                            ' entries match, the last one wins.
                                                            For Each systemConfig As CLS_ConfiguracionInfo In CLS_ConfiguracionBAL.GetProjectConfigurationList
                                                                If interfaseDatos.RfcEmisor = systemConfig.RfcCompany.Trim Then
                                                                    sucursales = systemConfig.SucursalDatabase.Split("|")
                                                                    For i As Integer = 0 To sucursales.Count - 1
                                                                        sucursal = sucursales(i).Split(",")
                                                                        ' The name comparison ignores case. An entry without
                                                                        ' a comma makes sucursal(1) throw, and the file then
                                                                        ' takes the error path.
                                                                        If UCase(sucursal(1)) = UCase(GetStringValue(arObjects, 1)) Then
                                                                            interfaseDatos.Sucursal.Id = CInt(sucursal(0))
                                                                        End If
                                                                    Next
                                                                End If
                                                            Next
                                                        Case "AnioDoc"
                                                        Case "MesDoc"
                                                        Case "Mail"
                                                            ' The recipient's e-mail address is taken as written
                                                            ' in the file.
                                                            interfaseDatos.Receptor.Email = GetStringValue(arObjects, 1)
                                                        Case "Printer"

                                                            'Emisor --------------------------------------------------------------------------
                                                        Case "em:rfc"
                                                            ' The issuer RFC from the emisor block overwrites
                                                            ' any value taken from the header RFC keys.
                                                            interfaseDatos.RfcEmisor = GetStringValue(arObjects, 1)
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

                                                            'DomicilioFiscal Emisor
                                                        Case "ex:calle"
                                                            ' The ex: keys fill the Sucursal address, not the
                                                            ' receptor's; ex:referencia is ignored.
                                                            interfaseDatos.Sucursal.Calle = GetStringValue(arObjects, 1)
                                                        Case "ex:noExterior"
                                                            interfaseDatos.Sucursal.NoExterior = GetStringValue(arObjects, 1)
                                                        Case "ex:noInterior"
                                                            interfaseDatos.Sucursal.NoInterior = GetStringValue(arObjects, 1)
                                                        Case "ex:colonia"
                                                            interfaseDatos.Sucursal.Colonia = GetStringValue(arObjects, 1)
                                                        Case "ex:referencia"
                                                        Case "ex:municipio"
                                                            interfaseDatos.Sucursal.Municipio = GetStringValue(arObjects, 1)
                                                        Case "ex:estado"
                                                            interfaseDatos.Sucursal.Estado = GetStringValue(arObjects, 1)
                                                        Case "ex:pais"
                                                            interfaseDatos.Sucursal.Pais = GetStringValue(arObjects, 1)
                                                        Case "ex:codigoPostal"
                                                            interfaseDatos.Sucursal.CodigoPostal = GetStringValue(arObjects, 1)

                                                            'Receptor---------------------------------------------------------------------------
                                                        Case "re:rfc"
                                                            ' The re: keys fill the receptor and its fiscal
                                                            ' address; re:telefono is ignored.
                                                            interfaseDatos.Receptor.Rfc = GetStringValue(arObjects, 1)
                                                        Case "re:nombre"
                                                            ' The same name is stored as both the trade name and
                                                            ' the legal name.
                                                            interfaseDatos.Receptor.NombreComercial = GetStringValue(arObjects, 1)
                                                            interfaseDatos.Receptor.RazonSocial = GetStringValue(arObjects, 1)
                                                        Case "re:calle"
                                                            interfaseDatos.Receptor.DomicilioFical.Calle = GetStringValue(arObjects, 1)
                                                        Case "re:noExterior"
                                                            interfaseDatos.Receptor.DomicilioFical.noExterior = GetStringValue(arObjects, 1)
                                                        Case "re:noInterior"
                                                            interfaseDatos.Receptor.DomicilioFical.noInterior = GetStringValue(arObjects, 1)
                                                        Case "re:colonia"
                                                            interfaseDatos.Receptor.DomicilioFical.Colonia = GetStringValue(arObjects, 1)
                                                        Case "re:localidad"
                                                            interfaseDatos.Receptor.DomicilioFical.Localidad = GetStringValue(arObjects, 1)
                                                        Case "re:referencia"
                                                            interfaseDatos.Receptor.DomicilioFical.Referencia = GetStringValue(arObjects, 1)
                                                        Case "re:municipio"
                                                            interfaseDatos.Receptor.DomicilioFical.Municipio = GetStringValue(arObjects, 1)
                                                        Case "re:estado"
                                                            interfaseDatos.Receptor.DomicilioFical.Estado = GetStringValue(arObjects, 1)
                                                        Case "re:pais"
                                                            interfaseDatos.Receptor.DomicilioFical.Pais = GetStringValue(arObjects, 1)
                                                        Case "re:codigoPostal"
                                                            interfaseDatos.Receptor.DomicilioFical.CodigoPostal = GetStringValue(arObjects, 1)
                                                        Case "re:telefono"
                                                        'EntregarA--------------------------------------------------------------------------
                                                        Case "ent:nombre"
                                                            ' The ent: keys fill the delivery party and its
                                                            ' address; ent:telefono is ignored.
                                                            interfaseDatos.EntregarA.NombreComercial = GetStringValue(arObjects, 1)
                                                        Case "ent:calle"
                                                            interfaseDatos.EntregarA.DomicilioFical.Calle = GetStringValue(arObjects, 1)
                                                        Case "ent:noExterior"
                                                            interfaseDatos.EntregarA.DomicilioFical.noExterior = GetStringValue(arObjects, 1)
                                                        Case "ent:colonia"
                                                            interfaseDatos.EntregarA.DomicilioFical.Colonia = GetStringValue(arObjects, 1)
                                                        Case "ent:localidad"
                                                            interfaseDatos.EntregarA.DomicilioFical.Localidad = GetStringValue(arObjects, 1)
                                                        Case "ent:municipio"
                                                            interfaseDatos.EntregarA.DomicilioFical.Municipio = GetStringValue(arObjects, 1)
                                                        Case "ent:estado"
                                                            interfaseDatos.EntregarA.DomicilioFical.Estado = GetStringValue(arObjects, 1)
                                                        Case "ent:pais"
                                                            interfaseDatos.EntregarA.DomicilioFical.Pais = GetStringValue(arObjects, 1)
                                                        Case "ent:codigoPostal"
                                                            interfaseDatos.EntregarA.DomicilioFical.CodigoPostal = GetStringValue(arObjects, 1)
                                                        Case "ent:telefono"
                                                        'Impuestos--------------------------------------------------------------------------
                                                        Case "imp:totalDeImpuestosTrasladados"
                                                            ' Transferred and withheld tax totals are parsed
                                                            ' with CDec and take the same error path on bad
                                                            ' numbers.
                                                            interfaseDatos.TotalIva = CDec(GetStringValue(arObjects, 1))
                                                        Case "imp:totalDeImpuestosRetenidos"
                                                            interfaseDatos.IvaRetenido = CDec(GetStringValue(arObjects, 1))
                                                        Case "des:porcentajeDeDescuentoFinanciero"
                                                        Case "des:descuentoFinanciero"
                                                        Case "des:porcentajeDeDescuentoTotal"
                                                        Case "des:importeDescuentoTotal"
                                                            ' Only the total discount amount is kept, in
                                                            ' ExtraNumerico1; the other des: keys are ignored.
                                                            interfaseDatos.ExtraNumerico1 = CDec(GetStringValue(arObjects, 1))
                                                            'TOTALES---------------------------------------------------------------------
                                                        Case "tot:subtotalSinDescuentos"
                                                        Case "tot:subtotalConDescuentosSinIva"
                                                        Case "tot:totalMx"
                                                            ' The total is taken straight from the file and is
                                                            ' not checked against the detail rows.
                                                            interfaseDatos.TotalImporte = CDec(GetStringValue(arObjects, 1))
                                                        Case "tot:cantidadConLetra"

                                                            'Detalle------------------------------------------
                                                        Case "#IniImpuestosTraslados"
                                                            ' Reads the following lines directly from the
                                                            ' reader, bypassing the outer loop, until a row
                                                            ' whose first field is the closing marker. Each
                                                            ' row's second field overwrites TasaIva, so the last
                                                            ' row wins. If the file ends before the marker,
                                                            ' ReadLine returns Nothing, the Split throws, and
                                                            ' the file goes to error handling.
                                                            datosLinea = imReader.ReadLine.Split("|")
                                                            While GetStringValue(datosLinea, 0) <> "#FinImpuestosTraslados"
                                                                interfaseDatos.TasaIva = CDec(GetStringValue(datosLinea, 1))
                                                                datosLinea = imReader.ReadLine.Split("|")
                                                            End While
                                                        Case "#InicioDetalle"
                                                            ' Accumulates the line amounts computed below. This
                                                            ' sum replaces the record's Subtotal after the block
                                                            ' ends.
                                                            Dim Subtotal As Double = 0.0
                                                            ' Detail rows are pipe-separated. Field 0 is only
                                                            ' checked for the end marker. Field 1 is the
                                                            ' description, 2 the quantity, 3 the units, 4 goes
                                                            ' to Observaciones10, and 5 is the unit value.
                                                            datosLinea = imReader.ReadLine.Split("|")
                                                            While GetStringValue(datosLinea, 0) <> "#FinDetalle"
                                                                Dim nuevoDetalle As New CLS_OperacionDetalleInfo
                                                                nuevoDetalle.Descripcion = GetStringValue(datosLinea, 1)
                                                                nuevoDetalle.Cantidad = GetDecimalValue(datosLinea, 2)
                                                                nuevoDetalle.Unidades = GetStringValue(datosLinea, 3)
                                                                nuevoDetalle.ValorUnitario = GetDecimalValue(datosLinea, 5)
                                                                ' The amount is recomputed rather than read from the
                                                                ' file. A row "x|Cuota|2|SRV|ref|150.00" gives
                                                                ' Importe 2 * 150.00 = 300.00.
                                                                nuevoDetalle.Importe = nuevoDetalle.Cantidad * nuevoDetalle.ValorUnitario
                                                                nuevoDetalle.Observaciones10 = GetStringValue(datosLinea, 4)
                                                                Subtotal += nuevoDetalle.Importe
                                                                interfaseDatos.Detalle.Add(nuevoDetalle)
                                                                datosLinea = imReader.ReadLine.Split("|")
                                                            End While
                                                            ' Subtotal becomes the sum of the detail amounts,
                                                            ' for example 300.00 + 50.00 = 350.00 for two rows.
                                                            interfaseDatos.Subtotal = Subtotal

                                                        Case Else
                                                            'No hacer nada
                                                    End Select

                                                End If

                                            End While

                                            ' Insert is called once per file, after every line has
                                            ' been read, even when no keys were recognized.
                                            Call Insert(interfaseDatos)

                                            interfaseDatos = New CLS_InterfaseGenericOperationInfo

                                            ' The reader is closed before the move, because an
                                            ' open handle on the source file would make File.Move
                                            ' fail.
                                            imReader.Close()
                                            imReader.Dispose()


                                            ' The destination is the result of mod_path_ on the
                                            ' input directory, followed by "_" plus the four-digit
                                            ' year and two-digit month, then the subfolder "A".
                                            ' The path is computed fresh for each successfully
                                            ' parsed file.
                                            strDestPath = String.Format("{0}{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), "A")
                                            If Not IO.Directory.Exists(strDestPath) Then
                                                IO.Directory.CreateDirectory(strDestPath)
                                            End If
                                            Dim destFilePath As String = IO.Path.Combine(strDestPath, finfo.Name)
                                            ' File.Move throws when the destination already
                                            ' exists, so any earlier copy with the same name is
                                            ' deleted first; the newest import replaces it.
                                            If IO.File.Exists(destFilePath) Then
                                                IO.File.Delete(destFilePath)
                                            End If
                                            'Mover el original al folder anterior------
                                            IO.File.Move(strSourceFilePath, destFilePath)
                                        End If
                                    Else
                                        ' Reached only when a listed file no longer exists when it
                                        ' is about to be opened. The exception goes to the
                                        ' per-file Catch.
                                        Throw New Exception("No encontré la tabla de detalle.")
                                    End If
                                End If
                            Catch ex As Exception
                                ' Closes the reader only if it was opened before the failure,
                                ' releasing the file so the error helper can move it.
                                If imReader IsNot Nothing Then
                                    imReader.Close()
                                    imReader.Dispose()
                                End If
                                ' The per-file failure is not rethrown, so one bad file does not
                                ' stop the others from being imported.
                                Dim sMessage As String = "ErrorImportacion:" & finfo.Name & ":" & ex.Message
                                ex = New CoreException(ex.Message, sMessage)
                                ' strDestPath is shared across iterations. If the failure happened
                                ' before the path was set for this file, the helper receives the
                                ' previous file's path, or an empty string for the first file.
                                CoreException.CoreException_MoverArchivosImportacion_AError(finfo.Name, strDestPath)
                                ' An error mail naming the file is sent after the file has been
                                ' handed to the move helper.
                                CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & finfo.Name, "")
                                ' Records the same "ErrorImportacion:name:message" text built
                                ' above, so callers can read what failed.
                                SetNewMensaje(sMessage)
                            End Try

                        Next
                    End If
                Else
                    ' Thrown inside the outer Try, so it reaches the caller with the method prefix
                    ' added.
                    Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                End If
            Else
                ' gSystemConfig must be set before this method runs; otherwise no file is touched.
                Throw New Exception("Debe completar la configuración de la interface.")
            End If
        Catch exA As Exception
            ' Only the message text survives: the new exception carries no inner exception, and
            ' the original stack trace is lost.
            Dim sMessage As String = String.Format("CLS_FilesGenericDAO.ImportDocuments: {0}", exA.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try
    End Sub

    ''' <summary>
    ''' Reads everything left in the stream and splits it on "|". Returns Nothing when no reader is
    ''' given.
    ''' </summary>
    Private Function SplitDataIntoStrings(ByVal mFile As StreamReader) As String()
        Dim strDatos As String
        Dim datos As String() = Nothing
        If mFile IsNot Nothing Then
            'leer los datos del mFile hasta el final
            strDatos = mFile.ReadToEnd
            If strDatos IsNot Nothing Then
                'leer los detalle
                datos = strDatos.Split("|")


            End If
        End If
        Return datos
    End Function

#End Region

End Class
End Namespace
