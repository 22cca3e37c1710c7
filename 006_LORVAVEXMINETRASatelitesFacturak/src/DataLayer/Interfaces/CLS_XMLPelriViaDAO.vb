' Scans the configured input folder for XML invoice files and turns each one into a generic
' operation record. Each file is deserialized into a Comprobante, and its header, taxes, receiver
' address and line items are copied onto the record before the inherited Insert stores it. The
' file is then moved into an archive folder for its month and serie. A failure in one file is
' reported and the loop goes on, while missing configuration or a folder-level error is logged and
' rethrown. gSystemConfig must be loaded before ImportDocuments is called.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.Funciones

Namespace DataLayer.Interfaces
    Public Class CLS_XMLPelriViaDAO
        Inherits CLS_GenericSQLInterfaseDAO
        Public Const BookName As String = ""

        Public Sub New()
        End Sub
        ''' <summary>
        ''' The connection string is handed straight to the base DAO constructor; nothing else is
        ''' set up here.
        ''' </summary>
        Public Sub New(SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub

        ''' <summary>
        ''' Extrae los folios de los archivos XML para importarlos a la BD.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ImportDocuments()
            Try
                If gSystemConfig IsNot Nothing Then
                    'buscar archivos en el directorio de entradas
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        ' Declared outside the file loop so the per-file Catch can pass it on; it
                        ' keeps the folder from an earlier file until this file reaches the
                        ' archive step, and it is empty before the first file gets there.
                        Dim vPathToSave As String = ""

                        ' Only the top level of the folder is searched, for names matching *.xml;
                        ' if GetFiles throws, the outer Catch handles it.
                        Dim vFiles As String() = Directory.GetFiles(gSystemConfig.InputDirectory, "*.xml")
                        If vFiles IsNot Nothing AndAlso vFiles.Length > 0 Then
                            For Each vFile As String In vFiles
                                Dim vInputFileINFO As New FileInfo(vFile)
                                'OBTENGO EL CONTENIDO COMPLETO DEL DOCUMENTO XML A IMPORTAR
                                Dim vRuta As String = vFile
                                Dim vXML As XMLPelriVia.Comprobante
                                Dim vXMLError As String = ""
                                ' Deserializing runs inside the per-file Try, so a read or parse
                                ' failure here goes to the per-file handler and the loop goes on.
                                Try
                                    vXML = XMLPelriVia.Comprobante.Deserialize(CLS_Xml.GetXMLString(vRuta, vXMLError))

                                    ' When deserialization yields Nothing, the file is neither
                                    ' inserted nor moved, so it stays in the input folder and is
                                    ' read again on the next run.
                                    If vXML IsNot Nothing Then
                                        'se crea una intancia del objeto general de interfase para copiarle los datos
                                        Dim vFolio As String = vXML.folio
                                        Dim vSerie As String = vXML.serie
                                        ' A record that already exists for the same folio and
                                        ' serie is reused, so re-importing a document overwrites
                                        ' that record's fields; a blank instance is used only when
                                        ' none is found.
                                        Dim vOperationInfo As CLS_InterfaseGenericOperationInfo = GetGenericSQLOperation(vFolio, vSerie)
                                        If vOperationInfo Is Nothing Then
                                            vOperationInfo = New CLS_InterfaseGenericOperationInfo
                                        End If

                                        With vOperationInfo
                                            ' Both invoice dates take the time of import, not a
                                            ' date from the XML.
                                            .FechaFactura = Now
                                            .InvoiceDate = Now
                                            .CondicionesPago = ""
                                            .FolioSerie = vSerie
                                            .FormaPago = vXML.formaDePago
                                            .RfcEmisor = vXML.Emisor(0).rfc
                                            .esEditable = True
                                            .MetodoPago = vXML.metodoDePago
                                            ' Only a tipoMoneda of "MN", trimmed and compared in
                                            ' upper case, gives MXN; any other value, such as
                                            ' "DLS", gives USD; a Nothing extras element gives
                                            ' MXN. Paridad is set to 1 whatever the currency.
                                            Dim vExtras As XMLPelriVia.ComprobanteCamposExtras = vXML.CamposExtras(0)
                                            If vExtras Is Nothing Then
                                                .Moneda = "MXN"
                                            Else
                                                .Moneda = IIf(vExtras.tipoMoneda.Trim.ToUpper() = "MN", "MXN", "USD")
                                            End If
                                            .NumeroControl = vFolio
                                            .Paridad = 1
                                            'impuestos
                                            Dim vTraslado As XMLPelriVia.ComprobanteImpuestosTrasladosTraslado
                                            Dim vRetencion As XMLPelriVia.ComprobanteImpuestosRetencionesRetencion
                                            ' Only the first transfer tax and the first
                                            ' withholding of the first Impuestos element are read.
                                            ' With tasa "16.00" and importe "160.00", TasaIva,
                                            ' TotalIva and a single CLS_ImpuestoInfo all receive
                                            ' 16 and 160. Val reads the leading number regardless
                                            ' of culture and returns 0 for text that is not
                                            ' numeric, while CDec follows the current culture and
                                            ' throws on such text.
                                            If vXML.Impuestos(0).Traslados.Count > 0 Then
                                                vTraslado = vXML.Impuestos(0).Traslados(0)
                                                If vTraslado IsNot Nothing Then
                                                    Dim vImp As New CLS_ImpuestoInfo
                                                    .TasaIva = CDec(vTraslado.tasa)
                                                    .TotalIva = Val(vTraslado.importe)
                                                    vImp.Importe = CDec(vTraslado.importe)
                                                    vImp.Tasa = CDec(vTraslado.tasa)
                                                    .Impuestos.Add(vImp)
                                                End If
                                            End If
                                            If vXML.Impuestos(0).Retenciones.Count > 0 Then
                                                vRetencion = vXML.Impuestos(0).Retenciones(0)
                                                If vRetencion IsNot Nothing Then
                                                    ' When there is no withholding, IvaRetenido keeps
                                                    ' whatever value the new or reused record already
                                                    ' had.
                                                    .IvaRetenido = Val(vRetencion.importe)
                                                End If
                                            End If
                                            .Subtotal = Val(vXML.subTotal)
                                            ' The total net of withholding: a Total of "1160.00"
                                            ' with "106.67" retained gives a TotalImporte of
                                            ' 1053.33.
                                            .TotalImporte = CDbl(vXML.Total) - Convert.ToDouble(.IvaRetenido)
                                            Dim model As New CLS_TipoComprobanteBAL
                                            ' Serie "A", in any case, maps to comprobante key F
                                            ' and every other serie to CR. Descripcion is then
                                            ' overwritten with the key, so the lookup has to
                                            ' return an object.
                                            If UCase(vSerie) = "A" Then
                                                .TipoComprobante = model.GetTipoComprobanteByClave("F")
                                                .TipoComprobante.Descripcion = "F"
                                            Else
                                                .TipoComprobante = model.GetTipoComprobanteByClave("CR")
                                                .TipoComprobante.Descripcion = "CR"
                                            End If

                                            Dim firstSucursal = New BusinessLayer.CLS_SucursalBAL
                                            ' The branch always comes from id 1, and ExpedidoEn
                                            ' reuses the same object further down.
                                            .Sucursal = firstSucursal.GetSucursal(1)

                                            Dim serieOp As New BusinessLayer.CLS_SerieBAL
                                            ' FolioSerie was set from the XML serie above, so the
                                            ' series lookup uses the raw serie text.
                                            .Serie = serieOp.GetSeriesBySerie(.FolioSerie)

                                            'Datos del receptor
                                            .Receptor.Rfc = vXML.Receptor(0).rfc
                                            .Receptor.RazonSocial = vXML.Receptor(0).nombre

                                            'se completa el domicilio del receptor
                                            .Receptor.DomicilioFical.Calle = vXML.Receptor(0).Domicilio(0).calle
                                            ' The postal code is kept as text, so a postal code
                                            ' "01234" is stored as "01234".
                                            .Receptor.DomicilioFical.CodigoPostal = vXML.Receptor(0).Domicilio(0).codigoPostal
                                            .Receptor.DomicilioFical.Colonia = vXML.Receptor(0).Domicilio(0).colonia
                                            .Receptor.DomicilioFical.Estado = vXML.Receptor(0).Domicilio(0).estado
                                            .Receptor.DomicilioFical.Localidad = ""
                                            .Receptor.DomicilioFical.Municipio = vXML.Receptor(0).Domicilio(0).municipio
                                            .Receptor.DomicilioFical.noExterior = "0"
                                            .Receptor.DomicilioFical.Pais = vXML.Receptor(0).Domicilio(0).pais

                                            .ExpedidoEn = .Sucursal
                                            ' Records the source file's name, without its folder,
                                            ' on the operation.
                                            .FacturakFileNameTXT = vInputFileINFO.Name
                                            '========================================================
                                            'Importa el detalle del documento 
                                            .Detalle.Clear()
                                            For vIndex As Integer = 0 To vXML.Conceptos.Count - 1 Step 1
                                                Dim item As XMLPelriVia.ComprobanteConceptosConcepto = vXML.Conceptos(vIndex)

                                                Dim detalle As New CLS_OperacionDetalleInfo
                                                detalle.Cantidad = CDec(item.cantidad)
                                                ' A unidad that is Nothing, empty or only whitespace
                                                ' becomes "N/A"; any other value is kept untrimmed.
                                                If item.unidad Is Nothing Then
                                                    detalle.Unidades = "N/A"
                                                Else
                                                    detalle.Unidades = CStr(IIf(item.unidad.Trim() = "", "N/A", item.unidad))
                                                End If
                                                detalle.Descripcion = item.descripcion
                                                detalle.Importe = CDec(item.importe)
                                                detalle.ValorUnitario = CDec(item.valorUnitario)
                                                .Detalle.Add(detalle)
                                            Next

                                            ' The archive folder name is the input folder followed
                                            ' by an underscore, the four-digit year and the
                                            ' two-digit month of the import time; the serie
                                            ' subfolder goes beneath it.
                                            Dim vArchivePath As String = String.Format("{0}{1}\", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"))
                                            Dim vSeriePath As String = vArchivePath & vSerie & "\"
                                            ' Compares full paths so that a serie resolving
                                            ' outside the monthly folder, such as one containing
                                            ' "..\", is rejected; the exception goes to the
                                            ' per-file Catch and the file stays in the input
                                            ' folder.
                                            If Not Path.GetFullPath(vSeriePath).StartsWith(Path.GetFullPath(vArchivePath), StringComparison.OrdinalIgnoreCase) Then
                                                Throw New Exception("Serie no válida para la ruta de archivo: " & vSerie)
                                            End If
                                            vPathToSave = vSeriePath

                                            If Not Directory.Exists(vPathToSave) Then
                                                Directory.CreateDirectory(vPathToSave)
                                            End If

                                            Dim vPath As String = Path.Combine(vPathToSave, vInputFileINFO.Name)
                                            ' A file of the same name already archived under this
                                            ' month and serie is deleted first, because File.Move
                                            ' does not overwrite an existing target.
                                            If File.Exists(vPath) Then
                                                File.Delete(vPath)
                                            End If

                                            ' The move happens after Insert, so if Insert fails
                                            ' the Catch runs with the file still in the input
                                            ' folder.
                                            Insert(vOperationInfo)
                                            File.Move(vFile, String.Format("{0}{1}", mod_path_(vPathToSave), vInputFileINFO.Name))
                                        End With

                                    End If
                                Catch vEx As Exception
                                    ' The message combines the file path and the original error
                                    ' text. The file and the last archive folder go to the
                                    ' CoreException mover, a notification is sent, SetNewMensaje
                                    ' records the message, and the loop moves on to the next file.
                                    Dim vMensajeEX As String = "ErrorImportacion:" & vFile & ":" & vEx.Message
                                    vEx = New CoreException(vEx.Message, vMensajeEX)
                                    CoreException.CoreException_MoverArchivosImportacion_AError(vFile, vPathToSave)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & vFile, "")
                                    SetNewMensaje(vMensajeEX)
                                End Try
                            Next
                        End If
                    Else
                        ' Both configuration checks throw into the outer Catch below, so the
                        ' caller receives them with the method prefix.
                        Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                    End If
                Else
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If

            Catch ex As Exception
                ' Writes the prefixed message to the console, then throws a new Exception carrying
                ' only that text; the original exception is not attached as an inner exception.
                Dim MensajeError As String = String.Format("CLS_XMLPelriViaDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(MensajeError)
                Throw New Exception(MensajeError)
            End Try
        End Sub
    End Class
End Namespace
