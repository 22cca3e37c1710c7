' Imports CFDI records, identified by UUID, from an external source into local master,
' comprobante, tax, payment and log tables, and also replays cancellations and stamps UUIDs onto
' received documents. StartImportation and StartCancelacion run the same per-UUID pipeline:
' GetComprobanteInfo loads the source data, UpdateComprobanteTable and FillgMaestraObject prepare
' the master row, and gMaestraBAL.Save writes it inside a transaction that each UUID opens for
' itself. A new master row also writes its XML to FacturaPDF.xml in the current directory, and
' later steps read it back from there. That file path is shared state, so one record has to be
' finished before the next one overwrites it. SaveComplemento_Pago runs after each invoice is
' committed and imports the payment documents linked to that invoice. FechaCancelacionToZalrevik
' works out a connection string from the configured projects and feeds every cancelled UUID back
' through StartImportation.
Imports CFDLib.Entities
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Xml
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer


''' <summary>
''' The helpers GetComprobanteInfo, UpdateComprobanteTable, FillgMaestraObject, FillBitacoraObject
''' and SavePDFDocument are called here without a qualifier and are not declared in this class.
''' </summary>
Public Class CLS_Interface2Zalrevik
    Inherits LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore

    Private ExistBookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset

    ''' <summary>
    ''' SaveComplemento_Pago sets this to an empty string each time it starts, and returns its value
    ''' when it finishes.
    ''' </summary>
    Property ComplementosPagosImportados As String

    ''' <summary>
    ''' Handles each UUID in a ';'-separated list in its own transaction and returns a Hashtable
    ''' that maps each failed UUID to its error message. Counter is ByRef and goes up once for each
    ''' UUID that succeeds. For example, "a;b;c" where only b fails returns {b: message} and adds 2
    ''' to Counter. Hashtable.Add rejects duplicate keys, so if the same UUID appears twice and
    ''' fails both times, the second Add raises inside the Catch and ends the whole run through the
    ''' outer handler.
    ''' </summary>
    Public Function StartImportation(ByVal ListUUID As String, ByVal ConnectionString As String, ByVal splashScreenManager As SplashScreenManager, ByVal Origen As String, ByRef Counter As Integer) As Hashtable
        Try
            Dim ComprobantesErronea As New Hashtable
            ' A trailing ';' or an empty ListUUID gives an empty entry, which goes through the
            ' loop like any other UUID and normally ends up in the error table.
            Dim uuidLst As String() = ListUUID.Split(";")

            Dim gMaestraBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gMaestraBAL()

            Dim gMaestraEntity As CLS_gMaestraInfo
            Dim bitacoraBAL As New CLS_BitacoraBAL()
            Dim bitacoraEntity As New CLS_BitacoraInfo()

            Dim ComprobanteBAL As New Business.CLS_ComprobanteBAL
            Dim gComprobanteEntity As New CLS_gComprobanteInfo
            Dim ComprobanteInfo As CLS_ComprobanteInfo

            Dim Connection As CLS_SqlCommandWithTransaction


            Dim gTrasladosBAL As New Business.CLS_gTrasladosBAL
            ' The traslados and retenciones BALs are created once, marked as Supplier, and reused
            ' for every UUID in the loop.
            gTrasladosBAL.TypeModule = Business.CLS_gTrasladosBAL.TypeSystem.Supplier

            Dim gRetencionesBAL As New Business.CLS_gRetencionesBAL
            gRetencionesBAL.TypeModule = Business.CLS_gRetencionesBAL.TypeSystem.Supplier

            ' The configuration is read once per call, so a change made to it during a long run
            ' has no effect until the next call.
            Dim _GeneralConfigBAL As New CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}
            Dim _GeneralConfigInfo As New CLS_GeneralConfigInfo()
            _GeneralConfigInfo = _GeneralConfigBAL.GetGeneralConfig()
            ' The six auto-import flags are passed to FillAdditionalBooks as a positional list, so
            ' keep this order: client, supplier, trabajador, products, supplier products,
            ' trabajador products.
            Dim importAddBook As New List(Of Boolean)
            importAddBook.Add(_GeneralConfigInfo.AutoImportClient)
            importAddBook.Add(_GeneralConfigInfo.AutoImportSupplier)
            importAddBook.Add(_GeneralConfigInfo.AutoImportTrabajador)
            importAddBook.Add(_GeneralConfigInfo.AutoImportProducts)
            importAddBook.Add(_GeneralConfigInfo.AutoImportSupplierProducts)
            importAddBook.Add(_GeneralConfigInfo.AutoImportTrabajadorProducts)

            ' Each UUID gets a fresh log entry and a fresh transaction. Because of that, a failure
            ' rolls back only that UUID's uncommitted work and never touches records that were
            ' already committed.
            For Each uuid In uuidLst
                ComprobanteInfo = New CLS_ComprobanteInfo()
                bitacoraEntity = New CLS_BitacoraInfo()
                Connection = New CLS_SqlCommandWithTransaction(ConnectionString)
                Try
                    ' A Nothing result is not handled here; it reaches the Throw in the Else
                    ' branch below and is recorded as a failure for this UUID.
                    ComprobanteInfo = GetComprobanteInfo(Origen, uuid)


                    If ComprobanteInfo IsNot Nothing Then


                        Dim FormaPago As String = String.Empty
                        Dim MetodoPago As String = String.Empty

                        ' The payment form and method come first from the operation defined for
                        ' the document's series. Any error in this lookup is swallowed so that the
                        ' XML fallback below can still fill them.
                        Try
                            Dim SerieBAL As BusinessLayer.CLS_SerieBAL = New BusinessLayer.CLS_SerieBAL
                            Dim SerieInfo As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                            If SerieInfo IsNot Nothing Then
                                Dim operacionInfo As CLS_OperacionInfo = New CLS_OperacionBAL().GetOperacion(SerieInfo, ComprobanteInfo.OperationId)
                                If operacionInfo IsNot Nothing Then
                                    FormaPago = operacionInfo.FormaPago
                                    MetodoPago = operacionInfo.MetodoPago
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                        ' The XML is parsed only for values that are still blank. For example, if
                        ' the operation supplied FormaPago but left MetodoPago blank, only
                        ' MetodoPago is taken from the XML. A version other than "3.2" or "3.3"
                        ' leaves both values as they are.
                        If (String.IsNullOrWhiteSpace(FormaPago) OrElse String.IsNullOrWhiteSpace(MetodoPago)) Then
                            Select Case ComprobanteInfo.Version.ToString()
                                Case "3.2"
                                    Dim f32 As New EntityObjects.cfdv3_2.Comprobante
                                    f32 = EntityObjects.cfdv3_2.Comprobante.Deserialize(ComprobanteInfo.CFDXML)
                                    If (String.IsNullOrWhiteSpace(FormaPago)) Then
                                        FormaPago = f32.formaDePago
                                    End If
                                    If (String.IsNullOrWhiteSpace(MetodoPago)) Then
                                        MetodoPago = f32.metodoDePago
                                    End If
                                Case "3.3"
                                    Dim f33 As New EntityObjects.cfdv3_3.Comprobante
                                    f33 = EntityObjects.cfdv3_3.Comprobante.Deserialize(ComprobanteInfo.CFDXML)
                                    If (String.IsNullOrWhiteSpace(FormaPago)) Then
                                        FormaPago = f33.FormaPago
                                    End If
                                    If (String.IsNullOrWhiteSpace(MetodoPago)) Then
                                        MetodoPago = f33.MetodoPago
                                    End If
                            End Select
                        End If

                        ' The lookup runs on this UUID's transaction. A result whose ID is greater
                        ' than 0 selects the update branch; Nothing or an ID of 0 or less selects
                        ' the insert branch.
                        gMaestraEntity = gMaestraBAL.GetEntityObjectsByUUID(uuid, Connection)

                        If gMaestraEntity IsNot Nothing AndAlso gMaestraEntity.ID > 0 Then
                            splashScreenManager.SetWaitFormDescription("Ya existe el comprobante")

                            bitacoraEntity = FillBitacoraObject(gMaestraEntity)
                            bitacoraEntity.Message = "Ya existe el comprobante"

                            ' FillgMaestraObject builds a new object, so the existing ID and IdPDF
                            ' are kept aside first and put back afterwards. Without that, Save
                            ' would insert a duplicate row and the PDF link would be lost.
                            UpdateComprobanteTable(ComprobanteInfo, Origen, Connection)

                            Dim gmaestra_id As Integer = gMaestraEntity.ID
                            Dim gmaestra_fileid As Integer = gMaestraEntity.IdPDF

                            gMaestraEntity = FillgMaestraObject(ComprobanteInfo, Origen, ConnectionString)

                            gMaestraEntity.ID = gmaestra_id

                            gMaestraEntity.IdPDF = gmaestra_fileid
                            gMaestraEntity.FechaFacturacion = ComprobanteInfo.InvoiceDate
                            gMaestraEntity.FechaTimbrado = ComprobanteInfo.FechaTimbrado
                            gMaestraEntity.FechaCancelacion = ComprobanteInfo.CancelledOn
                            ' The timestamp goes through text and back so that fractions of a
                            ' second are dropped before it is stored.
                            gMaestraEntity.FechaCambioEstatus = CDate(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
                            ' Amounts are divided by the exchange rate only when it is greater
                            ' than 1. For example, Total 2000 with Paridad 20 is stored as 100. A
                            ' rate of 1, 0 or below leaves the amounts unchanged, which also
                            ' avoids dividing by zero.
                            If ComprobanteInfo.Paridad > 1 Then
                                gMaestraEntity.Total = ComprobanteInfo.Total / ComprobanteInfo.Paridad
                                gMaestraEntity.Subtotal = ComprobanteInfo.SubTotal / ComprobanteInfo.Paridad
                                gMaestraEntity.Iva = ComprobanteInfo.Iva / ComprobanteInfo.Paridad
                            Else
                                gMaestraEntity.Total = ComprobanteInfo.Total
                                gMaestraEntity.Subtotal = ComprobanteInfo.SubTotal
                                gMaestraEntity.Iva = ComprobanteInfo.Iva
                            End If
                            gMaestraEntity.FormaDePago = FormaPago
                            gMaestraEntity.MetodoDePago = MetodoPago
                            ' A PDF is attached only when the existing row has none. The name
                            ' lookup comes first so that the file data is fetched only when a file
                            ' is actually registered.
                            If gMaestraEntity.IdPDF <= 0 Then
                                Dim fileFieldBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL()
                                Dim fileFileName As String
                                fileFileName = fileFieldBAL.GetFileName(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile").Trim()
                                If Not String.IsNullOrEmpty(fileFileName) Then

                                    gMaestraEntity.IdPDF = SavePDFDocument(gMaestraEntity, fileFieldBAL.GetFileData(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile"))
                                End If
                            End If

                            ' The master row is saved and committed before the payment step.
                            ' SaveComplemento_Pago opens its own connection, so the master row is
                            ' already permanent when that step runs.
                            gMaestraBAL.Save(gMaestraEntity, Nothing, Connection)

                            Connection.CommitTransaction()

                            Call SaveComplemento_Pago(ComprobanteInfo, Origen, ConnectionString, uuid)

                            ' Counter is increased only after every step for this UUID has
                            ' finished. DoEvents then lets the wait form repaint between records.
                            Counter += 1
                            Application.DoEvents()
                        Else
                            splashScreenManager.SetWaitFormDescription("Guardando el comprobante")

                            ' Insert branch. The same preparation as above is done, but no ID is
                            ' kept, so Save creates the row and returns its new ID.
                            UpdateComprobanteTable(ComprobanteInfo, Origen, Connection)

                            gMaestraEntity = FillgMaestraObject(ComprobanteInfo, Origen, ConnectionString)
                            gMaestraEntity.FormaDePago = FormaPago
                            gMaestraEntity.MetodoDePago = MetodoPago

                            ' On a new record the PDF is looked up without checking IdPDF, because
                            ' the object has just been built by FillgMaestraObject.
                            Dim fileFieldBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL()
                            Dim fileFileName As String
                            fileFileName = fileFieldBAL.GetFileName(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile").Trim()
                            If Not String.IsNullOrEmpty(fileFileName) Then
                                gMaestraEntity.IdPDF = SavePDFDocument(gMaestraEntity, fileFieldBAL.GetFileData(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile"))
                            End If

                            gMaestraEntity.ID = gMaestraBAL.Save(gMaestraEntity, Nothing, Connection)
                            bitacoraEntity = FillBitacoraObject(gMaestraEntity)

                            ' The stored XML is written to FacturaPDF.xml in the current
                            ' directory. Its path is wrapped in a one-row DataTable, because
                            ' CreategComprobanteObject and the tax readers take a DataRow with a
                            ' FullFileName column. Any later call in this class that writes this
                            ' path overwrites the file.
                            Dim xmlReporte As New XmlDocument()
                            xmlReporte.LoadXml(gMaestraEntity.XML)
                            xmlReporte.Save(IO.Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))
                            Dim ds As New DataTable
                            ds.Columns.Add("FullFileName")
                            Dim dr As DataRow
                            dr = ds.NewRow()
                            dr("FullFileName") = IO.Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml")
                            ds.Rows.Add(dr)

                            Dim gComprobante As Entity.CLS_gComprobanteInfo = Business.CLS_IoXMLBAL.CreategComprobanteObject(dr, gMaestraEntity.ID, ComprobanteInfo.Version, "")
                            ' The returned ComprobanteId is kept because the product taxes further
                            ' down are linked to it.
                            Dim ComprobanteId As Integer = ComprobanteBAL.Save(gComprobante, Connection)
                            bitacoraEntity = FillBitacoraObject(gMaestraEntity)

                            ' Only the master and comprobante rows belong to this transaction.
                            ' Everything from here on runs after the commit, so a later failure
                            ' reports the UUID as failed but leaves both rows saved.
                            Connection.CommitTransaction()


                            Dim addBooksBAL As New CLS_AdditionalComponentsBAL With {.ConnectionString = ConnectionString}

                            Call addBooksBAL.FillAdditionalBooks(Origen, IO.Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"), importAddBook)
                            Dim _Impuestos As List(Of Entity.CLS_gTrasladosInfo)
                            Dim _RetencionesLocales As List(Of Entity.CLS_gRetencionesInfo)
                            Dim _ImpLocales As EntityObjects.Complementos.CLS_ImpuestosLocalesInfo
                            Dim _bal As CLS_ImpuestoProducto_BAL
                            Dim _impuestosProducto As List(Of CLS_ImpuestoProducto_Info)
                            ' Only the exact text "3.3" takes the first branch. Every other
                            ' version is read with the 3.2 schema from the same temporary file.
                            If ComprobanteInfo.Version = "3.3" Then
                                Dim comprobante33 As EntityObjects.cfdv3_3.Comprobante = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(CStr(dr("FullFileName")))
                                ' The 3.3 path checks Impuestos for Nothing before it counts
                                ' Traslados and Retenciones. The 3.2 path below reads them
                                ' directly.
                                If comprobante33.Impuestos IsNot Nothing AndAlso comprobante33.Impuestos.Traslados.Count > 0 Then
                                    _Impuestos = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(dr, gMaestraEntity.ID, "3.3")
                                    For Each itt In _Impuestos
                                        gTrasladosBAL.Save(itt, ConnectionString)
                                    Next
                                End If
                                If comprobante33.Impuestos IsNot Nothing AndAlso comprobante33.Impuestos.Retenciones.Count > 0 Then
                                    _RetencionesLocales = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(dr, gMaestraEntity.ID, "3.3")
                                    For Each itt In _RetencionesLocales
                                        gRetencionesBAL.Save(itt, ConnectionString)
                                    Next
                                End If

                                ' Local taxes are read from the raw elements in Complemento.Any. A
                                ' Nothing result means the document has none, and the block below
                                ' is then skipped.
                                _ImpLocales = CLS_IoXMLBAL.SetImpuestosLocales(gMaestraEntity.ID, comprobante33.Complemento.Any)
                            Else
                                Dim comprobante32 As EntityObjects.cfdv3_2.Comprobante = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(CStr(dr("FullFileName")))
                                If comprobante32.Impuestos.Traslados.Count > 0 Then
                                    _Impuestos = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(dr, gMaestraEntity.ID, "3.2")
                                    For Each itt In _Impuestos
                                        gTrasladosBAL.Save(itt, ConnectionString)
                                    Next
                                End If
                                If comprobante32.Impuestos.Retenciones.Count > 0 Then
                                    _RetencionesLocales = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(dr, gMaestraEntity.ID, "3.2")
                                    For Each itt In _RetencionesLocales
                                        gRetencionesBAL.Save(itt, ConnectionString)
                                    Next
                                End If

                                _ImpLocales = CLS_IoXMLBAL.SetImpuestosLocales(gMaestraEntity.ID, comprobante32.Complemento.Any)
                            End If

                            ' The local-tax header is saved first because its returned ID has to
                            ' be set as IdImpuestoLocal on every retention and transfer line
                            ' before that line is saved.
                            If _ImpLocales IsNot Nothing Then
                                Dim implocalesbal As New BusinessLayer.Complementos.CLS_ImpuestosLocalesBAL
                                implocalesbal.TypeModule = BusinessLayer.Complementos.CLS_ImpuestosLocalesBAL.TypeSystem.Supplier
                                Dim idImpuestoLocales As Integer = implocalesbal.Save(_ImpLocales, ConnectionString)
                                If _ImpLocales.RetencionesLocales IsNot Nothing Then
                                    Dim retencionesBAL As New BusinessLayer.Complementos.CLS_RetencionesLocalesBAL
                                    retencionesBAL.TypeModule = BusinessLayer.Complementos.CLS_RetencionesLocalesBAL.TypeSystem.Supplier
                                    For Each retencionLocal In _ImpLocales.RetencionesLocales
                                        retencionLocal.IdImpuestoLocal = idImpuestoLocales
                                        retencionesBAL.Save(retencionLocal, ConnectionString)
                                    Next
                                End If
                                If _ImpLocales.TrasladoLocales IsNot Nothing Then
                                    Dim trasladoBAL As New BusinessLayer.Complementos.CLS_TrasladosLocalesBAL
                                    trasladoBAL.TypeModule = BusinessLayer.Complementos.CLS_TrasladosLocalesBAL.TypeSystem.Supplier
                                    For Each trasladoLocal In _ImpLocales.TrasladoLocales
                                        trasladoLocal.IdImpuestoLocal = idImpuestoLocales
                                        trasladoBAL.Save(trasladoLocal, ConnectionString)
                                    Next
                                End If
                            End If

                            ' The product taxes are taken from the source CFDXML and linked to the
                            ' ComprobanteId saved above. They are saved only when GetImpuestos
                            ' returns a list.
                            _bal = New CLS_ImpuestoProducto_BAL With {
                                 .TypeModule = CLS_ImpuestoProducto_BAL.TypeSystem.Supplier,
                                 .ConnectionString = ConnectionString
                            }
                            _impuestosProducto = _bal.GetImpuestos(ComprobanteId, ComprobanteInfo.CFDXML, ConnectionString)

                            If _impuestosProducto IsNot Nothing Then
                                _bal.SaveList(_impuestosProducto)
                            End If


                            ' The payment documents linked to this invoice are imported after all
                            ' of the invoice's own data has been stored.
                            Call SaveComplemento_Pago(ComprobanteInfo, Origen, ConnectionString, uuid)

                            ' Deleting the temporary file comes last. An error here is re-raised,
                            ' so the UUID is reported as failed even though all of its records are
                            ' already saved.
                            Try
                                IO.File.Delete(IO.Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))
                            Catch ex As Exception
                                Throw ex
                            End Try
                            Counter += 1
                            Application.DoEvents()
                        End If
                    Else
                        ' Missing source data is turned into an exception, so it is logged and
                        ' returned the same way as any other failure.
                        Throw New Exception("No se ha podido obtener la información del comprobante.")
                    End If
                Catch ex1 As Exception
                    ' Connection is always assigned before the Try, so the rollback runs for every
                    ' failure. It only affects work that was done since the last commit.
                    If Connection IsNot Nothing Then
                        Connection.RollBackTransaction()
                    End If
                    ComprobantesErronea.Add(uuid, ex1.Message)
                    ' Default log fields are filled in only when no earlier step set Evento, for
                    ' example when the failure happened before FillBitacoraObject. IdgMaestra 0
                    ' and XML "0" then mark the entry as having no master row.
                    If bitacoraEntity Is Nothing OrElse String.IsNullOrEmpty(bitacoraEntity.Evento) Then
                        bitacoraEntity.Evento = "Envío a Zalrevik"
                        bitacoraEntity.FechaDeEvento = Now.Date
                        bitacoraEntity.FechaImportacion = Now.Date
                        If ComprobanteInfo IsNot Nothing Then
                            bitacoraEntity.FileName = ComprobanteInfo.FolioSeries
                        End If
                        bitacoraEntity.IdgMaestra = 0
                        bitacoraEntity.Origen = Origen
                        bitacoraEntity.Usuario = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login
                        bitacoraEntity.XML = "0"
                    End If
                    bitacoraEntity.Message = ex1.Message
                Finally
                    ' The log entry is saved in Finally, so every UUID gets exactly one entry
                    ' whether it succeeded or failed. A new BAL carrying the connection string is
                    ' used for each save.
                    bitacoraBAL = New CLS_BitacoraBAL() With {.ConnectionString = ConnectionString}
                    bitacoraBAL.Save(bitacoraEntity)
                    If Connection IsNot Nothing Then
                        Connection.Dispose()
                    End If
                End Try
            Next
            Return ComprobantesErronea
        Catch ex As Exception
            ' Failures outside the per-UUID handler, such as the configuration read, reach the
            ' caller as a plain Exception that carries only the original message.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds an empty table with 26 fixed columns. Each DataColumn is created without a type, so
    ''' each column holds String values.
    ''' </summary>
    Private Function CreateSourceTable() As DataTable
        Dim dt As New DataTable
        Dim ColNames() As String = {"FechaFacturacion", "FechaTimbrado", "IsValid", "Origen", "uuid", "Serie", _
                                    "RFCEmisor", "RFCReceptor", "RazonSocialEmisor", "RazonSocialReceptor", _
                                    "Subtotal", "FullFileName", "Iva", "Total", "XML", "Folio", "TipoComprobante", "ResultMessage", "FileName", "IdBitacora", "Anio", "Mes", "Moneda", "TipoCambio", "Sucursal", "Version"}

        For Each cName As String In ColNames
            Dim col As New DataColumn(cName)
            dt.Columns.Add(col)
        Next

        Return dt
    End Function

    ''' <summary>
    ''' Does its work only when the invoice version is "3.3"; any other version returns at once
    ''' without touching the database. It finds the documents related to the invoice UUID and loads
    ''' the payment row for each one's OperacionId. Payments not yet registered are imported as new
    ''' master and comprobante rows plus a receipt; payments already registered only refresh the
    ''' comprobante table and get a log entry. Any error rolls back the current transaction and is
    ''' re-raised.
    ''' </summary>
    Function SaveComplemento_Pago(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Origen As String, ByVal ZalrevikonnectionString As String, ByVal UUID As String) As String
        Dim actualizados As Integer = 0
        ComplementosPagosImportados = ""
        Dim msg As String = ""
        Dim connection As New CLS_SqlCommandWithTransaction(ZalrevikonnectionString)
        Dim bitacoraBAL As New CLS_BitacoraBAL() With {.ConnectionString = ZalrevikonnectionString}
        Dim bitacoraEntity As New CLS_BitacoraInfo()
        Try
            ' The version is checked on the caller's object, before it is replaced on the next
            ' line.
            If (ComprobanteInfo.Version = "3.3") Then
                Dim cpmbal As Object = New Business.CLS_ComprobanteBAL
                Dim cpmEntity As Object = New Entity.CLS_gComprobanteInfo
                Dim reciboBAL As New CLS_ReciboBAL

                ' The parameter is replaced here and then again for each payment, so in the error
                ' handler FileName refers to the last payment that was processed. ComprobanteInfo
                ' is ByVal, so the caller's variable keeps the invoice.
                ComprobanteInfo = New CLS_ComprobanteInfo()

                Dim dtDocuRelacionados As DataTable = Nothing
                Dim drDatosPago As DataRow
                Dim cfdXml As String
                Dim pagoUUID As String
                Dim cpBal As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                Dim compPagoBAL As New Business.CLS_ComplementosPagosBAL
                Dim lstDocsRelacionado As New List(Of EntityObjects.Complementos.CLS_DoctoRelacionado)
                Dim pagoMonto As Double = 0

                Dim gMaestraBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gMaestraBAL()

                ' The lookup uses the invoice UUID. An empty list leaves the method with no
                ' database writes.
                lstDocsRelacionado = cpBal.GetDocuByUUID(UUID)

                If lstDocsRelacionado.Count > 0 Then
                    Dim gMaestraEntity As Entity.CLS_gMaestraInfo

                    ' Each related document gets its own connection and its own commit. The
                    ' previous connection is disposed first, so payments committed earlier stay
                    ' saved if a later one fails.
                    For i = 0 To lstDocsRelacionado.Count - 1
                        bitacoraEntity = New CLS_BitacoraInfo()
                        connection.Dispose()
                        connection = New CLS_SqlCommandWithTransaction(ZalrevikonnectionString)
                        Dim id As Integer = lstDocsRelacionado(i).OperacionId

                        drDatosPago = cpBal.GetXMLByOperacionID(id)
                        ' A missing payment row is skipped. Related documents after this one
                        ' in the list are still processed.
                        If drDatosPago Is Nothing Then
                            Continue For
                        Else
                            cfdXml = CType(drDatosPago("CFDXML"), String)
                            pagoUUID = CType(drDatosPago("UUID"), String)
                        End If

                        ' The payment is processed when at least one of the XML or the payment
                        ' UUID is non-empty. Both sides of Or are evaluated.
                        If Not String.IsNullOrEmpty(cfdXml) Or Not String.IsNullOrEmpty(pagoUUID) Then
                            ' False means no payment complement is registered for this UUID yet,
                            ' so the insert path is taken.
                            If compPagoBAL.GetCompPagoByOperationID(pagoUUID, ZalrevikonnectionString) = False Then
                                ComprobanteInfo = GetComprobanteInfo(Origen, pagoUUID)
                                UpdateComprobanteTable(ComprobanteInfo, Origen, connection)
                                gMaestraEntity = FillgMaestraObject(ComprobanteInfo, Origen, ZalrevikonnectionString)
                                gMaestraEntity.ID = gMaestraBAL.Save(gMaestraEntity, Nothing, connection)
                                bitacoraEntity = FillBitacoraObject(gMaestraEntity)

                                ' This overwrites the same FacturaPDF.xml that StartImportation
                                ' uses and does not delete it. On the new-invoice path,
                                ' StartImportation's later Delete removes the file.
                                Dim xmlReporte As New XmlDocument()
                                xmlReporte.LoadXml(gMaestraEntity.XML)
                                xmlReporte.Save(IO.Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))
                                Dim ds As New DataTable
                                ds.Columns.Add("FullFileName")
                                Dim dr As DataRow
                                dr = ds.NewRow()
                                dr("FullFileName") = IO.Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml")
                                ds.Rows.Add(dr)

                                'Creando Entidad de Comprobante para guardar en Comprobante
                                cpmEntity = Business.CLS_IoXMLBAL.CreategComprobanteObject(dr, gMaestraEntity.ID, "3.3", "")
                                ' cpmbal and cpmEntity are typed as Object, so this Save call is
                                ' resolved at run time.
                                cpmbal.Save(cpmEntity, connection)

                                bitacoraEntity = FillBitacoraObject(gMaestraEntity)

                                ' The commit comes before the receipt because Save3_3Pagos
                                ' receives the connection string and the new master ID instead of
                                ' this transaction.
                                connection.CommitTransaction()


                                'GENERANDO RECIBO DE CONSUMO
                                reciboBAL.Save3_3Pagos(cfdXml, gMaestraEntity.ID, ZalrevikonnectionString, Nothing)

                                actualizados += 1

                                ' A log entry is saved for each imported payment. On failure, the
                                ' entry built in the Catch is passed on with the exception to the
                                ' caller, which records the UUID as failed.
                                bitacoraBAL.Save(bitacoraEntity)
                            Else
                                ' Existing payment: no new rows are added. The comprobante table
                                ' is refreshed and the already-present state is logged.
                                gMaestraEntity = gMaestraBAL.GetEntityObjectsByUUID(pagoUUID, connection)
                                ComprobanteInfo = GetComprobanteInfo(Origen, pagoUUID)
                                UpdateComprobanteTable(ComprobanteInfo, Origen, connection)
                                bitacoraEntity = FillBitacoraObject(gMaestraEntity)
                                bitacoraEntity.Message = "Ya existe el complemento pago"

                                connection.CommitTransaction()

                                bitacoraBAL.Save(bitacoraEntity)

                            End If
                        End If
                    Next

                End If
            End If


        Catch ex As Exception
            ' The rollback affects only the related document being processed at that moment.
            connection.RollBackTransaction()
            If bitacoraEntity Is Nothing OrElse String.IsNullOrEmpty(bitacoraEntity.Evento) Then
                bitacoraEntity.Evento = "Envío a Zalrevik"
                bitacoraEntity.FechaDeEvento = Now.Date
                bitacoraEntity.FechaImportacion = Now.Date
                If ComprobanteInfo IsNot Nothing Then
                    bitacoraEntity.FileName = ComprobanteInfo.FolioSeries
                End If
                bitacoraEntity.IdgMaestra = 0
                bitacoraEntity.Origen = Origen
                bitacoraEntity.Usuario = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login
                bitacoraEntity.XML = "0"

            End If
            bitacoraEntity.Message = ex.Message
            ' The caller logs the error and reports the UUID as failed.
            Throw

        Finally
            ' Dispose also runs when the Catch re-raises, so the last connection is always
            ' released.
            If connection IsNot Nothing Then
                connection.Dispose()
            End If
        End Try

        Return ComplementosPagosImportados
    End Function

    ''' <summary>
    ''' Imports a single payment found by Num_Doc and UUID. It returns 1 when a new payment was
    ''' imported, and 0 when the payment already existed, UUID was empty, or an error occurred.
    ''' Unlike SaveComplemento_Pago, it logs errors itself and does not re-raise them, so callers
    ''' can tell outcomes apart only through the return value.
    ''' </summary>
    Function Save_Pago(ByVal Origen As String, ByVal ZalrevikonnectionString As String, ByVal Num_Doc As String, ByVal UUID As String) As Integer
        Dim actualizados As Integer = 0
        Dim msg As String = ""
        Dim pagoInfo As CLS_ComprobanteInfo = Nothing
        Dim connection As New CLS_SqlCommandWithTransaction(ZalrevikonnectionString)
        Dim bitacoraBAL As New CLS_BitacoraBAL() With {.ConnectionString = ZalrevikonnectionString}
        Dim bitacoraEntity As New CLS_BitacoraInfo()

        Try
            Dim cpmbal As Object = New Business.CLS_ComprobanteBAL
            Dim cpmEntity As Object = New Entity.CLS_gComprobanteInfo
            Dim reciboBAL As New CLS_ReciboBAL

            pagoInfo = New CLS_ComprobanteInfo()

            Dim dtDocuRelacionados As DataTable = Nothing
            Dim drDatosPago As DataRow
            Dim cfdXml As String
            Dim cpBal As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
            Dim compPagoBAL As New Business.CLS_ComplementosPagosBAL
            Dim lstDocsRelacionado As New List(Of EntityObjects.Complementos.CLS_DoctoRelacionado)
            Dim pagoMonto As Double = 0

            Dim gMaestraBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gMaestraBAL()
            Dim gMaestraEntity As Entity.CLS_gMaestraInfo

            bitacoraEntity = New CLS_BitacoraInfo()

            ' An empty or missing UUID skips all work and returns 0 without writing a log entry.
            If Not String.IsNullOrEmpty(UUID) Then
                ' If no payment row is found, reading CFDXML raises. That sends control to the
                ' Catch, which logs the error and returns 0.
                drDatosPago = cpBal.GetCFDXMLByPagos(Num_Doc, UUID)
                cfdXml = CType(drDatosPago("CFDXML"), String)


                If compPagoBAL.GetCompPagoByOperationID(UUID, ZalrevikonnectionString) = False Then
                    pagoInfo = GetComprobanteInfo(Origen, UUID)
                    UpdateComprobanteTable(pagoInfo, Origen, connection)
                    gMaestraEntity = FillgMaestraObject(pagoInfo, Origen, ZalrevikonnectionString)
                    gMaestraEntity.ID = gMaestraBAL.Save(gMaestraEntity, Nothing, connection)
                    bitacoraEntity = FillBitacoraObject(gMaestraEntity)

                    Dim xmlReporte As New XmlDocument()
                    xmlReporte.LoadXml(gMaestraEntity.XML)
                    xmlReporte.Save(IO.Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))
                    Dim ds As New DataTable
                    ds.Columns.Add("FullFileName")
                    Dim dr As DataRow
                    dr = ds.NewRow()
                    dr("FullFileName") = IO.Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml")
                    ds.Rows.Add(dr)

                    'Creando Entidad de Comprobante para guardar en Comprobante
                    cpmEntity = Business.CLS_IoXMLBAL.CreategComprobanteObject(dr, gMaestraEntity.ID, "3.3", "")
                    cpmbal.Save(cpmEntity, connection)

                    bitacoraEntity = FillBitacoraObject(gMaestraEntity)
                    ' A successful import is logged with the message "Complemento pago"; an
                    ' existing payment is logged with "Ya existe el complemento pago".
                    bitacoraEntity.Message = "Complemento pago"

                    ' The commit comes before the receipt is generated, so if Save3_3Pagos fails,
                    ' the master and comprobante rows remain and the result is still 0.
                    connection.CommitTransaction()

                    'GENERANDO RECIBO DE CONSUMO
                    reciboBAL.Save3_3Pagos(cfdXml, gMaestraEntity.ID, ZalrevikonnectionString, Nothing)

                    bitacoraBAL.Save(bitacoraEntity)

                    ' actualizados is set only after the receipt and the log entry have both been
                    ' saved.
                    actualizados = 1
                Else
                    gMaestraEntity = gMaestraBAL.GetEntityObjectsByUUID(UUID, connection)
                    pagoInfo = GetComprobanteInfo(Origen, UUID)
                    UpdateComprobanteTable(pagoInfo, Origen, connection)
                    bitacoraEntity = FillBitacoraObject(gMaestraEntity)
                    bitacoraEntity.Message = "Ya existe el complemento pago"

                    connection.CommitTransaction()

                    bitacoraBAL.Save(bitacoraEntity)

                End If

            End If

        Catch ex As Exception
            ' Errors are logged here and then swallowed. The caller sees only the result 0.
            connection.RollBackTransaction()
            If bitacoraEntity Is Nothing OrElse String.IsNullOrEmpty(bitacoraEntity.Evento) Then
                bitacoraEntity.Evento = "Envío a Zalrevik"
                bitacoraEntity.FechaDeEvento = Now.Date
                bitacoraEntity.FechaImportacion = Now.Date
                If pagoInfo IsNot Nothing Then
                    bitacoraEntity.FileName = pagoInfo.FolioSeries
                End If
                bitacoraEntity.IdgMaestra = 0
                bitacoraEntity.Origen = Origen
                bitacoraEntity.Usuario = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login
                bitacoraEntity.XML = "0"

            End If
            bitacoraEntity.Message = ex.Message
            bitacoraBAL.Save(bitacoraEntity)

        Finally
            If connection IsNot Nothing Then
                connection.Dispose()
            End If

        End Try

        Return actualizados
    End Function
    ''' <summary>
    ''' Replays cancellations with the same per-UUID transaction pattern as StartImportation. It
    ''' sets IsCancelledInZalrevik on the loaded data and then updates the master row if it exists,
    ''' or creates it if it does not. It does not resolve payment form or method, store taxes, or
    ''' import payment complements. Counter goes up only when a new master row is created, not when
    ''' an existing one is updated.
    ''' </summary>
    Public Function StartCancelacion(ByVal ListUUID As String, ByVal ConnectionString As String, ByVal splashScreenManager As SplashScreenManager, ByVal Origen As String, ByRef Counter As Integer) As Hashtable
        Try
            Dim ComprobantesErronea As New Hashtable
            Dim uuidLst As String() = ListUUID.Split(";")

            Dim gMaestraBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gMaestraBAL()

            Dim gMaestraEntity As CLS_gMaestraInfo
            Dim bitacoraBAL As New CLS_BitacoraBAL()
            Dim bitacoraEntity As New CLS_BitacoraInfo()

            Dim ComprobanteBAL As New Business.CLS_ComprobanteBAL
            Dim gComprobanteEntity As New CLS_gComprobanteInfo
            Dim ComprobanteInfo As CLS_ComprobanteInfo

            Dim Connection As CLS_SqlCommandWithTransaction

            For Each uuid In uuidLst
                ComprobanteInfo = New CLS_ComprobanteInfo()
                bitacoraEntity = New CLS_BitacoraInfo()
                Connection = New CLS_SqlCommandWithTransaction(ConnectionString)
                Try
                    ComprobanteInfo = GetComprobanteInfo(Origen, uuid)


                    If ComprobanteInfo IsNot Nothing Then

                        gMaestraEntity = gMaestraBAL.GetEntityObjectsByUUID(uuid, Connection)
                        ' The flag is set before UpdateComprobanteTable and FillgMaestraObject, so
                        ' both branches store the cancelled state.
                        ComprobanteInfo.IsCancelledInZalrevik = True
                        If gMaestraEntity IsNot Nothing AndAlso gMaestraEntity.ID > 0 Then

                            UpdateComprobanteTable(ComprobanteInfo, Origen, Connection)
                            ' Only the ID is kept here; IdPDF and the amounts come from the newly
                            ' built object.
                            Dim gmaestra_id As Integer = gMaestraEntity.ID
                            gMaestraEntity = FillgMaestraObject(ComprobanteInfo, Origen, ConnectionString)
                            gMaestraEntity.ID = gmaestra_id

                            ' Save's return value is assigned back to ID, and the log entry below
                            ' is built from that ID.
                            gMaestraEntity.ID = gMaestraBAL.Save(gMaestraEntity, Nothing, Connection)

                            bitacoraEntity = FillBitacoraObject(gMaestraEntity)
                            bitacoraEntity.Message = "Ya existe el comprobante"

                            Connection.CommitTransaction()

                            Application.DoEvents()
                        Else
                            UpdateComprobanteTable(ComprobanteInfo, Origen, Connection)

                            gMaestraEntity = FillgMaestraObject(ComprobanteInfo, Origen, ConnectionString)

                            gMaestraEntity.ID = gMaestraBAL.Save(gMaestraEntity, Nothing, Connection)
                            bitacoraEntity = FillBitacoraObject(gMaestraEntity)

                            Dim xmlReporte As New XmlDocument()
                            xmlReporte.LoadXml(gMaestraEntity.XML)
                            xmlReporte.Save(IO.Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))
                            Dim ds As New DataTable
                            ds.Columns.Add("FullFileName")
                            Dim dr As DataRow
                            dr = ds.NewRow()
                            dr("FullFileName") = IO.Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml")
                            ds.Rows.Add(dr)

                            Dim gComprobante As Entity.CLS_gComprobanteInfo = Business.CLS_IoXMLBAL.CreategComprobanteObject(dr, gMaestraEntity.ID, ComprobanteInfo.Version, "")
                            ComprobanteBAL.Save(gComprobante, Connection)
                            bitacoraEntity = FillBitacoraObject(gMaestraEntity)

                            Connection.CommitTransaction()

                            Dim addBooksBAL As New CLS_AdditionalComponentsBAL With {.ConnectionString = ConnectionString}

                            ' Nothing is passed in place of the auto-import flags that
                            ' StartImportation builds from the configuration.
                            Call addBooksBAL.FillAdditionalBooks(Origen, IO.Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"), Nothing)

                            ' Unlike StartImportation, a failure to delete the temporary file is
                            ' ignored here, so it cannot turn a saved record into a reported
                            ' error.
                            Try
                                IO.File.Delete(IO.Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))
                            Catch ex As Exception
                            End Try
                            Counter += 1
                            Application.DoEvents()
                        End If
                    Else
                        Throw New Exception("No se ha podido obtener la información del comprobante.")
                    End If
                Catch ex1 As Exception
                    ' Connection is assigned before the Try, so it is never Nothing here.
                    Connection.RollBackTransaction()
                    ComprobantesErronea.Add(uuid, ex1.Message)
                    If bitacoraEntity Is Nothing OrElse String.IsNullOrEmpty(bitacoraEntity.Evento) Then
                        bitacoraEntity.Evento = "Envío a Zalrevik"
                        bitacoraEntity.FechaDeEvento = Now.Date
                        bitacoraEntity.FechaImportacion = Now.Date
                        If ComprobanteInfo IsNot Nothing Then
                            bitacoraEntity.FileName = ComprobanteInfo.FolioSeries
                        End If
                        bitacoraEntity.IdgMaestra = 0
                        bitacoraEntity.Origen = Origen
                        bitacoraEntity.Usuario = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login
                        bitacoraEntity.XML = "0"
                    End If
                    bitacoraEntity.Message = ex1.Message
                Finally
                    ' The log entry is saved in Finally, so each UUID gets one entry whether it
                    ' succeeded or failed.
                    bitacoraBAL.Save(bitacoraEntity)
                    If Connection IsNot Nothing Then
                        Connection.Dispose()
                    End If
                End Try
            Next
            Return ComprobantesErronea
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads the TimbreFiscalDigital from the XML. When it carries a UUID, the method writes that
    ''' UUID and the stamping date onto the row whose num_doc equals ComprobanteId in the header
    ''' table of the "eFact_ReceivedCFD" book, then returns the UUID. Without a stamp, or with an
    ''' empty UUID, it returns "" and writes nothing.
    ''' </summary>
    Public Function VerificaUUID(ByVal ComprobanteId As Integer, ByVal CFDXML As String) As String
        Try

            Dim fHandler As New CFDLib.Bussines.FacturaHandler
            Dim td As TimbreFiscalDigitalEntity = fHandler.GetTimbreFiscalDigital(CFDXML)

            If td IsNot Nothing AndAlso Not String.IsNullOrEmpty(td.UUID) Then
                Dim bookBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim bookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo

                bookInfo = bookBAL.GetBook("eFact_ReceivedCFD")

                ' The table name is put into the SQL text with String.Format because SQL
                ' parameters cannot stand for identifiers. The values themselves are passed as
                ' parameters.
                Dim tblName As String = bookInfo.HeaderTableName
                ' The date is built by hand as yyyy-MM-dd HH:mm:ss text with zero padding, so the
                ' result does not depend on the machine's culture. For example, 5 March 2019 at
                ' 07:08:09 becomes "2019-03-05 07:08:09".
                Dim fechaTimbrado As String = String.Format("{0}-{1}-{2} {3}:{4}:{5}", td.FechaTimbrado.Year.ToString("0000"), td.FechaTimbrado.Month.ToString("00"), td.FechaTimbrado.Day.ToString("00"), td.FechaTimbrado.Hour.ToString("00"), td.FechaTimbrado.Minute.ToString("00"), td.FechaTimbrado.Second.ToString("00"))

                Dim sql As String = String.Format("Update {0} set uuid = @uuid, FechaTimbrado = @fechaTimbrado where num_doc = @numDoc", tblName)

                ' This update runs on the global system connection string, not on a connection
                ' string passed in by a caller.
                Using cn As New SqlConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                    Using cmd As New SqlCommand(sql, cn)
                        cmd.Parameters.AddWithValue("@uuid", td.UUID)
                        cmd.Parameters.AddWithValue("@fechaTimbrado", fechaTimbrado)
                        cmd.Parameters.AddWithValue("@numDoc", ComprobanteId)
                        cn.Open()
                        cmd.ExecuteNonQuery()
                    End Using
                End Using

                Return td.UUID
            Else
                Return ""
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Runs only after the user confirms. It then resolves the connection string for the configured
    ''' project and sends each cancelled UUID from GetAllUUIDCancelled through StartImportation with
    ''' origin "Clientes", one UUID at a time. An error on one row is shown in a message box and the
    ''' loop moves on. The wait form is closed and disposed on every exit path.
    ''' </summary>
    Public Sub FechaCancelacionToZalrevik()
        Dim waitScreen As SplashScreenManager = New SplashScreenManager(Nothing, GetType(WaitForm1), False, False)
        Try


            If MessageBox.Show("¿Desea enviar a Zalrevik la fecha de cancelación de todas las facturas canceladas?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                waitScreen.ShowWaitForm()


                Dim proyectoEntidad As New CLS_ProjectInfo
                Dim ConnectionString As String = Nothing
                Dim ChkNetBAL As New CLS_Project
                Dim ListaProyectos As List(Of CLS_ProjectInfo) = ChkNetBAL.DeserializeProjects()


                If ListaProyectos IsNot Nothing AndAlso ListaProyectos.Count > 0 Then
                    For Each itp As CLS_ProjectInfo In ListaProyectos
                        ' When IdZalrevikProject is 0, the project whose Id equals the global
                        ' ProjectCode is used; otherwise the project with that configured Id is
                        ' used. If more than one entry matches, the last match in the list wins.
                        If gGeneralConfig.IdZalrevikProject = 0 Then
                            If itp.Id = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode Then
                                ConnectionString = SqlHelper.BuildSQLConnectionString(itp.EbookServer, itp.EbookUser, itp.EbookPassword, itp.EbookDatabase)
                            End If
                        Else
                            If itp.Id = gGeneralConfig.IdZalrevikProject Then
                                ConnectionString = SqlHelper.BuildSQLConnectionString(itp.EbookServer, itp.EbookUser, itp.EbookPassword, itp.EbookDatabase)
                            End If
                        End If
                    Next
                End If

                ' The license service fallback runs only when no listed project matched. It asks
                ' GetProjectFromSys first and the license service proxy second, both using
                ' IdZalrevikProject even when that value is 0.
                If String.IsNullOrWhiteSpace(ConnectionString) Then
                    Dim LicenseServiceProxy As New CLS_LicenseServiceProxy
                    LicenseServiceProxy.LicenseServiceActive()
                    proyectoEntidad = ChkNetBAL.GetProjectFromSys(gGeneralConfig.IdZalrevikProject)
                    If proyectoEntidad Is Nothing Then
                        proyectoEntidad = LicenseServiceProxy.GetProject(gGeneralConfig.IdZalrevikProject)
                    End If
                    ConnectionString = SqlHelper.BuildSQLConnectionString(proyectoEntidad.EbookServer, proyectoEntidad.EbookUser, proyectoEntidad.EbookPassword, proyectoEntidad.EbookDatabase)

                End If

                Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL
                Dim dt As DataTable = ComprobanteBAL.GetAllUUIDCancelled()
                Dim count As Integer = 0
                ' Each row is passed as its own single-UUID list. count is shared across all
                ' calls, so it ends up as the total number of successes.
                For i = 0 To dt.Rows.Count - 1
                    Try
                        waitScreen.SetWaitFormCaption("Espere un momento por favor...")
                        waitScreen.SetWaitFormDescription(String.Format("Enviando xml {0} de {1}", i + 1, dt.Rows.Count))

                        ' The row value is converted to String when it is passed. StartImportation
                        ' records per-UUID failures in its return value, so only errors that
                        ' escape it reach the Catch below.
                        Dim ComprobantesErronea As Hashtable = StartImportation(dt.Rows(i)("UUID"), ConnectionString, waitScreen, "Clientes", count)


                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Continue For
                    End Try
                Next

                MessageBox.Show("Fechas de Cancelación enviadas a Zalrevik", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' The wait form is closed before the error box is shown so that the form does not
            ' cover the message. Finally then repeats the close and dispose.
            If waitScreen.IsSplashFormVisible Then
                waitScreen.CloseWaitForm()
            End If
            waitScreen.Dispose()
            MessageBox.Show(String.Format("RunProcess: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If waitScreen.IsSplashFormVisible Then
                waitScreen.CloseWaitForm()
            End If
            waitScreen.Dispose()

        End Try

    End Sub
    ''' <summary>
    ''' Returns the distinct years, after 2017, taken from active dbconf_bloq entries whose des_bloq
    ''' starts with "eFact_Cfds" and is not exactly that text. It returns Nothing when no year
    ''' qualifies, not an empty list, and wraps errors with the method name.
    ''' </summary>
    Private Function GetYearsConfigured() As ArrayList
        Dim lstYears As ArrayList = Nothing
        Try

            Dim strQuery As New Text.StringBuilder

            strQuery.AppendLine("DECLARE @AllYears TABLE([year] INT)")
            ' The prefix is removed, and SUBSTRING starting at position 0 with length 5 returns
            ' the first four characters in SQL Server. For example, 'eFact_Cfds2019' becomes
            ' '2019' and then 2019. A suffix that does not start with four digits makes the CAST
            ' fail, and the error comes back through the Catch.
            strQuery.AppendLine("INSERT INTO @AllYears SELECT DISTINCT CAST(SUBSTRING( REPLACE( des_bloq,'eFact_Cfds',''), 0,5) AS INT) AS YEARS")
            strQuery.AppendLine("FROM dbconf_bloq")
            strQuery.AppendLine("WHERE des_bloq LIKE 'eFact_Cfds%' AND estatus = 'A' AND des_bloq <> 'eFact_Cfds'")
            strQuery.AppendLine("SELECT * FROM @AllYears WHERE [year] > 2017")

            Dim dtYears As DataTable = SqlHelper.ExecuteDatatable(strQuery.ToString(), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
            If dtYears IsNot Nothing AndAlso dtYears.Rows.Count > 0 Then
                lstYears = New ArrayList
                For Each dr As DataRow In dtYears.Rows
                    ' Each year is added as the value the DataTable holds for it, without being
                    ' converted in this method.
                    lstYears.Add(dr("year"))
                Next
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetYearsConfigured: {0}", ex.Message))
        End Try

        Return lstYears
    End Function
End Class
