' Imports CFDI invoices into Zalrevik and checks their status with the SAT, using XML text stored
' in master (gMaestra) records and comprobante rows. ValidarDocumento rebuilds a document from a
' data row, reads its total, asks the SAT for its status and marks the master entity as valid or
' cancelled. The nested class's StartImportation loops over a semicolon-separated list of UUIDs,
' giving each one its own transaction. It saves the master record first, because its ID is the key
' for the comprobante, tax, local-tax and payment-complement rows saved after it. Save_Pago does
' the same for a payment complement. Both imports write the master XML to FacturaPDF.xml in the
' current directory, and later steps read it back from there, so those steps must run in order on
' that one path.
Imports System.Windows.Forms
Imports System.IO
Imports System.Xml
Imports LORVAVEX.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports SpreadsheetGear
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos

Namespace Business

    Partial Public Class CLS_IoXMLBAL


        ''' <summary>
        ''' Builds an empty table whose columns are created by name only, so every column has the
        ''' default String type and holds its values as text.
        ''' </summary>
        Private Function CreateSourceTable() As DataTable
            Dim SourceTable As New DataTable
            ' The order of this array sets each column's ordinal position in the table.
            Dim ListOfColumns As String() = {"FechaFacturacion", "FechaTimbrado", "IsValid", "Origen", "uuid", "Serie", "RFCEmisor", "RFCReceptor", "RazonSocialEmisor", "RazonSocialReceptor",
            "Subtotal", "FullFileName", "Iva", "Total", "XML", "Folio", "TipoComprobante", "ResultMessage", "FileName", "IdBitacora", "Anio", "Mes", "Moneda",
            "TipoCambio", "Sucursal", "Version", "FormaDePago", "MetodoDePago", "IdgMaestra"
            }

            For Each column In ListOfColumns
                Dim name As New DataColumn(column)
                SourceTable.Columns.Add(name)
            Next
            Return SourceTable
        End Function

        ''' <summary>
        ''' Returns the header-level Descuento when it is non-zero. Only when it is zero does it add
        ''' up the line-level discounts. Example: header 0 with concept discounts 5 and 2.5 gives
        ''' 7.5, while header 10 returns 10 without reading the concepts. The sum is kept as a
        ''' Double and converted to Decimal on return.
        ''' </summary>
        Private Function GetDescuento33(ByVal Comprobante As EntityObjects.cfdv3_3.Comprobante) As Decimal
            'Para calcular el descuento
            Dim decDescuento As Double = Comprobante.Descuento
            If decDescuento = 0 Then
                For i = 0 To Comprobante.Conceptos.Count - 1
                    ' Concept discounts of zero or less add nothing to the sum.
                    decDescuento += If(Comprobante.Conceptos(i).Descuento > 0, Convert.ToDouble(Comprobante.Conceptos(i).Descuento), 0)
                Next
            End If
            Return decDescuento
        End Function

        ''' <summary>
        ''' For version 3.2 only the header discount is used; concept lines are never summed.
        ''' </summary>
        Private Function GetDescuento32(ByVal Comprobante As EntityObjects.cfdv3_2.Comprobante) As Decimal
            Dim decDescuento As Double = Comprobante.descuento
            Return decDescuento
        End Function

        ''' <summary>
        ''' Rebuilds the CFDI from the row, queries its SAT status and updates the master entity's
        ''' Cancelado, Informacion and IsValid fields. It also records the status-change date. A
        ''' status other than exactly VIGENTE or CANCELADO leaves the entity untouched.
        ''' </summary>
        Private Sub ValidarDocumento(Row As DataRow)
            'Si los datos son validos entonces Validaremos el documento.

            'Variable para la anotación de cancelación.
            Dim Cancelacion As Boolean = True
            'Consultamos los datos de la Empresa, no continuar hasta
            'que la empresa sea registrada en el sistema.
            Dim EmpresaDB As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo
            'Esta instrucción es volatil, si el usuario resuelve el problema del
            'Registro de la empresa de la luz verde
            'a quedarse continuando pero el usuario intentará primero crearla
            'y por lo tanto el error nunca saldrá, por ahora se deja que desde
            'la importación del XML y alguna otra opción
            'le marque el error para que corrija antes de intentar hacer la
            'validación.
            If EmpresaDB Is Nothing OrElse EmpresaDB.Id = 0 Then
                Throw New Exception("No tiene una empresa configurada.")
            End If
            'Objetos de negocio que utilizaremos para la validación.
            Dim ProxyFacturak As New CLS_FacturakServiceProxy
            ProxyFacturak.ActiveService = ProxyFacturak.FacturakServiceActive

            Dim gMaestraInfoCFDI As Object
            Dim gMaestraBAL As New CLS_gMaestraBAL

            'Creando el entity de la fila que se procesará.
            gMaestraInfoCFDI = CreategMaestraObject(Row)
            ' The master entity's ID is taken from the row's num_doc column, so the row must
            ' contain that column or Item throws.
            gMaestraInfoCFDI.ID = Row.Item("num_doc")

            If Not gMaestraInfoCFDI Is Nothing Then
                Dim EsValido As Boolean = False
                Dim CancelCount As Integer = 0
                Dim ErrCountServicio As Integer = 0

                Dim BitacoraBAL As New CLS_gMaestraBAL
                'Reconstruyendo el XML.
                Dim XmlNuevo As New XmlDocument
                Dim dtSet As New DataSet()

                ' The master's XML text is parsed into a DOM; malformed XML throws an XmlException
                ' out of this method.
                XmlNuevo.LoadXml(gMaestraInfoCFDI.XML)

                'Nueva validación desde DF para poder incluir AddendaAdicional.
                'Si se encontro Addenda, se lee el XML sin el nodo de la Addenda.
                Dim Addenda As New CLS_AddendaBAL
                ' When an Addenda node is found, it is detached from its parent and reading starts
                ' at that parent. This keeps the Addenda's content out of the tables the DataSet
                ' infers.
                Dim AddendaNodo As System.Xml.XmlNode = Addenda.GetAddendaNode(XmlNuevo.InnerXml)
                Dim ParenNode As XmlNode
                Dim OwnerNode As XmlDocument
                Dim ReaderNode As XmlNodeReader

                If AddendaNodo IsNot Nothing Then
                    ParenNode = AddendaNodo.ParentNode
                    OwnerNode = ParenNode.OwnerDocument
                    ParenNode.RemoveChild(AddendaNodo)
                    Dim stringWriter As New StringWriter()
                    Dim writer As New XmlTextWriter(stringWriter)
                    OwnerNode.WriteTo(writer)
                    ' The reader is positioned on the Addenda's former parent, which no longer
                    ' contains the Addenda.
                    ReaderNode = New XmlNodeReader(ParenNode)
                Else
                    ' Without an Addenda, the whole document is read.
                    ReaderNode = New XmlNodeReader(XmlNuevo)
                End If
                ' ReadXml infers tables from the element structure and turns attributes into
                ' columns, so the first inferred table is expected to hold the root element with
                ' its total.
                dtSet.ReadXml(ReaderNode)

                Dim Dt As New DataTable
                ' The total comes from the first row of the first inferred table and goes through
                ' a string to Decimal, so the conversion follows the current culture's number
                ' format.
                Dim total As Decimal = dtSet.Tables(0).Rows(0)("total").ToString()

                Dim estatus As String
                Dim gComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL()
                Dim gMaestraBAL2 As New CLS_gMaestraBAL()

                ' The status is looked up with the issuer RFC, the receiver RFC, the total and the
                ' UUID. Only the exact strings VIGENTE and CANCELADO are recognised; other text,
                ' different casing or an empty result counts as not validated.
                estatus = gComprobanteBAL.EstatusAnteSAT(gMaestraInfoCFDI.RFCEmisor, gMaestraInfoCFDI.RFCReceptor, total, gMaestraInfoCFDI.uuid)

                'Realizando las operaciones en función de si se ha podido obtener un estatus válido.
                If estatus = "VIGENTE" Or estatus = "CANCELADO" Then
                    EsValido = True
                    If estatus = "VIGENTE" Then
                        ' Cancelacion already starts as True, so VIGENTE only confirms it.
                        ' CANCELADO is the only case that sets it to False.
                        Cancelacion = True
                    End If
                    If estatus = "CANCELADO" Then
                        Cancelacion = False
                    End If
                End If

                'Realiza la validación obligatoria del status
                If EsValido Then
                    'Actualizarmos la información en el gMaestra
                    If Cancelacion = False Then 'CANCELADO
                        CancelCount += 1
                        ' A cancelled document still gets IsValid True, because the SAT answered;
                        ' Cancelado is what tells it apart.
                        gMaestraInfoCFDI.Cancelado = True
                        gMaestraInfoCFDI.Informacion = "Cancelado"
                        gMaestraInfoCFDI.IsValid = True
                    Else
                        ' A current (VIGENTE) document is marked not cancelled and valid.
                        gMaestraInfoCFDI.Cancelado = False
                        gMaestraInfoCFDI.Informacion = "Documento Válido."
                        gMaestraInfoCFDI.IsValid = True
                    End If

                    'Añado la actualización de fecha de cambio de estatus, con esto podré
                    'verificar en aquellos documentos que se reportaron canclados ayer
                    'en la revisión de cancelación, hoy ya inic~blemente debe considerarse
                    'en el mensaje de respuesta (si solo se desea mandar una vez).
                    If gMaestraBAL2.ActualizarFechaCambioEstatus(gMaestraInfoCFDI) > 0 Then
                    Else
                        'Reportar la falla.
                        'Error al actualizar, solicitar al usuario le indique el problema.
                    End If
                Else
                    'Reportar la validación de seguridad no salió OK.
                    'Se debería de quedar para el timbrado
                    'en el siguiente proximo intento
                    ErrCountServicio += 1
                End If
                ' Lets the Windows Forms message loop process pending events so the UI stays
                ' responsive between documents.
                Application.DoEvents()
            End If
        End Sub

#Region "Clases Anidadas"
        Partial Public Class CLS_Interface2ZalrevikCore
            Private ExistBookDataSet As CLS_BookDataset

            ''' <summary>
            ''' Returns a Hashtable that maps each failed UUID to its error message; successful
            ''' UUIDs are not added, so an empty table means every entry was processed. An error
            ''' outside the per-UUID handling returns Nothing instead, so callers must tell Nothing
            ''' apart from an empty table. If the same UUID fails twice, Add throws on the second
            ''' failure, which ends the loop through the outer handler.
            ''' </summary>
            Public Function StartImportation(ByVal ListUUID As String, ByVal ConnectionString As String, ByVal Origen As String) As System.Collections.Hashtable
                Try
                    Dim hash As New Hashtable
                    ' Splits on semicolons without trimming, so "a;b;" yields a third, empty entry
                    ' that is processed like any other.
                    Dim Arr As String() = ListUUID.Split(";")
                    Dim gMaestraBAL As New CLS_gMaestraBAL
                    Dim gMaestraInfo As CLS_gMaestraInfo

                    Dim BitacoraBAL As New CLS_BitacoraBAL
                    Dim BitacoraInfo As New CLS_BitacoraInfo

                    Dim gComprobanteBAL As New CLS_ComprobanteBAL
                    Dim gComprobanteInfo As New CLS_gComprobanteInfo
                    Dim CFDInfo As CLS_ComprobanteInfo

                    Dim Transaction As CLS_SqlCommandWithTransaction

                    Dim gTrasladosBAL As New CLS_gTrasladosBAL
                    ' The module type is set once before the loop, and both tax BALs are reused
                    ' for every UUID.
                    gTrasladosBAL.TypeModule = CLS_gTrasladosBAL.TypeSystem.Zalrevik

                    Dim gRetencionesBAL As New CLS_gRetencionesBAL
                    gRetencionesBAL.TypeModule = CLS_gRetencionesBAL.TypeSystem.Zalrevik

                    For Each UUID In Arr
                        CFDInfo = New CLS_ComprobanteInfo
                        BitacoraInfo = New CLS_BitacoraInfo

                        ' A new transaction for each UUID means a failure only affects that
                        ' document's uncommitted writes. Finally disposes it and saves the
                        ' bitacora entry whether the document succeeded or failed.
                        Transaction = New CLS_SqlCommandWithTransaction(ConnectionString)

                        Try
                            'Cargando los datos.
                            CFDInfo = GetComprobanteInfo(Origen, UUID, Transaction)
                            Dim Operacion As String = String.Empty
                            Dim MetodoPago As String = String.Empty
                            Dim LugarExpedicion As String = String.Empty
                            Dim TipoComprobante As String = String.Empty
                            Try
                                ' Payment form, payment method and place of issue come first from
                                ' the operation linked to the document's series. Any error in this
                                ' lookup is swallowed, so the values stay empty and the XML
                                ' fallback below fills them.
                                Dim OperacionInfo As CLS_OperacionInfo = New CLS_OperacionBAL().GetOperacion(New BusinessLayer.CLS_SerieBAL().GetSeriesBySerie(CFDInfo.FolioSeries), CFDInfo.OperationId)
                                If OperacionInfo IsNot Nothing Then
                                    Operacion = OperacionInfo.FormaPago
                                    MetodoPago = OperacionInfo.MetodoPago
                                    LugarExpedicion = CFDInfo.LugarExpedicion
                                End If
                            Catch ex As Exception
                            End Try
                            ' The deserialized CFDI is used only when at least one value is blank,
                            ' and it fills only the blank ones. Versions other than 3.2 and 3.3
                            ' leave them as they are. TipoComprobante is filled only for 3.3, so
                            ' for 3.2 it stays empty.
                            If String.IsNullOrWhiteSpace(Operacion) OrElse String.IsNullOrWhiteSpace(MetodoPago) OrElse String.IsNullOrWhiteSpace(LugarExpedicion) Then
                                Select Case CFDInfo.Version.ToString
                                    Case "3.2"
                                        Dim Comprobante32 As New EntityObjects.cfdv3_2.Comprobante
                                        Comprobante32 = EntityObjects.cfdv3_2.Comprobante.Deserialize(CFDInfo.CFDXML)
                                        If String.IsNullOrWhiteSpace(Operacion) Then
                                            Operacion = Comprobante32.formaDePago
                                        End If
                                        If String.IsNullOrWhiteSpace(MetodoPago) Then
                                            MetodoPago = Comprobante32.metodoDePago
                                        End If
                                        If String.IsNullOrWhiteSpace(LugarExpedicion) Then
                                            LugarExpedicion = Comprobante32.LugarExpedicion
                                        End If
                                    Case "3.3"
                                        Dim Comprobante33 As New EntityObjects.cfdv3_3.Comprobante
                                        Comprobante33 = EntityObjects.cfdv3_3.Comprobante.Deserialize(CFDInfo.CFDXML)
                                        If String.IsNullOrWhiteSpace(Operacion) Then
                                            Operacion = Comprobante33.FormaPago
                                        End If
                                        If String.IsNullOrWhiteSpace(MetodoPago) Then
                                            MetodoPago = Comprobante33.MetodoPago
                                        End If
                                        If String.IsNullOrWhiteSpace(LugarExpedicion) Then
                                            LugarExpedicion = Comprobante33.LugarExpedicion
                                        End If
                                        If String.IsNullOrWhiteSpace(TipoComprobante) Then
                                            TipoComprobante = Comprobante33.TipoDeComprobante.ToString
                                        End If
                                End Select
                            End If

                            ' Looks up an existing master record by UUID within the document's
                            ' transaction.
                            gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(UUID, Transaction)

                            ' Already imported: the bitacora gets the existing record and a
                            ' message, and the comprobante table is still updated and committed.
                            ' No master, tax or book rows are written.
                            If Not gMaestraInfo Is Nothing AndAlso gMaestraInfo.ID > 0 Then
                                'Status Already Saved, Search for Upload to Zalrevik1
                                'Ya existe el Comprobante, Buscar si no ha sido enviado a Zalrevik1
                                BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                                BitacoraInfo.Message = "Ya existe el comprobante"
                                UpdateComprobanteTable(CFDInfo, Origen, Transaction)
                                Transaction.CommitTransaction()

                                Application.DoEvents()
                            Else


                                UpdateComprobanteTable(CFDInfo, Origen, Transaction)
                                ' A new master entity is built from the comprobante data; this
                                ' call receives the connection string rather than the transaction.
                                gMaestraInfo = FillgMaestraObject(CFDInfo, Origen, ConnectionString)

                                ' Payment form and method are replaced together, and only when the
                                ' built entity has no payment form or one of zero or less.
                                If gMaestraInfo.FormaDePago Is Nothing OrElse gMaestraInfo.FormaDePago <= 0 Then
                                    gMaestraInfo.FormaDePago = Operacion
                                    gMaestraInfo.MetodoDePago = MetodoPago
                                End If

                                ' For a 3.3 document of type E, a master type of "ingreso" (any
                                ' casing) becomes "egreso". Example: "Ingreso" with XML type E is
                                ' stored as "egreso", while "traslado" stays unchanged.
                                If Not String.IsNullOrEmpty(TipoComprobante) Then
                                    If TipoComprobante.ToUpper = "E" Then
                                        If gMaestraInfo.TipoComprobante.ToLower = "ingreso" Then
                                            gMaestraInfo.TipoComprobante = "egreso"
                                        End If
                                    End If
                                End If
                                gMaestraInfo.LugarExpedicion = LugarExpedicion
                                ' Save returns the new master ID, which every later row uses as
                                ' its foreign key. A value of zero or less skips the payment
                                ' complement, but the rest of the import still runs.
                                gMaestraInfo.ID = gMaestraBAL.Save(gMaestraInfo, Nothing, Transaction, Nothing)

                                If gMaestraInfo.ID > 0 Then
                                    'Guarda Complementos de Pago.
                                    If gMaestraInfo.TipoComprobante.ToUpper = "PAGO" Then
                                        Save_Pago_Zalrevik(Origen, ConnectionString, gMaestraInfo.ID, CFDInfo.UUID, gMaestraInfo.XML)
                                    End If
                                End If

                                BitacoraInfo = FillBitacoraObject(gMaestraInfo)

                                Dim xmlAddenda As New XmlDocument
                                xmlAddenda.LoadXml(gMaestraInfo.XML)
                                ' FacturaPDF.xml in the current directory becomes the shared input
                                ' for building the comprobante, filling the books and loading
                                ' taxes. It is deleted only at the end of the success path; after
                                ' a failure it stays until the next import overwrites it.
                                xmlAddenda.Save(Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))

                                Dim SourceTable As New DataTable
                                SourceTable.Columns.Add("FullFileName")

                                ' A one-row table with a FullFileName column gives
                                ' CreategComprobanteObject the same row shape that file imports
                                ' use.
                                Dim nRow As DataRow = SourceTable.NewRow
                                nRow.Item("FullFileName") = Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml")
                                SourceTable.Rows.Add(nRow)

                                ' Any version other than "3.3" is processed as 3.2.
                                If CFDInfo.Version = "3.3" Then
                                    gComprobanteInfo = CreategComprobanteObject(nRow, gMaestraInfo.ID, "3.3", "")
                                Else
                                    gComprobanteInfo = CreategComprobanteObject(nRow, gMaestraInfo.ID, "3.2", "")
                                End If

                                ' The comprobante is saved in the same transaction as the master
                                ' record. Its ID later keys the product taxes.
                                Dim gComprobanteID = gComprobanteBAL.Save(gComprobanteInfo, Transaction)

                                BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                                ' The commit happens here, before the books, taxes, local taxes
                                ' and product taxes are saved. Those later saves use
                                ' ConnectionString rather than Transaction, so a failure in them
                                ' falls outside this transaction's rollback, and the master and
                                ' comprobante rows remain.
                                Transaction.CommitTransaction()

                                'Agrega libros en eBook
                                Dim AdditionalBAL As New CLS_AdditionalComponentsBAL With {.ConnectionString = ConnectionString}
                                ' The additional eBook books are filled from the temporary XML
                                ' file, not from the database record.
                                AdditionalBAL.FillAdditionalBooks(Origen, Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"), Nothing)

                                Dim ImpuestosLocales As EntityObjects.Complementos.CLS_ImpuestosLocalesInfo

                                'Guardan Impuestos Locales de la tabla ImpuestosLocales
                                'LLena ImpuestosLocales Zalrevik
                                If CFDInfo.Version = "3.3" Then
                                    ' The comprobante is reloaded from the temporary file to see
                                    ' which tax collections it has. Transferred and withheld taxes
                                    ' are saved only when the matching collection is non-empty.
                                    Dim cfdComprobante As EntityObjects.cfdv3_3.Comprobante = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(nRow.Item("FullFileName"))
                                    If cfdComprobante.Impuestos.Traslados.Count > 0 Then
                                        Dim OldTraslados As List(Of CLS_gTrasladosInfo) = ImpuestosTrasladosComprobante(nRow, gMaestraInfo.ID, "3.3")
                                        For Each ITraslado As CLS_gTrasladosInfo In OldTraslados
                                            gTrasladosBAL.Save(ITraslado, ConnectionString)
                                        Next
                                    End If

                                    If cfdComprobante.Impuestos.Retenciones.Count > 0 Then
                                        Dim RetencionesList As List(Of CLS_gRetencionesInfo) = ImpuestosRetencionesComprobante(nRow, gMaestraInfo.ID, "3.3")
                                        For Each IRetencion As CLS_gRetencionesInfo In RetencionesList
                                            gRetencionesBAL.Save(IRetencion, ConnectionString)
                                        Next
                                    End If

                                    ' Local taxes are parsed from the complement's Any content; a
                                    ' Nothing result means there are no local taxes to save.
                                    ImpuestosLocales = SetImpuestosLocales(gMaestraInfo.ID, cfdComprobante.Complemento.Any)
                                Else
                                    Dim cfdComprobante As EntityObjects.cfdv3_2.Comprobante = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(nRow.Item("FullFileName"))
                                    If cfdComprobante.Impuestos.Traslados.Count > 0 Then
                                        Dim OldTraslados As List(Of CLS_gTrasladosInfo) = ImpuestosTrasladosComprobante(nRow, gMaestraInfo.ID, "3.2")
                                        For Each ITraslado As CLS_gTrasladosInfo In OldTraslados
                                            gTrasladosBAL.Save(ITraslado, ConnectionString)
                                        Next
                                    End If

                                    If cfdComprobante.Impuestos.Retenciones.Count > 0 Then
                                        Dim RetencionesList As List(Of CLS_gRetencionesInfo) = ImpuestosRetencionesComprobante(nRow, gMaestraInfo.ID, "3.2")
                                        For Each IRetencion As CLS_gRetencionesInfo In RetencionesList
                                            gRetencionesBAL.Save(IRetencion, ConnectionString)
                                        Next
                                    End If

                                    ImpuestosLocales = SetImpuestosLocales(gMaestraInfo.ID, cfdComprobante.Complemento.Any)

                                End If

                                If Not ImpuestosLocales Is Nothing Then
                                    Dim ImpuestosLocalesBAL As New BusinessLayer.Complementos.CLS_ImpuestosLocalesBAL With {.TypeModule = BusinessLayer.Complementos.CLS_ImpuestosLocalesBAL.TypeSystem.Zalrevik}
                                    ' The local-tax header is saved first to get its ID. That ID
                                    ' is then stamped on each local withholding and transfer
                                    ' before they are saved.
                                    Dim ImpuestoLocalID As Integer = ImpuestosLocalesBAL.Save(ImpuestosLocales, ConnectionString)
                                    If Not ImpuestosLocales.RetencionesLocales Is Nothing Then
                                        Dim RetencionesLocalesBAL As New BusinessLayer.Complementos.CLS_RetencionesLocalesBAL
                                        RetencionesLocalesBAL.TypeModule = BusinessLayer.Complementos.CLS_RetencionesLocalesBAL.TypeSystem.Zalrevik
                                        For Each IRetencion As EntityObjects.Complementos.CLS_RetencionesLocalesInfo In ImpuestosLocales.RetencionesLocales
                                            IRetencion.IdImpuestoLocal = ImpuestoLocalID
                                            RetencionesLocalesBAL.Save(IRetencion, ConnectionString)
                                        Next
                                    End If
                                    If Not ImpuestosLocales.TrasladoLocales Is Nothing Then
                                        Dim TrasladosLocalesBAL As New BusinessLayer.Complementos.CLS_TrasladosLocalesBAL
                                        TrasladosLocalesBAL.TypeModule = BusinessLayer.Complementos.CLS_TrasladosLocalesBAL.TypeSystem.Zalrevik
                                        For Each ITraslados As EntityObjects.Complementos.CLS_TrasladosLocalesInfo In ImpuestosLocales.TrasladoLocales
                                            ITraslados.IdImpuestoLocal = ImpuestoLocalID
                                            TrasladosLocalesBAL.Save(ITraslados, ConnectionString)
                                        Next
                                    End If
                                End If

                                Dim ImpuestosBAL As New CLS_ImpuestoProducto_BAL With {.TypeModule = CLS_ImpuestoProducto_BAL.TypeSystem.Zalrevik}
                                ImpuestosBAL.ConnectionString = ConnectionString
                                ' Product taxes are computed from the original CFDXML and keyed by
                                ' the comprobante ID; nothing is saved when the list is Nothing.
                                Dim Impuestoslist = ImpuestosBAL.GetImpuestos(gComprobanteID, CFDInfo.CFDXML, ConnectionString)
                                If Not Impuestoslist Is Nothing Then
                                    ImpuestosBAL.SaveList(Impuestoslist)
                                End If
                                Try
                                    ' Any error while deleting the temporary file is swallowed, so
                                    ' cleanup never fails the import.
                                    File.Delete(Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))
                                Catch ex As Exception

                                End Try
                                Application.DoEvents()
                            End If
                        Catch ex As Exception
                            ' Rolls back this document, records its UUID and message in the result
                            ' table, and puts the message on the bitacora entry. If the failure
                            ' happens before FillBitacoraObject, that entry is the fresh empty
                            ' object with only Message set.
                            Transaction.RollBackTransaction()
                            hash.Add(UUID, ex.Message)
                            BitacoraInfo.Message = ex.Message
                        Finally
                            Transaction.Dispose()
                            ' The bitacora entry is saved for every UUID, successful or not. An
                            ' exception from this save reaches the outer handler, which returns
                            ' Nothing.
                            BitacoraBAL.Save(BitacoraInfo)
                        End Try
                    Next

                    Return hash

                Catch ex As Exception
                    Return Nothing
                End Try
            End Function


            ''' <summary>
            ''' Returns 1 only when a new payment complement was stored. It returns 0 when UUID is
            ''' empty, when the complement already exists, or when any step fails. Num_Doc and UUID
            ''' together locate the payment CFDI's XML.
            ''' </summary>
            Public Function Save_Pago(ByVal Origen As String, ByVal ZalrevikonnectionString As String, ByVal Num_Doc As String, ByVal UUID As String) As Integer
                Dim retorno As Integer = 0
                Dim CFDInfo As CLS_ComprobanteInfo = Nothing
                Dim Transaction As CLS_SqlCommandWithTransaction = Nothing
                Dim Bitacora As New CLS_BitacoraBAL With {.ConnectionString = ZalrevikonnectionString}
                Dim BitacoraInfo As New CLS_BitacoraInfo

                Try
                    Dim gComprobanteBAL As Object = New CLS_ComprobanteBAL
                    Dim gComprobanteInfo As Object = New CLS_gComprobanteInfo
                    Dim ReciboBAL As New CLS_ReciboBAL
                    CFDInfo = New CLS_ComprobanteInfo
                    Dim CFDXML As String
                    Dim RecepcionPagosBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                    Dim ComplementoPagoBAL As New CLS_ComplementosPagosBAL
                    Dim ListaDeDocumentos As New List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado)
                    Dim gMaestraBAL As New CLS_gMaestraBAL

                    BitacoraInfo = New CLS_BitacoraInfo
                    Transaction = New CLS_SqlCommandWithTransaction(ZalrevikonnectionString)

                    ' With an empty UUID nothing is read or written; the transaction is only
                    ' disposed in Finally, and the method returns 0.
                    If Not String.IsNullOrEmpty(UUID) Then
                        'Leer CFDI
                        CFDXML = CType(RecepcionPagosBAL.GetCFDXMLByPagos(Num_Doc, UUID), DataRow).Item("CFDXML")

                        'Agrega Comprobante y Complemento Pago en Zalrevik
                        Dim gMaestraInfo As CLS_gMaestraInfo

                        ' The existence check uses the UUID as the operation ID. The complement is
                        ' added only when no payment-complement record exists for it.
                        If Not ComplementoPagoBAL.GetCompPagoByOperationID(UUID, ZalrevikonnectionString) Then
                            CFDInfo = GetComprobanteInfo(Origen, UUID)
                            UpdateComprobanteTable(CFDInfo, Origen, Transaction)
                            gMaestraInfo = FillgMaestraObject(CFDInfo, Origen, ZalrevikonnectionString)

                            ' The master record is saved first so its ID can key the comprobante
                            ' and the payment rows.
                            gMaestraInfo.ID = gMaestraBAL.Save(gMaestraInfo, Nothing, Transaction)

                            BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                            Dim xmlAddenda As New XmlDocument
                            xmlAddenda.LoadXml(gMaestraInfo.XML)
                            xmlAddenda.Save(Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))

                            Dim SourceTable As New DataTable
                            SourceTable.Columns.Add("FullFileName")

                            Dim nRow As DataRow = SourceTable.NewRow
                            nRow.Item("FullFileName") = Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml")
                            SourceTable.Rows.Add(nRow)
                            ' Payment complements are always built as version 3.3.
                            gComprobanteInfo = CreategComprobanteObject(nRow, gMaestraInfo.ID, "3.3", "")

                            gComprobanteBAL.Save(gComprobanteInfo, Transaction)

                            BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                            BitacoraInfo.Message = "Complemento pago"
                            ' Master and comprobante rows are committed before the payment rows
                            ' are saved. A failure in Save3_3Pagos therefore reaches the handler
                            ' after the commit.
                            Transaction.CommitTransaction()

                            'Agrega el complemento en Tablas ComprobantesPagos en Zalrevik
                            ReciboBAL.Save3_3Pagos(CFDXML, gMaestraInfo.ID, ZalrevikonnectionString, False)
                            Bitacora.Save(BitacoraInfo)
                            ' The result becomes 1 only after the payment rows and the bitacora
                            ' entry were saved without an exception.
                            retorno = 1
                        Else
                            ' Already present: the existing master record is read and the
                            ' comprobante table refreshed and committed. The bitacora records that
                            ' it already existed, and the result stays 0.
                            gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(UUID, Transaction)
                            CFDInfo = GetComprobanteInfo(Origen, UUID)
                            UpdateComprobanteTable(CFDInfo, Origen, Transaction)
                            BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                            BitacoraInfo.Message = "Ya existe el complemento pago"
                            Transaction.CommitTransaction()
                            Bitacora.Save(BitacoraInfo)
                        End If
                    End If
                Catch ex As Exception
                    If Not Transaction Is Nothing Then
                        Transaction.RollBackTransaction()
                    End If
                    ' When the entry has no Evento yet, such as after a failure before
                    ' FillBitacoraObject, generic values are filled in: the event label, today's
                    ' date, the series as FileName when comprobante data exists, IdgMaestra 0 and
                    ' XML "0".
                    If BitacoraInfo Is Nothing OrElse String.IsNullOrEmpty(BitacoraInfo.Evento) Then
                        BitacoraInfo.Evento = "Envío a Zalrevik"
                        BitacoraInfo.FechaDeEvento = Now.Date
                        BitacoraInfo.FechaImportacion = Now.Date
                        If Not CFDInfo Is Nothing Then
                            BitacoraInfo.FileName = CFDInfo.FolioSeries
                        End If
                        BitacoraInfo.IdgMaestra = 0
                        BitacoraInfo.Origen = Origen
                        BitacoraInfo.Usuario = Global.LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login
                        BitacoraInfo.XML = "0"
                    End If
                    BitacoraInfo.Message = ex.Message
                    ' A failure while saving the error entry is swallowed, so the method still
                    ' returns 0 instead of throwing.
                    Try
                        Bitacora.Save(BitacoraInfo)
                    Catch
                    End Try
                Finally
                    ' The transaction is disposed on every path once it has been created.
                    If Not Transaction Is Nothing Then
                        Transaction.Dispose()
                    End If
                End Try
                Return retorno
            End Function


        End Class
#End Region

    End Class

End Namespace
