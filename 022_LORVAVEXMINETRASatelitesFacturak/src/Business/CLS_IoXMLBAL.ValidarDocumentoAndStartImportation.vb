' Imports CFDI invoice XML into the local master tables and checks a document's status. A row's
' XML has its addenda removed and is read into a DataSet for its total, and a status lookup
' decides the cancelled flag. StartImportation walks a semicolon-separated UUID list. Each UUID
' gets its own transaction, one log entry, and a temporary FacturaPDF.xml in the working
' directory; the helper calls read that file after commit to save taxes and extra books. Save_Pago
' does the same for one payment complement, and its count tells whether it was newly stored.
Option Strict Off

Imports System.IO
Imports System.Xml
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.ProcessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports System.Collections.Generic
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.PROCNASA.Administration
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace Business
Partial Public Class CLS_IoXMLBAL

    ''' <summary>
    ''' Builds an empty 29-column table in the order of the array below; DataColumn(name) with no
    ''' type gives String columns, so callers must fill and read every value as text.
    ''' </summary>
    Private Function CreateSourceTable() As DataTable
        Dim source As New DataTable()
        Dim Nombres As String() = New String() {"FechaFacturacion", "FechaTimbrado", "IsValid", "Origen", "uuid", _
                                                "Serie", "RFCEmisor", "RFCReceptor", "RazonSocialEmisor", "RazonSocialReceptor", _
                                                "Subtotal", "FullFileName", "Iva", "Total", "XML", "Folio", "TipoComprobante", _
                                                "ResultMessage", "FileName", "IdBitacora", "Anio", "Mes", "Moneda", "TipoCambio", "Sucursal", "Version", "FormaDePago", "MetodoDePago", "IdgMaestra"}


        For Each item As String In Nombres
            Dim Columna As New DataColumn(item)
            source.Columns.Add(Columna)
        Next
        Return source
    End Function


    ''' <summary>
    ''' Takes the header Descuento when it is non-zero, otherwise adds every positive concept
    ''' discount; e.g. header 0 with concepts 10, 0 and 5.5 gives 15.5, and no concepts gives 0. The
    ''' Double sum is turned into Decimal on return, which Option Strict Off allows.
    ''' </summary>
    Private Function GetDescuento33(Comprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante) As Decimal
        Dim SumaDescuentos As Double
        SumaDescuentos = Convert.ToDouble(Comprobante.Descuento)
        If SumaDescuentos = 0 Then
            For index = 0 To Comprobante.Conceptos.Count - 1
                SumaDescuentos = SumaDescuentos + If(Comprobante.Conceptos(index).Descuento > 0, Convert.ToDouble(Comprobante.Conceptos(index).Descuento), 0)
            Next
        End If

        Return SumaDescuentos
    End Function

    ''' <summary>
    ''' Unlike the 3.3 version, only the header descuento is used, with no fallback to the concepts.
    ''' </summary>
    Private Function GetDescuento32(Comprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante) As Decimal
        Dim SumaDescuentos As Double
        SumaDescuentos = Convert.ToDouble(Comprobante.descuento)

        Return SumaDescuentos
    End Function


    ''' <summary>
    ''' Refreshes a stored document from the status lookup: the row becomes a gMaestra object, the
    ''' XML total is read, the lookup is made, and only a known answer is written back.
    ''' </summary>
    Private Sub ValidarDocumento(ByVal Row As System.Data.DataRow)

        Dim objCompania As New CLS_CompaniaBAL
        Dim objCompaniaInfo = objCompania.GetCompaniaInfo()
        ' A missing company or one with Id 0 stops the whole call before any document work is
        ' done.
        If objCompaniaInfo Is Nothing OrElse objCompaniaInfo.Id = 0 Then
            Throw New Exception("No tiene una empresa configurada.")
        End If
        Dim objProxy As New CLS_FacturakServiceProxy
        objProxy.ActiveService = objProxy.FacturakServiceActive
        Dim objgMaestraBAL As New CLS_gMaestraBAL
        Dim objGmaestra = CreategMaestraObject(Row)
        ' The ID comes from the row's num_doc column, replacing whatever CreategMaestraObject set.
        objGmaestra.ID = Row("num_doc")
        If Not objGmaestra Is Nothing Then
            Dim Vigente = True
            Dim Activo = False
            Dim validacion = 0
            Dim procesos = 0
            Dim Invalidos = 0
            Dim objgMaestraBALValidacion As New CLS_gMaestraBAL

            Dim xmlDoc As New XmlDocument
            Dim ds As New DataSet
            xmlDoc.LoadXml(objGmaestra.XML)

            Dim no As XmlNodeReader
            Dim objAddendaBAL As New CLS_AddendaBAL()
            ' When an addenda exists it is removed from the loaded document in place, and the
            ' reader starts at its parent comprobante node, so the DataSet inference below never
            ' sees addenda elements.
            Dim addendaNode As XmlNode = objAddendaBAL.GetAddendaNode(xmlDoc.InnerXml)
            If addendaNode IsNot Nothing Then
                Dim nodoComprobante = addendaNode.ParentNode
                Dim xmlDoc2 As XmlDocument = nodoComprobante.OwnerDocument
                nodoComprobante.RemoveChild(addendaNode)
                Dim stw As New StringWriter()
                Dim xtw As New XmlTextWriter(stw)
                xmlDoc2.WriteTo(xtw)
                no = New XmlNodeReader(nodoComprobante)
            Else
                no = New XmlNodeReader(xmlDoc)
            End If


            ' ReadXml infers tables from the XML; the first inferred table is taken as the
            ' comprobante, and its first row's "total" column holds the amount sent to the lookup.
            ds.ReadXml(no)
            Dim newDataTable As New DataTable
            newDataTable = ds.Tables(0)
            Dim totalCFDI = CDec(newDataTable.Rows(0)("total").ToString())

            Dim objComprobanteBAL2 As New BusinessLayer.CLS_ComprobanteBAL
            Dim objgMaestraBAL2 As New CLS_gMaestraBAL()
            ' The lookup gets both RFCs, the total as Double and the UUID, and returns a string
            ' that is matched exactly below.
            Dim Resultado As String = objComprobanteBAL2.EstatusAnteSAT(objGmaestra.RFCEmisor, objGmaestra.RFCReceptor,
                            Convert.ToDouble(totalCFDI), objGmaestra.uuid)

            ' Only "VIGENTE" and "CANCELADO" count; any other answer leaves the object unchanged
            ' and only raises the local counter.
            If Resultado = "VIGENTE" Or Resultado = "CANCELADO" Then
                Activo = True
                If Resultado = "VIGENTE" Then
                    Vigente = True
                End If
                If Resultado = "CANCELADO" Then
                    Vigente = False
                End If
            End If
            ' Both known answers set IsValid True; cancelled adds Cancelado True with "Cancelado",
            ' while current adds Cancelado False with "Documento Válido.".
            If Activo Then
                If Not Vigente Then
                    Invalidos += 1
                    objGmaestra.Cancelado = True
                    objGmaestra.Informacion = "Cancelado"
                    objGmaestra.IsValid = True
                Else
                    objGmaestra.Cancelado = False
                    objGmaestra.Informacion = "Documento Válido."
                    objGmaestra.IsValid = True
                End If


                Dim FechaCambio As Integer = 0
                ' The status-change date is written only for the two known answers, after the
                ' flags above are set on the object passed in.
                FechaCambio = CInt(objgMaestraBAL2.ActualizarFechaCambioEstatus(objGmaestra))
            Else
                validacion += 1
            End If
            ' Lets the UI handle pending messages between documents.
            Application.DoEvents()

        End If

    End Sub
#Region "Clases Adicionales"
    Partial Public Class CLS_Interface2ZalrevikCore

        Private ExistBookDataSet As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset

        ''' <summary>
        ''' ListUUID holds UUIDs separated by ";", so an empty string yields one empty UUID. The
        ''' result maps each failed UUID to its error message, an empty table means all succeeded,
        ''' and Nothing means an error escaped the per-UUID handling. A UUID listed twice that fails
        ''' twice makes Hashtable.Add throw, which also ends in Nothing.
        ''' </summary>
        Public Function StartImportation(ByVal ListUUID As String, ByVal ConnectionString As String, ByVal Origen As String) As Hashtable
            Try
                Dim hErrors As New Hashtable
                Dim UUIDs As String() = ListUUID.Split(";")
                Dim objGmaestraBAL As New CLS_gMaestraBAL()
                Dim objGmaestra As CLS_gMaestraInfo
                Dim objBitacoraBal As New CLS_BitacoraBAL()
                Dim objBitacoraInfo As New CLS_BitacoraInfo
                Dim objComprobanteBAL As New CLS_ComprobanteBAL()
                Dim objgComprobante As New CLS_gComprobanteInfo
                Dim objComprobante As CLS_ComprobanteInfo

                Dim objTransaction As CLS_SqlCommandWithTransaction

                ' Both tax BALs are created once, tagged Zalrevik, and reused for every UUID; they
                ' save through ConnectionString, not through the per-UUID transaction.
                Dim gTrasladosBAL As New CLS_gTrasladosBAL
                gTrasladosBAL.TypeModule = CLS_gTrasladosBAL.TypeSystem.Zalrevik
                Dim gRetencionesBAL As New CLS_gRetencionesBAL
                gRetencionesBAL.TypeModule = CLS_gRetencionesBAL.TypeSystem.Zalrevik
                For Each UUID In UUIDs
                    objComprobante = New CLS_ComprobanteInfo
                    objBitacoraInfo = New CLS_BitacoraInfo
                    ' A fresh transaction per UUID keeps one failure from undoing the others;
                    ' Finally disposes it.
                    objTransaction = New CLS_SqlCommandWithTransaction(ConnectionString)
                    Try

                        objComprobante = GetComprobanteInfo(Origen, UUID, objTransaction)
                        Dim FormaPago As String = String.Empty
                        Dim MetodoPago As String = String.Empty
                        Dim LugarExpedicion As String = String.Empty
                        Dim TipoDeComprobante As String = String.Empty

                        ' Payment form, method and place are first taken from the series and
                        ' operation setup; any error here is ignored so the XML fallback below can
                        ' supply them.
                        Try
                            Dim objSerieBAL As New BusinessLayer.CLS_SerieBAL
                            Dim objSerieInfo = objSerieBAL.GetSeriesBySerie(objComprobante.FolioSeries)
                            Dim objOperacion = New CLS_OperacionBAL().GetOperacion(objSerieInfo, objComprobante.OperationId)
                            If objOperacion IsNot Nothing Then
                                FormaPago = objOperacion.FormaPago
                                MetodoPago = objOperacion.MetodoPago
                                LugarExpedicion = objComprobante.LugarExpedicion
                            End If
                        Catch ex As Exception
                        End Try
                        ' The fallback deserializes the stored CFDXML by version and fills only
                        ' the fields still empty; TipoDeComprobante is filled only for 3.3, and
                        ' versions other than 3.2 and 3.3 keep what they have.
                        If String.IsNullOrWhiteSpace(FormaPago) OrElse String.IsNullOrWhiteSpace(MetodoPago) OrElse String.IsNullOrWhiteSpace(LugarExpedicion) Then
                            Select objComprobante.Version.ToString()
                                Case "3.2"
                                    Dim objComprobante_3_2 As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante
                                    objComprobante_3_2 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.Deserialize(objComprobante.CFDXML)
                                    If String.IsNullOrWhiteSpace(FormaPago) Then FormaPago = objComprobante_3_2.formaDePago
                                    If String.IsNullOrWhiteSpace(MetodoPago) Then MetodoPago = objComprobante_3_2.metodoDePago
                                    If String.IsNullOrWhiteSpace(LugarExpedicion) Then LugarExpedicion = objComprobante_3_2.LugarExpedicion
                                Case "3.3"
                                    Dim objComprobante_3_3 As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante
                                    objComprobante_3_3 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.Deserialize(objComprobante.CFDXML)
                                    If String.IsNullOrWhiteSpace(FormaPago) Then FormaPago = objComprobante_3_3.FormaPago
                                    If String.IsNullOrWhiteSpace(MetodoPago) Then MetodoPago = objComprobante_3_3.MetodoPago
                                    If String.IsNullOrWhiteSpace(LugarExpedicion) Then LugarExpedicion = objComprobante_3_3.LugarExpedicion
                                    If String.IsNullOrWhiteSpace(TipoDeComprobante) Then TipoDeComprobante = objComprobante_3_3.TipoDeComprobante.ToString()
                            End Select
                        End If

                        ' A gMaestra row with ID > 0 for this UUID means it was imported before,
                        ' so only the comprobante table is updated and committed, and the log says
                        ' it already exists.
                        objGmaestra = objGmaestraBAL.GetEntityObjectsByUUID(UUID, objTransaction)

                        If Not objGmaestra Is Nothing AndAlso objGmaestra.ID > 0 Then
                            objBitacoraInfo = FillBitacoraObject(objGmaestra)
                            objBitacoraInfo.Message = "Ya existe el comprobante"
                            UpdateComprobanteTable(objComprobante, Origen, objTransaction)
                            objTransaction.CommitTransaction()
                            Application.DoEvents()
                        Else
                            UpdateComprobanteTable(objComprobante, Origen, objTransaction)
                            objGmaestra = FillgMaestraObject(objComprobante, Origen, ConnectionString)

                            ' Payment form and method are replaced together, and only when the
                            ' filled object has none or a value not above zero; the comparison
                            ' relies on Option Strict Off conversion.
                            If objGmaestra.FormaDePago Is Nothing OrElse objGmaestra.FormaDePago <= 0 Then
                                objGmaestra.FormaDePago = FormaPago
                                objGmaestra.MetodoDePago = MetodoPago
                            End If
                            If Not String.IsNullOrEmpty(TipoDeComprobante) Then
                                ' An "E" voucher that was filled as ingreso becomes egreso; e.g.
                                ' TipoDeComprobante "e" with TipoComprobante "Ingreso" yields
                                ' "egreso", while any other pair is left as is.
                                If TipoDeComprobante.ToUpper() = "E" AndAlso objGmaestra.TipoComprobante.ToLower() = "ingreso" Then
                                    objGmaestra.TipoComprobante = "egreso"
                                End If
                            End If
                            objGmaestra.LugarExpedicion = LugarExpedicion
                            ' Save returns the new ID, and payment-type documents (any case of
                            ' "PAGO") also store their payment data with that ID, UUID and XML.
                            objGmaestra.ID = objGmaestraBAL.Save(objGmaestra, Nothing, objTransaction, Nothing)
                            If objGmaestra.ID > 0 AndAlso objGmaestra.TipoComprobante.ToUpper = "PAGO" Then
                                Save_Pago_Zalrevik(Origen, ConnectionString, objGmaestra.ID, objComprobante.UUID, objGmaestra.XML)
                            End If


                            objBitacoraInfo = FillBitacoraObject(objGmaestra)
                            ' The XML goes to FacturaPDF.xml in the current directory and its path
                            ' into a one-row table, because CreategComprobanteObject and the tax
                            ' readers take a DataRow with a FullFileName column; the file must
                            ' stay until the delete near the end of this branch.
                            Dim zDoc As New XmlDocument
                            zDoc.LoadXml(objGmaestra.XML)
                            zDoc.Save(Path.Combine(System.Environment.CurrentDirectory, "FacturaPDF.xml"))
                            Dim zDt As DataTable = New DataTable()
                            zDt.Columns.Add("FullFileName")
                            Dim zDr As DataRow = zDt.NewRow()
                            zDr("FullFileName") = Path.Combine(System.Environment.CurrentDirectory, "FacturaPDF.xml")
                            zDt.Rows.Add(zDr)
                            ' Any version other than "3.3" is built as 3.2.
                            If objComprobante.Version = "3.3" Then
                                objgComprobante = CLS_IoXMLBAL.CreategComprobanteObject(zDr, objGmaestra.ID, "3.3", "")
                            Else
                                objgComprobante = CLS_IoXMLBAL.CreategComprobanteObject(zDr, objGmaestra.ID, "3.2", "")
                            End If

                            ' The returned comprobante id is kept for the product tax lookup
                            ' further down.
                            Dim idComprobante As Integer = objComprobanteBAL.Save(objgComprobante, objTransaction)

                            objBitacoraInfo = FillBitacoraObject(objGmaestra)
                            ' The commit comes before the extra books, taxes and local taxes,
                            ' which are saved through the connection string and so are not part of
                            ' this transaction.
                            objTransaction.CommitTransaction()
                            Dim objAdditionalComponentsBAL As New CLS_AdditionalComponentsBAL() With {.ConnectionString = ConnectionString}
                            objAdditionalComponentsBAL.FillAdditionalBooks(Origen, Path.Combine(System.Environment.CurrentDirectory, "FacturaPDF.xml"), Nothing)
                            Dim ListGtraslados As List(Of CLS_gTrasladosInfo)
                            Dim ListGretenciones As List(Of CLS_gRetencionesInfo)
                            Dim ImpuestosLocales As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_ImpuestosLocalesInfo

                            If objComprobante.Version = "3.3" Then
                                Dim mComprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante
                                mComprobante = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(CStr(zDr("FullFileName")))
                                ' The 3.3 branch checks Impuestos and each list for Nothing before
                                ' counting, and only lists with entries are extracted and saved
                                ' one by one.
                                If mComprobante.Impuestos IsNot Nothing AndAlso mComprobante.Impuestos.Traslados IsNot Nothing AndAlso mComprobante.Impuestos.Traslados.Count > 0 Then
                                    ListGtraslados = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(zDr, objGmaestra.ID, "3.3")

                                    For Each gtraslado In ListGtraslados
                                        gTrasladosBAL.Save(gtraslado, ConnectionString)
                                    Next
                                End If

                                If mComprobante.Impuestos IsNot Nothing AndAlso mComprobante.Impuestos.Retenciones IsNot Nothing AndAlso mComprobante.Impuestos.Retenciones.Count > 0 Then
                                    ListGretenciones = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(zDr, objGmaestra.ID, "3.3")

                                    For Each gretencion In ListGretenciones
                                        gRetencionesBAL.Save(gretencion, ConnectionString)
                                    Next

                                End If
                                ' Local taxes are read from the complement's raw elements; a
                                ' Nothing result skips the local-tax block below.
                                ImpuestosLocales = CLS_IoXMLBAL.SetImpuestosLocales(objGmaestra.ID, mComprobante.Complemento.Any)
                            Else
                                'Comprobante 3.2
                                Dim mComprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante
                                mComprobante = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(CStr(zDr("FullFileName")))
                                If mComprobante.Impuestos.Traslados.Count > 0 Then
                                    ListGtraslados = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(zDr, objGmaestra.ID, "3.2")

                                    For Each gtraslado In ListGtraslados
                                        gTrasladosBAL.Save(gtraslado, ConnectionString)
                                    Next
                                End If

                                If mComprobante.Impuestos.Retenciones.Count > 0 Then
                                    ListGretenciones = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(zDr, objGmaestra.ID, "3.2")

                                    For Each gretencion In ListGretenciones
                                        gRetencionesBAL.Save(gretencion, ConnectionString)
                                    Next

                                End If
                                ImpuestosLocales = CLS_IoXMLBAL.SetImpuestosLocales(objGmaestra.ID, mComprobante.Complemento.Any)
                            End If
                            ' The parent local-tax record is saved first so its returned id can be
                            ' stamped on each retention and transfer child before that child is
                            ' saved.
                            If Not ImpuestosLocales Is Nothing Then
                                Dim objImpuestosLocalesBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_ImpuestosLocalesBAL
                                objImpuestosLocalesBAL.TypeModule = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_ImpuestosLocalesBAL.TypeSystem.Zalrevik
                                Dim id_ImpuestosLocales As Integer = objImpuestosLocalesBAL.Save(ImpuestosLocales, ConnectionString)
                                If ImpuestosLocales.RetencionesLocales IsNot Nothing Then
                                    Dim objRetencionesLocalesBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RetencionesLocalesBAL
                                    objRetencionesLocalesBAL.TypeModule = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RetencionesLocalesBAL.TypeSystem.Zalrevik
                                    For Each RetencionesLocales In ImpuestosLocales.RetencionesLocales
                                        RetencionesLocales.IdImpuestoLocal = id_ImpuestosLocales
                                        objRetencionesLocalesBAL.Save(RetencionesLocales, ConnectionString)
                                    Next
                                End If
                                If ImpuestosLocales.TrasladoLocales IsNot Nothing Then
                                    Dim objTrasladosLocalesBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_TrasladosLocalesBAL
                                    objTrasladosLocalesBAL.TypeModule = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_TrasladosLocalesBAL.TypeSystem.Zalrevik
                                    For Each TrasladosLocales In ImpuestosLocales.TrasladoLocales
                                        TrasladosLocales.IdImpuestoLocal = id_ImpuestosLocales
                                        objTrasladosLocalesBAL.Save(TrasladosLocales, ConnectionString)
                                    Next
                                End If
                            End If
                            ' Product-level taxes are built from the comprobante id and the raw
                            ' CFDXML and saved as a list only when one is returned.
                            Dim objImpuestoZalrevikBAL As New CLS_ImpuestoProducto_BAL With {.TypeModule = CLS_ImpuestoProducto_BAL.TypeSystem.Zalrevik, .ConnectionString = ConnectionString}
                            Dim Impuestos = objImpuestoZalrevikBAL.GetImpuestos(idComprobante, objComprobante.CFDXML, ConnectionString)
                            If Impuestos IsNot Nothing Then objImpuestoZalrevikBAL.SaveList(Impuestos)
                            ' The temporary file is removed, and a failed delete is ignored so it
                            ' cannot turn a finished import into an error.
                            Try
                                File.Delete(Path.Combine(System.Environment.CurrentDirectory, "FacturaPDF.xml"))
                            Catch ex As Exception
                            End Try
                            Application.DoEvents()
                        End If
                    Catch ex As Exception
                        ' The UUID's work is rolled back, its message is recorded under the UUID,
                        ' and the same text goes into the log entry.
                        objTransaction.RollBackTransaction()
                        hErrors.Add(UUID, ex.Message)
                        objBitacoraInfo.Message = ex.Message
                    Finally
                        objTransaction.Dispose()
                        ' A log entry is saved for every UUID, success or failure; if the failure
                        ' came before FillBitacoraObject, the entry is the fresh object holding
                        ' only the message.
                        objBitacoraBal.Save(objBitacoraInfo)
                    End Try
                Next
                Return hErrors
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Stores one payment complement found by Num_Doc and UUID and returns 1 only when it was
        ''' newly saved; an existing complement, an empty UUID or any error gives 0.
        ''' </summary>
        Public Function Save_Pago(ByVal Origen As String, ByVal ZalrevikonnectionString As String, Num_Doc As String, UUID As String) As Integer
            Dim Pagos As Integer = 0
            Dim Detalle As String = ""
            Dim objComprobante As CLS_ComprobanteInfo = Nothing
            Dim objTransactionPago As CLS_SqlCommandWithTransaction = Nothing
            Dim objBitacoraBal = New CLS_BitacoraBAL With {.ConnectionString = ZalrevikonnectionString}
            Dim objBitacoraInfo As New CLS_BitacoraInfo
            Try
                ' These locals are typed As Object, so their Save calls are late-bound under
                ' Option Strict Off.
                Dim objComprobanteBAL As Object = New CLS_ComprobanteBAL
                Dim objgMaestraBAL As Object = New CLS_gComprobanteInfo()
                Dim objComprobanteInfo = New CLS_ReciboBAL()
                objComprobante = New CLS_ComprobanteInfo
                Dim Dt_Comprobantes As DataTable = Nothing
                Dim objRB = New CLS_RecepcionPagosBAL()
                Dim dr_FileXML As DataRow

                Dim CFDIXML As String

                Dim objComplementosPagosBAL As New CLS_ComplementosPagosBAL
                Dim ListDoctosRelacionados As New List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado)
                Dim ImportePagado As Double = 0
                Dim objMaestraBal As New CLS_gMaestraBAL


                objBitacoraInfo = New CLS_BitacoraInfo
                objTransactionPago = New CLS_SqlCommandWithTransaction(ZalrevikonnectionString)
                If Not String.IsNullOrEmpty(UUID) Then
                    ' The payment XML is fetched by document number and UUID before the existence
                    ' check, so a missing row fails here and goes to the error handling.
                    dr_FileXML = objRB.GetCFDXMLByPagos(Num_Doc, UUID)
                    CFDIXML = dr_FileXML("CFDXML")
                    ' For a new complement the gMaestra and comprobante rows are saved in the
                    ' transaction and committed. Only then are the payment details saved from the
                    ' raw XML with the new ID, outside the transaction.
                    If Not objComplementosPagosBAL.GetCompPagoByOperationID(UUID, ZalrevikonnectionString) Then
                        objComprobante = GetComprobanteInfo(Origen, UUID)
                        UpdateComprobanteTable(objComprobante, Origen, objTransactionPago)
                        Dim objgMaestra = FillgMaestraObject(objComprobante, Origen, ZalrevikonnectionString)
                        objgMaestra.ID = objMaestraBal.Save(objgMaestra, Nothing, objTransactionPago)
                        objBitacoraInfo = FillBitacoraObject(objgMaestra)

                        Dim zDoc As New XmlDocument
                        zDoc.LoadXml(objgMaestra.XML)
                        zDoc.Save(Path.Combine(System.Environment.CurrentDirectory, "FacturaPDF.xml"))
                        Dim zDt As DataTable = New DataTable()
                        zDt.Columns.Add("FullFileName")
                        Dim zDr As DataRow = zDt.NewRow()
                        zDr("FullFileName") = Path.Combine(System.Environment.CurrentDirectory, "FacturaPDF.xml")
                        zDt.Rows.Add(zDr)

                        ' Payment complements are always built as version 3.3, and the variable
                        ' now holds the comprobante object.
                        objgMaestraBAL = CreategComprobanteObject(zDr, objgMaestra.ID, "3.3", "")
                        objComprobanteBAL.Save(objgMaestraBAL, objTransactionPago)
                        objBitacoraInfo = FillBitacoraObject(objgMaestra)
                        objBitacoraInfo.Message = "Complemento pago"
                        objTransactionPago.CommitTransaction()

                        objComprobanteInfo.Save3_3Pagos(CFDIXML, objgMaestra.ID, ZalrevikonnectionString, False)
                        objBitacoraBal.Save(objBitacoraInfo)
                        ' Pagos becomes 1 only after the payment details and the log entry were
                        ' saved without error.
                        Pagos = 1
                    Else
                        ' For an existing complement the stored gMaestra supplies the log entry,
                        ' and only the comprobante table is updated and committed.
                        Dim gMaestraInfo = objMaestraBal.GetEntityObjectsByUUID(UUID, objTransactionPago)
                        objComprobante = GetComprobanteInfo(Origen, UUID)
                        UpdateComprobanteTable(objComprobante, Origen, objTransactionPago)
                        objBitacoraInfo = FillBitacoraObject(gMaestraInfo)
                        objBitacoraInfo.Message = "Ya existe el complemento pago"
                        objTransactionPago.CommitTransaction()
                        objBitacoraBal.Save(objBitacoraInfo)
                    End If
                End If
            Catch ex As Exception
                If objTransactionPago IsNot Nothing Then objTransactionPago.RollBackTransaction()
                ' When the entry has no Evento yet, defaults are filled so the failure can still
                ' be logged: today's date, the folio series as file name, IdgMaestra 0, the
                ' origin, the current login and XML "0".
                If objBitacoraInfo Is Nothing OrElse String.IsNullOrEmpty(objBitacoraInfo.Evento) Then
                    objBitacoraInfo.Evento = "Envío a Zalrevik"
                    objBitacoraInfo.FechaDeEvento = Now.Date
                    objBitacoraInfo.FechaImportacion = Now.Date
                    If objComprobante IsNot Nothing Then
                        objBitacoraInfo.FileName = objComprobante.FolioSeries
                    End If
                    objBitacoraInfo.IdgMaestra = 0
                    objBitacoraInfo.Origen = Origen
                    objBitacoraInfo.Usuario = LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login
                    objBitacoraInfo.XML = "0"
                End If
                objBitacoraInfo.Message = ex.Message
                ' A failure while saving the error entry is ignored, so the method still returns 0
                ' instead of throwing.
                Try
                    objBitacoraBal.Save(objBitacoraInfo)
                Catch
                End Try
            Finally
                If objTransactionPago IsNot Nothing Then
                    objTransactionPago.Dispose()
                End If
            End Try
            Return Pagos
        End Function

    End Class
#End Region

End Class
End Namespace
