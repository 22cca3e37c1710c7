' Imports invoice XML files from the configured input directory as generic SQL operations.
' ImportDocuments lists the files, reads each .xml file into a DataSet and takes its tables by
' position. It loads an existing operation for the folio and series, or creates a new one, and
' fills in dates, amounts, receptor, one tax and the detail lines from those tables. It then moves
' the file into a dated folder for its series and calls Insert. A failure on one file is handled
' inside the loop, and the next file is still processed. A missing gSystemConfig or input
' directory stops the whole run with an exception.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports SpreadsheetGear

Namespace DataLayer.Interfaces
''' <summary>
''' GetGenericSQLOperation is reached through Me and comes from the CLS_GenericSQLInterfaseDAO base.
''' </summary>
Public Class CLS_GrupoVelberoDAO
    Inherits CLS_GenericSQLInterfaseDAO

    ''' <summary>
    ''' The SQL connection string is handed unchanged to the base class.
    ''' </summary>
    Public Sub New(ByVal SQLConnString As String)
        MyBase.New(SQLConnString)
    End Sub

    ''' <summary>
    ''' Works only from the global gSystemConfig; it has no parameters and no return value, and it
    ''' reports per-file errors through SetNewMensaje.
    ''' </summary>
    Public Sub ImportDocuments()
        Try
            '************************************************************
            'verifica si esta configurado
            '************************************************************
            If Not gSystemConfig Is Nothing Then
                ' Both configuration checks throw, and the outer handler catches those exceptions
                ' and rethrows them with a prefix.
                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then

                    Dim sRutaDestinoExcel = ""
                    ' GetFiles lists only the top level of the directory, and the order of the
                    ' files is not guaranteed.
                    Dim sRutas() As String = Directory.GetFiles(gSystemConfig.InputDirectory)
                    If Not sRutas Is Nothing AndAlso sRutas.Length > 0 Then
                        For Each sRuta In sRutas
                            Dim File As New FileInfo(sRuta)
                            ' The destination is reset to the base path for each file, so the
                            ' error handler always has a path, even when the failure happens
                            ' before the dated folder is computed.
                            sRutaDestinoExcel = mod_path_(gSystemConfig.InputDirectory)
                            Try
                                ' The extension comparison ignores case; files that are not .xml
                                ' are skipped and left where they are.
                                If String.Compare(File.Extension, ".xml", True) = 0 Then

                                    Dim mdDataSet As New DataSet
                                    ' ReadXml infers its tables from the element structure of the
                                    ' file, so the order of elements in the XML decides the table
                                    ' indexes used below.
                                    mdDataSet.ReadXml(sRuta)


                                    If (mdDataSet IsNot Nothing) Then
                                        If (mdDataSet.Tables.Count > 0) Then

                                            ' The tables are taken by position 0 to 5; an index
                                            ' beyond Tables.Count throws, and that exception goes
                                            ' to the per-file handler.
                                            Dim dtEncabezados = mdDataSet.Tables(0)
                                            Dim dtEmisor = mdDataSet.Tables(1)
                                            Dim dtReceptor = mdDataSet.Tables(2)
                                            Dim dtGeneralInfo = mdDataSet.Tables(3)
                                            Dim dtConceptos = mdDataSet.Tables(4)
                                            Dim dtVariosInvoices = mdDataSet.Tables(5)

                                            'registra el encabezado
                                            Dim Infos As CLS_InterfaseGenericOperationInfo

                                            ' The folio reference becomes both NumeroControl and
                                            ' NumeroOrden.
                                            Dim dtInvoice As String = dtGeneralInfo.Rows(0).Item("FolioReferencia").ToString().Trim
                                            Dim dtSERIE = ""
                                            ' Only the trimmed, exact text "Factura" selects
                                            ' series "AAA"; any other value, including "factura",
                                            ' selects "NC".
                                            If (dtGeneralInfo.Rows(0).Item("TipoDocumento").ToString().Trim() = "Factura") Then

                                                dtSERIE = "AAA"
                                            Else
                                                dtSERIE = "NC"
                                            End If

                                            ' An operation already stored for this folio and
                                            ' series is reused, and the assignments below
                                            ' overwrite its fields before Insert.
                                            Infos = Me.GetGenericSQLOperation(dtInvoice, dtSERIE)
                                            If (Infos Is Nothing) Then
                                                Infos = New CLS_InterfaseGenericOperationInfo
                                            End If

                                            ' Operacion and Infos point to the same object, so
                                            ' Insert(Infos) sees every change made inside the With
                                            ' block.
                                            Dim Operacion = Infos
                                            With Operacion
                                                ' Both dates are set to the import time; the date
                                                ' from the XML is kept only as text in
                                                ' Observaciones1.
                                                .FechaFactura = Now
                                                .InvoiceDate = Now
                                                .FolioSerie = dtSERIE
                                                .NumeroControl = dtInvoice
                                                .NumeroOrden = .NumeroControl

                                                .CondicionesPago = dtGeneralInfo.Rows(0).Item("condicionPago").ToString().Trim
                                                .FormaPago = "PAGO EN UNA SOLA EXHIBICION"
                                                .MetodoPago = dtGeneralInfo.Rows(0).Item("metodoDePago").ToString().Trim
                                                .Moneda = dtGeneralInfo.Rows(0).Item("Moneda").ToString().Trim
                                                .Observaciones1 = dtGeneralInfo.Rows(0).Item("FechaReferencia").ToString().Trim
                                                .Observaciones2 = dtGeneralInfo.Rows(0).Item("IdExterno").ToString.Trim
                                                ' Val reads the leading number and returns 0 when
                                                ' there is none, so "17.50" gives 17.5 and "abc"
                                                ' gives 0.
                                                .Paridad = Double.Parse(Val(dtGeneralInfo.Rows(0).Item("TipoCambio").ToString().Trim))

                                                .Subtotal = Double.Parse(Val(dtGeneralInfo.Rows(0).Item("SubTotal").ToString().Trim))
                                                ' VAT rate and amount are fixed at zero, whatever
                                                ' the XML contains.
                                                .TasaIva = Decimal.Zero
                                                .TotalIva = Decimal.Zero
                                                .TotalImporte = Double.Parse(Val(dtGeneralInfo.Rows(0).Item("Total").ToString().Trim))

                                                Dim mdTCBL As New CLS_TipoComprobanteBAL
                                                If (dtGeneralInfo.Rows(0).Item("TipoDocumento").ToString().Trim() = "Factura") Then
                                                    ' The voucher type is loaded from the catalog by key
                                                    ' F or CR, and then its Descripcion is overwritten
                                                    ' with that key.
                                                    .TipoComprobante = mdTCBL.GetTipoComprobanteByClave("F")
                                                    .TipoComprobante.Descripcion = "F"
                                                Else
                                                    .TipoComprobante = mdTCBL.GetTipoComprobanteByClave("CR")
                                                    .TipoComprobante.Descripcion = "CR"
                                                End If

                                                Dim mdSBAL As New BusinessLayer.CLS_SucursalBAL
                                                ' Branch 1 is always used, and ExpedidoEn points to
                                                ' the same branch object.
                                                .Sucursal = mdSBAL.GetSucursal(1)
                                                .ExpedidoEn = .Sucursal

                                                Dim mdSerieBAL As New BusinessLayer.CLS_SerieBAL
                                                ' The series record is looked up by the AAA or NC
                                                ' value set above.
                                                .Serie = mdSerieBAL.GetSeriesBySerie(.FolioSerie)

                                                ' RFC, name and email come from the second table
                                                ' (dtEmisor), while the address comes from the third
                                                ' (dtReceptor).
                                                .Receptor.ClaveCliente = dtGeneralInfo.Rows(0).Item("NumCliente").ToString.Trim
                                                .Receptor.Rfc = dtEmisor.Rows(0).Item("RFC").ToString().Trim
                                                .Receptor.RazonSocial = dtEmisor.Rows(0).Item("nombre").ToString().Trim
                                                .Receptor.NombreComercial = dtEmisor.Rows(0).Item("nombre").ToString().Trim

                                                ' Empty street, number, neighborhood, locality and
                                                ' postal code are stored as "."; municipio, estado
                                                ' and pais are copied as they are, even when empty.
                                                .Receptor.DomicilioFical.Calle = IIf(dtReceptor.Rows(0).Item("calle").ToString().Trim = "", ".", dtReceptor.Rows(0).Item("calle").ToString().Trim)
                                                .Receptor.DomicilioFical.noExterior = IIf(dtReceptor.Rows(0).Item("noExterior").ToString().Trim = "", ".", dtReceptor.Rows(0).Item("noExterior").ToString().Trim)
                                                .Receptor.DomicilioFical.noInterior = IIf(dtReceptor.Rows(0).Item("noInterior").ToString().Trim = "", ".", dtReceptor.Rows(0).Item("noInterior").ToString().Trim)
                                                .Receptor.DomicilioFical.Colonia = IIf(dtReceptor.Rows(0).Item("colonia").ToString().Trim = "", ".", dtReceptor.Rows(0).Item("colonia").ToString().Trim)
                                                .Receptor.DomicilioFical.Localidad = IIf(dtReceptor.Rows(0).Item("localidad").ToString().Trim = "", ".", dtReceptor.Rows(0).Item("localidad").ToString().Trim)
                                                .Receptor.DomicilioFical.CodigoPostal = IIf(dtReceptor.Rows(0).Item("codigoPostal").ToString().Trim = "", ".", dtReceptor.Rows(0).Item("codigoPostal").ToString().Trim)
                                                .Receptor.DomicilioFical.Municipio = dtReceptor.Rows(0).Item("municipio").ToString().Trim
                                                .Receptor.DomicilioFical.Estado = dtReceptor.Rows(0).Item("estado").ToString().Trim
                                                .Receptor.DomicilioFical.Pais = dtReceptor.Rows(0).Item("pais").ToString().Trim
                                                .Receptor.Email = dtEmisor.Rows(0).Item("Email").ToString().Trim

                                                ' One zero tax entry is added; Impuestos is not
                                                ' cleared first, unlike Detalle.
                                                Dim mdImpuesto_1 As New CLS_ImpuestoInfo
                                                mdImpuesto_1.Importe = Decimal.Zero
                                                mdImpuesto_1.Tasa = Decimal.Zero

                                                .Impuestos.Add(mdImpuesto_1)

                                                .FacturakFileNameTXT = File.Name
                                                ' Detail is cleared, so a reused operation ends up
                                                ' with only this file's lines.
                                                .Detalle.Clear()
                                                Dim mdIndex_1 = 0

                                                ' Each row of the fifth table becomes one detail
                                                ' line. TotalCuerpo is the line amount, and Importe
                                                ' and Interes go to the two extra numeric fields.
                                                For mdIndex_1 = 0 To dtConceptos.Rows.Count - 1
                                                    Dim mdOperacionDetalle As New CLS_OperacionDetalleInfo

                                                    mdOperacionDetalle.Cantidad = dtConceptos.Rows(mdIndex_1).Item("Cantidad").ToString().Trim
                                                    mdOperacionDetalle.Unidades = dtConceptos.Rows(mdIndex_1).Item("U de M").ToString().Trim
                                                    mdOperacionDetalle.Codigo = dtConceptos.Rows(mdIndex_1).Item("Codigo").ToString().Trim
                                                    mdOperacionDetalle.Descripcion = dtConceptos.Rows(mdIndex_1).Item("Concepto").ToString().Trim
                                                    mdOperacionDetalle.ValorUnitario = dtConceptos.Rows(mdIndex_1).Item("PUnitario").ToString().Trim
                                                    mdOperacionDetalle.Importe = dtConceptos.Rows(mdIndex_1).Item("TotalCuerpo").ToString().Trim
                                                    mdOperacionDetalle.ExtraNumerico1 = dtConceptos.Rows(mdIndex_1).Item("Importe").ToString().Trim
                                                    mdOperacionDetalle.ExtraNumerico2 = dtConceptos.Rows(mdIndex_1).Item("Interes").ToString().Trim
                                                    .Detalle.Add(mdOperacionDetalle)
                                                Next

                                                ' The target folder is the input path plus "_yyyyMM"
                                                ' for the current month, followed by the series and
                                                ' a backslash, for example "_yyyyMM\NC\".
                                                sRutaDestinoExcel = String.Format("{0}{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), dtSERIE & "\")
                                                If (Not Directory.Exists(sRutaDestinoExcel)) Then
                                                    Directory.CreateDirectory(sRutaDestinoExcel)
                                                End If
                                                Dim NewDocumentExcel = Path.Combine(sRutaDestinoExcel, File.Name)
                                                ' An existing file with the same name is deleted
                                                ' first, because File.Move throws when the target
                                                ' already exists.
                                                If (IO.File.Exists(NewDocumentExcel)) Then
                                                    IO.File.Delete(NewDocumentExcel)
                                                End If
                                                ' The move runs before Insert, so if Insert fails
                                                ' the file is already in the dated folder.
                                                IO.File.Move(sRuta, String.Format("{0}{1}", mod_path_(sRutaDestinoExcel), File.Name))
                                                Insert(Infos)

                                            End With
                                        End If

                                    End If

                                End If
                            Catch ex As Exception
                                ' The error text includes the file name. The file is moved to
                                ' error, an error mail is sent, and the message is recorded; the
                                ' loop then continues with the next file.
                                Dim strError = "ErrorImportacion:" & File.Name & ":" & ex.Message
                                ex = New CoreException(ex.Message, strError)
                                CoreException.CoreException_MoverArchivosImportacion_AError(File.Name, sRutaDestinoExcel)
                                CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & File.Name, "")
                                SetNewMensaje(strError)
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
            ' This handler covers configuration errors and failures outside the per-file try, such
            ' as GetFiles on a missing directory. It writes the message to the console and
            ' rethrows it, keeping only the message.
            Dim strError = String.Format("CLS_XMLAlleTixDAO.ImportDocuments: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Sub

End Class
End Namespace
