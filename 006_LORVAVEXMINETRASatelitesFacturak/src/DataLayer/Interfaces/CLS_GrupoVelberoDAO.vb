' Imports invoice and credit-note XML files found in the configured input directory, turning each
' into an operation record that is inserted through Me.Insert. For each XML file, the tables read
' into a DataSet supply the document header, customer, address and line items. Business-layer
' helpers resolve the document type, branch and series. The file is then moved into an archive
' folder named by month and series before the insert. A failure in one file is handled by moving
' the file aside, sending an error email and recording a message, and the loop then continues;
' missing configuration ends the whole run with an exception. The shared gSystemConfig must be
' loaded before the call.
Imports System.Data.SqlClient
Imports System.Xml

Imports LORVAVEX.MINETRA.CoreFoundation.Core.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Core.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports System.IO
Imports System.Data.SqlTypes
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Utils

Namespace DataLayer.Interfaces
Public Class CLS_GrupoVelberoDAO
    Inherits CLS_GenericSQLInterfaseDAO

    Public Sub New(ByVal SQLConnString As String)
        MyBase.New(SQLConnString)

    End Sub
    ''' <summary>
    ''' Errors in a single file are absorbed by the inner Catch. Configuration errors and directory
    ''' failures reach the outer Catch, including the two exceptions thrown here for missing
    ''' settings, and are rethrown with a prefix.
    ''' </summary>
    Public Sub ImportDocuments()
        Try
            If gSystemConfig IsNot Nothing Then
                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    Dim RutaArchivosProcesados As String = ""
                    ' GetFiles with no pattern lists only top-level files, so subfolders are not
                    ' scanned; an empty directory does nothing.
                    Dim DiskFiles As String() = System.IO.Directory.GetFiles(gSystemConfig.InputDirectory)
                    If DiskFiles IsNot Nothing AndAlso DiskFiles.Length > 0 Then
                        For Each DiskFilePath As String In DiskFiles
                            Dim txtFile As New FileInfo(DiskFilePath)
                            ' Reset for each file, so the error handler moves the file from the
                            ' input directory unless the failure happens after the archive path is
                            ' built further down.
                            RutaArchivosProcesados = mod_path_(gSystemConfig.InputDirectory)
                            Try
                                ' Only .xml files, compared case-insensitively, are read; any
                                ' other file is left in place without an error.
                                If String.Compare(txtFile.Extension, ".xml", True) = 0 Then


                                    Dim dsFile As New DataSet
                                    dsFile.ReadXml(DiskFilePath)
                                    ' The XML must yield six tables in this order: configuration,
                                    ' supplier, receiver, document, concepts and summary. A file
                                    ' with fewer tables raises an index error, which the per-file
                                    ' Catch handles.
                                    If dsFile IsNot Nothing AndAlso dsFile.Tables.Count > 0 Then
                                        Dim dtConfiguraInterface As DataTable = dsFile.Tables(0)
                                        Dim dtProveedor As DataTable = dsFile.Tables(1)
                                        Dim dtReceptor As DataTable = dsFile.Tables(2)
                                        Dim dtComprobante As DataTable = dsFile.Tables(3)
                                        Dim dtConceptos As DataTable = dsFile.Tables(4)
                                        Dim dtResumen As DataTable = dsFile.Tables(5)

                                        'Recuperar encabezado info
                                        Dim sqlinfo As CLS_InterfaseGenericOperationInfo
                                        Dim NumOpera As String = dtComprobante.Rows(0)("FolioReferencia").ToString.Trim()


                                        Dim FolioSerie As String = ""

                                        'Validar TipoComprobante
                                        If dtComprobante.Rows(0)("TipoDocumento").ToString.Trim() = "Factura" Then FolioSerie = "AAA" Else FolioSerie = "NC"
                                        ' The folio and series are passed to
                                        ' GetGenericSQLOperation; when it returns Nothing, a new
                                        ' info object is filled instead.
                                        sqlinfo = Me.GetGenericSQLOperation(NumOpera, FolioSerie)
                                        If sqlinfo Is Nothing Then sqlinfo = New CLS_InterfaseGenericOperationInfo
                                        With sqlinfo

                                            .FechaFactura = Now
                                            .InvoiceDate = Now
                                            .FolioSerie = FolioSerie
                                            .NumeroControl = NumOpera
                                            .NumeroOrden = .NumeroControl


                                            .CondicionesPago = dtComprobante.Rows(0)("condicionPago").ToString.Trim()
                                            .FormaPago = "PAGO EN UNA SOLA EXHIBICION"
                                            .MetodoPago = dtComprobante.Rows(0)("metodoDePago").ToString.Trim()
                                            .Moneda = dtComprobante.Rows(0)("Moneda").ToString.Trim()
                                            .Observaciones1 = dtComprobante.Rows(0)("FechaReferencia").ToString.Trim()
                                            .Observaciones2 = dtComprobante.Rows(0)("IdExterno").ToString.Trim()
                                            ' Val reads only the leading numeric part and gives 0
                                            ' for empty or non-numeric text, so a TipoCambio of
                                            ' 1,234.50 becomes 1 and an empty SubTotal becomes 0.
                                            .Paridad = Double.Parse(Val(dtComprobante.Rows(0)("TipoCambio").ToString.Trim()))
                                            .Subtotal = Double.Parse(Val(dtComprobante.Rows(0)("SubTotal").ToString.Trim()))
                                            ' VAT is forced to zero whatever the XML says, and a
                                            ' single zero-rate tax entry is added below.
                                            .TasaIva = 0.0
                                            .TotalIva = 0.0

                                            .TotalImporte = Double.Parse(Val(dtComprobante.Rows(0)("Total").ToString.Trim()))

                                            Dim BAL As New CLS_TipoComprobanteBAL
                                            ' This repeats the Factura test used for the series,
                                            ' but here the non-invoice key is CR while the series
                                            ' above is NC. Descripcion is overwritten with the
                                            ' key.
                                            If dtComprobante.Rows(0)("TipoDocumento").ToString.Trim() = "Factura" Then
                                                .TipoComprobante = BAL.GetTipoComprobanteByClave("F")
                                                .TipoComprobante.Descripcion = "F"
                                            Else
                                                .TipoComprobante = BAL.GetTipoComprobanteByClave("CR")
                                                .TipoComprobante.Descripcion = "CR"
                                            End If

                                            Dim sucursalBAL As New CLS_SucursalBAL
                                            ' Branch 1 is used for every file and is also set as
                                            ' the place of issue.
                                            .Sucursal = sucursalBAL.GetSucursal(1)
                                            .ExpedidoEn = .Sucursal

                                            Dim serieBAL As New CLS_SerieBAL
                                            .Serie = serieBAL.GetSeriesBySerie(.FolioSerie)

                                            .Receptor.ClaveCliente = dtComprobante.Rows(0)("NumCliente").ToString.Trim()
                                            ' The RFC, name and email come from row 0 of the
                                            ' supplier table, while the address comes from row 0
                                            ' of the receiver table.
                                            .Receptor.Rfc = dtProveedor.Rows(0)("RFC").ToString.Trim()

                                            .Receptor.RazonSocial = dtProveedor.Rows(0)("nombre").ToString.Trim()
                                            .Receptor.NombreComercial = dtProveedor.Rows(0)("nombre").ToString.Trim()

                                            'Direccion Receptor
                                            .Receptor.DomicilioFical.Calle = IIf(dtReceptor.Rows(0)("calle").ToString.Trim() = "", ".", dtReceptor.Rows(0)("calle").ToString.Trim())
                                            .Receptor.DomicilioFical.noExterior = IIf(dtReceptor.Rows(0)("noExterior").ToString.Trim() = "", ".", dtReceptor.Rows(0)("noExterior").ToString.Trim())
                                            .Receptor.DomicilioFical.noInterior = IIf(dtReceptor.Rows(0)("noInterior").ToString.Trim() = "", ".", dtReceptor.Rows(0)("noInterior").ToString.Trim())

                                            .Receptor.DomicilioFical.Colonia = IIf(dtReceptor.Rows(0)("colonia").ToString.Trim() = "", ".", dtReceptor.Rows(0)("colonia").ToString.Trim())
                                            .Receptor.DomicilioFical.Localidad = IIf(dtReceptor.Rows(0)("localidad").ToString.Trim() = "", ".", dtReceptor.Rows(0)("localidad").ToString.Trim())
                                            .Receptor.DomicilioFical.CodigoPostal = IIf(dtReceptor.Rows(0)("codigoPostal").ToString.Trim() = "", ".", dtReceptor.Rows(0)("codigoPostal").ToString.Trim())
                                            .Receptor.DomicilioFical.Municipio = dtReceptor.Rows(0)("municipio").ToString.Trim()
                                            .Receptor.DomicilioFical.Estado = dtReceptor.Rows(0)("estado").ToString.Trim()
                                            .Receptor.DomicilioFical.Pais = dtReceptor.Rows(0)("pais").ToString.Trim()

                                            .Receptor.Email = dtProveedor.Rows(0)("Email").ToString.Trim()


                                            Dim Impuesto As New CLS_ImpuestoInfo
                                            Impuesto.Importe = 0
                                            Impuesto.Tasa = 0
                                            .Impuestos.Add(Impuesto)

                                            .FacturakFileNameTXT = txtFile.Name

                                            ' Detalle is cleared before the loop so that an object
                                            ' returned by the lookup does not keep earlier lines;
                                            ' each concept row then adds one detail.
                                            .Detalle.Clear()
                                            Dim i As Integer = 0
                                            For i = 0 To dtConceptos.Rows.Count - 1
                                                Dim operacionDETALLE As New CLS_OperacionDetalleInfo
                                                operacionDETALLE.Cantidad = dtConceptos.Rows(i)("Cantidad").ToString.Trim()
                                                operacionDETALLE.Unidades = dtConceptos.Rows(i)("U de M").ToString.Trim()
                                                operacionDETALLE.Codigo = dtConceptos.Rows(i)("Codigo").ToString.Trim()
                                                operacionDETALLE.Descripcion = dtConceptos.Rows(i)("Concepto").ToString.Trim()
                                                operacionDETALLE.ValorUnitario = dtConceptos.Rows(i)("PUnitario").ToString.Trim()
                                                operacionDETALLE.Importe = dtConceptos.Rows(i)("TotalCuerpo").ToString.Trim() 'es el total de la línea
                                                ' The XML column Importe goes to ExtraNumerico1 and
                                                ' Interes goes to ExtraNumerico2, while the detail's
                                                ' own Importe comes from TotalCuerpo.
                                                operacionDETALLE.ExtraNumerico1 = dtConceptos.Rows(i)("Importe").ToString.Trim()
                                                operacionDETALLE.ExtraNumerico2 = dtConceptos.Rows(i)("Interes").ToString.Trim()
                                                .Detalle.Add(operacionDETALLE)
                                            Next
                                            ' The archive folder is the input path from mod_path_,
                                            ' followed by _yyyyMM for the current month and then
                                            ' the series, so a credit note lands under a folder
                                            ' ending _yyyyMM\NC\.
                                            RutaArchivosProcesados = String.Format("{0}{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), FolioSerie & "\")
                                            If Not Directory.Exists(RutaArchivosProcesados) Then
                                                Directory.CreateDirectory(RutaArchivosProcesados)
                                            End If

                                            Dim FileDestination As String = Path.Combine(RutaArchivosProcesados, txtFile.Name)
                                            ' An earlier archived file with the same name is
                                            ' deleted first, because File.Move fails when the
                                            ' destination already exists.
                                            If File.Exists(FileDestination) Then File.Delete(FileDestination)
                                            File.Move(DiskFilePath, $"{mod_path_(RutaArchivosProcesados)}{txtFile.Name}")

                                            ' Insert runs after the move, so if it fails, the file
                                            ' is already archived and the error handler receives
                                            ' the archive folder.
                                            Me.Insert(sqlinfo)
                                        End With
                                    End If
                                End If
                            Catch ex As Exception
                                ' The error is recorded through SetNewMensaje and sent by email,
                                ' and the loop then continues with the next file.
                                Dim errMsg As String = "ErrorImportacion:" + txtFile.Name + ":" + ex.Message
                                ex = New CoreException(ex.Message, errMsg)

                                ' Receives the path current at the moment of failure: the input
                                ' directory, or the archive folder if the error came after that
                                ' path was built.
                                CoreException.CoreException_MoverArchivosImportacion_AError(txtFile.Name, RutaArchivosProcesados)

                                CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" + txtFile.Name, "")
                                SetNewMensaje(errMsg)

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
            ' The rethrown exception keeps only the message, prefixed with a fixed method label,
            ' and the same text is written to the console.
            Dim errormessage As String = String.Format("CLS_XMLAlleTixDAO.ImportDocuments: {0}", ex.Message)
            Console.WriteLine(errormessage)
            Throw New Exception(errormessage)
        End Try
    End Sub
End Class
End Namespace
