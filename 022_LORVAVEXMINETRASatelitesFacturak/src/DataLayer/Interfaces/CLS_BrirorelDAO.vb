' Imports invoice XML files from the configured input directory as generic operations.
' ImportDocuments walks every file there. Files with "Addenda" in the name, after its first
' character, are deserialized as cfdv3_2 Comprobante documents. Each is mapped onto a
' CLS_InterfaseGenericOperationInfo, either the one the inherited GetGenericSQLOperation finds for
' its control number and series or a new one, then saved with the inherited Insert and moved into
' a monthly archive folder. Every other file is moved there unread. A failure on one Addenda file
' is logged and routed to error while the loop goes on; configuration errors and archive failures
' of other files end the run.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer

Namespace DataLayer.Interfaces
''' <summary>
''' CLS_BrirorelDAO.vb
''' </summary>
Public Class CLS_BrirorelDAO
    Inherits CLS_GenericSQLInterfaseDAO

    ''' <summary>
    ''' The connection string is handed to the base DAO, whose GetGenericSQLOperation and Insert use
    ''' it.
    ''' </summary>
    Public Sub New(SQLConnString As String)
        MyBase.New(SQLConnString)
    End Sub

    ''' <summary>
    ''' Every file in InputDirectory is handled. Files whose name contains "Addenda" are imported;
    ''' all others are archived as they are, without importing.
    ''' </summary>
    Public Sub ImportDocuments()
        Try
            'Valida la informacion de la interface...
            If gSystemConfig IsNot Nothing Then
                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    Dim mOutputDirectory As String = ""
                    ' No search pattern is given, so every file in the folder is listed, not only
                    ' XML files.
                    Dim mArchivosXML As String() = Directory.GetFiles(gSystemConfig.InputDirectory)
                    If mArchivosXML IsNot Nothing AndAlso mArchivosXML.Length > 0 Then
                        ' Declared outside the loop and reused, so each file overwrites the
                        ' previous file's values.
                        Dim mComprobante As cfdv3_2.Comprobante = Nothing
                        Dim mXmlFileName As String = ""
                        For Each mFile As String In mArchivosXML
                            ' Only the file name is checked, case-sensitively, and "Addenda" must
                            ' not be at its start.
                            If Path.GetFileName(mFile).LastIndexOf("Addenda") > 0 Then
                                Dim mFileInfo As New FileInfo(mFile)
                                mXmlFileName = mFile

                                ' Deserialization is inside the per-file Try, so a malformed XML
                                ' is sent to error and the remaining files are still handled.
                                Try
                                    ' The whole file is read into a string by CLS_Xml.GetXMLString
                                    ' and then deserialized; a Nothing result skips the file
                                    ' without archiving it.
                                    mComprobante = cfdv3_2.Comprobante.Deserialize(CLS_Xml.GetXMLString(mXmlFileName, ""))
                                    If mComprobante IsNot Nothing Then
                                        ' The lookup key is the file name up to two characters
                                        ' before "Addenda", so the character just before it is
                                        ' dropped: "ABC123_Addenda.xml" has "Addenda" at index 7
                                        ' and gives Substring(0, 6) = "ABC123". A missing series
                                        ' is passed as a single space.
                                        Dim mOperacion As CLS_InterfaseGenericOperationInfo = GetGenericSQLOperation(mFileInfo.Name.Substring(0, mFileInfo.Name.LastIndexOf("Addenda") - 1), IIf(mComprobante.serie IsNot Nothing, mComprobante.serie, " "))
                                        ' No match means a fresh operation, so the same file
                                        ' imports as new rather than updating.
                                        If mOperacion Is Nothing Then mOperacion = New CLS_InterfaseGenericOperationInfo
                                        With mOperacion
                                            .FechaFactura = mComprobante.fecha
                                            .InvoiceDate = mComprobante.fecha
                                            .CondicionesPago = ""

                                            ' Uses the same single-space default as the lookup,
                                            ' which keeps FolioSerie consistent with the series
                                            ' key used to find the operation.
                                            .FolioSerie = IIf(mComprobante.serie IsNot Nothing, mComprobante.serie, " ")
                                            .FormaPago = mComprobante.formaDePago
                                            .RfcEmisor = mComprobante.Emisor.rfc
                                            .esEditable = False

                                            .MetodoPago = mComprobante.metodoDePago
                                            ' Documents without a currency are taken as MXN.
                                            .Moneda = IIf(mComprobante.Moneda IsNot Nothing, mComprobante.Moneda, "MXN")
                                            If mComprobante.TipoCambio IsNot Nothing Then
                                                .Paridad = CDec(mComprobante.TipoCambio)
                                            Else
                                                ' Without an exchange rate the parity is 1, as for a
                                                ' local-currency document.
                                                .Paridad = 1.0
                                            End If
                                            ' Same expression as the lookup key, so an existing
                                            ' operation keeps its control number.
                                            .NumeroControl = mFileInfo.Name.Substring(0, mFileInfo.Name.LastIndexOf("Addenda") - 1)
                                            .NumCtaPago = mComprobante.NumCtaPago

                                            'Impuestos de linea vienen en el nivel de impuestos traslado del documento...
                                            If mComprobante.Impuestos IsNot Nothing AndAlso mComprobante.Impuestos.Traslados IsNot Nothing AndAlso mComprobante.Impuestos.Traslados.Count > 0 Then
                                                ' Only the first transfer tax is read; its rate and
                                                ' amount become the document's VAT and are also
                                                ' added to the Impuestos list.
                                                Dim mCFD_Traslados As cfdv3_2.ComprobanteImpuestosTraslado = mComprobante.Impuestos.Traslados(0)
                                                If mCFD_Traslados IsNot Nothing Then
                                                    Dim mCLS_ImpuestoInfo As CLS_ImpuestoInfo = New CLS_ImpuestoInfo
                                                    .TasaIva = mCFD_Traslados.tasa
                                                    ' Val reads the leading numeric part, so an empty
                                                    ' amount gives 0.
                                                    .TotalIva = CDec(Val(mCFD_Traslados.importe))
                                                    mCLS_ImpuestoInfo.Importe = mCFD_Traslados.importe
                                                    mCLS_ImpuestoInfo.Tasa = mCFD_Traslados.tasa
                                                    .Impuestos.Add(mCLS_ImpuestoInfo)
                                                End If
                                            End If

                                            ' Reset before the optional retention so an operation
                                            ' loaded by the lookup does not keep an earlier
                                            ' withheld amount when the document has none.
                                            .IvaRetenido = 0
                                            If mComprobante.Impuestos IsNot Nothing AndAlso mComprobante.Impuestos.Retenciones IsNot Nothing AndAlso mComprobante.Impuestos.Retenciones.Count > 0 Then
                                                ' Only the first withholding entry is read.
                                                Dim mCFD_Retenciones As cfdv3_2.ComprobanteImpuestosRetencion = mComprobante.Impuestos.Retenciones(0)
                                                If mCFD_Retenciones IsNot Nothing Then
                                                    .IvaRetenido = CDec(Val(mCFD_Retenciones.importe))
                                                End If
                                            End If

                                            .Subtotal = CDec(Val(mComprobante.subTotal))
                                            .DescuentoImporte = CDec(Val(mComprobante.descuento))
                                            ' The document total already excludes withholdings,
                                            ' so it is taken as is.
                                            .TotalImporte = mComprobante.total
                                            .esEditable = False
                                            Dim mTipoComprobante As New CLS_TipoComprobanteBAL
                                            ' ingreso maps to type 1 "F", egreso to type 2 "CR",
                                            ' traslado to type 3 "F", and any other kind falls
                                            ' back to type 1 "F". The description is overwritten
                                            ' on the object the lookup returns.
                                            Select Case mComprobante.tipoDeComprobante
                                                Case cfdv3_2.ComprobanteTipoDeComprobante.ingreso
                                                    .TipoComprobante = mTipoComprobante.GetTipoComprobante(1)
                                                    .TipoComprobante.Descripcion = "F"
                                                Case cfdv3_2.ComprobanteTipoDeComprobante.egreso
                                                    .TipoComprobante = mTipoComprobante.GetTipoComprobante(2)
                                                    .TipoComprobante.Descripcion = "CR"
                                                Case cfdv3_2.ComprobanteTipoDeComprobante.traslado
                                                    .TipoComprobante = mTipoComprobante.GetTipoComprobante(3)
                                                    .TipoComprobante.Descripcion = "F"
                                                Case Else
                                                    .TipoComprobante = mTipoComprobante.GetTipoComprobante(1)
                                                    .TipoComprobante.Descripcion = "F"
                                            End Select

                                            Dim mBALSucursal As New CLS_SucursalBAL
                                            ' Branch 1 is used for every imported document and
                                            ' also becomes ExpedidoEn.
                                            .Sucursal = mBALSucursal.GetSucursal(1)

                                            Dim mSerieBAL As New CLS_SerieBAL
                                            ' The series record is looked up by FolioSerie, which
                                            ' may be the single-space default.
                                            .Serie = mSerieBAL.GetSeriesBySerie(.FolioSerie)

                                            ' Receptor is read without a null check; a document
                                            ' without one raises an exception that the per-file
                                            ' handler catches.
                                            .Receptor.Rfc = mComprobante.Receptor.rfc
                                            .Receptor.RazonSocial = mComprobante.Receptor.nombre

                                            ' Address fields are copied only when the receptor has
                                            ' an address; otherwise the existing values stay.
                                            If mComprobante.Receptor.Domicilio IsNot Nothing Then
                                            .Receptor.DomicilioFical.Calle = mComprobante.Receptor.Domicilio.calle

                                            ' Val turns the postal code into a number, so leading
                                            ' zeros are lost and non-numeric text gives 0.
                                            .Receptor.DomicilioFical.CodigoPostal = Val(mComprobante.Receptor.Domicilio.codigoPostal)
                                            .Receptor.DomicilioFical.Colonia = mComprobante.Receptor.Domicilio.colonia
                                            .Receptor.DomicilioFical.Estado = mComprobante.Receptor.Domicilio.estado
                                            .Receptor.DomicilioFical.Localidad = mComprobante.Receptor.Domicilio.localidad
                                            .Receptor.DomicilioFical.Municipio = mComprobante.Receptor.Domicilio.municipio
                                            .Receptor.DomicilioFical.noExterior = mComprobante.Receptor.Domicilio.noExterior
                                            .Receptor.DomicilioFical.Pais = mComprobante.Receptor.Domicilio.pais
                                            End If

                                            .ExpedidoEn = .Sucursal
                                            .FacturakFileNameTXT = mFileInfo.Name

                                            'Detalle del Comprobante...
                                            .Detalle.Clear()
                                            ' Detalle was cleared first, so a reused operation
                                            ' ends up with only this document's concepts.
                                            For i As Integer = 0 To mComprobante.Conceptos.Count - 1
                                                Dim mConcepto As cfdv3_2.ComprobanteConcepto = mComprobante.Conceptos(i)
                                                Dim mDetalle As New CLS_OperacionDetalleInfo
                                                'Datos del detalle del comprobante (Conceptos)...
                                                mDetalle.Cantidad = mConcepto.cantidad
                                                ' A blank unit is stored as "No Aplica"; a missing
                                                ' unit throws and sends the file to error.
                                                mDetalle.Unidades = IIf(mConcepto.unidad.Trim = "", "No Aplica", mConcepto.unidad)
                                                mDetalle.Descripcion = mConcepto.descripcion
                                                mDetalle.Importe = mConcepto.importe
                                                mDetalle.ValorUnitario = mConcepto.valorUnitario
                                                'Agrega al Detalle en la Operación Generica...
                                                .Detalle.Add(mDetalle)
                                            Next

                                            ' The archive folder is the input path from
                                            ' Funciones.mod_path_ plus "_" and the current
                                            ' four-digit year and two-digit month, then a
                                            ' backslash. Each month gets its own folder.
                                            mOutputDirectory = String.Format("{0}{1}\{2}", Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), "")
                                            If Not Directory.Exists(mOutputDirectory) Then Directory.CreateDirectory(mOutputDirectory)
                                            Dim mOutputFullFileName As String = Path.Combine(mOutputDirectory, mFileInfo.Name)
                                            ' The stored file name is replaced by the path the
                                            ' file will have once archived.
                                            .FacturakFileNameTXT = String.Format("{0}{1}", Funciones.mod_path_(mOutputDirectory), mFileInfo.Name)

                                            ' Insert runs before the move, so a failing Insert
                                            ' leaves the file in the input folder for the error
                                            ' handler.
                                            Insert(mOperacion)

                                            ' File.Move throws when the target exists, so an older
                                            ' archived copy with the same name is deleted first.
                                            If File.Exists(mOutputFullFileName) Then File.Delete(mOutputFullFileName)
                                            File.Move(mFile, String.Format("{0}{1}", Funciones.mod_path_(mOutputDirectory), mFileInfo.Name))

                                        End With
                                    End If

                                Catch ex As Exception
                                    ' mOutputDirectory still holds its last value here: empty if
                                    ' no file in this run has reached the archive step yet,
                                    ' otherwise that step's folder.
                                    Dim mMessage As String = "ErrorImportacion:" & mFile & ":" & ex.Message
                                    Dim excep As New CoreException(ex.Message, mMessage)
                                    CoreException.CoreException_MoverArchivosImportacion_AError(mFile, mOutputDirectory)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & mFile, "")
                                    SetNewMensaje(mMessage)
                                End Try
                            Else
                                ' Non-Addenda files are moved without a per-file Try, so a failure
                                ' here reaches the outer handler and stops the loop.
                                Dim mFileInfo As New FileInfo(mFile)
                                mOutputDirectory = String.Format("{0}{1}\{2}", Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), "")
                                If Not Directory.Exists(mOutputDirectory) Then Directory.CreateDirectory(mOutputDirectory)
                                Dim mOutputFullFileName As String = Path.Combine(mOutputDirectory, mFileInfo.Name)
                                If File.Exists(mOutputFullFileName) Then File.Delete(mOutputFullFileName)
                                File.Move(mFile, String.Format("{0}{1}", Funciones.mod_path_(mOutputDirectory), mFileInfo.Name))
                            End If

                        Next mFile
                    End If
                Else
                    ' Both configuration checks throw into the outer handler, which adds the
                    ' method name.
                    Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                End If
            Else
                Throw New Exception("Debe completar la configuración de la interface.")
            End If
        Catch ex As Exception
            ' Every failure that reaches here is printed and rethrown with the class and method
            ' name prefixed.
            Dim mMessage As String = String.Format("CLS_BrirorelDAO.ImportDocuments: {0}", ex.Message)
            Console.WriteLine(mMessage)
            Throw New Exception(mMessage)
        End Try
    End Sub

End Class
End Namespace
