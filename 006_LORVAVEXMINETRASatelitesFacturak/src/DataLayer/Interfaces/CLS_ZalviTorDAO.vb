' Imports invoices from pairs of files in the configured input directory: a semicolon-separated
' header file (.dig) and a detail file (.cpo) with the same base name. Each pair is parsed into
' one CLS_InterfaseGenericOperationInfo with its detail lines. The pair is then moved into an
' archive folder named after the month and the series, and the result is passed to Insert. The
' process depends on the global gSystemConfig for the input directory and the branch prefix.
' Errors in one pair are handled inside the loop, so the remaining files are still processed.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA

Namespace DataLayer.Interfaces

    ''' <summary>
    ''' A file-based variant of the generic SQL interface DAO: it reuses the base class's connection
    ''' and Insert, and adds the parsing of .dig/.cpo files.
    ''' </summary>
    Public Class CLS_ZalviTorDAO
        Inherits CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' The connection string is handed to the base class, which is where the imported
        ''' operations are written.
        ''' </summary>
        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub

        ''' <summary>
        ''' Processes every .cpo file found in gSystemConfig.InputDirectory. A missing configuration
        ''' or input directory stops the whole run, while an error in one file is only reported for
        ''' that file.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                If gSystemConfig Is Nothing Then Throw New Exception("Debe completar la configuración de la interface.")
                If String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then Throw New Exception("Debe indicar el directorio de entrada de la interface.")

                Dim MoveDirectoryTo As String = ""
                ' On Windows the "*.cpo" pattern also matches longer extensions such as ".cpox",
                ' which is why the exact extension is checked again below.
                Dim files() As String = Directory.GetFiles(gSystemConfig.InputDirectory, "*.cpo")
                '**************
                'Por cada archivo encontrado
                If files IsNot Nothing AndAlso files.Length > 0 Then
                    For Each fileName In files

                        Dim currFileInfo As New System.IO.FileInfo(fileName)
                        ' Reset for every file, so the error handler gets an empty destination
                        ' when a failure happens before the archive folder is known.
                        MoveDirectoryTo = ""
                        Dim mStream As StreamReader = Nothing
                        Dim mStreamDetalle As StreamReader = Nothing
                        Try
                            ' A case-insensitive match means "A.CPO" is accepted as well as
                            ' "A.cpo".
                            If String.Compare(currFileInfo.Extension, ".cpo", True) = 0 Then

                                ' The header file name comes from replacing the extension, so
                                ' "F001.cpo" pairs with "F001.dig" in the same folder.
                                Dim DigFileName As String = Replace(currFileInfo.FullName, currFileInfo.Extension, ".dig")
                                Dim CpoFileName As String = currFileInfo.FullName
                                ' Both files of the pair must exist; otherwise the exception
                                ' raised in the Else branch sends this file to the error handling.
                                If File.Exists(DigFileName) = True AndAlso _
                                    File.Exists(CpoFileName) = True Then

                                    mStream = New StreamReader(DigFileName, System.Text.Encoding.Default)
                                    mStreamDetalle = New StreamReader(CpoFileName, System.Text.Encoding.Default)

                                    If mStream IsNot Nothing Then

                                        Dim sLine As String
                                        Dim headerCols() As String

                                        ' The whole .dig file is read as a single record and split
                                        ' on ';', so any line breaks stay inside the field they
                                        ' fall in. Columns 0 and 5 are not read.
                                        sLine = mStream.ReadToEnd
                                        If sLine IsNot Nothing Then
                                            headerCols = sLine.Split(Convert.ToChar(";"))
                                            Dim currGeneric As New CLS_InterfaseGenericOperationInfo
                                            With currGeneric
                                                .TipoComprobante.Descripcion = GetStringValue(headerCols, 1)
                                                .FolioNumber = GetDecimalValue(headerCols, 2)
                                                .FolioSerie = GetStringValue(headerCols, 3)
                                                .Sucursal.Id = Convert.ToInt32(GetDecimalValue(headerCols, 4))
                                                .FormaPago = GetStringValue(headerCols, 6)
                                                .CondicionesPago = GetStringValue(headerCols, 7)
                                                .MetodoPago = GetStringValue(headerCols, 8)
                                                .MotivoDescuento = GetStringValue(headerCols, 9)
                                                .Moneda = GetStringValue(headerCols, 10)
                                                .Paridad = GetDecimalValue(headerCols, 11)
                                                .NumeroControl = GetStringValue(headerCols, 12)
                                                .NumeroOrden = GetStringValue(headerCols, 13)
                                                .NumeroRemision = GetStringValue(headerCols, 14)

                                                .Receptor.ClaveCliente = GetStringValue(headerCols, 15)
                                                .Receptor.Rfc = GetStringValue(headerCols, 16)
                                                .Receptor.NombreComercial = GetStringValue(headerCols, 17)
                                                .Receptor.RazonSocial = GetStringValue(headerCols, 18)
                                                .Receptor.DomicilioFical.Calle = GetStringValue(headerCols, 19)
                                                .Receptor.DomicilioFical.noExterior = GetStringValue(headerCols, 20)
                                                .Receptor.DomicilioFical.noInterior = GetStringValue(headerCols, 21)
                                                .Receptor.DomicilioFical.Referencia = GetStringValue(headerCols, 22)
                                                .Receptor.DomicilioFical.Colonia = GetStringValue(headerCols, 23)
                                                .Receptor.DomicilioFical.Localidad = GetStringValue(headerCols, 24)
                                                .Receptor.DomicilioFical.Municipio = GetStringValue(headerCols, 25)
                                                .Receptor.DomicilioFical.Estado = GetStringValue(headerCols, 26)
                                                .Receptor.DomicilioFical.Pais = GetStringValue(headerCols, 27)
                                                .Receptor.DomicilioFical.CodigoPostal = GetStringValue(headerCols, 28)
                                                .Receptor.Email = GetStringValue(headerCols, 29)

                                                .EntregarA.NombreComercial = GetStringValue(headerCols, 30)
                                                .EntregarA.RazonSocial = GetStringValue(headerCols, 31)
                                                .EntregarA.DomicilioFical.Calle = GetStringValue(headerCols, 32)
                                                .EntregarA.DomicilioFical.Estado = GetStringValue(headerCols, 33)

                                                .Subtotal = GetDecimalValue(headerCols, 34)
                                                .DescuentoPorciento = GetDecimalValue(headerCols, 35)
                                                .DescuentoImporte = GetDecimalValue(headerCols, 36)
                                                .IvaRetenido = GetDecimalValue(headerCols, 37)
                                                .IsrRetenido = GetDecimalValue(headerCols, 38)
                                                .TasaIva = GetDecimalValue(headerCols, 39)
                                                .TotalIva = GetDecimalValue(headerCols, 40)
                                                ' ISH starts at zero so that it stays zero when
                                                ' columns 56 and 57 are missing from older header
                                                ' layouts.
                                                .ISHPorciento = 0
                                                .ISHImporte = 0
                                                .TotalImporte = GetDecimalValue(headerCols, 41)

                                                .Estatus = GetStringValue(headerCols, 42)

                                                .Observaciones1 = GetStringValue(headerCols, 43)
                                                .Observaciones2 = GetStringValue(headerCols, 44)
                                                .Observaciones3 = GetStringValue(headerCols, 45)
                                                .Observaciones4 = GetStringValue(headerCols, 46)
                                                .Observaciones5 = GetStringValue(headerCols, 47)

                                                .ExtraNumerico1 = GetDecimalValue(headerCols, 48)
                                                .ExtraNumerico2 = GetDecimalValue(headerCols, 49)
                                                .ExtraNumerico3 = GetDecimalValue(headerCols, 50)
                                                .ExtraNumerico4 = GetDecimalValue(headerCols, 51)
                                                .ExtraNumerico5 = GetDecimalValue(headerCols, 52)
                                                '(0 = No 1 = Si)
                                                If headerCols.Length > 53 Then .esEditable = IIf(GetDecimalValue(headerCols, 53) = 1, True, False)
                                                If headerCols.Length > 54 Then .IepsPorciento = GetDecimalValue(headerCols, 54)
                                                If headerCols.Length > 55 Then .IepsImporte = GetDecimalValue(headerCols, 55)
                                                If headerCols.Length > 56 Then .ISHPorciento = GetDecimalValue(headerCols, 56)
                                                If headerCols.Length > 57 Then .ISHImporte = GetDecimalValue(headerCols, 57)

                                                .FacturakFileNameTXT = currFileInfo.Name

                                                ' For the HOTEL branch prefix, ISH is taken from
                                                ' ExtraNumerico1 and ExtraNumerico2. This runs after
                                                ' columns 56 and 57 are read, so it overrides them
                                                ' even when they are present.
                                                If gSystemConfig.SucursalPrefix = "HOTEL" Then
                                                    .ISHPorciento = .ExtraNumerico1
                                                    .ISHImporte = .ExtraNumerico2
                                                End If
                                            End With

                                            ' The detail file is read line by line; every accepted
                                            ' line becomes one item in currGeneric.Detalle, in
                                            ' file order.
                                            While mStreamDetalle.EndOfStream = False

                                                sLine = mStreamDetalle.ReadLine

                                                Dim detCols() As String = Split(sLine, ";")
                                                ' Only non-blank lines that begin with ';' are
                                                ' treated as items, which leaves column 0 empty and
                                                ' column 1 unused. The Trim check runs first, so
                                                ' Substring always has at least one character to
                                                ' read.
                                                If detCols IsNot Nothing AndAlso sLine.Trim <> String.Empty AndAlso sLine.Substring(0, 1) = ";" Then
                                                    Dim DetInfo As New CLS_OperacionDetalleInfo
                                                    With DetInfo
                                                        .Cantidad = GetDecimalValue(detCols, 2)
                                                        .Unidades = GetStringValue(detCols, 3)
                                                        .Identificacion = GetStringValue(detCols, 4)
                                                        .Codigo = GetStringValue(detCols, 5)
                                                        .Descripcion = GetStringValue(detCols, 6)
                                                        .ValorUnitario = GetDecimalValue(detCols, 7)
                                                        .DescuentoPorciento = GetDecimalValue(detCols, 8)
                                                        .DescuentoImporte = GetDecimalValue(detCols, 9)
                                                        .IvaPorciento = GetDecimalValue(detCols, 10)
                                                        .IvaImporte = GetDecimalValue(detCols, 11)
                                                        .Importe = GetDecimalValue(detCols, 12)
                                                        .Observaciones = GetStringValue(detCols, 13)
                                                        ' As in the header, the trailing detail columns from
                                                        ' 14 to 29 are optional and are read only when the
                                                        ' line is long enough.
                                                        If detCols.Length > 14 Then .Pedimento = GetStringValue(detCols, 14)
                                                        If detCols.Length > 15 Then .FhaPedimento = GetStringValue(detCols, 15)
                                                        If detCols.Length > 16 Then .AduanaPedimento = GetStringValue(detCols, 16)
                                                        If detCols.Length > 17 Then .IepsPorcentaje = GetDecimalValue(detCols, 17)
                                                        If detCols.Length > 18 Then .IepsImporte = GetDecimalValue(detCols, 18)

                                                        If detCols.Length > 19 Then .Observaciones2 = GetStringValue(detCols, 19)
                                                        If detCols.Length > 20 Then .Observaciones3 = GetStringValue(detCols, 20)
                                                        If detCols.Length > 21 Then .Observaciones4 = GetStringValue(detCols, 21)
                                                        If detCols.Length > 22 Then .Observaciones5 = GetStringValue(detCols, 22)

                                                        'Campos Extra
                                                        If detCols.Length > 23 Then .ExtraNumerico1 = GetDecimalValue(detCols, 23)
                                                        If detCols.Length > 24 Then .ExtraNumerico2 = GetDecimalValue(detCols, 24)
                                                        If detCols.Length > 25 Then .ExtraNumerico3 = GetDecimalValue(detCols, 25)
                                                        If detCols.Length > 26 Then .ExtraNumerico4 = GetDecimalValue(detCols, 26)
                                                        If detCols.Length > 27 Then .ExtraNumerico5 = GetDecimalValue(detCols, 27)

                                                        ' Convert.ToBoolean maps any nonzero number to True,
                                                        ' so 1 or 2 marks the item as excluded and 0 does
                                                        ' not.
                                                        If detCols.Length > 28 Then .ExcluirDelCFD = Convert.ToBoolean(GetDecimalValue(detCols, 28))
                                                        If detCols.Length > 29 Then .ExcluirDeImpresion = Convert.ToBoolean(GetDecimalValue(detCols, 29))
                                                    End With

                                                    currGeneric.Detalle.Add(DetInfo)
                                                End If
                                            End While

                                            ' Both readers are closed before the files are moved,
                                            ' because an open reader keeps the file locked and
                                            ' File.Move would fail.
                                            mStream.Close()
                                            mStreamDetalle.Close()
                                            mStream.Dispose()
                                            mStreamDetalle.Dispose()

                                            ' The month folder is the input directory followed by
                                            ' "_" and the current year and month, in the form
                                            ' _yyyyMM.
                                            Dim MonthDirectory As String = String.Format("{0}{1}", _
                                                LORVAVEX.PROCNASA.Funciones.mod_path_(gSystemConfig.InputDirectory), _
                                                Microsoft.VisualBasic.Format(Now(), "_yyyyMM"))
                                            ' The series is the raw header column 3 trimmed, the
                                            ' same value that was stored in FolioSerie, and is
                                            ' used as a subfolder name.
                                            Dim SerieDirectory As String = String.Format("{0}\{1}", MonthDirectory, headerCols(3).Trim)
                                            ' Resolves the path and rejects any series that points
                                            ' outside the month folder, such as one containing
                                            ' "..". The file is then handled as a failed import.
                                            If Not IsInsideFolder(MonthDirectory, SerieDirectory) Then
                                                Throw New Exception("La serie del documento no es un nombre de carpeta válido.")
                                            End If
                                            MoveDirectoryTo = SerieDirectory

                                            If Not System.IO.Directory.Exists(MoveDirectoryTo) Then
                                                System.IO.Directory.CreateDirectory(MoveDirectoryTo)
                                            End If

                                            ' In the archive the header file gets an uppercase
                                            ' ".DIG" extension, while the .cpo keeps its original
                                            ' name.
                                            Dim newDIG_FILE As String = Path.Combine(MoveDirectoryTo, Replace(currFileInfo.Name, currFileInfo.Extension, ".DIG"))
                                            Dim newCPO_FILE As String = Path.Combine(MoveDirectoryTo, currFileInfo.Name)
                                            ' Existing archive copies are deleted first, because
                                            ' File.Move throws when the destination already
                                            ' exists; re-importing the same name replaces the
                                            ' earlier copy.
                                            If System.IO.File.Exists(newDIG_FILE) Then System.IO.File.Delete(newDIG_FILE)
                                            If System.IO.File.Exists(newCPO_FILE) Then System.IO.File.Delete(newCPO_FILE)

                                            ' The files are moved before Insert runs. If Insert
                                            ' throws, both files are already in the series folder,
                                            ' and that folder is what the handler receives as
                                            ' MoveDirectoryTo.
                                            System.IO.File.Move(DigFileName, newDIG_FILE)
                                            System.IO.File.Move(CpoFileName, newCPO_FILE)

                                            Me.Insert(currGeneric)

                                        End If

                                    End If
                                Else
                                    ' Reached when either file of the pair is missing.
                                    Throw New Exception("No encontré la tabla de detalle.")
                                End If
                            End If

                        Catch ex As Exception
                            ' The readers may still be open when parsing fails, so they are
                            ' released here before the files are moved to the error location.
                            If mStream IsNot Nothing Then
                                mStream.Close()
                                mStream.Dispose()
                            End If
                            If mStreamDetalle IsNot Nothing Then
                                mStreamDetalle.Close()
                                mStreamDetalle.Dispose()
                            End If
                            Dim rMsg As String = "ErrorImportacion:" & currFileInfo.Name & ":" & ex.Message
                            ex = New CoreException(ex.Message, rMsg)
                            ' Moves the failed file using MoveDirectoryTo, which is still "" if
                            ' the failure happened before the series folder was set.
                            CoreException.CoreException_MoverArchivosImportacion_AError(currFileInfo.Name, MoveDirectoryTo)
                            CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & currFileInfo.Name, "")
                            ' After the message is recorded, the loop continues with the next .cpo
                            ' file.
                            SetNewMensaje(rMsg)
                        End Try
                    Next
                End If
            Catch ex As Exception
                ' Only failures outside the per-file Try reach this point, such as the
                ' configuration checks or Directory.GetFiles on a missing folder.
                Dim rMsg As String = String.Format("CLS_FilesGenericDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(rMsg)
                Throw New Exception(rMsg)
            End Try
        End Sub

        ''' <summary>
        ''' Both paths are made absolute with GetFullPath and have trailing separators removed. The
        ''' target counts as inside when it equals the base or starts with the base plus a
        ''' separator, ignoring case. The separator stops "C:\in_2" from matching a base of "C:\in",
        ''' while "C:\in\X" does match.
        ''' </summary>
        Private Function IsInsideFolder(ByVal baseFolder As String, ByVal targetFolder As String) As Boolean
            Dim baseFull As String = Path.GetFullPath(baseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
            Dim targetFull As String = Path.GetFullPath(targetFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
            Return String.Equals(targetFull, baseFull, StringComparison.OrdinalIgnoreCase) OrElse _
                targetFull.StartsWith(baseFull & Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Reads the rest of the reader as one string and splits it on '|'. Returns Nothing when no
        ''' reader is given.
        ''' </summary>
        Private Function SplitDataIntoStrings(ByVal mFile As StreamReader) As String()
            Dim sLine As String
            Dim result As String() = Nothing
            If mFile IsNot Nothing Then

                sLine = mFile.ReadToEnd
                If sLine IsNot Nothing Then

                    result = sLine.Split(Convert.ToChar("|"))
                End If
            End If
            SplitDataIntoStrings = result
        End Function

    End Class


End Namespace
