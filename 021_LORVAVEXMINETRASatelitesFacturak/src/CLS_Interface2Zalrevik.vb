' Imports a list of invoice UUIDs from a source system into a target database, either as full
' imports or as cancellations, and logs one event record per UUID. StartImportation and
' StartCancelacion share one loop pattern. Each UUID gets its own transaction: the source voucher
' is loaded, the source table is updated, the master record is created or refreshed, the
' transaction is committed, and the event record is saved in a Finally block. New records are also
' written to a fixed temporary XML file in the current directory. That file feeds the XML record,
' catalog filling and tax extraction, and is then deleted. SaveComplemento_Pago and Save_Pago
' import version 3.3 payment complements in the same way. FechaCancelacionToZalrevik picks the
' target connection and replays every cancelled UUID through StartImportation.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports CFDLib.Bussines
Imports System.Xml
Imports System.Collections.Generic
Imports CFDLib.Entities
Imports System.Collections
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports System.Text

''' <summary>
''' Several helpers called unqualified below are not declared in this class: GetComprobanteInfo,
''' UpdateComprobanteTable, FillgMaestraObject, FillBitacoraObject and SavePDFDocument. Every import
''' path calls them in the same order. UpdateComprobanteTable runs first, then FillgMaestraObject,
''' then a save, then FillBitacoraObject.
''' </summary>
Public Class CLS_Interface2Zalrevik
    Inherits Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
    Private ExistBookDataSet As CLS_BookDataset
    ''' <summary>
    ''' Backing field for ComplementosPagosImportados. SaveComplemento_Pago resets it to an empty
    ''' string at its start and returns its value at the end.
    ''' </summary>
    Private _ComplementosPagosImportados As String

    Property ComplementosPagosImportados() As String
        Get
            Return _ComplementosPagosImportados
        End Get
        Set(ByVal value As String)
            _ComplementosPagosImportados = value
        End Set
    End Property

    ''' <summary>
    ''' Processes each UUID independently and returns a Hashtable of failures, keyed by UUID with
    ''' the exception message as the value. An empty table means every UUID succeeded. Counter is
    ''' passed ByRef and goes up by one for each UUID that completes, whether it was new or already
    ''' existed. The caller can therefore pass the same variable across several calls to keep a
    ''' running total.
    ''' </summary>
    Public Function StartImportation(ByVal ListUUID As String,
                                 ByVal ConnectionString As String,
                                 ByVal splashScreenManager As DevExpress.XtraSplashScreen.SplashScreenManager,
                                 ByVal Origen As String,
                                 ByRef Counter As Integer) As Hashtable
        Try
            ' Failures are collected here instead of stopping the run, so one bad UUID does not
            ' block the rest. Hashtable.Add throws on a duplicate key. A UUID that appears twice
            ' in the list and fails both times therefore raises out of the inner Catch and ends
            ' the whole run through the outer Catch.
            Dim hsError As New Hashtable()
            ' The list is split on semicolons and empty segments are kept. For example, "A;;B"
            ' yields three entries, and the empty middle one still goes through GetComprobanteInfo
            ' and is handled like any other UUID.
            Dim arrayUUIDs() As String = ListUUID.Split(";")
            Dim gMaestraBAL As New CLS_gMaestraBAL()
            Dim gMaestraInfo As CLS_gMaestraInfo
            Dim BitacoraBAL As New CLS_BitacoraBAL()
            Dim BitacoraInfo As New CLS_BitacoraInfo()
            Dim gMaestraFinal As New CLS_ComprobanteBAL()
            Dim gComprobanteInfo As New CLS_gComprobanteInfo()
            Dim ComprobanteInfo As CLS_ComprobanteInfo
            Dim DataParams As CLS_SqlCommandWithTransaction
            Dim CLS_gTrasladosBAL As New CLS_gTrasladosBAL
            CLS_gTrasladosBAL.TypeModule = CLS_gTrasladosBAL.TypeSystem.Zalrevik
            Dim CLS_gRetencionesBAL As New CLS_gRetencionesBAL
            CLS_gRetencionesBAL.TypeModule = CLS_gRetencionesBAL.TypeSystem.Zalrevik
            'Tomar datos de configuracion y comprobar si al importar facturas deben quedar clientes, proveedores, productos, etc.
            'Si estan actualizados los datos entonces no consultarlos, de lo contrario en cada factura importada que tenga 
            'cliente, producto, etc. debera de ser actualizado en el sistema.
            Dim GeneralConfigBAL As New CLS_GeneralConfigBAL
            ' The configuration is read once, before the loop, so its flags apply to every UUID in
            ' this call even if the configuration changes meanwhile.
            GeneralConfigBAL.ConnectionString = ConnectionString
            Dim GeneralConfigInfo As New Entity.CLS_GeneralConfigInfo
            GeneralConfigInfo = GeneralConfigBAL.GetGeneralConfig
            ' The six auto-import flags are passed on as a plain list of Booleans with no names.
            ' Their order (client, supplier, worker, products, supplier products, worker products)
            ' is the only thing that tells them apart.
            Dim listCatalogs As List(Of Boolean) = New List(Of Boolean)
            listCatalogs.Add(GeneralConfigInfo.AutoImportClient)
            listCatalogs.Add(GeneralConfigInfo.AutoImportSupplier)
            listCatalogs.Add(GeneralConfigInfo.AutoImportTrabajador)
            listCatalogs.Add(GeneralConfigInfo.AutoImportProducts)
            listCatalogs.Add(GeneralConfigInfo.AutoImportSupplierProducts)
            listCatalogs.Add(GeneralConfigInfo.AutoImportTrabajadorProducts)
            ' Each pass resets ComprobanteInfo and BitacoraInfo. This stops data from the previous
            ' UUID from leaking into this UUID's log entry when it fails early.
            For Each strUUID As String In arrayUUIDs
                'limpiar objetos
                ComprobanteInfo = New CLS_ComprobanteInfo()
                BitacoraInfo = New CLS_BitacoraInfo()
                'Crear commando de sql server
                DataParams = New CLS_SqlCommandWithTransaction(ConnectionString)
                Try
                    'Obtener el comprobante.
                    ComprobanteInfo = GetComprobanteInfo(Origen, strUUID)
                    'validar el comprobante
                    If Not ComprobanteInfo Is Nothing Then
                        ' Payment form and method are resolved in two stages. The series and
                        ' operation lookup is tried first, and the voucher XML fills only the
                        ' values still blank. For example, if the operation gives a FormaPago but
                        ' an empty MetodoPago, only MetodoPago is read from the XML.
                        Dim vFormaPago As String = String.Empty
                        Dim vMetodoPago As String = String.Empty
                        'Obtener la forma y el método de pago
                        Try
                            ' Any exception in the series or operation lookup is swallowed. Both
                            ' values then stay empty and the XML fallback below takes over, so a
                            ' lookup failure never fails the UUID.
                            Dim seriesInfo As CLS_SerieInfo = (New Satelites.Facturak.BusinessLayer.CLS_SerieBAL).GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                            If Not seriesInfo Is Nothing Then
                                Dim operacionInfo As CLS_OperacionInfo = (New BusinessLayer.CLS_OperacionBAL).GetOperacion(seriesInfo, ComprobanteInfo.OperationId)
                                If Not operacionInfo Is Nothing Then
                                    vFormaPago = operacionInfo.FormaPago
                                    vMetodoPago = operacionInfo.MetodoPago
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                        If String.IsNullOrWhiteSpace(vFormaPago) OrElse String.IsNullOrWhiteSpace(vMetodoPago) Then
                            ' Only versions "3.2" and "3.3" are handled here. For any other
                            ' version both values stay as the lookup left them, possibly empty.
                            Select Case ComprobanteInfo.Version.ToString
                                Case "3.2"
                                    Dim comprobante32 As New cfdv3_2.Comprobante
                                    comprobante32 = cfdv3_2.Comprobante.Deserialize(ComprobanteInfo.CFDXML)
                                    If String.IsNullOrWhiteSpace(vFormaPago) Then
                                        vFormaPago = comprobante32.formaDePago
                                    End If
                                    If String.IsNullOrWhiteSpace(vMetodoPago) Then
                                        vMetodoPago = comprobante32.metodoDePago
                                    End If
                                Case "3.3"
                                    Dim comprobante33 As New cfdv3_3.Comprobante
                                    comprobante33 = cfdv3_3.Comprobante.Deserialize(ComprobanteInfo.CFDXML)
                                    If String.IsNullOrWhiteSpace(vFormaPago) Then
                                        vFormaPago = comprobante33.FormaPago
                                    End If
                                    If String.IsNullOrWhiteSpace(vMetodoPago) Then
                                        vMetodoPago = comprobante33.MetodoPago
                                    End If
                            End Select
                        End If

                        'Verificar si el comprobante ya existe.
                        gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(strUUID, DataParams)
                        'si el comprobante ya existe
                        If Not gMaestraInfo Is Nothing AndAlso gMaestraInfo.ID > 0 Then
                            ' Existing record branch: a record with this UUID and an ID greater
                            ' than 0 is refreshed in place rather than inserted again.
                            splashScreenManager.SetWaitFormDescription("Ya existe el comprobante")
                            BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                            BitacoraInfo.Message = "Ya existe el comprobante"
                            'Actualizar tabla comprobante
                            UpdateComprobanteTable(ComprobanteInfo, Origen, DataParams)
                            ' ID and IdPDF are saved before FillgMaestraObject replaces
                            ' gMaestraInfo with a fresh object, and are then put back. This makes
                            ' Save update the existing row and keeps its existing PDF link.
                            Dim idfacturak As Integer
                            idfacturak = gMaestraInfo.ID
                            Dim idpdf As Integer
                            idpdf = gMaestraInfo.IdPDF
                            gMaestraInfo = FillgMaestraObject(ComprobanteInfo, Origen, ConnectionString)
                            gMaestraInfo.ID = idfacturak
                            gMaestraInfo.IdPDF = idpdf
                            'otros datos del comprobante original
                            gMaestraInfo.FechaFacturacion = ComprobanteInfo.InvoiceDate
                            gMaestraInfo.FechaTimbrado = ComprobanteInfo.FechaTimbrado
                            gMaestraInfo.FechaCancelacion = ComprobanteInfo.CancelledOn
                            ' The status change time is stored as a text timestamp in yyyy-MM-dd
                            ' HH:mm:ss form, using 24-hour time.
                            gMaestraInfo.FechaCambioEstatus = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                            'Si la Paridad es mayor a 1, los montos que se tomen en cuenta, intenta dividirlos.
                            If ComprobanteInfo.Paridad > 1 Then
                                ' Amounts are converted by dividing by Paridad only when it is
                                ' greater than 1. For example, Total 1000 with Paridad 20 is
                                ' stored as 50. A Paridad of 1, 0 or below leaves amounts
                                ' unchanged, so a zero never reaches the division. This conversion
                                ' happens only in this branch; new records keep whatever
                                ' FillgMaestraObject produced.
                                gMaestraInfo.Total = ComprobanteInfo.Total / ComprobanteInfo.Paridad
                                gMaestraInfo.Subtotal = ComprobanteInfo.SubTotal / ComprobanteInfo.Paridad
                                gMaestraInfo.Iva = ComprobanteInfo.Iva / ComprobanteInfo.Paridad
                            Else
                                gMaestraInfo.Total = ComprobanteInfo.Total
                                gMaestraInfo.Subtotal = ComprobanteInfo.SubTotal
                                gMaestraInfo.Iva = ComprobanteInfo.Iva
                            End If

                            gMaestraInfo.FormaDePago = vFormaPago
                            gMaestraInfo.MetodoDePago = vMetodoPago
                            ' A PDF is looked up only when the stored record has none (IdPDF of 0
                            ' or less). An already linked PDF is never replaced in this branch.
                            If gMaestraInfo.IdPDF <= 0 Then
                                Dim oFileFieldAttachmentBAL As New CLS_FileFieldAttachmentBAL
                                Dim exist As String = oFileFieldAttachmentBAL.GetFileName(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile").Trim
                                If Not String.IsNullOrEmpty(exist) Then
                                    'Actualizar documento pdf
                                    gMaestraInfo.IdPDF = SavePDFDocument(gMaestraInfo, oFileFieldAttachmentBAL.GetFileData(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile"))
                                End If
                            End If
                            ' The existing branch writes no XML record, taxes or catalogs. It only
                            ' updates the master row and then commits.
                            gMaestraBAL.Save(gMaestraInfo, Nothing, DataParams)
                            'Commiti transaction.
                            DataParams.CommitTransaction()
                            'Actualizar o guardar Complemento_Pago
                            SaveComplemento_Pago(ComprobanteInfo, Origen, ConnectionString, strUUID)
                            ' The payment complement import uses its own transaction and runs
                            ' after the commit above. If it throws, the master update has already
                            ' been committed, and this UUID is still reported as failed in
                            ' hsError.
                            Counter += 1
                            ' Lets the UI process pending messages, such as the splash description
                            ' update, during a long run on the UI thread.
                            Application.DoEvents()
                        Else
                            ' New record branch. The order matters: the master row is saved first
                            ' so its new ID can be used as the foreign key for the XML record, the
                            ' taxes and the local taxes.
                            splashScreenManager.SetWaitFormDescription("Guardando el comprobante")
                            'Actualizar tabla comprobante
                            UpdateComprobanteTable(ComprobanteInfo, Origen, DataParams)
                            'Crear objeto gMaestra.
                            gMaestraInfo = FillgMaestraObject(ComprobanteInfo, Origen, ConnectionString)
                            ' The payment form and method resolved above override whatever
                            ' FillgMaestraObject set.
                            gMaestraInfo.FormaDePago = vFormaPago
                            gMaestraInfo.MetodoDePago = vMetodoPago
                            ' Unlike the existing branch, a PDF is attached whenever the source
                            ' has a PDF file name. No IdPDF check is needed because the record is
                            ' new.
                            Dim oFileFieldAttachmentBAL As New CLS_FileFieldAttachmentBAL
                            Dim exist As String = oFileFieldAttachmentBAL.GetFileName(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile").Trim
                            If Not String.IsNullOrEmpty(exist) Then
                                'Actualizar documento pdf
                                gMaestraInfo.IdPDF = SavePDFDocument(gMaestraInfo, oFileFieldAttachmentBAL.GetFileData(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile"))
                            End If
                            'Guardar gMaestra
                            gMaestraInfo.ID = gMaestraBAL.Save(gMaestraInfo, Nothing, DataParams)
                            'Crear un objeto bitacora.
                            BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                            'Guardar xml del Comprobante en la tabla gComprobante
                            Dim Ds1 As New XmlDocument
                            ' The voucher XML is written to a fixed file, FacturaPDF.xml, in the
                            ' current directory. CreategComprobanteObject, FillAdditionalBooks and
                            ' LoadFromFile all read this path, so every later step in this branch
                            ' depends on it. The fixed name also means two imports running at the
                            ' same time in one working directory would overwrite each other's
                            ' file.
                            Ds1.LoadXml(gMaestraInfo.XML)
                            Ds1.Save(Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))
                            Dim DtTable1 As New DataTable()
                            DtTable1.Columns.Add("FullFileName")
                            Dim RowTable2 As DataRow = DtTable1.NewRow()
                            RowTable2("FullFileName") = Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml")
                            DtTable1.Rows.Add(RowTable2)
                            ' The single-row DataTable exists only to hand the file path to
                            ' CreategComprobanteObject, which takes a DataRow with a FullFileName
                            ' column.
                            gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(RowTable2, gMaestraInfo.ID, ComprobanteInfo.Version, "")
                            ' idComprobante, the ID of the XML record, is used later for
                            ' per-product taxes. Those taxes are keyed to this ID rather than to
                            ' the master ID.
                            Dim idComprobante As Integer = gMaestraFinal.Save(gComprobanteInfo, DataParams)
                            'bitacora
                            BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                            'Commiti transaction.
                            DataParams.CommitTransaction()
                            'CREACION DE CLIENTE, PROVEEDOR, PRODUCTOS, ETC SI ESTAN CONF COMO TRUE
                            Dim _componentsBAL As New CLS_AdditionalComponentsBAL
                            ' Catalog filling runs after the commit and with the connection
                            ' string, outside the UUID's transaction. A failure from here on
                            ' leaves the master and XML rows saved while the UUID is still
                            ' reported as failed.
                            _componentsBAL.ConnectionString = ConnectionString
                            _componentsBAL.FillAdditionalBooks(Origen, Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"), listCatalogs)
                            'Obtener impuestos de traslados y retenciones
                            Dim ImpuestosTrasladosInfo As List(Of CLS_gTrasladosInfo)
                            Dim ImpuestosRetencionesInfo As List(Of CLS_gRetencionesInfo)
                            Dim ImpuestosLocales As EntityObjects.Complementos.CLS_ImpuestosLocalesInfo
                            Dim ImpuestoProducto_BAL As Satelites.Facturak.Business.CLS_ImpuestoProducto_BAL
                            Dim ImpuestoProducto_LIST As List(Of Satelites.Facturak.Entity.CLS_ImpuestoProducto_Info)
                            ' Only "3.3" uses the 3.3 schema. Every other version, including
                            ' unknown ones, is parsed with the 3.2 schema below.
                            If ComprobanteInfo.Version = "3.3" Then
                                ' The tax data is read back from the temporary file rather than
                                ' from ComprobanteInfo.CFDXML. This is why the file must exist
                                ' until this block has run.
                                Dim comprobante33 As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(RowTable2.Item("FullFileName"))
                                If comprobante33.Impuestos IsNot Nothing AndAlso comprobante33.Impuestos.Traslados IsNot Nothing AndAlso comprobante33.Impuestos.Traslados.Count > 0 Then
                                    'Traslados
                                    ImpuestosTrasladosInfo = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(RowTable2, gMaestraInfo.ID, "3.3")
                                    For Each CLS_gTrasladosInfo As CLS_gTrasladosInfo In ImpuestosTrasladosInfo
                                        CLS_gTrasladosBAL.Save(CLS_gTrasladosInfo, ConnectionString)
                                    Next
                                End If
                                If comprobante33.Impuestos IsNot Nothing AndAlso comprobante33.Impuestos.Retenciones IsNot Nothing AndAlso comprobante33.Impuestos.Retenciones.Count > 0 Then
                                    'Retenciones
                                    ImpuestosRetencionesInfo = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(RowTable2, gMaestraInfo.ID, "3.3")
                                    For Each CLS_gRetencionesInfo As CLS_gRetencionesInfo In ImpuestosRetencionesInfo
                                        CLS_gRetencionesBAL.Save(CLS_gRetencionesInfo, ConnectionString)
                                    Next

                                End If
                                ' Local taxes come from the Complemento elements of the voucher.
                                ' The result may be Nothing, and that case is checked below.
                                ImpuestosLocales = CLS_IoXMLBAL.SetImpuestosLocales(gMaestraInfo.ID, comprobante33.Complemento.Any)
                            Else
                                'Obtener impuestos de traslados y retenciones
                                Dim comprobante32 As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(RowTable2.Item("FullFileName"))
                                ' In the 3.2 branch, Impuestos and its collections are used
                                ' directly. A voucher without them therefore raises an exception,
                                ' which marks the UUID as failed after its commit.
                                If comprobante32.Impuestos.Traslados.Count > 0 Then
                                    'Traslados
                                    ImpuestosTrasladosInfo = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(RowTable2, gMaestraInfo.ID, "3.2")
                                    For Each CLS_gTrasladosInfo As CLS_gTrasladosInfo In ImpuestosTrasladosInfo
                                        CLS_gTrasladosBAL.Save(CLS_gTrasladosInfo, ConnectionString)
                                    Next


                                End If
                                If comprobante32.Impuestos.Retenciones.Count > 0 Then
                                    'Retenciones
                                    ImpuestosRetencionesInfo = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(RowTable2, gMaestraInfo.ID, "3.2")
                                    For Each CLS_gRetencionesInfo As CLS_gRetencionesInfo In ImpuestosRetencionesInfo
                                        CLS_gRetencionesBAL.Save(CLS_gRetencionesInfo, ConnectionString)
                                    Next

                                End If
                                ImpuestosLocales = CLS_IoXMLBAL.SetImpuestosLocales(gMaestraInfo.ID, comprobante32.Complemento.Any)
                            End If
                            If Not ImpuestosLocales Is Nothing Then
                                ' The local tax header is saved first, because its returned ID
                                ' becomes IdImpuestoLocal on every local withholding and transfer
                                ' line saved below.
                                Dim Id_ImpLocales As Integer = New Satelites.Facturak.BusinessLayer.Complementos.CLS_ImpuestosLocalesBAL() With {.TypeModule = Satelites.Facturak.BusinessLayer.Complementos.CLS_ImpuestosLocalesBAL.TypeSystem.Zalrevik}.Save(ImpuestosLocales, ConnectionString)
                                If Not ImpuestosLocales.RetencionesLocales Is Nothing Then
                                    Dim CatalogoBAL As Satelites.Facturak.BusinessLayer.Complementos.CLS_RetencionesLocalesBAL
                                    CatalogoBAL = New Satelites.Facturak.BusinessLayer.Complementos.CLS_RetencionesLocalesBAL
                                    CatalogoBAL.TypeModule = Satelites.Facturak.BusinessLayer.Complementos.CLS_RetencionesLocalesBAL.TypeSystem.Zalrevik
                                    For Each RetencionInfo As Satelites.Facturak.EntityObjects.Complementos.CLS_RetencionesLocalesInfo In ImpuestosLocales.RetencionesLocales
                                        ' Each child line is stamped with the header ID before it
                                        ' is saved, which links it to the header.
                                        RetencionInfo.IdImpuestoLocal = Id_ImpLocales
                                        CatalogoBAL.Save(RetencionInfo, ConnectionString)
                                    Next
                                End If
                                If Not ImpuestosLocales.TrasladoLocales Is Nothing Then
                                    Dim CatalogoBAL As Satelites.Facturak.BusinessLayer.Complementos.CLS_TrasladosLocalesBAL
                                    CatalogoBAL = New Satelites.Facturak.BusinessLayer.Complementos.CLS_TrasladosLocalesBAL
                                    CatalogoBAL.TypeModule = Satelites.Facturak.BusinessLayer.Complementos.CLS_TrasladosLocalesBAL.TypeSystem.Zalrevik
                                    For Each TrasladoInfo As Satelites.Facturak.EntityObjects.Complementos.CLS_TrasladosLocalesInfo In ImpuestosLocales.TrasladoLocales
                                        TrasladoInfo.IdImpuestoLocal = Id_ImpLocales
                                        CatalogoBAL.Save(TrasladoInfo, ConnectionString)
                                    Next
                                End If
                            End If
                            'Impuestos Detallados con su tasa
                            ImpuestoProducto_BAL = New Satelites.Facturak.Business.CLS_ImpuestoProducto_BAL With {.TypeModule = Satelites.Facturak.Business.CLS_ImpuestoProducto_BAL.TypeSystem.Zalrevik}
                            ' Per-product taxes are parsed from the original CFDXML string, not
                            ' from the temporary file. SaveList runs only when GetImpuestos
                            ' returns a list.
                            ImpuestoProducto_BAL.ConnectionString = ConnectionString
                            ImpuestoProducto_LIST = ImpuestoProducto_BAL.GetImpuestos(idComprobante, ComprobanteInfo.CFDXML, ConnectionString)
                            If Not ImpuestoProducto_LIST Is Nothing Then ImpuestoProducto_BAL.SaveList(ImpuestoProducto_LIST)
                            'actualizar o guardar complemento pago
                            SaveComplemento_Pago(ComprobanteInfo, Origen, ConnectionString, strUUID)
                            Try
                                ' The temporary file is deleted only after SaveComplemento_Pago,
                                ' which may itself overwrite the same file while processing
                                ' related payments. Any error from the delete is rethrown and
                                ' marks the UUID as failed.
                                File.Delete(Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))
                            Catch ex As Exception
                                Throw ex
                            End Try
                            Counter += 1
                            Application.DoEvents()
                        End If
                    Else
                        ' Throwing here sends a missing voucher through the same rollback and
                        ' logging path as any other failure.
                        Throw New Exception("No se ha podido obtener la información del comprobante.")
                    End If
                Catch ex As Exception
                    ' Rolls back whatever the current UUID's transaction has not committed. Writes
                    ' made after CommitTransaction, or through the connection string directly, are
                    ' not affected.
                    If Not DataParams Is Nothing Then DataParams.RollBackTransaction()
                    ' The UUID is recorded as failed with only the exception message as the value.
                    hsError.Add(strUUID, ex.Message)
                    ' When no event details have been filled in yet, defaults are set: event name,
                    ' current dates, folio series as file name, IdgMaestra 0 and XML "0". This
                    ' lets even an early failure produce a log row.
                    If BitacoraInfo Is Nothing OrElse String.IsNullOrEmpty(BitacoraInfo.Evento) Then
                        BitacoraInfo.Evento = "Envío a Zalrevik"
                        BitacoraInfo.FechaDeEvento = Now.Date
                        BitacoraInfo.FechaImportacion = Now.Date
                        If Not ComprobanteInfo Is Nothing Then BitacoraInfo.FileName = ComprobanteInfo.FolioSeries
                        BitacoraInfo.IdgMaestra = 0
                        BitacoraInfo.Origen = Origen
                        BitacoraInfo.Usuario = [GLOBAL].gUsuario.Login
                        BitacoraInfo.XML = "0"
                    End If
                    BitacoraInfo.Message = ex.Message
                Finally
                    'Registrar bitacora.
                    Dim Bitacora As New CLS_BitacoraBAL()
                    ' The log is saved in Finally, so each UUID gets exactly one event record
                    ' whether it succeeded, already existed or failed. A new log object with the
                    ' connection string is created for each UUID.
                    Bitacora.ConnectionString = ConnectionString
                    Bitacora.Save(BitacoraInfo)
                    If Not DataParams Is Nothing Then DataParams.Dispose()
                End Try
            Next
            ' The failure table is returned even when empty. Only an exception raised outside the
            ' per-UUID Try, or from inside its Catch or Finally, reaches the outer Catch.
            Return hsError
        Catch ex As Exception
            ' The outer Catch keeps only the message text, so the original exception type and
            ' stack trace do not reach the caller.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds an empty table with 26 named columns. The DataColumn constructor that takes only a
    ''' name types each column as String, so any date or amount placed here is stored as text.
    ''' </summary>
    Private Function CreateSourceTable() As DataTable
        Dim dt As DataTable = New DataTable()
        Dim columnNames() As String = New String() {"FechaFacturacion", "FechaTimbrado", "IsValid", "Origen", "uuid", "Serie", "RFCEmisor", "RFCReceptor", "RazonSocialEmisor", "RazonSocialReceptor", "Subtotal", "FullFileName", "Iva", "Total", "XML", "Folio", "TipoComprobante", "ResultMessage", "FileName", "IdBitacora", "Anio", "Mes", "Moneda", "TipoCambio", "Sucursal", "Version"}
        For Each ColumnName As String In columnNames
            Dim Column As DataColumn = New DataColumn(ColumnName)
            dt.Columns.Add(Column)
        Next

        Return dt
    End Function


    ''' <summary>
    ''' Imports the payment complements that point at the invoice identified by UUID, one
    ''' transaction per related document. Only version "3.3" invoices are processed. Any other
    ''' version returns at once without touching the database. Errors are not logged here; the
    ''' exception is rethrown after a rollback.
    ''' </summary>
    Function SaveComplemento_Pago(ComprobanteInfo As CLS_ComprobanteInfo, Origen As String, ZalrevikonnectionString As String, UUID As String) As String

        Dim Num_Inserts = 0
        ' Resets the property to an empty string for each call. The same value is returned at the
        ' end.
        ComplementosPagosImportados = ""

        ' This transaction is separate from the caller's, so payment imports commit or roll back
        ' independently of the invoice import that triggered them.
        Dim DataParams As New CLS_SqlCommandWithTransaction(ZalrevikonnectionString)
        Dim BitacoraBAL As New Satelites.Facturak.Business.CLS_BitacoraBAL With {.ConnectionString = ZalrevikonnectionString}
        Dim BitacoraInfo As New Satelites.Facturak.Entity.CLS_BitacoraInfo

        Try
            ' The incoming ComprobanteInfo is used only for this version check. It is replaced
            ' just below and then reused for each payment voucher.
            If ComprobanteInfo.Version = "3.3" Then
                Dim gComprobanteBAL As Object = New CLS_ComprobanteBAL()
                Dim gComprobanteInfo As Object = New CLS_gComprobanteInfo()
                Dim DRepoBal As New CLS_ReciboBAL()
                ComprobanteInfo = New CLS_ComprobanteInfo()
                Dim DRepoInfo As DataRow
                Dim XMLPago, UUIDPago As String
                Dim RecepcionPagosBAL As New Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                Dim CompPagosBAL As New Business.CLS_ComplementosPagosBAL
                Dim doctosrelList As New List(Of Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado)
                Dim gMaestraBAL As New CLS_gMaestraBAL
                Dim gMaestraInfo As CLS_gMaestraInfo
                ' The lookup runs with the invoice UUID. An empty list means the invoice has no
                ' related payments and nothing is written.
                doctosrelList = RecepcionPagosBAL.GetDocuByUUID(UUID)
                If doctosrelList.Count > 0 Then
                    For i = 0 To doctosrelList.Count - 1
                        BitacoraInfo = New CLS_BitacoraInfo()
                        ' Each related document gets a fresh transaction. The previous one is
                        ' disposed first, so a failure rolls back only the current payment.
                        DataParams.Dispose()
                        DataParams = New CLS_SqlCommandWithTransaction(ZalrevikonnectionString)
                        DRepoInfo = RecepcionPagosBAL.GetXMLByOperacionID(doctosrelList(i).OperacionId)
                        ' A related document without XML is skipped, and the later
                        ' documents in the list are still processed.
                        If DRepoInfo Is Nothing Then
                            Continue For
                        Else
                            XMLPago = DRepoInfo("CFDXML")
                            UUIDPago = DRepoInfo("UUID")
                            ' A payment is processed when at least one of the XML and the UUID is
                            ' non-empty, because the condition uses Or rather than AndAlso.
                            If Not String.IsNullOrEmpty(XMLPago) Or Not String.IsNullOrEmpty(UUIDPago) Then
                                ' The existence check takes the payment UUID. False means the
                                ' complement is not stored yet, so the full import path below
                                ' runs. True leads only to a source table update and an "already
                                ' exists" log entry.
                                If CompPagosBAL.GetCompPagoByOperationID(UUIDPago, ZalrevikonnectionString) = False Then

                                    ComprobanteInfo = GetComprobanteInfo(Origen, UUIDPago)
                                    UpdateComprobanteTable(ComprobanteInfo, Origen, DataParams)
                                    gMaestraInfo = FillgMaestraObject(ComprobanteInfo, Origen, ZalrevikonnectionString)
                                    ' Same order as a new invoice: save the master row to get its
                                    ' ID, write the temporary XML file, save the XML record under
                                    ' that ID, then commit.
                                    gMaestraInfo.ID = gMaestraBAL.Save(gMaestraInfo, Nothing, DataParams)
                                    BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                                    'Guardar xml del Comprobante en la tabla gComprobante
                                    Dim Ds1 As New XmlDocument
                                    Ds1.LoadXml(gMaestraInfo.XML)
                                    Ds1.Save(Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))
                                    Dim DtTable1 As New DataTable()
                                    DtTable1.Columns.Add("FullFileName")
                                    Dim RowTable2 As DataRow = DtTable1.NewRow()
                                    RowTable2("FullFileName") = Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml")
                                    DtTable1.Rows.Add(RowTable2)
                                    gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(RowTable2, gMaestraInfo.ID, "3.3", "")
                                    gComprobanteBAL.Save(gComprobanteInfo, DataParams)
                                    'Commiti transaction.
                                    BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                                    DataParams.CommitTransaction()
                                    ' The payment details are saved after the commit, using the
                                    ' connection string. A failure here rolls back nothing already
                                    ' committed and is rethrown to the caller.
                                    DRepoBal.Save3_3Pagos(XMLPago, gMaestraInfo.ID, ZalrevikonnectionString, False)

                                    Num_Inserts += 1

                                    BitacoraBAL.Save(BitacoraInfo)

                                Else
                                    ' Existing payment path: the stored master record is loaded
                                    ' only so that the log entry can reference it.
                                    gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(UUIDPago, DataParams)
                                    ComprobanteInfo = GetComprobanteInfo(Origen, UUIDPago)
                                    UpdateComprobanteTable(ComprobanteInfo, Origen, DataParams)
                                    BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                                    BitacoraInfo.Message = "Ya existe el complemento pago"
                                    DataParams.CommitTransaction()
                                    BitacoraBAL.Save(BitacoraInfo)

                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Only the current related document's transaction is rolled back. Payments committed
            ' earlier in the loop stay saved.
            DataParams.RollBackTransaction()
            If BitacoraInfo Is Nothing OrElse String.IsNullOrEmpty(BitacoraInfo.Evento) Then
                BitacoraInfo.Evento = "Envío a Zalrevik"
                BitacoraInfo.FechaDeEvento = Now.Date
                BitacoraInfo.FechaImportacion = Now.Date
                If Not ComprobanteInfo Is Nothing Then BitacoraInfo.FileName = ComprobanteInfo.FolioSeries
                BitacoraInfo.IdgMaestra = 0
                BitacoraInfo.Origen = Origen
                BitacoraInfo.Usuario = [GLOBAL].gUsuario.Login
                BitacoraInfo.XML = "0"
            End If
            BitacoraInfo.Message = ex.Message
            ' The caller logs the error and reports the UUID as failed.
            Throw
        Finally
            ' Disposes whichever command object is current. Earlier ones were already disposed
            ' inside the loop.
            If Not DataParams Is Nothing Then DataParams.Dispose()
        End Try

        ' Returns the property value that was reset at the start of this call.
        Return ComplementosPagosImportados
    End Function
    ''' <summary>
    ''' Imports a single payment complement found by Num_Doc and UUID. It returns 1 when a new
    ''' complement was stored and 0 in every other case: empty UUID, already present, or failure.
    ''' Unlike SaveComplemento_Pago, failures are logged here and not rethrown.
    ''' </summary>
    Function Save_Pago(Origen As String, ZalrevikonnectionString As String, Num_Doc As String, UUID As String) As Integer
        ' Assigns the function's implicit return variable, so every path that does not set it to 1
        ' returns 0.
        Save_Pago = 0

        Dim DataParams As New CLS_SqlCommandWithTransaction(ZalrevikonnectionString)
        Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing
        Dim BitacoraBAL As New Satelites.Facturak.Business.CLS_BitacoraBAL With {.ConnectionString = ZalrevikonnectionString}
        Dim BitacoraInfo As New Satelites.Facturak.Entity.CLS_BitacoraInfo

        Try
            Dim gComprobanteBAL As Object = New CLS_ComprobanteBAL()
            Dim gComprobanteInfo As Object = New CLS_gComprobanteInfo()
            Dim DRepoBal As New CLS_ReciboBAL()
            ComprobanteInfo = New CLS_ComprobanteInfo()
            Dim XMLPago As String
            Dim RecepcionPagosBAL As New Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
            Dim CompPagosBAL As New Business.CLS_ComplementosPagosBAL
            Dim doctosrelList As New List(Of Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado)
            Dim gMaestraBAL As New CLS_gMaestraBAL
            Dim gMaestraInfo As CLS_gMaestraInfo
            BitacoraInfo = New CLS_BitacoraInfo()
            ' An empty or null UUID skips all work. Nothing is written, not even a log entry.
            If Not String.IsNullOrEmpty(UUID) Then
                ' The CFDXML column is read straight from the returned row. If the lookup finds no
                ' row, the resulting exception goes to the Catch below and the method returns 0.
                XMLPago = RecepcionPagosBAL.GetCFDXMLByPagos(Num_Doc, UUID)("CFDXML")
                ' A False existence result leads to the full import. A True result only refreshes
                ' the source table and logs "Ya existe el complemento pago".
                If Not CompPagosBAL.GetCompPagoByOperationID(UUID, ZalrevikonnectionString) Then
                    ComprobanteInfo = GetComprobanteInfo(Origen, UUID)
                    UpdateComprobanteTable(ComprobanteInfo, Origen, DataParams)
                    gMaestraInfo = FillgMaestraObject(ComprobanteInfo, Origen, ZalrevikonnectionString)
                    gMaestraInfo.ID = gMaestraBAL.Save(gMaestraInfo, Nothing, DataParams)
                    BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                    'Guardar xml del Comprobante en la tabla gComprobante
                    Dim Ds1 As New XmlDocument
                    Ds1.LoadXml(gMaestraInfo.XML)
                    Ds1.Save(Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))
                    Dim DtTable1 As New DataTable()
                    DtTable1.Columns.Add("FullFileName")
                    Dim RowTable2 As DataRow = DtTable1.NewRow()
                    RowTable2("FullFileName") = Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml")
                    DtTable1.Rows.Add(RowTable2)
                    gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(RowTable2, gMaestraInfo.ID, "3.3", "")
                    gComprobanteBAL.Save(gComprobanteInfo, DataParams)
                    'Commiti transaction.
                    BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                    BitacoraInfo.Message = "Complemento pago"
                    DataParams.CommitTransaction()
                    ' Payment details are saved after the master and XML rows are committed,
                    ' outside that transaction.
                    DRepoBal.Save3_3Pagos(XMLPago, gMaestraInfo.ID, ZalrevikonnectionString, False)

                    BitacoraBAL.Save(BitacoraInfo)
                    ' Set only after every save in the new complement path has succeeded.
                    Save_Pago = 1
                Else
                    gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(UUID, DataParams)
                    ComprobanteInfo = GetComprobanteInfo(Origen, UUID)
                    UpdateComprobanteTable(ComprobanteInfo, Origen, DataParams)
                    BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                    BitacoraInfo.Message = "Ya existe el complemento pago"
                    DataParams.CommitTransaction()
                    BitacoraBAL.Save(BitacoraInfo)
                End If
            End If
        Catch ex As Exception
            ' After a rollback the error is saved to the log right away, because this method does
            ' not rethrow.
            DataParams.RollBackTransaction()
            If BitacoraInfo Is Nothing OrElse String.IsNullOrEmpty(BitacoraInfo.Evento) Then
                BitacoraInfo.Evento = "Envío a Zalrevik"
                BitacoraInfo.FechaDeEvento = Now.Date
                BitacoraInfo.FechaImportacion = Now.Date
                If Not ComprobanteInfo Is Nothing Then BitacoraInfo.FileName = ComprobanteInfo.FolioSeries
                BitacoraInfo.IdgMaestra = 0
                BitacoraInfo.Origen = Origen
                BitacoraInfo.Usuario = [GLOBAL].gUsuario.Login
                BitacoraInfo.XML = "0"
            End If
            BitacoraInfo.Message = ex.Message
            ' The log entry is saved only on failure and in the two normal branches. The
            ' empty-UUID case writes nothing.
            BitacoraBAL.Save(BitacoraInfo)
        Finally
            If Not DataParams Is Nothing Then DataParams.Dispose()
        End Try
        Return Save_Pago
    End Function
    ''' <summary>
    ''' Marks each UUID's voucher as cancelled and then saves it, following the same per-UUID
    ''' transaction, failure table and logging pattern as StartImportation. It does not resolve
    ''' payment methods, attach PDFs, extract taxes or import payment complements. Counter goes up
    ''' only for UUIDs that had no master record before.
    ''' </summary>
    Public Function StartCancelacion(ByVal ListUUID As String, ByVal ConnectionString As String, ByVal splashScreenManager As DevExpress.XtraSplashScreen.SplashScreenManager, ByVal Origen As String, ByRef Counter As Integer) As Hashtable
        Try
            Dim hsError As New Hashtable()
            Dim arrayUUIDs() As String = ListUUID.Split(";")
            Dim gMaestraBAL As New CLS_gMaestraBAL()
            Dim gMaestraInfo As CLS_gMaestraInfo
            Dim BitacoraBAL As New CLS_BitacoraBAL()
            Dim BitacoraInfo As New CLS_BitacoraInfo()
            Dim gComprobanteBAL As New CLS_ComprobanteBAL()
            Dim gComprobanteInfo As New CLS_gComprobanteInfo()
            Dim ComprobanteInfo As CLS_ComprobanteInfo
            Dim DataParams As CLS_SqlCommandWithTransaction

            For Each strUUID As String In arrayUUIDs
                'limpiar objetos
                ComprobanteInfo = New CLS_ComprobanteInfo()
                BitacoraInfo = New CLS_BitacoraInfo()
                'Crear commando de sql server
                DataParams = New CLS_SqlCommandWithTransaction(ConnectionString)
                Try
                    'Obtener el comprobante.
                    ComprobanteInfo = GetComprobanteInfo(Origen, strUUID)
                    'validar el comprobante
                    If Not ComprobanteInfo Is Nothing Then
                        'Verificar si el comprobante ya existe.
                        gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(strUUID, DataParams)
                        ' The cancellation flag is set before the existence check branches.
                        ' UpdateComprobanteTable and FillgMaestraObject therefore see it in both
                        ' the new and existing paths.
                        ComprobanteInfo.IsCancelledInZalrevik = True

                        'si el comprobante ya existe
                        If Not gMaestraInfo Is Nothing AndAlso gMaestraInfo.ID > 0 Then
                            'Actualizar tabla comprobante
                            UpdateComprobanteTable(ComprobanteInfo, Origen, DataParams)
                            ' The stored ID is put back before Save so the existing row is
                            ' updated, and Save's return value then replaces it. IdPDF is not
                            ' carried over in this method.
                            Dim idfacturak As Integer
                            idfacturak = gMaestraInfo.ID
                            gMaestraInfo = FillgMaestraObject(ComprobanteInfo, Origen, ConnectionString)
                            gMaestraInfo.ID = idfacturak
                            gMaestraInfo.ID = gMaestraBAL.Save(gMaestraInfo, Nothing, DataParams)
                            BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                            BitacoraInfo.Message = "Ya existe el comprobante"
                            'Commiti transaction.
                            DataParams.CommitTransaction()
                            ' The existing record path in this method does not increment Counter.
                            Application.DoEvents()
                        Else
                            'Actualizar tabla comprobante
                            UpdateComprobanteTable(ComprobanteInfo, Origen, DataParams)
                            'Crear objeto gMaestra.
                            gMaestraInfo = FillgMaestraObject(ComprobanteInfo, Origen, ConnectionString)
                            'Guardar gMaestra
                            gMaestraInfo.ID = gMaestraBAL.Save(gMaestraInfo, Nothing, DataParams)
                            'Crear un objeto bitacora.
                            BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                            'Guardar xml del Comprobante en la tabla gComprobante
                            Dim Ds1 As New XmlDocument
                            Ds1.LoadXml(gMaestraInfo.XML)
                            Ds1.Save(Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))
                            Dim DtTable1 As New DataTable()
                            DtTable1.Columns.Add("FullFileName")
                            Dim RowTable2 As DataRow = DtTable1.NewRow()
                            RowTable2("FullFileName") = Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml")
                            DtTable1.Rows.Add(RowTable2)
                            gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(RowTable2, gMaestraInfo.ID, ComprobanteInfo.Version, "")
                            gComprobanteBAL.Save(gComprobanteInfo, DataParams)
                            'bitacora
                            BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                            'Commiti transaction.
                            DataParams.CommitTransaction()

                            'CREACION DE CLIENTE, PROVEEDOR, PRODUCTOS, ETC SI ESTAN CONF COMO TRUE
                            Dim _componentsBAL As New CLS_AdditionalComponentsBAL
                            _componentsBAL.ConnectionString = ConnectionString
                            ' Catalog filling receives Nothing instead of the flag list used by
                            ' StartImportation.
                            _componentsBAL.FillAdditionalBooks(Origen, Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"), Nothing)

                            ' Errors from deleting the temporary file are ignored here, so a
                            ' leftover file does not fail the cancellation.
                            Try
                                File.Delete(Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))
                            Catch ex As Exception
                            End Try

                            Counter += 1
                            Application.DoEvents()
                        End If
                    Else
                        Throw New Exception("No se ha podido obtener la información del comprobante.")

                    End If
                Catch ex As Exception
                    DataParams.RollBackTransaction()
                    hsError.Add(strUUID, ex.Message)
                    If BitacoraInfo Is Nothing OrElse String.IsNullOrEmpty(BitacoraInfo.Evento) Then
                        BitacoraInfo.Evento = "Envío a Zalrevik"
                        BitacoraInfo.FechaDeEvento = Now.Date
                        BitacoraInfo.FechaImportacion = Now.Date
                        If Not ComprobanteInfo Is Nothing Then BitacoraInfo.FileName = ComprobanteInfo.FolioSeries
                        BitacoraInfo.IdgMaestra = 0
                        BitacoraInfo.Origen = Origen
                        BitacoraInfo.Usuario = [GLOBAL].gUsuario.Login
                        BitacoraInfo.XML = "0"
                    End If
                    BitacoraInfo.Message = ex.Message
                Finally
                    ' The same BitacoraBAL instance, created before the loop, saves every UUID's
                    ' log entry, including on failure.
                    BitacoraBAL.Save(BitacoraInfo)
                    If Not DataParams Is Nothing Then DataParams.Dispose()
                End Try
            Next
            Return hsError
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads the stamp from CFDXML and, if it carries a UUID, writes that UUID and the stamp time
    ''' into the header table of the received-CFD book for the row whose num_doc equals
    ''' ComprobanteId. It returns the UUID, or an empty string when there is no stamp or its UUID is
    ''' empty.
    ''' </summary>
    Public Function VerificaUUID(ByVal ComprobanteId As Integer, ByVal CFDXML As String) As String
        Try
            Dim Timbre As TimbreFiscalDigitalEntity = (New FacturaHandler).GetTimbreFiscalDigital(CFDXML)
            If Not Timbre Is Nothing Then
                If Not String.IsNullOrEmpty(Timbre.UUID) Then
                    ' The table name comes from the book definition, not from a constant, so the
                    ' update follows wherever that book's header table is configured.
                    Dim tableName As String = (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book).GetBook("eFact_ReceivedCFD").HeaderTableName
                    ' The stamp time is built field by field in yyyy-MM-dd HH:mm:ss form, with
                    ' each part zero-padded. For example, month 3 becomes "03" and hour 7 becomes
                    ' "07", which gives a fixed-width text value.
                    Dim fecha_timbrado As String = String.Format("{0}-{1}-{2} {3}:{4}:{5}", Timbre.FechaTimbrado.Year.ToString("0000"), Timbre.FechaTimbrado.Month.ToString("00"), Timbre.FechaTimbrado.Day.ToString("00"), Timbre.FechaTimbrado.Hour.ToString("00"), Timbre.FechaTimbrado.Minute.ToString("00"), Timbre.FechaTimbrado.Second.ToString("00"))
                    'Actualizar uuid del xml recibido recien timbrado por el SAT.
                    SqlHelper.ExecuteNonQuery(String.Format("Update {0} set uuid = '{1}', FechaTimbrado = '{2}' where num_doc = {3}", tableName, Timbre.UUID.Replace("'", "''"), fecha_timbrado, ComprobanteId), [GLOBAL].CONFIG.SystemConnectionString)
                    ' The UUID's single quotes are doubled so that an apostrophe stays inside the
                    ' SQL string literal. The update runs on the system connection and is not
                    ' inside any transaction.
                    Return Timbre.UUID
                End If
            End If
            ' An empty string, not Nothing, signals that no UUID was found. Callers should test
            ' with String.IsNullOrEmpty.
            Return ""
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    'Enviar a zalrevik la fecha de cancelacion de los XML existentes cancelados
    Public Sub FechaCancelacionToZalrevik()
        ' The splash manager is created before the confirmation prompt so that the Finally block
        ' can always close and dispose it, even when the user answers No.
        Dim splashScreenManager As New DevExpress.XtraSplashScreen.SplashScreenManager(Nothing, GetType(WinForms.WaitForm1), False, False)
        Try
            ' Any answer other than Yes skips all work and goes straight to the Finally cleanup.
            If MessageBox.Show("¿Desea enviar a Zalrevik la fecha de cancelación de todas las facturas canceladas?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                splashScreenManager.ShowWaitForm()
                Dim ProjectInfo As New CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo()
                Dim pName As String = Nothing
                Dim projecetBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                Dim projects As System.Collections.Generic.List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) = projecetBAL.DeserializeProjects
                ' Every project is checked and the last match wins, so a later duplicate ID
                ' overrides an earlier one.
                If Not projects Is Nothing AndAlso projects.Count > 0 Then
                    For Each projectInBD As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In projects
                        ' An IdZalrevikProject of 0 means no target project is set. The current
                        ' project code, converted with CDbl, is then used to pick the entry
                        ' instead.
                        If MOD_General.gGeneralConfig.IdZalrevikProject = 0 Then
                            'SI ESTA EN CERO EL PROYECTO DE ZALREVIK
                            'ENTONCES TOMAR EL CODIGO DE LA EMPRESA QUE NO CORRESPONDE AL SAT
                            If projectInBD.Id = CDbl([GLOBAL].CONFIG.ProjectCode) Then
                                ' The target connection string is assembled from the matching
                                ' project's book server, user, password and database.
                                pName = DataAccess.SqlHelper.BuildSQLConnectionString(projectInBD.EbookServer, projectInBD.EbookUser, projectInBD.EbookPassword, projectInBD.EbookDatabase)
                            End If
                        Else
                            'SI NO ESTA VACIO
                            'BUSCAR PROYECTO QUE CORRESPONDE AL SELECCIONADO
                            If projectInBD.Id = MOD_General.gGeneralConfig.IdZalrevikProject Then
                                pName = DataAccess.SqlHelper.BuildSQLConnectionString(projectInBD.EbookServer, projectInBD.EbookUser, projectInBD.EbookPassword, projectInBD.EbookDatabase)
                            End If
                        End If
                    Next
                End If
                'AUN NO ESTA DEFINIDO EL PROYECTO PARA ZALREVIK
                If String.IsNullOrWhiteSpace(pName) Then
                    'OBTENER PROYECTO DESDE LICENSEPROXY
                    Dim license As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                    license.LicenseServiceActive() 'forzar actualizar la activacion del servicio desde ws
                    ' Reached only when no listed project matched. The configured
                    ' IdZalrevikProject is looked up in the system first and then through the
                    ' license service.
                    ProjectInfo = projecetBAL.GetProjectFromSys(MOD_General.gGeneralConfig.IdZalrevikProject)
                    ' If the project is not found in the system, it is requested from the license
                    ' service, which was refreshed just above. A project missing from both sources
                    ' gives a null ProjectInfo, and the next line then throws into the outer
                    ' Catch.
                    If ProjectInfo Is Nothing Then
                        ProjectInfo = license.GetProject(MOD_General.gGeneralConfig.IdZalrevikProject)
                    End If
                    pName = DataAccess.SqlHelper.BuildSQLConnectionString(ProjectInfo.EbookServer, ProjectInfo.EbookUser, ProjectInfo.EbookPassword, ProjectInfo.EbookDatabase)
                End If
                ' Each cancelled UUID is sent on its own, one call per row, so the splash text can
                ' show progress as "n of total".
                Dim Dt As DataTable = New BusinessLayer.CLS_ComprobanteBAL().GetAllUUIDCancelled()
                ' One counter is shared across all calls, because StartImportation takes it ByRef
                ' and adds to it. Its final value is not used afterwards.
                Dim ctx As Integer = 0
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Try
                        splashScreenManager.SetWaitFormCaption("Espere un momento por favor...")
                        splashScreenManager.SetWaitFormDescription(String.Format("Enviando xml {0} de {1}", i + 1, Dt.Rows.Count))
                        ' The cancelled UUIDs are replayed through StartImportation with Origen
                        ' fixed to "Clientes". The returned failure table is not inspected, so
                        ' per-UUID failures recorded there do not show a message. Only exceptions
                        ' that escape StartImportation reach the Catch below.
                        StartImportation(Dt.Rows(i)("UUID"), pName, splashScreenManager, "Clientes", ctx)
                    Catch ef As Exception
                        ' A failure on one row shows a message and the loop continues with the
                        ' next row.
                        MessageBox.Show(ef.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try
                Next
                ' This message appears after the loop finishes, even if some rows failed along the
                ' way.
                MessageBox.Show("Fechas de Cancelación enviadas a Zalrevik", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' The outer Catch wraps the message with a "RunProcess:" prefix after closing the
            ' splash form.
            If splashScreenManager.IsSplashFormVisible Then splashScreenManager.CloseWaitForm()
            splashScreenManager.Dispose()
            MessageBox.Show(String.Format("RunProcess: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If splashScreenManager.IsSplashFormVisible Then splashScreenManager.CloseWaitForm()
            splashScreenManager.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Returns the distinct years of active block names that start with eFact_Cfds, keeping only
    ''' years after 2017. It returns Nothing, not an empty list, when no row qualifies. Errors are
    ''' rethrown with a "GetYearsConfigured:" prefix.
    ''' </summary>
    Private Function GetYearsConfigured() As ArrayList
        Dim dt As DataTable
        Dim years As ArrayList = Nothing
        Try
            Dim sql As New StringBuilder
            sql.AppendLine("DECLARE @AllYears TABLE([year] INT)")
            ' The prefix is removed and then SUBSTRING from position 0 with length 5 keeps the
            ' first four characters, because SQL Server counts the missing position 0 against the
            ' length. For example, 'eFact_Cfds2019' becomes '2019' and then 2019. A name whose
            ' first four characters after the prefix are not numeric makes the CAST, and so the
            ' whole query, fail.
            sql.AppendLine("INSERT INTO @AllYears SELECT DISTINCT CAST(SUBSTRING( REPLACE( des_bloq,'eFact_Cfds',''), 0,5) AS INT) AS YEARS")
            sql.AppendLine("FROM dbconf_bloq")
            sql.AppendLine("WHERE des_bloq LIKE 'eFact_Cfds%' AND estatus = 'A' AND des_bloq <> 'eFact_Cfds'")
            ' The bare block name 'eFact_Cfds' is excluded in the WHERE clause above, because an
            ' empty remainder would cast to 0.
            sql.AppendLine("SELECT * FROM @AllYears WHERE [year] > 2017")
            dt = DataAccess.SqlHelper.ExecuteDatatable(sql.ToString, [GLOBAL].CONFIG.SystemConnectionString)
            ' The list is created only when rows exist, which is why an empty result comes back as
            ' Nothing.
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                years = New ArrayList()
                For Each dr As DataRow In dt.Rows
                    years.Add(dr("year"))
                Next
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetYearsConfigured: {0}", ex.Message))
        End Try
        ' Each element holds the boxed value of the year column.
        Return years
    End Function
End Class
