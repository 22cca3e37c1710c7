' Imports invoice XML files from the configured input directory and archives each file it handles
' into a monthly folder built from that directory's path. ImportDocuments scans the folder once. A
' file whose name holds "Addenda" after its first character is deserialized into a
' cfdv3_2.Comprobante, mapped onto a CLS_InterfaseGenericOperationInfo record (header, taxes,
' document type, branch, series, receiver and lines), passed to Insert and then moved. Any other
' file is only moved. A failure while mapping one parsed file is handled for that file alone,
' while configuration and directory errors end the run with a wrapped exception.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.EntityObjects
Imports LORVAVEX.MINETRA.SP.DataAbstractionLayer
Imports System.IO

Namespace DataLayer.Interfaces
Partial Public Class CLS_BrirorelDAO
    Inherits CLS_GenericSQLInterfaseDAO

    ''' <summary>
    ''' Passes the connection string to the base class constructor; nothing else is set up here.
    ''' </summary>
    Public Sub New(ByVal SQLConnString As String)
        MyBase.New(SQLConnString)
    End Sub

    ''' <summary>
    ''' Needs the global gSystemConfig set, with InputDirectory filled, before the call; otherwise
    ''' one of the two exceptions at the end is raised and rewrapped by the outer catch.
    ''' </summary>
    Public Sub ImportDocuments()
        Try
            If gSystemConfig IsNot Nothing Then
                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    ' Declared outside the loop, so if a later file fails before its archive path
                    ' is built, the catch below still gets the path built for an earlier file.
                    Dim vFiles As String = ""
                    Dim ArchivoDestino As String
                    Dim vFileInfo As IO.FileInfo

                    ' Directory.GetFiles without a search option lists only files directly in the
                    ' folder, not in subfolders.
                    Dim vArchivos As String() = Directory.GetFiles(gSystemConfig.InputDirectory)
                    If vArchivos IsNot Nothing AndAlso vArchivos.Length > 0 Then
                        For Each vArchivo In vArchivos

                            ' Only the file name is checked, and "Addenda" must not be at its
                            ' start. Only these files are parsed. Every other file is moved to the
                            ' archive untouched.
                            If IO.Path.GetFileName(vArchivo).LastIndexOf("Addenda") > 0 Then
                                'Procesa el xml
                                vFileInfo = New IO.FileInfo(vArchivo)
                                Dim archivoXML As String = vArchivo

                                Dim sError As String = ""
                                Dim oComprobante As cfdv3_2.Comprobante = Nothing

                                Try
                                    ' Any exception here or in the mapping below is caught for
                                    ' this file only, and the loop goes on. If deserialization
                                    ' returns Nothing, neither branch runs and the file stays in
                                    ' the input directory.
                                    oComprobante = cfdv3_2.Comprobante.Deserialize(CLS_Xml.GetXMLString(archivoXML, sError))
                                    'Si se pudo deserializar la información del XML sigue procesando
                                    If (oComprobante IsNot Nothing) Then

                                        'Verifica que no se haya importado previamente
                                        Dim nroControl As String = vFileInfo.Name.Substring(0, vFileInfo.Name.LastIndexOf("Addenda") - 1)
                                        ' The control number is the file name up to the character
                                        ' just before the last "Addenda". For "A1234_Addenda.xml",
                                        ' LastIndexOf gives 6 and Substring(0, 5) yields "A1234".
                                        ' A missing series becomes a single space, and the pair is
                                        ' the lookup key.
                                        Dim FolioSerie As String = IIf(oComprobante.serie IsNot Nothing, oComprobante.serie, " ")
                                        ' If a record already exists for this control number and
                                        ' series, it is reused and its fields are overwritten
                                        ' below; otherwise a new one is built. Insert is called in
                                        ' both cases.
                                        Dim FacturakOperationInfo As CLS_InterfaseGenericOperationInfo = GetGenericSQLOperation(nroControl, FolioSerie)

                                        If (FacturakOperationInfo Is Nothing) Then
                                            FacturakOperationInfo = New CLS_InterfaseGenericOperationInfo
                                        End If

                                        With FacturakOperationInfo
                                            'FechaFactura
                                            .FechaFactura = oComprobante.fecha
                                            .InvoiceDate = oComprobante.fecha

                                            .CondicionesPago = ""

                                            ' FolioSerie
                                            .FolioSerie = FolioSerie

                                            .FormaPago = oComprobante.formaDePago

                                            .RfcEmisor = oComprobante.Emisor.rfc

                                            .esEditable = False

                                            .MetodoPago = oComprobante.metodoDePago

                                            ' Currency falls back to "MXN" and the exchange rate
                                            ' to 1 when absent. CDec throws on text it cannot read
                                            ' as a number, which sends the file to the inner
                                            ' catch.
                                            .Moneda = IIf(oComprobante.Moneda IsNot Nothing, oComprobante.Moneda, "MXN")
                                            If oComprobante.TipoCambio IsNot Nothing Then
                                                .Paridad = CDec(oComprobante.TipoCambio)
                                            Else
                                                .Paridad = 1
                                            End If

                                            .NumeroControl = nroControl
                                            .NumCtaPago = oComprobante.NumCtaPago

                                            ' Only the first transferred tax is read. Val parses
                                            ' the leading numeric part, so "16.00" gives 16, and
                                            ' text that does not start with a number gives 0.
                                            If oComprobante.Impuestos IsNot Nothing AndAlso oComprobante.Impuestos.Traslados IsNot Nothing AndAlso oComprobante.Impuestos.Traslados.Count > 0 Then
                                                Dim oTraslado As cfdv3_2.ComprobanteImpuestosTraslado
                                                oTraslado = oComprobante.Impuestos.Traslados(0)
                                                If oTraslado IsNot Nothing Then
                                                    Dim oImpuesto As New CLS_ImpuestoInfo
                                                    .TasaIva = oTraslado.tasa
                                                    .TotalIva = Val(oTraslado.importe)
                                                    oImpuesto.Importe = oTraslado.importe
                                                    oImpuesto.Tasa = oTraslado.tasa
                                                    .Impuestos.Add(oImpuesto)
                                                End If
                                            End If

                                            ' Reset first so that a reused record with no
                                            ' retention ends at 0. Only the first retention is
                                            ' read.
                                            .IvaRetenido = 0
                                            If oComprobante.Impuestos IsNot Nothing AndAlso oComprobante.Impuestos.Retenciones IsNot Nothing AndAlso oComprobante.Impuestos.Retenciones.Count > 0 Then
                                                Dim oRetencion As cfdv3_2.ComprobanteImpuestosRetencion

                                                oRetencion = oComprobante.Impuestos.Retenciones(0)
                                                If oRetencion IsNot Nothing Then
                                                    .IvaRetenido = Val(oRetencion.importe)
                                                End If
                                            End If

                                            .Subtotal = Val(oComprobante.subTotal)
                                            ' The document total already excludes retentions,
                                            ' so it is taken as is.
                                            .TotalImporte = oComprobante.total
                                            .esEditable = False


                                            Dim oTipoComprobanteBAL As New CLS_TipoComprobanteBAL

                                            ' The type is chosen by document kind: ingreso gives
                                            ' type 1 "F", egreso gives type 2 "CR", traslado gives
                                            ' type 3 "F", and any other kind falls back to type 1
                                            ' "F". Descripcion is then overwritten on the object
                                            ' that was returned.
                                            Select Case oComprobante.tipoDeComprobante
                                                Case cfdv3_2.ComprobanteTipoDeComprobante.ingreso
                                                    .TipoComprobante = oTipoComprobanteBAL.GetTipoComprobante(1)                       'Facura Prefactura
                                                    .TipoComprobante.Descripcion = "F"
                                                Case cfdv3_2.ComprobanteTipoDeComprobante.egreso
                                                    .TipoComprobante = oTipoComprobanteBAL.GetTipoComprobante(2)                       'Nota de credito Prefactura
                                                    .TipoComprobante.Descripcion = "CR"
                                                Case cfdv3_2.ComprobanteTipoDeComprobante.traslado
                                                    .TipoComprobante = oTipoComprobanteBAL.GetTipoComprobante(3)
                                                    .TipoComprobante.Descripcion = "F"
                                                Case Else
                                                    .TipoComprobante = oTipoComprobanteBAL.GetTipoComprobante(1)                       'Factura Prefactura
                                                    .TipoComprobante.Descripcion = "F"
                                            End Select

                                            'Obtener la sucursal CLS_SucursalInfo
                                            Dim oSucursalBAL As New CLS_SucursalBAL
                                            ' The branch is always looked up with id 1, and the
                                            ' same object is also assigned to ExpedidoEn further
                                            ' down.
                                            .Sucursal = oSucursalBAL.GetSucursal(1)

                                            'Obtener la serie 
                                            Dim oSerieBAL As New CLS_SerieBAL
                                            ' The series is looked up by FolioSerie, so a
                                            ' comprobante without a series searches for a single
                                            ' space.
                                            .Serie = oSerieBAL.GetSeriesBySerie(.FolioSerie)

                                            'Receptor
                                            .Receptor.Rfc = oComprobante.Receptor.rfc
                                            .Receptor.RazonSocial = oComprobante.Receptor.nombre
                                            ' Address fields are copied only when the receiver has
                                            ' an address. The postal code goes through Val, so
                                            ' "06600" is stored as 6600.
                                            If oComprobante.Receptor.Domicilio IsNot Nothing Then
                                            .Receptor.DomicilioFical.Calle = oComprobante.Receptor.Domicilio.calle
                                            .Receptor.DomicilioFical.CodigoPostal = Val(oComprobante.Receptor.Domicilio.codigoPostal)
                                            .Receptor.DomicilioFical.Colonia = oComprobante.Receptor.Domicilio.colonia
                                            .Receptor.DomicilioFical.Estado = oComprobante.Receptor.Domicilio.estado
                                            .Receptor.DomicilioFical.Localidad = oComprobante.Receptor.Domicilio.localidad
                                            .Receptor.DomicilioFical.Municipio = oComprobante.Receptor.Domicilio.municipio
                                            .Receptor.DomicilioFical.noExterior = oComprobante.Receptor.Domicilio.noExterior
                                            .Receptor.DomicilioFical.Pais = oComprobante.Receptor.Domicilio.pais
                                            End If

                                            .ExpedidoEn = .Sucursal

                                            .FacturakFileNameTXT = vFileInfo.Name
                                            ' Cleared so that a reused record holds only this
                                            ' file's lines.
                                            .Detalle.Clear()

                                            ' Each concept becomes one detail line. A blank unit
                                            ' is stored as "No Aplica".
                                            For i As Integer = 0 To oComprobante.Conceptos.Count - 1
                                                Dim oConcepto As cfdv3_2.ComprobanteConcepto
                                                oConcepto = oComprobante.Conceptos(i)
                                                Dim oOperacionDetalle As New CLS_OperacionDetalleInfo

                                                oOperacionDetalle.Cantidad = oConcepto.cantidad
                                                oOperacionDetalle.Unidades = IIf(oConcepto.unidad.Trim = "", "No Aplica", oConcepto.unidad)
                                                oOperacionDetalle.Descripcion = oConcepto.descripcion
                                                oOperacionDetalle.Importe = oConcepto.importe
                                                oOperacionDetalle.ValorUnitario = oConcepto.valorUnitario

                                                .Detalle.Add(oOperacionDetalle)
                                            Next

                                            'mueve el archivo procesado al directorio de procesados
                                            vFiles = $"{mod_path_(gSystemConfig.InputDirectory)}{Format(Now, "_yyyyMM")}\{""}"
                                            ' The archive folder is the input directory passed
                                            ' through mod_path_, followed by an underscore, the
                                            ' current four-digit year and two-digit month, and a
                                            ' backslash. The month therefore comes from when the
                                            ' file is processed, and the folder is created on
                                            ' first use.
                                            If Not Directory.Exists(vFiles) Then
                                                Directory.CreateDirectory(vFiles)
                                            End If

                                            ArchivoDestino = Path.Combine(vFiles, vFileInfo.Name)
                                            ' This replaces the bare name set above with the
                                            ' archived path, where the file is moved once it is
                                            ' stored.
                                            .FacturakFileNameTXT = $"{mod_path_(vFiles)}{vFileInfo.Name}"

                                            ' Insert runs before the move, so an insert failure
                                            ' reaches the catch with the file still in the
                                            ' input folder.
                                            Insert(FacturakOperationInfo)

                                            ' File.Move throws when the target exists, so an
                                            ' archived copy with the same name is deleted first
                                            ' and replaced by the new file.
                                            If File.Exists(ArchivoDestino) Then File.Delete(ArchivoDestino)
                                            File.Move(vArchivo, $"{mod_path_(vFiles)}{vFileInfo.Name}")
                                        End With

                                    End If
                                Catch ex As Exception
                                    ' The message carries the full file path. The file is passed
                                    ' to the error mover together with the current archive folder,
                                    ' an error mail is sent, and the message is stored with
                                    ' SetNewMensaje before the loop goes on to the next file.
                                    Dim sMensajeError = "ErrorImportacion:" & vArchivo & ":" & ex.Message
                                    ex = New CoreException(ex.Message, sMensajeError)
                                    CoreException.CoreException_MoverArchivosImportacion_AError(vArchivo, vFiles)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & vArchivo, "")
                                    SetNewMensaje(sMensajeError)
                                End Try

                            Else
                                ' Non-matching files are archived the same way without being read.
                                ' A failure here is not caught per file, so it reaches the outer
                                ' catch and stops the remaining files.
                                Dim FileArchivo As New IO.FileInfo(vArchivo)

                                'mueve el archivo procesado al directorio de procesados
                                vFiles = $"{mod_path_(gSystemConfig.InputDirectory)}{Format(Now, "_yyyyMM")}\{""}"
                                If Not Directory.Exists(vFiles) Then
                                    Directory.CreateDirectory(vFiles)
                                End If

                                ArchivoDestino = Path.Combine(vFiles, FileArchivo.Name)
                                If File.Exists(ArchivoDestino) Then File.Delete(ArchivoDestino)
                                File.Move(vArchivo, $"{mod_path_(vFiles)}{FileArchivo.Name}")

                            End If
                        Next
                    End If
                Else
                    ' Raised when the configuration exists but has no input directory; the outer
                    ' catch rewraps it.
                    Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                End If
            Else
                ' Raised when gSystemConfig is Nothing.
                Throw New Exception("Debe completar la configuración de la interface.")
            End If
        Catch ex As Exception
            ' Prefixes the class and method name, writes the text to the console and throws a new
            ' Exception carrying only that message text.
            Dim sMsg = $"CLS_BrirorelDAO.ImportDocuments: {ex.Message}"
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try
    End Sub


End Class
End Namespace
