' Imports invoice documents that arrive as pairs of files in the configured input directory. Each
' .cpo file holds detail lines, and a .dig file with the same name holds one header record split
' by semicolons. ImportDocuments reads each pair into a CLS_InterfaseGenericOperationInfo with its
' detail list, moves both files into an archive folder for the month and series, and then passes
' the operation to the inherited Insert. Each pair runs inside its own Try, so a failing pair is
' sent to the CoreException helpers and SetNewMensaje while the loop continues with the next one.
' gSystemConfig must be set, with an input directory, before the call.
#Region "Imports"

Imports System.IO
Imports System.Text
Imports LORVAVEX.PROCNASA.Funciones
Imports eFacturaBasic.My.Resources
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.Contenedores

Imports LORVAVEX.PROCNASA.GLOBAL.DATOS
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

#End Region

Namespace DataLayer.Interfaces

#Region "CLS_FilesGenericDAO"

	''' <summary>
	''' Adds file-based import to the generic SQL interface DAO. All database writes go through the
	''' base class.
	''' </summary>
	Public Class CLS_ZalviTorDAO
		Inherits CLS_GenericSQLInterfaseDAO

#Region "Constructor"
        ''' <summary>
        ''' The connection string goes only to the base constructor. This class keeps no state of
        ''' its own.
        ''' </summary>
        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub
#End Region

#Region "ImportsFilesMethods"

#Region "Orden"
        ''' <summary>
        ''' Processes every .cpo file in gSystemConfig.InputDirectory. A missing configuration or
        ''' input directory throws before any file is touched. Failures for a single file are
        ''' handled inside the loop, so only failures outside the loop reach the caller.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                If gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        Dim DirectorioErr As String = ""
                        ' A search pattern with a three-letter extension also matches longer
                        ' extensions that begin with those letters, such as .cpox. That is why the
                        ' extension is checked again inside the loop.
                        Dim Archivos() As String = Directory.GetFiles(gSystemConfig.InputDirectory, "*.cpo")

                        If Archivos IsNot Nothing AndAlso Archivos.Length > 0 Then
                            For Each ArchivoODBC In Archivos
                                Dim fInputFile As New FileInfo(ArchivoODBC)
                                ' Reset for each file, so an error raised before the archive
                                ' folder is known passes an empty folder to the error mover.
                                DirectorioErr = ""
                                Dim SRFileDIG As StreamReader = Nothing
                                Dim SRFileTXT As StreamReader = Nothing

                                Try
                                    ' The comparison ignores case, so .CPO is accepted, but other
                                    ' extensions picked up by the search pattern are skipped
                                    ' without any error.
                                    If String.Compare(fInputFile.Extension, ".cpo", True) = 0 Then
                                        ' Replace changes every occurrence of the extension text
                                        ' in the full path, not only the ending. For example,
                                        ' C:\in\A.cpo becomes C:\in\A.dig.
                                        Dim ArchivoDIG As String = Replace(fInputFile.FullName, fInputFile.Extension, ".dig")
                                        Dim ArchivoTXT As String = fInputFile.FullName
                                        Dim Data As String
                                        Dim SplitData() As String
                                        ' Both files of the pair must exist. Otherwise the
                                        ' exception sends this file to the error path, and the
                                        ' loop goes on.
                                        If File.Exists(ArchivoDIG) AndAlso File.Exists(ArchivoTXT) Then
                                            Dim operacionInfo As CLS_InterfaseGenericOperationInfo

                                            SRFileDIG = New StreamReader(ArchivoDIG, Encoding.Default)
                                            SRFileTXT = New StreamReader(ArchivoTXT, Encoding.Default)
                                            If SRFileDIG IsNot Nothing Then
                                                Data = SRFileDIG.ReadToEnd
                                                If Data IsNot Nothing Then
                                                    ' The header record is split on ';' and its fields
                                                    ' are read by fixed position. Index 0 and index 5
                                                    ' are never read, and index 1 is the document type.
                                                    SplitData = Data.Split(";")

                                                    operacionInfo = New CLS_InterfaseGenericOperationInfo
                                                    With operacionInfo
                                                        ' TipoComprobante, Sucursal, Receptor, its
                                                        ' DomicilioFical and EntregarA are written to
                                                        ' without being created here, so the info object
                                                        ' must already hold them when it is built.
                                                        .TipoComprobante.Descripcion = GetStringValue(SplitData, 1)
                                                        .FolioNumber = GetDecimalValue(SplitData, 2)
                                                        .FolioSerie = GetStringValue(SplitData, 3)
                                                        .Sucursal.Id = Convert.ToInt32(GetDecimalValue(SplitData, 4))
                                                        .FormaPago = GetStringValue(SplitData, 6)
                                                        .CondicionesPago = GetStringValue(SplitData, 7)
                                                        .MetodoPago = GetStringValue(SplitData, 8)
                                                        .MotivoDescuento = GetStringValue(SplitData, 9)
                                                        .Moneda = GetStringValue(SplitData, 10)
                                                        .Paridad = GetDecimalValue(SplitData, 11)
                                                        .NumeroControl = GetStringValue(SplitData, 12)
                                                        .NumeroOrden = GetStringValue(SplitData, 13)
                                                        .NumeroRemision = GetStringValue(SplitData, 14)

                                                        .Receptor.ClaveCliente = GetStringValue(SplitData, 15)
                                                        .Receptor.Rfc = GetStringValue(SplitData, 16)
                                                        .Receptor.NombreComercial = GetStringValue(SplitData, 17)
                                                        .Receptor.RazonSocial = GetStringValue(SplitData, 18)
                                                        .Receptor.DomicilioFical.Calle = GetStringValue(SplitData, 19)
                                                        .Receptor.DomicilioFical.noExterior = GetStringValue(SplitData, 20)
                                                        .Receptor.DomicilioFical.noInterior = GetStringValue(SplitData, 21)
                                                        .Receptor.DomicilioFical.Referencia = GetStringValue(SplitData, 22)
                                                        .Receptor.DomicilioFical.Colonia = GetStringValue(SplitData, 23)
                                                        .Receptor.DomicilioFical.Localidad = GetStringValue(SplitData, 24)
                                                        .Receptor.DomicilioFical.Municipio = GetStringValue(SplitData, 25)
                                                        .Receptor.DomicilioFical.Estado = GetStringValue(SplitData, 26)
                                                        .Receptor.DomicilioFical.Pais = GetStringValue(SplitData, 27)
                                                        .Receptor.DomicilioFical.CodigoPostal = GetStringValue(SplitData, 28)
                                                        .Receptor.Email = GetStringValue(SplitData, 29)

                                                        .EntregarA.NombreComercial = GetStringValue(SplitData, 30)
                                                        .EntregarA.RazonSocial = GetStringValue(SplitData, 31)
                                                        .EntregarA.DomicilioFical.Calle = GetStringValue(SplitData, 32)
                                                        .EntregarA.DomicilioFical.Estado = GetStringValue(SplitData, 33)

                                                        .Subtotal = GetDecimalValue(SplitData, 34)
                                                        .DescuentoPorciento = GetDecimalValue(SplitData, 35)
                                                        .DescuentoImporte = GetDecimalValue(SplitData, 36)
                                                        .IvaRetenido = GetDecimalValue(SplitData, 37)
                                                        .IsrRetenido = GetDecimalValue(SplitData, 38)
                                                        .TasaIva = GetDecimalValue(SplitData, 39)
                                                        .TotalIva = GetDecimalValue(SplitData, 40)
                                                        ' ISH starts at 0 so that records too short to carry
                                                        ' fields 56 and 57 still end with a defined value.
                                                        .ISHPorciento = 0
                                                        .ISHImporte = 0
                                                        .TotalImporte = GetDecimalValue(SplitData, 41)
                                                        .Estatus = GetStringValue(SplitData, 42)

                                                        .Observaciones1 = GetStringValue(SplitData, 43)
                                                        .Observaciones2 = GetStringValue(SplitData, 44)
                                                        .Observaciones3 = GetStringValue(SplitData, 45)
                                                        .Observaciones4 = GetStringValue(SplitData, 46)
                                                        .Observaciones5 = GetStringValue(SplitData, 47)

                                                        .ExtraNumerico1 = GetDecimalValue(SplitData, 48)
                                                        .ExtraNumerico2 = GetDecimalValue(SplitData, 49)
                                                        .ExtraNumerico3 = GetDecimalValue(SplitData, 50)
                                                        .ExtraNumerico4 = GetDecimalValue(SplitData, 51)
                                                        .ExtraNumerico5 = GetDecimalValue(SplitData, 52)
                                                        ' Fields 53 to 57 are optional trailing fields, read
                                                        ' only when the record is long enough. For example,
                                                        ' a record that splits into 55 parts sets esEditable
                                                        ' and IepsPorciento, but leaves IepsImporte and both
                                                        ' ISH values at their earlier values.
                                                        If SplitData.Length > 53 Then
                                                            ' True only when the field equals exactly 1. Any
                                                            ' other number gives False.
                                                            .esEditable = IIf(GetDecimalValue(SplitData, 53) = 1, True, False)
                                                        End If
                                                        If SplitData.Length > 54 Then
                                                            .IepsPorciento = GetDecimalValue(SplitData, 54)
                                                        End If
                                                        If SplitData.Length > 55 Then
                                                            .IepsImporte = GetDecimalValue(SplitData, 55)
                                                        End If
                                                        If SplitData.Length > 56 Then
                                                            .ISHPorciento = GetDecimalValue(SplitData, 56)
                                                        End If
                                                        If SplitData.Length > 57 Then
                                                            .ISHImporte = GetDecimalValue(SplitData, 57)
                                                        End If
                                                        .FacturakFileNameTXT = fInputFile.Name

                                                        ' When the branch prefix is exactly HOTEL,
                                                        ' ExtraNumerico1 and ExtraNumerico2 replace any ISH
                                                        ' values read from fields 56 and 57.
                                                        If gSystemConfig.SucursalPrefix = "HOTEL" Then
                                                            .ISHPorciento = .ExtraNumerico1
                                                            .ISHImporte = .ExtraNumerico2
                                                        End If

                                                    End With

                                                    ' Every line of the .cpo file is checked. Only lines
                                                    ' that are not blank and begin with ';' become
                                                    ' detail lines; any other line is ignored. Because
                                                    ' the first character is the separator, index 0 is
                                                    ' always empty and index 1 is not read, so the
                                                    ' quantity comes from index 2.
                                                    While Not SRFileTXT.EndOfStream
                                                        Data = SRFileTXT.ReadLine
                                                        Dim DetailData() As String = Split(Data, ";")
                                                        If DetailData IsNot Nothing AndAlso (Data.Trim <> String.Empty AndAlso Data.Substring(0, 1) = ";") Then
                                                            Dim detalleInfo As New CLS_OperacionDetalleInfo

                                                            With detalleInfo
                                                                .Cantidad = GetDecimalValue(DetailData, 2)
                                                                .Unidades = GetStringValue(DetailData, 3)
                                                                .Identificacion = GetStringValue(DetailData, 4)
                                                                .Codigo = GetStringValue(DetailData, 5)
                                                                .Descripcion = GetStringValue(DetailData, 6)
                                                                .ValorUnitario = GetDecimalValue(DetailData, 7)
                                                                .DescuentoPorciento = GetDecimalValue(DetailData, 8)
                                                                .DescuentoImporte = GetDecimalValue(DetailData, 9)
                                                                .IvaPorciento = GetDecimalValue(DetailData, 10)
                                                                .IvaImporte = GetDecimalValue(DetailData, 11)
                                                                .Importe = GetDecimalValue(DetailData, 12)
                                                                .Observaciones = GetStringValue(DetailData, 13)
                                                                ' Fields from index 14 on are optional and read only
                                                                ' when present. Shorter lines leave those properties
                                                                ' at their default values.
                                                                If DetailData.Length > 14 Then .Pedimento = GetStringValue(DetailData, 14)
                                                                If DetailData.Length > 15 Then .FhaPedimento = GetStringValue(DetailData, 15)
                                                                If DetailData.Length > 16 Then .AduanaPedimento = GetStringValue(DetailData, 16)
                                                                If DetailData.Length > 17 Then .IepsPorcentaje = GetDecimalValue(DetailData, 17)
                                                                If DetailData.Length > 18 Then .IepsImporte = GetDecimalValue(DetailData, 18)
                                                                If DetailData.Length > 19 Then .Observaciones2 = GetStringValue(DetailData, 19)
                                                                If DetailData.Length > 20 Then .Observaciones3 = GetStringValue(DetailData, 20)
                                                                If DetailData.Length > 21 Then .Observaciones4 = GetStringValue(DetailData, 21)
                                                                If DetailData.Length > 22 Then .Observaciones5 = GetStringValue(DetailData, 22)
                                                                If DetailData.Length > 23 Then .ExtraNumerico1 = GetDecimalValue(DetailData, 23)
                                                                If DetailData.Length > 24 Then .ExtraNumerico2 = GetDecimalValue(DetailData, 24)
                                                                If DetailData.Length > 25 Then .ExtraNumerico3 = GetDecimalValue(DetailData, 25)
                                                                If DetailData.Length > 26 Then .ExtraNumerico4 = GetDecimalValue(DetailData, 26)
                                                                If DetailData.Length > 27 Then .ExtraNumerico5 = GetDecimalValue(DetailData, 27)
                                                                ' Convert.ToBoolean makes any nonzero number True
                                                                ' and zero False.
                                                                If DetailData.Length > 28 Then .ExcluirDelCFD = Convert.ToBoolean(GetDecimalValue(DetailData, 28))
                                                                If DetailData.Length > 29 Then .ExcluirDeImpresion = Convert.ToBoolean(GetDecimalValue(DetailData, 29))
                                                            End With

                                                            operacionInfo.Detalle.Add(detalleInfo)
                                                        End If
                                                    End While
                                                    ' Both readers are closed before the files are
                                                    ' moved, because Windows will not move a file that
                                                    ' is still open.
                                                    SRFileDIG.Close()
                                                    SRFileTXT.Close()
                                                    SRFileDIG.Dispose()
                                                    SRFileTXT.Dispose()

                                                    ' The month folder is the input directory passed
                                                    ' through mod_path_, with the current date in the
                                                    ' _yyyyMM pattern added at the end. The series from
                                                    ' field 3, trimmed, becomes a subfolder under it.
                                                    ' For example, series A goes to <month folder>\A.
                                                    Dim CarpetaMes As String = String.Format("{0}{1}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"))
                                                    Dim DirectorioDestino As String = String.Format("{0}\{1}", CarpetaMes, SplitData(3).Trim)
                                                    ' The series comes from the file's contents, so the
                                                    ' resolved target must stay inside the month folder.
                                                    ' A series such as ..\x fails this check and sends
                                                    ' the pair to the error path before any folder is
                                                    ' created or any file is moved.
                                                    If Not IsInsideFolder(CarpetaMes, DirectorioDestino) Then
                                                        Throw New Exception("La serie del archivo no es un nombre de carpeta válido.")
                                                    End If
                                                    ' From this point DirectorioErr holds the archive
                                                    ' folder, so any error raised later gives that
                                                    ' folder to the error mover.
                                                    DirectorioErr = DirectorioDestino
                                                    If Not Directory.Exists(DirectorioErr) Then Directory.CreateDirectory(DirectorioErr)

                                                    ' The archived header file always gets the
                                                    ' upper-case .DIG extension, whatever case the
                                                    ' source file used.
                                                    Dim NewArchivoDIG As String = Path.Combine(DirectorioErr, Replace(fInputFile.Name, fInputFile.Extension, ".DIG"))
                                                    Dim NewArchivoTXT As String = Path.Combine(DirectorioErr, fInputFile.Name)

                                                    ' Files already in the archive with the same names
                                                    ' are deleted first, because File.Move does not
                                                    ' overwrite an existing file.
                                                    If File.Exists(NewArchivoDIG) Then File.Delete(NewArchivoDIG)
                                                    If File.Exists(NewArchivoTXT) Then File.Delete(NewArchivoTXT)

                                                    File.Move(ArchivoDIG, NewArchivoDIG)
                                                    File.Move(ArchivoTXT, NewArchivoTXT)

                                                    ' Insert runs only after both files have been moved.
                                                    ' If it throws, the files are already in the archive
                                                    ' folder when the error handler runs.
                                                    Insert(operacionInfo)

                                                End If
                                            End If
                                        Else
                                            Throw New Exception("No encontré la tabla de detalle.")
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' The readers are still open if the failure happened while
                                    ' reading, so they are released here before the files are
                                    ' moved to the error folder.
                                    If SRFileDIG IsNot Nothing Then
                                        SRFileDIG.Close()
                                        SRFileDIG.Dispose()
                                    End If
                                    If SRFileTXT IsNot Nothing Then
                                        SRFileTXT.Close()
                                        SRFileTXT.Dispose()
                                    End If
                                    Dim mensaje As String = "ErrorImportacion:" & fInputFile.Name & ":" & ex.Message

                                    ' The exception is wrapped, and the error helpers receive the
                                    ' file name and whatever archive folder was known at the time
                                    ' of failure. The loop then moves on, so one bad pair does not
                                    ' stop the rest of the run.
                                    ex = New CoreException(ex.Message, mensaje)
                                    CoreException.CoreException_MoverArchivosImportacion_AError(fInputFile.Name, DirectorioErr)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & fInputFile.Name, "")
                                    SetNewMensaje(mensaje)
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
                ' Configuration failures and failures while listing the directory are written to
                ' the console and thrown again with a method prefix.
                Dim StrMensaje As String = String.Format("CLS_FilesGenericDAO.ImportDocuments: {0}", ex.Message)

                System.Console.WriteLine(StrMensaje)
                Throw New Exception(StrMensaje)
            End Try
        End Sub

        ''' <summary>
        ''' Compares full absolute paths, with trailing separators removed and case ignored. The
        ''' separator is added before StartsWith so that a sibling is not taken for a child. For
        ''' example, with base C:\in\M, C:\in\M\A passes but C:\in\MA does not.
        ''' </summary>
        Private Shared Function IsInsideFolder(ByVal BaseFolder As String, ByVal TargetFolder As String) As Boolean
            Dim FullBase As String = Path.GetFullPath(BaseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
            Dim FullTarget As String = Path.GetFullPath(TargetFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
            Return String.Equals(FullTarget, FullBase, StringComparison.OrdinalIgnoreCase) OrElse
                FullTarget.StartsWith(FullBase & Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Reads the whole stream and splits it on '|'. When the reader is Nothing, the result is
        ''' Nothing.
        ''' </summary>
        Private Function SplitDataIntoStrings(ByVal mFile As StreamReader) As String()
            Dim ResultSplitStrings() As String = Nothing
            Dim data As String

            If mFile IsNot Nothing Then
                data = mFile.ReadToEnd
                If data IsNot Nothing Then
                    ResultSplitStrings = data.Split("|")
                End If
            End If
            Return ResultSplitStrings
        End Function
#End Region

#End Region

	End Class

#End Region

End Namespace
