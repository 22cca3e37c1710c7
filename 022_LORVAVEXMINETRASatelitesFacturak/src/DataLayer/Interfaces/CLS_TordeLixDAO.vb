' Imports invoice data from CSV file sets in the configured input directory and inserts one
' operation record per header row. ImportDocuments finds each header file, derives its companion
' detail and serial-number file names, and builds a CLS_InterfaseGenericOperationInfo from each
' header row. It attaches the detail rows whose folio matches, then merges pedimento and note
' values from the serial-number file into the matching detail items before calling Insert. Each
' file set is then moved to a monthly backup folder, and a failure in one set is reported without
' stopping the others. GetStringValue and GetCompanyEmisorRfc supply the column values and the
' issuer RFC.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports System.IO
Imports System.Text

Namespace DataLayer.Interfaces
    Partial Public Class CLS_TordeLixDAO
        Inherits CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Builds the DAO with the base class's default setup and no explicit connection string.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Passes the given connection string to the base DAO.
        ''' </summary>
        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub
        ''' <summary>
        ''' Importar todos los archivos existentes.
        ''' </summary>
        Public Sub ImportDocuments()
            ' Any exception from the configuration checks, or from the file listing, reaches the
            ' outer catch, which adds the class and method prefix and rethrows it. Failures inside
            ' a single file set are caught per file and do not reach this level.
            Try
                ' Both gSystemConfig and its InputDirectory must be set, or a descriptive
                ' exception is thrown and nothing is read.
                If gSystemConfig IsNot Nothing Then
                    If (Not String.IsNullOrEmpty(gSystemConfig.InputDirectory)) Then
                        Dim cfg As CLS_ConfiguracionInfo = New CLS_ConfiguracionInfo()
                        Dim cfgBAL As CLS_ConfiguracionBAL = New CLS_ConfiguracionBAL()
                        ' Stays empty until the backup path is built, so the error handler gets an
                        ' empty directory when a file fails before that point.
                        Dim BackupDir As String = ""
                        '########################
                        Dim xmlFiles As String() = Directory.GetFiles(gSystemConfig.InputDirectory, "Header*.csv")
                        ' An empty directory gives no work and no error.
                        If xmlFiles IsNot Nothing AndAlso xmlFiles.Length > 0 Then
                            For Each xmlfile As String In xmlFiles
                                Dim fi As FileInfo = New FileInfo(xmlfile)
                                ' This try covers a single file set, so one bad file is reported
                                ' and skipped while the loop goes on to the next header file.
                                Try
                                    ' The search pattern can also match longer extensions that
                                    ' begin with .csv, so this case-insensitive test keeps only
                                    ' names whose extension is exactly .csv.
                                    If String.Compare(fi.Extension, ".csv", True) = 0 Then
                                        Dim fileHead As String = fi.FullName
                                        ' Companion names come from swapping the word in the full
                                        ' path. For example, Header_001.csv pairs with
                                        ' Detail_001.csv and SerialNumbers_001.csv.
                                        Dim fileDet As String = Replace(fi.FullName, "Header", "Detail")
                                        Dim fileSNs As String = Replace(fi.FullName, "Header", "SerialNumbers")
                                        ' Rows are imported only when both the header file and the
                                        ' detail file exist. The serial-number file is optional.
                                        If (File.Exists(fileHead) AndAlso File.Exists(fileDet)) Then
                                            Dim headFile As String() = File.ReadAllLines(fileHead, Encoding.UTF8)
                                            Dim detFile As String() = File.ReadAllLines(fileDet, Encoding.UTF8)
                                            If File.Exists(fileSNs) Then
                                                Dim SNFile As String() = File.ReadAllLines(fileDet, Encoding.UTF8)
                                            End If
                                            If (headFile IsNot Nothing And headFile.Length > 0) Then
                                                ' Every header line becomes one document. The whole
                                                ' detail file is scanned again for each header line.
                                                For Each headline As String In headFile
                                                    ' Fields are split on plain commas, so column
                                                    ' positions shift if a value contains a comma. The
                                                    ' quotes are removed later by GetStringValue.
                                                    Dim DataHead As String() = headline.Split(","c)

                                                    Dim CfdiData As CLS_InterfaseGenericOperationInfo = New CLS_InterfaseGenericOperationInfo()
                                                    ' Looked up again for each row. An empty RFC is used
                                                    ' when the company can't be read.
                                                    CfdiData.RfcEmisor = GetCompanyEmisorRfc()
                                                    CfdiData.Version = "3.3"
                                                    ' The sign of column 4 sets the document type. A
                                                    ' value of -150.00 gives "CR" and serie "NC", while
                                                    ' 150.00 gives "F" and "SE". A non-numeric value
                                                    ' throws here and fails the whole file set.
                                                    CfdiData.TipoComprobante.Descripcion = IIf(CDbl(GetStringValue(DataHead, 4)) < 0, "CR", "F")
                                                    CfdiData.FolioNumber = GetDecimalValue(DataHead, 2)
                                                    CfdiData.FolioSerie = IIf(CDbl(GetStringValue(DataHead, 4)) < 0, "NC", "SE")
                                                    CfdiData.Sucursal.Id = 1
                                                    CfdiData.FormaPago = "99"
                                                    CfdiData.CondicionesPago = ""
                                                    CfdiData.MetodoPago = "PPD"
                                                    CfdiData.MotivoDescuento = ""
                                                    ' "MXP" is rewritten to "MXN". Any other currency
                                                    ' code passes through unchanged.
                                                    CfdiData.Moneda = IIf(GetStringValue(DataHead, 33) = "MXP", "MXN", GetStringValue(DataHead, 33))
                                                    ' A zero or missing rate in column 43 becomes 1, so
                                                    ' the inversion below never divides by zero.
                                                    CfdiData.Paridad = IIf(GetDecimalValue(DataHead, 43) = 0, 1, GetDecimalValue(DataHead, 43))
                                                    'Corrección de Paridad Invertida.
                                                    If CfdiData.Moneda = "USD" AndAlso CfdiData.Paridad < 1 Then
                                                        CfdiData.Paridad = 1 / CfdiData.Paridad
                                                    End If
                                                    ' NumeroControl keeps the column 2 value even after
                                                    ' FolioNumber is replaced below. The serial-number
                                                    ' rows are matched against it.
                                                    CfdiData.NumeroControl = GetDecimalValue(DataHead, 2)
                                                    CfdiData.NumeroOrden = GetStringValue(DataHead, 2)

                                                    CfdiData.NumeroRemision = GetStringValue(DataHead, 1)
                                                    CfdiData.TipoRelacionCFDIRelacionado = ""
                                                    CfdiData.UUIDCFDIRelacionado = ""

                                                    CfdiData.Receptor.Rfc = GetStringValue(DataHead, 21)
                                                    CfdiData.Receptor.NombreComercial = GetStringValue(DataHead, 22)
                                                    CfdiData.Receptor.RazonSocial = GetStringValue(DataHead, 22)
                                                    CfdiData.Receptor.DomicilioFical.Calle = GetStringValue(DataHead, 24)
                                                    CfdiData.Receptor.DomicilioFical.noExterior = GetStringValue(DataHead, 25)
                                                    CfdiData.Receptor.DomicilioFical.noInterior = GetStringValue(DataHead, 26)
                                                    CfdiData.Receptor.DomicilioFical.Referencia = ""
                                                    CfdiData.Receptor.DomicilioFical.Colonia = GetStringValue(DataHead, 27)
                                                    CfdiData.Receptor.DomicilioFical.Localidad = ""
                                                    CfdiData.Receptor.DomicilioFical.Municipio = GetStringValue(DataHead, 28)
                                                    CfdiData.Receptor.DomicilioFical.Estado = GetStringValue(DataHead, 29)
                                                    CfdiData.Receptor.DomicilioFical.Pais = GetStringValue(DataHead, 30)
                                                    CfdiData.Receptor.DomicilioFical.CodigoPostal = GetStringValue(DataHead, 31)
                                                    CfdiData.Receptor.Email = GetStringValue(DataHead, 32)

                                                    CfdiData.EntregarA.NombreComercial = ""
                                                    CfdiData.EntregarA.RazonSocial = ""
                                                    CfdiData.EntregarA.DomicilioFical.Calle = ""
                                                    CfdiData.EntregarA.DomicilioFical.Estado = ""
                                                    CfdiData.EntregarA.DomicilioFical.Pais = ""

                                                    CfdiData.ResidenciaFiscal = ""
                                                    CfdiData.NumRegIdTrib = ""
                                                    CfdiData.UsoCFDI = "P01"

                                                    ' For "CR" documents the amounts from columns 4, 7
                                                    ' and 20 are negated, so a credit with column 4 =
                                                    ' -150.00 is stored with Subtotal 150.00.
                                                    CfdiData.Subtotal = IIf(CfdiData.TipoComprobante.Descripcion = "CR", GetDecimalValue(DataHead, 4) * -1, GetDecimalValue(DataHead, 4))
                                                    CfdiData.DescuentoPorciento = 0
                                                    CfdiData.DescuentoImporte = 0
                                                    CfdiData.IepsPorciento = 0
                                                    CfdiData.IepsImporte = 0
                                                    CfdiData.ISHPorciento = 0
                                                    CfdiData.ISHImporte = 0
                                                    CfdiData.IvaRetenido = 0
                                                    CfdiData.IsrRetenido = 0
                                                    ' Column 6 holds the rate as a fraction, so 0.16 is
                                                    ' stored as 16.
                                                    CfdiData.TasaIva = GetDecimalValue(DataHead, 6) * 100
                                                    CfdiData.TotalIva = IIf(CfdiData.TipoComprobante.Descripcion = "CR", GetDecimalValue(DataHead, 7) * -1, GetDecimalValue(DataHead, 7))
                                                    CfdiData.TotalImporte = IIf(CfdiData.TipoComprobante.Descripcion = "CR", GetDecimalValue(DataHead, 20) * -1, GetDecimalValue(DataHead, 20))

                                                    CfdiData.Observaciones1 = GetStringValue(DataHead, 3)
                                                    CfdiData.Observaciones2 = GetStringValue(DataHead, 41)
                                                    CfdiData.Observaciones3 = ""
                                                    CfdiData.Observaciones4 = ""
                                                    CfdiData.Observaciones5 = ""
                                                    CfdiData.Observaciones6 = ""
                                                    CfdiData.Observaciones7 = ""
                                                    CfdiData.Observaciones8 = ""
                                                    CfdiData.Observaciones9 = ""
                                                    CfdiData.Observaciones10 = ""
                                                    CfdiData.ExtraNumerico1 = 0
                                                    CfdiData.ExtraNumerico2 = 0
                                                    CfdiData.ExtraNumerico3 = 0
                                                    CfdiData.ExtraNumerico4 = 0
                                                    CfdiData.ExtraNumerico5 = 0
                                                    CfdiData.ExtraNumerico6 = 0
                                                    CfdiData.ExtraNumerico7 = 0
                                                    CfdiData.ExtraNumerico8 = 0
                                                    CfdiData.ExtraNumerico9 = 0
                                                    CfdiData.ExtraNumerico10 = 0
                                                    CfdiData.esEditable = False

                                                    CfdiData.NumCtaPago = ""
                                                    CfdiData.SerieFolioFiscalOriginal = ""
                                                    CfdiData.FolioFiscalOriginal = ""
                                                    CfdiData.MontoFolioFiscalOriginal = 0
                                                    ' A fixed placeholder date that marks the
                                                    ' original-folio date as empty.
                                                    CfdiData.FechaFolioFiscalOriginal = CDate("01/01/01") 'Fecha vacio.
                                                    CfdiData.MontoCFDisRelacionados = 0
                                                    ' Records which header file produced this document.
                                                    CfdiData.FacturakFileNameTXT = fi.Name

                                                    For Each detailLine As String In detFile
                                                        Dim DataDetails As String() = Split(detailLine, ",")

                                                        'Evaluación de linea válida.
                                                        If detailLine.Trim() <> String.Empty AndAlso Not DataDetails Is Nothing AndAlso CfdiData.FolioNumber = GetStringValue(DataDetails, 1) Then
                                                            Dim CFDDet As CLS_OperacionDetalleInfo = New CLS_OperacionDetalleInfo()
                                                            CFDDet.ClaveProdServ = GetStringValue(DataDetails, 14)
                                                            ' Quantity, line VAT and amount are negated for "CR"
                                                            ' documents, matching the sign handling of the
                                                            ' header totals.
                                                            CFDDet.Cantidad = IIf(CfdiData.TipoComprobante.Descripcion = "CR", GetDecimalValue(DataDetails, 4) * -1, GetDecimalValue(DataDetails, 4))
                                                            CFDDet.ClaveUnidad = GetStringValue(DataDetails, 5)
                                                            ' The same column 5 value fills both the unit key
                                                            ' and the unit text.
                                                            CFDDet.Unidades = GetStringValue(DataDetails, 5)

                                                            CFDDet.Identificacion = GetStringValue(DataDetails, 6)
                                                            CFDDet.Codigo = GetStringValue(DataDetails, 7)
                                                            CFDDet.Descripcion = GetStringValue(DataDetails, 8)
                                                            CFDDet.ValorUnitario = GetDecimalValue(DataDetails, 10)
                                                            CFDDet.DescuentoPorciento = 0
                                                            CFDDet.DescuentoImporte = 0
                                                            ' Like the header rate, the fraction in column 15 is
                                                            ' scaled to a percentage.
                                                            CFDDet.IvaPorciento = GetDecimalValue(DataDetails, 15) * 100
                                                            CFDDet.IvaImporte = IIf(CfdiData.TipoComprobante.Descripcion = "CR", GetDecimalValue(DataDetails, 16) * -1, GetDecimalValue(DataDetails, 16))
                                                            CFDDet.IepsPorcentaje = 0
                                                            CFDDet.IepsImporte = 0
                                                            CFDDet.Importe = IIf(CfdiData.TipoComprobante.Descripcion = "CR", GetDecimalValue(DataDetails, 11) * -1, GetDecimalValue(DataDetails, 11))
                                                            CFDDet.IVARetPorcentaje = 0
                                                            CFDDet.IVARetImporte = 0
                                                            CFDDet.ISRRetPorcentaje = 0
                                                            CFDDet.ISRRetImporte = 0
                                                            CFDDet.Pedimento = ""
                                                            CFDDet.FhaPedimento = ""
                                                            CFDDet.AduanaPedimento = ""
                                                            CFDDet.Observaciones = ""
                                                            CFDDet.Observaciones2 = ""
                                                            CFDDet.Observaciones3 = ""
                                                            CFDDet.Observaciones4 = ""
                                                            CFDDet.Observaciones5 = ""
                                                            CFDDet.Observaciones6 = ""
                                                            CFDDet.Observaciones7 = ""
                                                            CFDDet.Observaciones8 = ""
                                                            CFDDet.Observaciones9 = ""
                                                            CFDDet.Observaciones10 = ""
                                                            ' Column 3 is kept in ExtraNumerico1 because the
                                                            ' serial-number rows use it to find their item.
                                                            ' Column 12 is kept in ExtraNumerico2 and becomes
                                                            ' the folio below.
                                                            CFDDet.ExtraNumerico1 = GetDecimalValue(DataDetails, 3)
                                                            CFDDet.ExtraNumerico2 = GetDecimalValue(DataDetails, 12)
                                                            CFDDet.ExtraNumerico3 = 0
                                                            CFDDet.ExtraNumerico4 = 0
                                                            CFDDet.ExtraNumerico5 = 0
                                                            CFDDet.ExtraNumerico6 = 0
                                                            CFDDet.ExtraNumerico7 = 0
                                                            CFDDet.ExtraNumerico8 = 0
                                                            CFDDet.ExtraNumerico9 = 0
                                                            CFDDet.ExtraNumerico10 = 0
                                                            CFDDet.ExcluirDelCFD = False
                                                            CFDDet.ExcluirDeImpresion = False

                                                            ' Items keep the order of the detail file. The
                                                            ' serial-number lookup below relies on their
                                                            ' positions in this list.
                                                            CfdiData.Detalle.Add(CFDDet)
                                                        End If
                                                    Next

                                                    'Se mueve el Valor de Extranumerico2 porque existe una tendencia de que el Folio no sea igual a la columna2.
                                                    CfdiData.FolioNumber = CfdiData.Detalle(0).ExtraNumerico2

                                                    'Leer pedimentos.
                                                    If File.Exists(fileSNs) Then
                                                        ' Read again for every header row and filtered by
                                                        ' NumeroControl, so only this document's serial rows
                                                        ' are merged.
                                                        Dim SNFile As String() = File.ReadAllLines(fileSNs, Encoding.UTF8)
                                                        For Each SNline As String In SNFile
                                                            Dim SNDataDetails As String() = Split(SNline, ",")
                                                            ' A serial row applies when its column 2 equals the
                                                            ' header's column 2 value, which is stored in
                                                            ' NumeroControl.
                                                            If Not SNDataDetails Is Nothing AndAlso SNDataDetails.Count() > 0 AndAlso CfdiData.NumeroControl = GetStringValue(SNDataDetails, 2) Then
                                                                'Buscar la partida de la serie.
                                                                Dim PartidaIndice As Decimal = 0
                                                                ' The loop stops at the first item whose
                                                                ' ExtraNumerico1 (detail column 3) equals serial
                                                                ' column 4. When no item matches, PartidaIndice
                                                                ' stays 0 and the data goes to the first item.
                                                                Dim Contador As Integer = 0
                                                                For Each det As CLS_OperacionDetalleInfo In CfdiData.Detalle
                                                                    If det.ExtraNumerico1 = GetDecimalValue(SNDataDetails, 4) Then
                                                                        PartidaIndice = Contador
                                                                        Exit For
                                                                    End If
                                                                    Contador += 1
                                                                Next

                                                                'Guardar pedimento en el Item.
                                                                Dim ItemPart As CLS_OperacionDetalleInfo = CfdiData.Detalle(PartidaIndice)
                                                                Dim PedimentoRepetido As Boolean = False
                                                                ' Splitting an empty Pedimento gives one empty
                                                                ' entry, so the first real pedimento is never
                                                                ' treated as a duplicate.
                                                                Dim Pedimentos As Object = Split(ItemPart.Pedimento, ",")
                                                                ' Column 6 is stripped of quotes. A value with no
                                                                ' double space is regrouped by inserting two spaces
                                                                ' at positions 2, 6 and 12.
                                                                Dim NewPed As String = Replace(GetStringValue(SNDataDetails, 6), """", "")
                                                                If Not NewPed.Contains("  ") Then
                                                                    ' Example: 123456789012345 becomes 12  34  5678
                                                                    ' 9012345. Each later position counts the spaces
                                                                    ' already added, and a value shorter than 8
                                                                    ' characters makes the last Insert throw and fail
                                                                    ' the file set.
                                                                    NewPed = NewPed.Insert(2, "  ")
                                                                    NewPed = NewPed.Insert(6, "  ")
                                                                    NewPed = NewPed.Insert(12, "  ")
                                                                End If

                                                                ' An exact match against any existing entry marks
                                                                ' the new value as repeated. For example, existing
                                                                ' "A,B" with a new "B" is repeated.
                                                                For Each ped As String In Pedimentos
                                                                    If NewPed = ped Then
                                                                        PedimentoRepetido = True
                                                                    End If
                                                                Next
                                                                ' A repeated value leaves the list unchanged.
                                                                ' Otherwise it is appended with a comma, so "A,B"
                                                                ' plus "C" gives "A,B,C", or the value becomes the
                                                                ' first entry when the list is empty.
                                                                If PedimentoRepetido Then
                                                                    NewPed = ItemPart.Pedimento
                                                                Else
                                                                    If Not String.IsNullOrEmpty(ItemPart.Pedimento) Then
                                                                        NewPed = ItemPart.Pedimento & "," & NewPed
                                                                    End If
                                                                End If
                                                                'Guardar las Notas (Observaciones) de las series.
                                                                Dim NewNota As String = ItemPart.Observaciones
                                                                ' Unlike pedimentos, notes from column 5 are
                                                                ' appended without a duplicate check. The first note
                                                                ' has no leading comma, and each later one is joined
                                                                ' with a comma.
                                                                If String.IsNullOrEmpty(NewNota) Then
                                                                    NewNota = NewNota & GetStringValue(SNDataDetails, 5)
                                                                Else
                                                                    NewNota = NewNota & "," & GetStringValue(SNDataDetails, 5)
                                                                End If
                                                                ItemPart.Observaciones = NewNota
                                                                ItemPart.Pedimento = NewPed
                                                                ' This clears only the local variable. The values
                                                                ' assigned to the item above are what Insert
                                                                ' receives through CfdiData.Detalle.
                                                                ItemPart = Nothing
                                                            End If
                                                        Next
                                                    End If

                                                    ' Each header row is inserted as soon as it is
                                                    ' built. If a later row fails, the rows already
                                                    ' inserted from this file stay inserted while the
                                                    ' file set takes the error path.
                                                    Insert(CfdiData)
                                                Next
                                            End If
                                        End If

                                        ' The backup folder is the input directory path as
                                        ' returned by Funciones.mod_path_, with an underscore,
                                        ' four-digit year and two-digit month appended. It is
                                        ' created on first use, so files are grouped by the month
                                        ' of import.
                                        BackupDir = String.Format("{0}{1}", Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"))
                                        If Not Directory.Exists(BackupDir) Then
                                            Directory.CreateDirectory(BackupDir)
                                        End If
                                        ' This block also runs when the detail file was missing.
                                        ' In that case the header is moved first, and then the
                                        ' detail move throws into the per-file catch.
                                        Dim PathHead As String = System.IO.Path.Combine(BackupDir, fi.Name)
                                        Dim PathDet As String = System.IO.Path.Combine(BackupDir, Replace(fi.Name, "Header", "Detail"))
                                        Dim PathSNs As String = System.IO.Path.Combine(BackupDir, Replace(fi.Name, "Header", "SerialNumbers"))
                                        ' Copies with the same names already in the backup folder
                                        ' are deleted first, because File.Move fails when the
                                        ' destination file exists.
                                        If File.Exists(PathHead) Then
                                            File.Delete(PathHead)
                                        End If
                                        If File.Exists(PathDet) Then
                                            File.Delete(PathDet)
                                        End If
                                        If File.Exists(PathSNs) Then
                                            File.Delete(PathSNs)
                                        End If

                                        ' Moving the files out of the input directory stops a
                                        ' later run from importing the same set again.
                                        File.Move(fileHead, PathHead)
                                        File.Move(fileDet, PathDet)
                                        ' The serial-number file is moved only when it exists,
                                        ' since it is optional.
                                        If File.Exists(fileSNs) Then
                                            File.Move(fileSNs, PathSNs)
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' The message combines the file name and the exception text.
                                    ' It is passed to SetNewMensaje after the move and email
                                    ' helpers are called.
                                    Dim ErrorMsg As String = "ErrorImportacion:" & fi.Name & ":" & ex.Message
                                    ex = New CoreException(ex.Message, ErrorMsg)
                                    ' Receives the file name and BackupDir, which is still empty
                                    ' when the failure happened before the backup path was built.
                                    CoreException.CoreException_MoverArchivosImportacion_AError(fi.Name, BackupDir)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & fi.Name, "")
                                    SetNewMensaje(ErrorMsg)
                                End Try
                            Next
                        End If

                        '########################
                    Else
                        ' Both configuration checks raise their own messages. The outer catch then
                        ' prefixes them with the method name.
                        Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                    End If
                Else
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If

            Catch ex As Exception
                ' Every error leaving ImportDocuments is written to the console and rethrown as a
                ' new Exception carrying only the prefixed message.
                Dim msg As String = String.Format("CLS_TordeLixDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(msg) : Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the RFC of the company read through CLS_CompaniaBAL with the system connection
        ''' string. It returns an empty string when no company is returned or the lookup throws, so
        ''' the import continues without an issuer RFC.
        ''' </summary>
        Private Function GetCompanyEmisorRfc() As String
            Dim emisorRfc As String = String.Empty
            Try
                Dim oCompaniaBAL As CLS_CompaniaBAL = New CLS_CompaniaBAL With {.ConnectionString = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString}
                Dim compania As CLS_CompaniaInfo = oCompaniaBAL.GetCompaniaInfo()
                If Not compania Is Nothing Then emisorRfc = compania.Rfc
                Return emisorRfc
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function
        ''' <summary>
        ''' Retorna un valor texto de un dato.
        ''' </summary>
        Private Function GetStringValue(ByVal DataArray As String(), ByVal Position As Integer) As String
            ' Positions are zero-based. A valid index returns the field trimmed with all double
            ' quotes removed, so "ABC010101XYZ" in quotes becomes ABC010101XYZ.
            Try
                If (Not DataArray Is Nothing AndAlso DataArray.Length > 0) Then
                    ' An index past the last field throws instead of returning a default. Because
                    ' of this, a header or detail line with too few columns fails its whole file
                    ' set in ImportDocuments.
                    If (DataArray.Length > Position) Then
                        Return DataArray(Position).ToString().Trim().Replace("""", "")
                    Else
                        Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                    End If
                Else
                    ' A null or empty array also throws, with a different message.
                    Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
                End If
            Catch ex As Exception
                ' Both error cases are written to the console and rethrown with a prefix, so the
                ' caller's catch receives the wrapped message.
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetStringValue: {0}", ex.Message)
                Console.WriteLine(msg) : Throw New Exception(msg)
            End Try
        End Function

    End Class
End Namespace
