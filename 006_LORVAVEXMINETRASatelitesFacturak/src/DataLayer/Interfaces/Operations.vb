' Two importers read every file in the configured input folder, each deserializing the files as
' invoice documents of one schema version (cfdv2_2 or cfdv3_2). Each file becomes a
' CLS_InterfaseGenericOperationInfo record: an existing one found by folio and series, or a new
' one. Header, taxes, receiver and line items are mapped onto it, and then it is passed to Insert.
' After a successful Insert the file is moved to a folder built from the input folder, a
' year-month suffix and the series. Both classes share the global gSystemConfig and the inherited
' GetGenericSQLOperation, Insert and SetNewMensaje, and each guards its archive path with its own
' private IsInsideFolder check.
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces

Namespace DataLayer.Interfaces
   ''' <summary>
   ''' Imports version 2.2 invoice XML files from the configured input folder. Each file's folio and
   ''' series pick an existing record or start a new one. The record is then inserted and the file
   ''' is archived under a month and series folder. A failure on one file is handled per file and
   ''' the loop moves on.
   ''' </summary>
   Public Class CLS_XmlCfdV22
      Inherits CLS_GenericSQLInterfaseDAO
      Public Const BookName As String = ""
      Public Sub New()
         MyBase.New()
      End Sub

      Public Sub New(ByVal SQLConnString As String)
         MyBase.New(SQLConnString)
      End Sub

      ''' <summary>
      ''' Drives the whole import in one pass. It first checks the configuration, then loops over
      ''' the folder's files. A missing configuration or input folder, or any exception thrown
      ''' outside the per-file Try, goes to the outer Catch and leaves the method as a wrapped
      ''' Exception.
      ''' </summary>
      Public Sub ImportDocuments()
         Try
            If Not gSystemConfig Is Nothing Then
               If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                  ' Declared once, before the loop, so it keeps the previous file's archive folder
                  ' until the current file reaches the archive step. For the first file it is "".
                  Dim NewDirectory As String = ""
                  ' Directory.GetFiles with only a path returns every file in the top level, with
                  ' no extension filter and no subfolders. Non-invoice files are not skipped; they
                  ' fail to deserialize and take the per-file error path.
                  Dim xmlFiles() As String = System.IO.Directory.GetFiles(gSystemConfig.InputDirectory)
                  If Not xmlFiles Is Nothing AndAlso xmlFiles.Length > 0 Then
                     For Each xmlFileName As String In xmlFiles
                        Dim xmlFileInfo As New System.IO.FileInfo(xmlFileName)
                        Dim xmlFile As String = xmlFileName
                        ' Deserialization runs inside the per-file Try, so an exception here is
                        ' handled per file and the loop moves on.
                        Dim xmlCfd As cfdv2_2.Comprobante = Nothing
                        Try
                           ' The file is read as a string by CLS_Xml.GetXMLString and then
                           ' deserialized. A file that is not a valid invoice of this version
                           ' throws here, before any record is touched.
                           xmlCfd = cfdv2_2.Comprobante.Deserialize(CLS_Xml.GetXMLString(xmlFile, ""))
                           If Not xmlCfd Is Nothing Then
                              Dim Folio As String = xmlCfd.folio
                              ' A missing serie becomes "", so later Trim and path building never
                              ' see Nothing.
                              Dim Serie As String = CStr(IIf(xmlCfd.serie Is Nothing, "", xmlCfd.serie))
                              ' The lookup uses the trimmed series, but FolioSerie and the archive
                              ' folder below use Serie untrimmed. For example, serie "A " looks up
                              ' "A" but archives under "A ". When nothing is found, a blank record
                              ' is created and every field below is filled on it.
                              Dim NewDocument As CLS_InterfaseGenericOperationInfo = GetGenericSQLOperation(Folio, Serie.Trim())
                              If NewDocument Is Nothing Then
                                 NewDocument = New CLS_InterfaseGenericOperationInfo
                              End If
                              With NewDocument
                                 ' Both dates take the import time, not any date carried in the
                                 ' XML.
                                 .FechaFactura = Now
                                 .InvoiceDate = Now
                                 .CondicionesPago = ""
                                 .FolioSerie = Serie
                                 .FormaPago = xmlCfd.formaDePago
                                 .RfcEmisor = xmlCfd.Emisor.rfc
                                 .esEditable = True
                                 .MetodoPago = xmlCfd.metodoDePago
                                 ' Currency is fixed for this version; the 3.2 importer reads it
                                 ' from the document instead.
                                 .Moneda = "MXN"
                                 ' With no exchange rate in the XML, Paridad is left untouched, so
                                 ' a reused record keeps its earlier value.
                                 If xmlCfd.TipoCambio Is Nothing = False Then
                                    .Paridad = CDec(xmlCfd.TipoCambio)
                                 End If
                                 .NumeroControl = Folio
                                 .NumCtaPago = xmlCfd.NumCtaPago
                                 ' The record's tax list is cleared, then only the first
                                 ' transferred tax is read and added to it.
                                 .Impuestos.Clear()
                                 If Not xmlCfd.Impuestos Is Nothing AndAlso Not xmlCfd.Impuestos.Traslados Is Nothing AndAlso xmlCfd.Impuestos.Traslados.Count > 0 Then
                                    Dim xmlImpuesto As cfdv2_2.ComprobanteImpuestosTraslado = xmlCfd.Impuestos.Traslados(0)
                                    If Not xmlImpuesto Is Nothing Then
                                       Dim Impuesto_Objeto As New CLS_ImpuestoInfo
                                       ' TasaIva and TotalIva are only assigned when a transfer
                                       ' tax exists. Otherwise a reused record keeps the values it
                                       ' already had.
                                       .TasaIva = xmlImpuesto.tasa
                                       ' Val reads the leading number with a period as the decimal
                                       ' separator and yields 0 when nothing numeric is found.
                                       .TotalIva = Val(xmlImpuesto.importe)
                                       Impuesto_Objeto.Importe = xmlImpuesto.importe
                                       Impuesto_Objeto.Tasa = xmlImpuesto.tasa
                                       .Impuestos.Add(Impuesto_Objeto)
                                    End If
                                 End If
                                 ' Only the first withholding is read. With none, IvaRetenido
                                 ' is 0.
                                 .IvaRetenido = 0
                                 If Not xmlCfd.Impuestos Is Nothing AndAlso Not xmlCfd.Impuestos.Retenciones Is Nothing AndAlso xmlCfd.Impuestos.Retenciones.Count > 0 Then
                                    Dim xmlImpuesto As cfdv2_2.ComprobanteImpuestosRetencion = xmlCfd.Impuestos.Retenciones(0)
                                    If Not xmlImpuesto Is Nothing Then
                                       .IvaRetenido = Val(xmlImpuesto.importe)
                                    End If
                                 End If
                                 ' Both amounts go through Val, so an absent or non-numeric value
                                 ' becomes 0 rather than raising an error.
                                 .Subtotal = Val(xmlCfd.subTotal)
                                 .DescuentoImporte = Val(xmlCfd.descuento)
                                 ' The stored total is net of the withheld amount. For example,
                                 ' total 1160 with retention 106.67 gives 1053.33, and with no
                                 ' retention it stays 1160.
                                 .TotalImporte = xmlCfd.total - .IvaRetenido
                                 .esEditable = False
                                 Dim TipoCfdiBAL As New CLS_TipoComprobanteBAL
                                 ' The description set after each lookup overrides whatever the
                                 ' fetched type carried. Income and transfer documents, and any
                                 ' unrecognised type, are marked "F", and outgo documents "CR".
                                 ' Unrecognised types also reuse type record 1.
                                 Select Case xmlCfd.tipoDeComprobante
                                    Case cfdv2_2.ComprobanteTipoDeComprobante.ingreso
                                       .TipoComprobante = TipoCfdiBAL.GetTipoComprobante(1)
                                       .TipoComprobante.Descripcion = "F"
                                    Case cfdv2_2.ComprobanteTipoDeComprobante.egreso
                                       .TipoComprobante = TipoCfdiBAL.GetTipoComprobante(2)
                                       .TipoComprobante.Descripcion = "CR"
                                    Case cfdv2_2.ComprobanteTipoDeComprobante.traslado
                                       .TipoComprobante = TipoCfdiBAL.GetTipoComprobante(3)
                                       .TipoComprobante.Descripcion = "F"
                                    Case Else
                                       .TipoComprobante = TipoCfdiBAL.GetTipoComprobante(1)
                                       .TipoComprobante.Descripcion = "F"
                                 End Select
                                 Dim SucursalBAL As New BusinessLayer.CLS_SucursalBAL
                                 ' Branch 1 is used for every imported document, whatever the XML
                                 ' says about the issuer.
                                 .Sucursal = SucursalBAL.GetSucursal(1)

                                 Dim SerieBAL As New BusinessLayer.CLS_SerieBAL
                                 ' The series entity is fetched by the untrimmed FolioSerie string
                                 ' set above.
                                 .Serie = SerieBAL.GetSeriesBySerie(.FolioSerie)

                                 .Receptor.Rfc = xmlCfd.Receptor.rfc
                                 .Receptor.RazonSocial = xmlCfd.Receptor.nombre
                                 .Receptor.DomicilioFical.Calle = xmlCfd.Receptor.Domicilio.calle
                                 ' The postal code is stored as read, so a code like "01234" keeps
                                 ' its leading zero.
                                 .Receptor.DomicilioFical.CodigoPostal = CStr(xmlCfd.Receptor.Domicilio.codigoPostal)
                                 .Receptor.DomicilioFical.Colonia = xmlCfd.Receptor.Domicilio.colonia
                                 .Receptor.DomicilioFical.Estado = xmlCfd.Receptor.Domicilio.estado
                                 .Receptor.DomicilioFical.Localidad = xmlCfd.Receptor.Domicilio.localidad
                                 .Receptor.DomicilioFical.Municipio = xmlCfd.Receptor.Domicilio.municipio
                                 .Receptor.DomicilioFical.noExterior = xmlCfd.Receptor.Domicilio.noExterior
                                 .Receptor.DomicilioFical.noInterior = xmlCfd.Receptor.Domicilio.noInterior
                                 .Receptor.DomicilioFical.Pais = xmlCfd.Receptor.Domicilio.pais
                                 ' Customers are searched by the receiver's RFC. When one or more
                                 ' match, the first match supplies the email. With no match,
                                 ' Receptor.Email keeps its current value.
                                 Dim Clients As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo) = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client().FindBy(New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo() With {.RFC = xmlCfd.Receptor.rfc})
                                 If Not Clients Is Nothing AndAlso Clients.Count > 0 Then
                                    .Receptor.Email = Clients(0).Email
                                 End If
                                 ' The issuing place is the same branch assigned to Sucursal.
                                 .ExpedidoEn = .Sucursal

                                 ' Only the file name, without its folder, is kept on the record.
                                 .FacturakFileNameTXT = xmlFileInfo.Name

                                 .Detalle.Clear()
                                 ' Lines are rebuilt from scratch in XML order, so a reused record
                                 ' loses its old detail lines. With zero concepts the loop does
                                 ' not run and the record has no lines.
                                 For cPtr As Integer = 0 To xmlCfd.Conceptos.Count - 1
                                    Dim cto As cfdv2_2.ComprobanteConcepto = xmlCfd.Conceptos.Item(cPtr)
                                    Dim NewConcepto As New CLS_OperacionDetalleInfo
                                    NewConcepto.Cantidad = cto.cantidad
                                    ' A blank or whitespace-only unit is stored as "No Aplica", so
                                    ' "  " becomes "No Aplica" while "pieza" stays as given.
                                    NewConcepto.Unidades = CStr(IIf(cto.unidad.Trim = "", "No Aplica", cto.unidad))
                                    NewConcepto.Descripcion = cto.descripcion
                                    NewConcepto.Importe = cto.importe
                                    NewConcepto.ValorUnitario = cto.valorUnitario
                                    .Detalle.Add(NewConcepto)
                                 Next

                                 ' The archive root is the processed input path with an
                                 ' underscore, four-digit year and two-digit month appended, taken
                                 ' from the import time.
                                 Dim ArchiveBase As String = mod_path_(gSystemConfig.InputDirectory) & Format(Now, "_yyyyMM")
                                 Dim SerieDirectory As String = String.Format("{0}\{1}", ArchiveBase, Serie & "\")
                                 ' The series comes from the XML and is used as a folder name, so
                                 ' the resolved folder must stay under the archive root. For
                                 ' example, "A" resolves to root\A\ and passes, while "..\x"
                                 ' resolves above the root and throws, sending the file to the
                                 ' error path before any Insert.
                                 If Not IsInsideFolder(ArchiveBase, SerieDirectory) Then
                                    Throw New Exception("Serie no válida: " & Serie)
                                 End If
                                 NewDirectory = SerieDirectory
                                 If System.IO.Directory.Exists(NewDirectory) = False Then
                                    ' The folder is created before Insert, so it can exist even
                                    ' when the Insert that follows fails.
                                    System.IO.Directory.CreateDirectory(NewDirectory)
                                 End If
                                 ' Insert runs before the file is moved, so an Insert failure
                                 ' leaves the file in the input folder.
                                 Insert(NewDocument)
                                 Dim DestFileName As String = System.IO.Path.Combine(NewDirectory, xmlFileInfo.Name)
                                 ' File.Move throws when the target already exists, so an earlier
                                 ' copy with the same name is removed first and the newest import
                                 ' wins.
                                 If System.IO.File.Exists(DestFileName) Then
                                    System.IO.File.Delete(DestFileName)
                                 End If
                                 ' Moving the file out of the input folder keeps it from being
                                 ' imported again on the next run.
                                 System.IO.File.Move(xmlFileName, String.Format("{0}{1}", mod_path_(NewDirectory), xmlFileInfo.Name))
                              End With
                           End If
                        Catch ex As Exception
                           ' Every exception raised for this file lands here, including
                           ' deserialization, lookups, the series guard, Insert, delete and move.
                           ' The message names the file so it can be found.
                           Dim MSG As String = "ErrorImportacion:" & xmlFileName & ":" & ex.Message
                           ex = New CoreException(ex.Message, MSG)
                           ' NewDirectory is passed as it stands, which for an early failure is
                           ' the previous file's archive folder or "".
                           CoreException.CoreException_MoverArchivosImportacion_AError(xmlFileName, NewDirectory)
                           CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & xmlFileName, "")
                           ' The message is recorded through the inherited SetNewMensaje, and then
                           ' the loop continues with the next file. An exception thrown inside
                           ' this handler escapes to the outer Catch and stops the loop.
                           SetNewMensaje(MSG)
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
            ' Only the message survives, prefixed with the class and method name. The original
            ' exception type and stack trace are not passed on.
            Throw New Exception(String.Format("CLS_XmlCfdV22.ImportDocuments: {0}", ex.Message))
         End Try
      End Sub

      ''' <summary>
      ''' Both paths are resolved to absolute form, stripped of trailing separators and given
      ''' exactly one. The appended separator stops a sibling like C:\In_X\ from matching the base
      ''' C:\In\.
      ''' </summary>
      Private Shared Function IsInsideFolder(ByVal BaseFolder As String, ByVal Folder As String) As Boolean
         Dim FullBase As String = System.IO.Path.GetFullPath(BaseFolder).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
         Dim FullFolder As String = System.IO.Path.GetFullPath(Folder).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
         ' The comparison is ordinal and ignores case, matching how Windows paths compare.
         Return FullFolder.StartsWith(FullBase, StringComparison.OrdinalIgnoreCase)
      End Function

   End Class

   ''' <summary>
   ''' Imports version 3.2 invoice files with the same flow as the 2.2 importer. It differs in a few
   ''' points: the series is used as read, the currency comes from the XML, and it sets no discount,
   ''' no interior number and no customer email.
   ''' </summary>
   Public Class CLS_XmlCfdV32
      Inherits CLS_GenericSQLInterfaseDAO
      Public Const BookName As String = ""
      Public Sub New()
         MyBase.New()
      End Sub

      Public Sub New(ByVal SQLConnString As String)
         MyBase.New(SQLConnString)
      End Sub

      Public Sub ImportDocuments()
         Try
            If Not gSystemConfig Is Nothing Then
               If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                  Dim NewDirectory As String = ""
                  Dim xmlFiles() As String = System.IO.Directory.GetFiles(gSystemConfig.InputDirectory)
                  If Not xmlFiles Is Nothing AndAlso xmlFiles.Length > 0 Then
                     For Each xmlFileName As String In xmlFiles
                        Dim xmlFileInfo As New System.IO.FileInfo(xmlFileName)
                        Dim xmlFile As String = xmlFileName
                        ' As in the 2.2 importer, a deserialization exception is inside the
                        ' per-file Try and is handled per file.
                        Dim xmlCfd As cfdv3_2.Comprobante = Nothing
                        Try
                           xmlCfd = cfdv3_2.Comprobante.Deserialize(CLS_Xml.GetXMLString(xmlFile, ""))
                           If Not xmlCfd Is Nothing Then
                              Dim Folio As String = xmlCfd.folio
                              ' No Nothing check or Trim here, so a missing serie reaches the
                              ' lookup and the path building as Nothing.
                              Dim Serie As String = xmlCfd.serie
                              Dim NewDocument As CLS_InterfaseGenericOperationInfo = GetGenericSQLOperation(Folio, Serie)
                              If NewDocument Is Nothing Then
                                 NewDocument = New CLS_InterfaseGenericOperationInfo
                              End If
                              With NewDocument
                                 .FechaFactura = Now
                                 .InvoiceDate = Now
                                 .CondicionesPago = ""
                                 .FolioSerie = Serie
                                 .FormaPago = xmlCfd.formaDePago
                                 .RfcEmisor = xmlCfd.Emisor.rfc
                                 .esEditable = True
                                 .MetodoPago = xmlCfd.metodoDePago
                                 ' The currency is copied from the document rather than fixed.
                                 .Moneda = xmlCfd.Moneda
                                 If xmlCfd.TipoCambio Is Nothing = False Then
                                    .Paridad = CDec(xmlCfd.TipoCambio)
                                 End If
                                 .NumeroControl = Folio
                                 .NumCtaPago = xmlCfd.NumCtaPago
                                 .Impuestos.Clear()
                                 If Not xmlCfd.Impuestos Is Nothing AndAlso Not xmlCfd.Impuestos.Traslados Is Nothing AndAlso xmlCfd.Impuestos.Traslados.Count > 0 Then
                                    Dim xmlImpuesto As cfdv3_2.ComprobanteImpuestosTraslado = xmlCfd.Impuestos.Traslados(0)
                                    If Not xmlImpuesto Is Nothing Then
                                       Dim Impuesto_Objeto As New CLS_ImpuestoInfo
                                       .TasaIva = xmlImpuesto.tasa
                                       .TotalIva = Val(xmlImpuesto.importe)
                                       Impuesto_Objeto.Importe = xmlImpuesto.importe
                                       Impuesto_Objeto.Tasa = xmlImpuesto.tasa
                                       .Impuestos.Add(Impuesto_Objeto)
                                    End If
                                 End If
                                 .IvaRetenido = 0
                                 If Not xmlCfd.Impuestos Is Nothing AndAlso Not xmlCfd.Impuestos.Retenciones Is Nothing AndAlso xmlCfd.Impuestos.Retenciones.Count > 0 Then
                                    Dim xmlImpuesto As cfdv3_2.ComprobanteImpuestosRetencion = xmlCfd.Impuestos.Retenciones(0)
                                    If Not xmlImpuesto Is Nothing Then
                                       .IvaRetenido = Val(xmlImpuesto.importe)
                                    End If
                                 End If
                                 ' DescuentoImporte is not assigned in this version, so a reused
                                 ' record keeps its earlier discount.
                                 .Subtotal = Val(xmlCfd.subTotal)
                                 ' As in 2.2, the withheld amount is subtracted, so 1160 less
                                 ' 106.67 stores 1053.33.
                                 .TotalImporte = xmlCfd.total - .IvaRetenido
                                 .esEditable = False
                                 Dim TipoCfdiBAL As New CLS_TipoComprobanteBAL
                                 Select Case xmlCfd.tipoDeComprobante
                                    Case cfdv3_2.ComprobanteTipoDeComprobante.ingreso
                                       .TipoComprobante = TipoCfdiBAL.GetTipoComprobante(1)
                                       .TipoComprobante.Descripcion = "F"
                                    Case cfdv3_2.ComprobanteTipoDeComprobante.egreso
                                       .TipoComprobante = TipoCfdiBAL.GetTipoComprobante(2)
                                       .TipoComprobante.Descripcion = "CR"
                                    Case cfdv3_2.ComprobanteTipoDeComprobante.traslado
                                       .TipoComprobante = TipoCfdiBAL.GetTipoComprobante(3)
                                       .TipoComprobante.Descripcion = "F"
                                    Case Else
                                       .TipoComprobante = TipoCfdiBAL.GetTipoComprobante(1)
                                       .TipoComprobante.Descripcion = "F"
                                 End Select
                                 Dim SucursalBAL As New BusinessLayer.CLS_SucursalBAL
                                 .Sucursal = SucursalBAL.GetSucursal(1)

                                 Dim SerieBAL As New BusinessLayer.CLS_SerieBAL
                                 .Serie = SerieBAL.GetSeriesBySerie(.FolioSerie)

                                 .Receptor.Rfc = xmlCfd.Receptor.rfc
                                 .Receptor.RazonSocial = xmlCfd.Receptor.nombre
                                 .Receptor.DomicilioFical.Calle = xmlCfd.Receptor.Domicilio.calle
                                 ' Leading zeros are kept here: "01234" stays "01234".
                                 .Receptor.DomicilioFical.CodigoPostal = CStr(xmlCfd.Receptor.Domicilio.codigoPostal)
                                 .Receptor.DomicilioFical.Colonia = xmlCfd.Receptor.Domicilio.colonia
                                 .Receptor.DomicilioFical.Estado = xmlCfd.Receptor.Domicilio.estado
                                 .Receptor.DomicilioFical.Localidad = xmlCfd.Receptor.Domicilio.localidad
                                 .Receptor.DomicilioFical.Municipio = xmlCfd.Receptor.Domicilio.municipio
                                 .Receptor.DomicilioFical.noExterior = xmlCfd.Receptor.Domicilio.noExterior
                                 ' noInterior is not copied in this version, and no customer email
                                 ' lookup follows.
                                 .Receptor.DomicilioFical.Pais = xmlCfd.Receptor.Domicilio.pais

                                 .ExpedidoEn = .Sucursal

                                 .FacturakFileNameTXT = xmlFileInfo.Name

                                 .Detalle.Clear()
                                 For cPtr As Integer = 0 To xmlCfd.Conceptos.Count - 1
                                    Dim cto As cfdv3_2.ComprobanteConcepto = xmlCfd.Conceptos.Item(cPtr)
                                    Dim NewConcepto As New CLS_OperacionDetalleInfo
                                    NewConcepto.Cantidad = cto.cantidad
                                    NewConcepto.Unidades = CStr(IIf(cto.unidad.Trim = "", "No Aplica", cto.unidad))
                                    NewConcepto.Descripcion = cto.descripcion
                                    NewConcepto.Importe = cto.importe
                                    NewConcepto.ValorUnitario = cto.valorUnitario
                                    .Detalle.Add(NewConcepto)
                                 Next

                                 Dim ArchiveBase As String = mod_path_(gSystemConfig.InputDirectory) & Format(Now, "_yyyyMM")
                                 Dim SerieDirectory As String = String.Format("{0}\{1}", ArchiveBase, Serie & "\")
                                 ' Same containment guard as in 2.2: a series that resolves
                                 ' outside the month folder throws before Insert.
                                 If Not IsInsideFolder(ArchiveBase, SerieDirectory) Then
                                    Throw New Exception("Serie no válida: " & Serie)
                                 End If
                                 NewDirectory = SerieDirectory
                                 If System.IO.Directory.Exists(NewDirectory) = False Then
                                    System.IO.Directory.CreateDirectory(NewDirectory)
                                 End If
                                 ' Insert runs before the file is moved, so a failed Insert leaves
                                 ' the file in the input folder for the error handler.
                                 Insert(NewDocument)
                                 Dim DestFileName As String = System.IO.Path.Combine(NewDirectory, xmlFileInfo.Name)
                                 If System.IO.File.Exists(DestFileName) Then
                                    System.IO.File.Delete(DestFileName)
                                 End If
                                 System.IO.File.Move(xmlFileName, String.Format("{0}{1}", mod_path_(NewDirectory), xmlFileInfo.Name))
                              End With
                           End If
                        Catch ex As Exception
                           Dim MSG As String = "ErrorImportacion:" & xmlFileName & ":" & ex.Message
                           ex = New CoreException(ex.Message, MSG)
                           ' As in 2.2, NewDirectory may still hold the previous file's archive
                           ' folder when this file failed early.
                           CoreException.CoreException_MoverArchivosImportacion_AError(xmlFileName, NewDirectory)
                           CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & xmlFileName, "")
                           SetNewMensaje(MSG)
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
            ' The wrapped message is written to the console and then rethrown. Callers see it
            ' under the CLS_XMLPelriViaDAO prefix text.
            Dim MSG As String = String.Format("CLS_XMLPelriViaDAO.ImportDocuments: {0}", ex.Message)
            Console.WriteLine(MSG)
            Throw New Exception(MSG)
         End Try


      End Sub

      ''' <summary>
      ''' Same containment check as in the 2.2 importer: resolve both paths, end each with one
      ''' separator, then compare the prefix ordinally, ignoring case.
      ''' </summary>
      Private Shared Function IsInsideFolder(ByVal BaseFolder As String, ByVal Folder As String) As Boolean
         Dim FullBase As String = System.IO.Path.GetFullPath(BaseFolder).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
         Dim FullFolder As String = System.IO.Path.GetFullPath(Folder).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
         Return FullFolder.StartsWith(FullBase, StringComparison.OrdinalIgnoreCase)
      End Function

   End Class
End Namespace
