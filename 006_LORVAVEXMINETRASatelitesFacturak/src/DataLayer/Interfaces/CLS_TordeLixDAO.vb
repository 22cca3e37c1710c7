' Imports comma-separated invoice exports from the configured input folder and turns each header
' line into an operation record for the base class's Insert. For every "Header*.csv" file, it
' reads the matching "Detail" file and, when present, the "SerialNumbers" file. Header fields fill
' the operation, detail lines with the same folio become its lines, and serial lines add customs
' references and notes to those lines. After a file is processed, all its companion files move to
' a year-month archive folder. A failure on one file is reported and the loop goes on to the next
' file, while configuration problems abort the whole import.
Imports System.IO
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.GLOBAL

Namespace DataLayer.Interfaces
''' <summary>
''' Data-access class for this interface. It reuses the connection handling, Insert, GetDecimalValue
''' and SetNewMensaje of CLS_GenericSQLInterfaseDAO and adds only the file-import logic.
''' </summary>
Public Class CLS_TordeLixDAO
    Inherits CLS_GenericSQLInterfaseDAO

#Region "Constructores"
    ''' <summary>
    ''' Uses whatever connection the base class sets up by default.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Passes the given SQL connection string straight to the base class.
    ''' </summary>
    Public Sub New(ByVal SQLConnString As String)
        MyBase.New(SQLConnString)
    End Sub
#End Region


    ''' <summary>
    ''' Entry point for the import. It needs gSystemConfig with a non-empty InputDirectory, or it
    ''' throws. Each header file is handled inside its own Try, so one bad file is moved aside and
    ''' reported without stopping the others. Only configuration errors and errors outside the
    ''' per-file loop reach the outer Catch.
    ''' </summary>
    Public Sub ImportDocuments()
        Try

            If gSystemConfig IsNot Nothing Then
                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then

                    Dim genericConfig As New CLS_ConfiguracionInfo
                    Dim genericConfigBal As New CLS_ConfiguracionBAL


                    Dim moveDirectoryTo As String = ""
                    ' The pattern only finds files whose names start with "Header". The matching
                    ' Detail and SerialNumbers files are derived from each header name, not
                    ' searched for.
                    Dim inputFiles As String() = Directory.GetFiles(gSystemConfig.InputDirectory, "Header*.csv")
                    If inputFiles IsNot Nothing AndAlso inputFiles.Length > 0 Then
                    For Each filePath As String In inputFiles
                        Dim fi As New IO.FileInfo(filePath)
                        Try

                            ' Directory.GetFiles with a three-letter extension pattern can also
                            ' return longer extensions such as ".csvx", so the extension is
                            ' checked exactly here, ignoring case.
                            If String.Compare(fi.Extension, ".csv", True) = 0 Then
                                Dim fileHeader As String = fi.FullName
                                ' Companion names come from text replacement on the full path. For
                                ' example, Header_01.csv pairs with Detail_01.csv and
                                ' SerialNumbers_01.csv in the same folder.
                                Dim fileDetail As String = Replace(fi.FullName, "Header", "Detail")
                                Dim fileSN As String = Replace(fi.FullName, "Header", "SerialNumbers")

                                ' Both header and detail must exist before any line is read. The
                                ' serial-number file is optional.
                                If File.Exists(fileHeader) AndAlso File.Exists(fileDetail) Then
                                    Dim headerLines As String() = File.ReadAllLines(fileHeader, Encoding.UTF8)
                                    Dim detailLines As String() = File.ReadAllLines(fileDetail, Encoding.UTF8)
                                    If File.Exists(fileSN) Then
                                        Dim snLines As String() = File.ReadAllLines(fileDetail, Encoding.UTF8)
                                    End If

                                    If headerLines IsNot Nothing And headerLines.Length > 0 Then
                                        ' Every header line becomes one separate operation passed
                                        ' to Insert, so a header file with three lines produces
                                        ' three inserts.
                                        For Each lineaArchivo As String In headerLines
                                            ' Fields are split on every comma. Quotes are only
                                            ' stripped later by GetStringValue, so column
                                            ' positions count raw commas. A line needs at least 45
                                            ' fields, because column 44 is read below.
                                            Dim arrayHeader As String() = lineaArchivo.Split(",")
                                            Dim interOp As New CLS_InterfaseGenericOperationInfo


                                            ' The issuer tax ID is looked up again for every
                                            ' header line. An empty string comes back if the
                                            ' lookup fails.
                                            interOp.RfcEmisor = GetCompanyEmisorRfc()

                                            interOp.Version = "3.3"
                                            ' A negative value in column 4 marks the document as a
                                            ' credit ("CR") with serie "NC". Anything else is an
                                            ' invoice ("F") with serie "SE". The same test drives
                                            ' every sign flip below.
                                            interOp.TipoComprobante.Descripcion = IIf(GetStringValue(arrayHeader, 4) < 0, "CR", "F")
                                            interOp.FolioNumber = GetDecimalValue(arrayHeader, 2)
                                            interOp.FolioSerie = IIf(GetStringValue(arrayHeader, 4) < 0, "NC", "SE")
                                            interOp.Sucursal.Id = 1

                                            interOp.FormaPago = "99"
                                            interOp.CondicionesPago = ""
                                            interOp.MetodoPago = "PPD"
                                            interOp.MotivoDescuento = ""
                                            ' The currency code "MXP" is rewritten to "MXN". Any
                                            ' other code in column 33 is kept as it is.
                                            interOp.Moneda = IIf(GetStringValue(arrayHeader, 33) = "MXP", "MXN", GetStringValue(arrayHeader, 33))
                                            ' A zero exchange rate in column 43 defaults to 1, so
                                            ' peso documents without a rate still get a usable
                                            ' value.
                                            interOp.Paridad = IIf(GetDecimalValue(arrayHeader, 43) = 0, 1, GetDecimalValue(arrayHeader, 43))

                                            'Here Method adapt in case or Moneda is USD

                                            If interOp.Moneda = "USD" AndAlso interOp.Paridad < 1 Then
                                                ' A USD rate below 1 is inverted. For example, 0.05
                                                ' becomes 1 / 0.05 = 20, so the rate is always
                                                ' stored as units per dollar.
                                                interOp.Paridad = 1 / interOp.Paridad

                                            End If



                                            ' NumeroControl keeps the header's column 2 even after
                                            ' FolioNumber is replaced below. It is the key used to
                                            ' match serial-number lines.
                                            interOp.NumeroControl = GetDecimalValue(arrayHeader, 2)
                                            interOp.NumeroOrden = GetStringValue(arrayHeader, 2)
                                            interOp.NumeroRemision = GetStringValue(arrayHeader, 1)
                                            interOp.TipoRelacionCFDIRelacionado = ""
                                            interOp.UUIDCFDIRelacionado = ""

                                            ' Receptor data comes from columns 21 to 32. Column 22
                                            ' fills both the trade name and the legal name.
                                            interOp.Receptor.Rfc = GetStringValue(arrayHeader, 21)
                                            interOp.Receptor.NombreComercial = GetStringValue(arrayHeader, 22)
                                            interOp.Receptor.RazonSocial = GetStringValue(arrayHeader, 22)
                                            interOp.Receptor.DomicilioFical.Calle = GetStringValue(arrayHeader, 24)
                                            interOp.Receptor.DomicilioFical.noExterior = GetStringValue(arrayHeader, 25)
                                            interOp.Receptor.DomicilioFical.noInterior = GetStringValue(arrayHeader, 26)
                                            interOp.Receptor.DomicilioFical.Referencia = ""
                                            interOp.Receptor.DomicilioFical.Colonia = GetStringValue(arrayHeader, 27)
                                            interOp.Receptor.DomicilioFical.Localidad = ""
                                            interOp.Receptor.DomicilioFical.Municipio = GetStringValue(arrayHeader, 28)
                                            interOp.Receptor.DomicilioFical.Estado = GetStringValue(arrayHeader, 29)
                                            interOp.Receptor.DomicilioFical.Pais = GetStringValue(arrayHeader, 30)
                                            interOp.Receptor.DomicilioFical.CodigoPostal = GetStringValue(arrayHeader, 31)
                                            interOp.Receptor.Email = GetStringValue(arrayHeader, 32)

                                            ' The delivery party is left blank for every imported
                                            ' document.
                                            interOp.EntregarA.NombreComercial = ""
                                            interOp.EntregarA.RazonSocial = ""
                                            interOp.EntregarA.DomicilioFical.Calle = ""

                                            interOp.EntregarA.DomicilioFical.Estado = ""
                                            interOp.EntregarA.DomicilioFical.Pais = ""

                                            interOp.ResidenciaFiscal = ""
                                            interOp.NumRegIdTrib = ""

                                            interOp.UsoCFDI = "P01"
                                            ' Credits store the amount as positive. For example,
                                            ' column 4 = -100 gives TipoComprobante "CR" and
                                            ' Subtotal 100, while 100 gives "F" and Subtotal 100.
                                            interOp.Subtotal = IIf(interOp.TipoComprobante.Descripcion = "CR", GetDecimalValue(arrayHeader, 4) * -1, GetDecimalValue(arrayHeader, 4))
                                            interOp.DescuentoPorciento = 0
                                            interOp.DescuentoImporte = 0

                                            interOp.IepsPorciento = 0
                                            interOp.IepsImporte = 0
                                            interOp.ISHPorciento = 0
                                            interOp.ISHImporte = 0


                                            interOp.IvaRetenido = 0
                                            interOp.IsrRetenido = 0


                                            ' The rate arrives as a fraction and is stored as a
                                            ' percentage, so 0.16 becomes 16. It is not
                                            ' sign-flipped, unlike the amounts.
                                            interOp.TasaIva = GetDecimalValue(arrayHeader, 6) * 100
                                            ' IVA and the total in column 20 follow the same rule
                                            ' as Subtotal: negated for credits so they end up
                                            ' positive.
                                            interOp.TotalIva = IIf(interOp.TipoComprobante.Descripcion = "CR", GetDecimalValue(arrayHeader, 7) * -1, GetDecimalValue(arrayHeader, 7))

                                            interOp.TotalImporte = IIf(interOp.TipoComprobante.Descripcion = "CR", GetDecimalValue(arrayHeader, 20) * -1, GetDecimalValue(arrayHeader, 20))


                                            interOp.Observaciones1 = GetStringValue(arrayHeader, 3)
                                            interOp.Observaciones2 = GetStringValue(arrayHeader, 41)
                                            interOp.Observaciones3 = ""
                                            interOp.Observaciones4 = ""
                                            interOp.Observaciones5 = ""
                                            interOp.Observaciones6 = ""
                                            interOp.Observaciones7 = ""
                                            interOp.Observaciones8 = ""
                                            interOp.Observaciones9 = ""
                                            interOp.Observaciones10 = ""

                                            interOp.ExtraNumerico1 = 0
                                            interOp.ExtraNumerico2 = 0
                                            interOp.ExtraNumerico3 = 0
                                            interOp.ExtraNumerico4 = 0
                                            interOp.ExtraNumerico5 = 0
                                            interOp.ExtraNumerico6 = 0
                                            interOp.ExtraNumerico7 = 0
                                            interOp.ExtraNumerico8 = 0
                                            interOp.ExtraNumerico9 = 0
                                            interOp.ExtraNumerico10 = 0


                                            ' Column 44 is the last column read from the header,
                                            ' which sets the minimum field count for each header
                                            ' line.
                                            interOp.esEditable = GetStringValue(arrayHeader, 44)

                                            interOp.NumCtaPago = ""
                                            interOp.SerieFolioFiscalOriginal = ""
                                            interOp.FolioFiscalOriginal = ""
                                            interOp.MontoFolioFiscalOriginal = 0
                                            ' A fixed placeholder date string is used because no
                                            ' original-document data is imported.
                                            interOp.FechaFolioFiscalOriginal = "01/01/01"
                                            interOp.MontoCFDisRelacionados = 0
                                            ' Only the header file name is recorded on the
                                            ' operation.
                                            interOp.FacturakFileNameTXT = fi.Name

                                            ' The whole detail file is scanned for each header
                                            ' line. Lines are kept when they are non-blank and
                                            ' their column 1 equals the header folio from column
                                            ' 2.
                                            For Each lineArticulos In detailLines

                                                Dim DataArray = Split(lineArticulos, ",")

                                                ' FolioNumber still holds the header's column 2 at
                                                ' this point. It is only replaced after the loop, so
                                                ' matching always uses the header value.
                                                If lineArticulos.Trim <> String.Empty AndAlso DataArray IsNot Nothing AndAlso interOp.FolioNumber = GetStringValue(DataArray, 1) Then
                                                    Dim DetalleFactura As New CLS_OperacionDetalleInfo

                                                    DetalleFactura.ClaveProdServ = GetStringValue(DataArray, 14)
                                                    ' Quantity is negated for credits like the amounts.
                                                    ' ValorUnitario in column 10 is not.
                                                    DetalleFactura.Cantidad = IIf(interOp.TipoComprobante.Descripcion = "CR", GetDecimalValue(DataArray, 4) * -1, GetDecimalValue(DataArray, 4))

                                                    DetalleFactura.ClaveUnidad = GetStringValue(DataArray, 5)
                                                    ' Column 5 fills both the unit key and the unit
                                                    ' text.
                                                    DetalleFactura.Unidades = GetStringValue(DataArray, 5)
                                                    DetalleFactura.Identificacion = GetStringValue(DataArray, 6)
                                                    DetalleFactura.Codigo = GetStringValue(DataArray, 7)
                                                    DetalleFactura.Descripcion = GetStringValue(DataArray, 8)
                                                    DetalleFactura.ValorUnitario = GetDecimalValue(DataArray, 10)

                                                    DetalleFactura.DescuentoPorciento = 0
                                                    DetalleFactura.DescuentoImporte = 0

                                                    DetalleFactura.IvaPorciento = GetDecimalValue(DataArray, 15) * 100
                                                    DetalleFactura.IvaImporte = IIf(interOp.TipoComprobante.Descripcion = "CR", GetDecimalValue(DataArray, 16) * -1, GetDecimalValue(DataArray, 16))

                                                    DetalleFactura.IepsPorcentaje = 0
                                                    DetalleFactura.IepsImporte = 0
                                                    DetalleFactura.Importe = IIf(interOp.TipoComprobante.Descripcion = "CR", GetDecimalValue(DataArray, 11) * -1, GetDecimalValue(DataArray, 11))

                                                    DetalleFactura.IVARetPorcentaje = 0
                                                    DetalleFactura.IVARetImporte = 0
                                                    DetalleFactura.ISRRetPorcentaje = 0
                                                    DetalleFactura.ISRRetImporte = 0


                                                    DetalleFactura.Pedimento = ""
                                                    DetalleFactura.FhaPedimento = ""
                                                    DetalleFactura.AduanaPedimento = ""
                                                    DetalleFactura.Observaciones = ""
                                                    DetalleFactura.Observaciones2 = ""
                                                    DetalleFactura.Observaciones3 = ""
                                                    DetalleFactura.Observaciones4 = ""
                                                    DetalleFactura.Observaciones5 = ""
                                                    DetalleFactura.Observaciones6 = ""
                                                    DetalleFactura.Observaciones7 = ""
                                                    DetalleFactura.Observaciones8 = ""
                                                    DetalleFactura.Observaciones9 = ""
                                                    DetalleFactura.Observaciones10 = ""

                                                    ' Column 3 is kept here because serial-number lines
                                                    ' are matched to a detail line through this value.
                                                    DetalleFactura.ExtraNumerico1 = GetDecimalValue(DataArray, 3)  ' pedimentos
                                                    ' Column 12 is kept here because it becomes the
                                                    ' operation's folio after all detail lines are
                                                    ' gathered.
                                                    DetalleFactura.ExtraNumerico2 = GetDecimalValue(DataArray, 12)
                                                    DetalleFactura.ExtraNumerico3 = 0
                                                    DetalleFactura.ExtraNumerico4 = 0
                                                    DetalleFactura.ExtraNumerico5 = 0
                                                    DetalleFactura.ExtraNumerico6 = 0
                                                    DetalleFactura.ExtraNumerico7 = 0
                                                    DetalleFactura.ExtraNumerico8 = 0
                                                    DetalleFactura.ExtraNumerico9 = 0
                                                    DetalleFactura.ExtraNumerico10 = 0

                                                    DetalleFactura.ExcluirDelCFD = False
                                                    DetalleFactura.ExcluirDeImpresion = False

                                                    interOp.Detalle.Add(DetalleFactura)
                                                End If

                                            Next
                                            ' The folio switches to column 12 of the first matched
                                            ' detail line. If no detail line matched, Detalle is
                                            ' empty, so this index throws and the per-file Catch
                                            ' takes over.
                                            interOp.FolioNumber = interOp.Detalle(0).ExtraNumerico2

                                            Dim pedimento As Decimal
                                            ' The serial file is read again for each header line.
                                            ' Only lines whose column 2 equals this header's
                                            ' NumeroControl affect the operation.
                                            If File.Exists(fileSN) Then
                                                Dim snLines = File.ReadAllLines(fileSN, Encoding.UTF8)
                                                For Each snLi In snLines
                                                    Dim serieArray = Split(snLi, ",")
                                                    If serieArray IsNot Nothing AndAlso serieArray.Count > 0 Then


                                                        Dim detailFact As CLS_OperacionDetalleInfo
                                                        If interOp.NumeroControl = GetStringValue(serieArray, 2) Then
                                                            ' Finds the first detail line whose column 3 equals
                                                            ' the serial line's column 4. When none matches, the
                                                            ' index stays 0, so the data goes onto the first
                                                            ' detail line.
                                                            Dim pedimservIndex As Integer = 0
                                                            pedimento = 0
                                                            For Each pedims In interOp.Detalle

                                                                If pedims.ExtraNumerico1 = GetDecimalValue(serieArray, 4) Then
                                                                    pedimento = pedimservIndex
                                                                    Exit For
                                                                End If
                                                                pedimservIndex += 1
                                                            Next
                                                            ' pedimento is a Decimal holding a list position. It
                                                            ' is converted to an integer index when used here.
                                                            detailFact = interOp.Detalle(pedimento)


                                                            Dim ExistePedimento As Boolean = False
                                                            ' The existing Pedimento text is a comma-joined
                                                            ' list. An empty value splits into a single empty
                                                            ' entry, which never equals a formatted reference.
                                                            Dim PedimentosExistentes = Split(detailFact.Pedimento, ",")
                                                            ' Column 6 has its quotes removed. If it does not
                                                            ' already contain a double space, spaces are
                                                            ' inserted to form groups.
                                                            Dim Pedimentostr As String = Replace(GetStringValue(serieArray, 6), """", "")

                                                            If Not Pedimentostr.Contains("  ") Then
                                                                ' Each Insert position counts the spaces already
                                                                ' added. For example, "123456789012345" becomes "12
                                                                ' 34  5678  9012345", in groups of 2, 2, 4 and the
                                                                ' rest. Values shorter than 8 characters make the
                                                                ' third Insert throw, which ends this file in the
                                                                ' per-file Catch.
                                                                Pedimentostr = Pedimentostr.Insert(2, "  ")
                                                                Pedimentostr = Pedimentostr.Insert(6, "  ")
                                                                Pedimentostr = Pedimentostr.Insert(12, "  ")

                                                            End If

                                                            For Each peds In PedimentosExistentes
                                                                If Pedimentostr = peds Then
                                                                    ExistePedimento = True
                                                                End If
                                                            Next
                                                            ' A reference already on the line leaves the list
                                                            ' unchanged. A new one is appended after a comma. On
                                                            ' an empty line, the new reference stands alone.
                                                            If ExistePedimento Then
                                                                Pedimentostr = detailFact.Pedimento
                                                            ElseIf Not String.IsNullOrEmpty(detailFact.Pedimento) Then
                                                                Pedimentostr = detailFact.Pedimento & "," & Pedimentostr

                                                            End If

                                                            ' Column 5 of every matching serial line is added to
                                                            ' the detail line's Observaciones, separated by
                                                            ' commas. Two serial lines "A1" and "B2" give
                                                            ' "A1,B2".
                                                            Dim ObservacionLocal As String = detailFact.Observaciones
                                                            If String.IsNullOrEmpty(ObservacionLocal) Then
                                                                ObservacionLocal &= GetStringValue(serieArray, 5)
                                                            Else
                                                                ObservacionLocal &= "," & GetStringValue(serieArray, 5)
                                                            End If
                                                            detailFact.Observaciones = ObservacionLocal
                                                            detailFact.Pedimento = Pedimentostr
                                                            ' Clearing the local variable does not remove
                                                            ' anything. The updated object stays in
                                                            ' interOp.Detalle.
                                                            detailFact = Nothing
                                                        End If

                                                    End If

                                                Next

                                            End If

                                            ' Each operation is passed to the inherited Insert
                                            ' only after its details and serial data are fully
                                            ' merged.
                                            Insert(interOp)

                                        Next
                                    End If

                                End If

                                ' The archive folder is the helper's result for the input
                                ' directory plus an underscore and the current year and month as
                                ' six digits. It is created when missing, so files from the same
                                ' month share one folder.
                                moveDirectoryTo = $"{mod_path_(gSystemConfig.InputDirectory)}{Format(Now, "_yyyyMM")}"
                                If Not Directory.Exists(moveDirectoryTo) Then
                                    Directory.CreateDirectory(moveDirectoryTo)
                                End If

                                Dim fTxt As String = Path.Combine(moveDirectoryTo, fi.Name)
                                Dim fDat As String = Path.Combine(moveDirectoryTo, Replace(fi.Name, "Header", "Detail"))
                                Dim fDatSN As String = Path.Combine(moveDirectoryTo, Replace(fi.Name, "Header", "SerialNumbers"))
                                ' File.Move throws when the target already exists, so any earlier
                                ' copies with the same names are deleted first. Re-importing a
                                ' file name in the same month replaces the archived copy.
                                If File.Exists(fTxt) Then File.Delete(fTxt)
                                If File.Exists(fDat) Then File.Delete(fDat)
                                If File.Exists(fDatSN) Then File.Delete(fDatSN)
                                File.Move(fileHeader, fTxt)
                                File.Move(fileDetail, fDat)
                                ' The serial file is moved only if it exists, since it is
                                ' optional.
                                If File.Exists(fileSN) Then File.Move(fileSN, fDatSN)

                            End If

                        Catch ex As Exception
                            ' A failure anywhere in this file's processing ends up here. The
                            ' message carries the file name so the reported error points to the
                            ' failed file.
                            Dim errorImportacion As String = "ErrorImportacion:" & fi.Name & ":" & ex.Message
                            Dim ex2 = New CoreException(ex.Message, errorImportacion)
                            ' moveDirectoryTo is declared outside the loop. It holds this file's
                            ' folder only if the failure came after that folder was computed;
                            ' otherwise it holds the previous file's folder or an empty string.
                            CoreException.CoreException_MoverArchivosImportacion_AError(fi.Name, moveDirectoryTo)
                            CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & fi.Name, "")
                            ' The message is also recorded through the base class, and then the
                            ' loop moves on to the next header file.
                            SetNewMensaje(errorImportacion)
                            Continue For
                        End Try

                    Next
                    End If

                Else
                    ' Raised before any file is touched when the input directory is blank.
                    Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                End If
            Else
                Throw New Exception("Debe completar la configuración de la interface.")
            End If
        Catch ex As Exception
            ' Configuration errors and unexpected loop errors are written to the console, then
            ' rethrown with the class and method name in front, so callers see where the import
            ' stopped.
            Dim errorMessage As String = String.Format("CLS_TordeLixDAO.ImportDocuments: {0}", ex.Message)
            Console.WriteLine(errorMessage)
            Throw New Exception(errorMessage)
        End Try
    End Sub


#Region "Private Methods"

    ''' <summary>
    ''' Reads the company record through the business layer with the system connection string. If
    ''' the record is missing or any exception occurs, it returns an empty string instead of
    ''' throwing, so the import goes on with a blank issuer tax ID.
    ''' </summary>
    Private Function GetCompanyEmisorRfc() As String
        Dim result As String = String.Empty
        Try

            Dim balCompania As New CLS_CompaniaBAL
            balCompania.ConnectionString = CONFIG.SystemConnectionString

            Dim oCompania As CLS_CompaniaInfo = balCompania.GetCompaniaInfo()

            If oCompania IsNot Nothing Then
                result = oCompania.Rfc
            End If
            Return result
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns the field at a zero-based position, trimmed and with every double quote removed. For
    ''' example, " ""ABC"" " gives ABC. A null or empty array, or a position past the end, throws a
    ''' wrapped exception that stops the current file.
    ''' </summary>
    Private Function GetStringValue(ByVal DataArray() As String, ByVal Position As Integer) As String
        Try
            If DataArray IsNot Nothing AndAlso DataArray.Length > 0 Then
                ' Length must be greater than Position. Asking for column 44 needs at least 45
                ' fields.
                If DataArray.Length > Position Then
                    Return DataArray(Position).ToString.Trim.Replace("""", "")
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            ' Errors are written to the console and rethrown with the method name prefixed. The
            ' caller's per-file Catch then moves that file aside.
            Dim errorMessage As String = String.Format("CLS_GenericSQLInterfaseDAO.GetStringValue: {0}", ex.Message)
            Console.WriteLine(errorMessage)
            Throw New Exception(errorMessage)
        End Try
    End Function




#End Region

End Class
End Namespace
