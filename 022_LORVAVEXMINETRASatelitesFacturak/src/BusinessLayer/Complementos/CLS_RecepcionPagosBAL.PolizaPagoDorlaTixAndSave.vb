' Records received payments and their related documents, turns them into accounting entries, and
' prepares the report subset used to browse them. Both policy-generation methods follow the same
' steps: check the connection, look up the client by RFC, read the SINF accounting-system
' configuration, then build one entry per related document. The row-based version then passes
' those entries to CLS_ContabilizaBAL and logs the folio it gets back. Save and SaveMulti insert
' each payment before its related documents, so each document can carry the payment's new Id;
' ActualizarPagos updates stored payments and documents in place. Cancelling a policy flips the
' sign of document numbers in ePoliza for the given folio.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer.Complementos
Partial Public Class CLS_RecepcionPagosBAL


#Region "Miembros"

#End Region

#Region "Contabilidad"
    'Este método se debe usar para generar polizas.

    Public Function GenerarPolizaPago_DorlaTixEntityObject(ByVal Pago As CLS_Pago, Optional ByVal EsCancelacion As Boolean = False) As String

        Dim Result As String = ""

        ' A null Pago skips all work, and the method returns the empty Result.
        If Pago IsNot Nothing Then

            ' The connection must be set before the call, because every business object created
            ' below receives it.
            If String.IsNullOrEmpty(ConnectionString) Then
                Throw New Exception("No estableció la conexión para el sistema contable.")
            End If

            ' FechaPago must be text that DateTime.Parse can read; otherwise it throws here,
            ' before any lookup is made.
            Dim Monto As String = Pago.Monto _
            , FechaPago As DateTime = DateTime.Parse(Pago.FechaPago) _
            , CveCtaContableCliente As String = ""

            Dim ClientBAL As New Client With {.ConnectionString = ConnectionString}

            Dim Cliente As CLS_ClientInfo = ClientBAL.GetClient(Pago.RFC)

            ' Without a catalogue entry for the payment's RFC the payment cannot be posted, so the
            ' method stops with an exception naming that RFC.
            If (Cliente Is Nothing) Then

                Throw New Exception(String.Format("No es posible contabilizar este pago debido a que el cliente [{0}] no se encuentra en el catalogo.", Pago.RFC))

            Else

                CveCtaContableCliente = Cliente.CveCtaContable

            End If


            Dim ReferPoliza As String = Cliente.RazonSocial _
            , Cuenta As String = Pago.CuentaPago _
            , BitacoraComproID As Integer = 0

            Dim _accSysBAL As New CLS_AccountingSystemBAL With {.ConnectionString = ConnectionString}
            ' SINF is the only accounting system looked up; if its configuration is not found, no
            ' entry is built and the method throws.
            Dim accSys As CLS_AccountingSystemInfo = _accSysBAL.GetEntityObjects("SINF")

            Dim polizasList As New List(Of CLS_PolizaInfo)

            If accSys IsNot Nothing Then

                Dim cadaPoliza As CLS_PolizaInfo

                ' One entry per related document, built with the same field values as the header
                ' rows in GenerarPolizaPago_DorlaTix.
                For Each DocRel As CLS_DoctoRelacionado In Pago.Documentos

                    cadaPoliza = New CLS_PolizaInfo

                    With cadaPoliza

                        .CveCtaContable = CveCtaContableCliente
                        .ReferPoliza = ReferPoliza
                        .NumReferencia = DocRel.Folio
                        .Credito = DocRel.ImpPagado
                        .SerieReferencia = DocRel.Serie
                        ' Same rate rules as the row-based version below: fallback to 1, then
                        ' replaced by the document's own rate when the currencies differ.
                        .Paridad = IIf(Val(Pago.TipoCambioP) <= 0, 1, Val(Pago.TipoCambioP))
                        .Moneda = Pago.MonedaP
                        If Pago.MonedaP <> DocRel.MonedaDR Then
                            ' If TipoCambioDR is zero, empty or not numeric, the rate becomes the
                            ' payment amount divided by the amount paid on the document; for
                            ' example, Monto 100 and ImpPagado 5 give Paridad 20.
                            .Paridad = If(Val(DocRel.TipoCambioDR) > 0, 1 / Val(DocRel.TipoCambioDR), (Pago.Monto) / (DocRel.ImpPagado))
                        End If
                        ' MontoXML holds the document's exchange rate, or 1 when TipoCambioDR is
                        ' empty, zero or negative, since Val returns 0 for text that does not
                        ' start with a number.
                        .MontoXML = IIf(Val(DocRel.TipoCambioDR) <= 0, 1, Val(DocRel.TipoCambioDR))
                        .RFCxml = Pago.RFC
                        .UUIDxml = DocRel.IdDocumento

                    End With

                    polizasList.Add(cadaPoliza)

                Next

            Else

                Throw New Exception("No fue posible encontrar la configuración del sistema contable SINF.")

            End If


            If BitacoraComproID > 0 Then

                Dim BitacoraBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                BitacoraBAL.PushBitacora(PROCNASA.GLOBAL.gUsuario.ID, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.CONTABILIZACION, "GSM: Póliza fué Grabada con éxito, con el Folio #" & BitacoraComproID)

                Result = BitacoraComproID

            End If

        End If

        Return Result

    End Function

    ''' <summary>
    ''' Builds the same per-document entries as the entity-object version, but as rows of an ePoliza
    ''' dataset that is posted in one call. IDCliente 0 looks the client up by RFC alone; any other
    ''' value also passes that ID to the lookup.
    ''' </summary>
    Public Function GenerarPolizaPago_DorlaTix(ByVal Pago As CLS_Pago, Optional ByVal EsCancelacion As Boolean = False, Optional ByVal IDCliente As Integer = 0) As String

        Dim Result As String = ""

        If Pago IsNot Nothing Then

            If String.IsNullOrEmpty(ConnectionString) Then
                Throw New Exception("No estableció la conexión para el sistema contable.")
            End If

            Dim Monto As String = Pago.Monto _
            , FechaPago As DateTime = DateTime.Parse(Pago.FechaPago) _
            , CveCtaContableCliente As String = ""

            Dim ClientBAL As New Client With {.ConnectionString = ConnectionString}

            Dim Cliente As CLS_ClientInfo

            If IDCliente = 0 Then
                Cliente = ClientBAL.GetClient(Pago.RFC)
            Else
                Cliente = ClientBAL.GetClient(Pago.RFC, IDCliente)
            End If

            If (Cliente Is Nothing) Then

                Throw New Exception(String.Format("No es posible contabilizar este pago debido a que el cliente [{0}] no se encuentra en el catalogo.", Pago.RFC))

            Else

                CveCtaContableCliente = Cliente.CveCtaContable

            End If

            ' The client's business name is the reference on every entry, and BitacoraComproID
            ' stays 0 unless posting returns a positive folio.
            Dim ReferPoliza As String = Cliente.RazonSocial _
            , Cuenta As String = Pago.CuentaPago _
            , BitacoraComproID As Integer = 0

            Dim _accSysBAL As New CLS_AccountingSystemBAL With {.ConnectionString = ConnectionString}
            Dim accSys As CLS_AccountingSystemInfo = _accSysBAL.GetEntityObjects("SINF")

            Dim bookData As CLS_BookDataset

            If accSys IsNot Nothing Then

                ' The condition '1 <0' can match no stored row, so the rows handed to
                ' ContabilizaPagoCxC are the ones added in the loop below.
                bookData = New CLS_BookDataset("ePoliza", "1 <0", "", ConnectionString)

                For Each DocRel As CLS_DoctoRelacionado In Pago.Documentos

                    ' NewRow only creates a row with the table's columns; the row joins the table
                    ' at Rows.Add at the end of each pass.
                    Dim row As DataRow = bookData.HeaderTable.NewRow()

                    row("CveCtaContable") = CveCtaContableCliente
                    row("ReferPoliza") = ReferPoliza 'Cliente

                    row("NumReferencia") = DocRel.Folio
                    row("Credito") = DocRel.ImpPagado

                    row("SerieReferencia") = DocRel.Serie
                    row("Paridad") = IIf(Val(Pago.TipoCambioP) <= 0, 1, Val(Pago.TipoCambioP))
                    row("Moneda") = Pago.MonedaP

                    If Pago.MonedaP <> DocRel.MonedaDR Then
                        ' When the payment currency differs from the document currency, the rate
                        ' comes from the document's own TipoCambioDR. For example, TipoCambioDR
                        ' 0.05 gives Paridad 20, which replaces the rate from TipoCambioP.
                        row("Paridad") = If(Val(DocRel.TipoCambioDR) > 0, 1 / Val(DocRel.TipoCambioDR), (Pago.Monto) / (DocRel.ImpPagado))
                    End If

                    row("MontoXML") = IIf(Val(DocRel.TipoCambioDR) <= 0, 1, Val(DocRel.TipoCambioDR))
                    row("RFCxml") = Pago.RFC
                    row("UUIDxml") = DocRel.IdDocumento

                    bookData.HeaderTable.Rows.Add(row)

                Next

                Dim ContabBAL As New Procesos.CLS_ContabilizaBAL With {.ConnectionString = ConnectionString}

                ' The whole payment amount, its currency, bank account and date are posted
                ' together with the per-document rows. EsCancelacion is passed through, and
                ' DateTime.MinValue fills the last date argument.
                BitacoraComproID = ContabBAL.ContabilizaPagoCxC(CveCtaContableCliente, Monto, Pago.MonedaP, Cuenta, FechaPago, bookData, EsCancelacion, DateTime.MinValue)

            Else

                Throw New Exception("No fue posible encontrar la configuración del sistema contable SINF.")

            End If

            ' A positive folio is written to the log under the current global user and returned as
            ' text; otherwise Result stays empty.
            If BitacoraComproID > 0 Then

                Dim BitacoraBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                BitacoraBAL.PushBitacora(PROCNASA.GLOBAL.gUsuario.ID, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.CONTABILIZACION, "GSM: Póliza fué Grabada con éxito, con el Folio #" & BitacoraComproID)

                Result = BitacoraComproID

            End If

        End If

        Return Result

    End Function

    ''' <summary>
    ''' Takes the folio of a payment's policy, negates the positive num_doc values on that policy in
    ''' ePoliza, and returns the same folio text.
    ''' </summary>
    Public Function GenerarPolizaPagoCancela_DorlaTix(ByVal cxcFolioPoliza_Pago As String) As String
        Try

            'En Cancelacion actualiza el monto de CxC en favor del pago para mostrarlo en el estado de cuenta de CxC
            '------------------------------------------------------------------------------------------------------

            Dim FolioPoliza As Long
            ' Folio text that is not a whole number throws ArgumentException before the update
            ' runs, so only the parsed Long is placed in the statement.
            If Not Long.TryParse(cxcFolioPoliza_Pago, FolioPoliza) Then
                Throw New ArgumentException("El folio de la póliza no es válido.")
            End If

            ' Only positive values are negated, so repeating the call changes nothing: num_doc 5
            ' becomes -5 the first time and is skipped the next, since -5 is not above 0.
            Dim Strexec As String = "UPDATE ePoliza SET num_doc = (num_doc * -1) WHERE folioPoliza=" & FolioPoliza & " AND num_Doc>0"
            ' This update runs on the global system connection string, not on the ConnectionString
            ' property used by the posting methods.
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(Strexec, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

            Return cxcFolioPoliza_Pago

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Inserts each payment that is not already stored, followed by its related documents. Returns
    ''' the Id of the first payment in the list, which is either its new Id or the Id of the stored
    ''' match.
    ''' </summary>
    Public Function Save(ByVal PagoList As List(Of CLS_Pago)) As Integer

        If PagoList IsNot Nothing AndAlso PagoList.Count > 0 Then

            Dim IdDocRel As Integer = 0
            Dim i As Integer = 0
            For Each Pago As CLS_Pago In PagoList

                ' ExistePago matches on NoDeControl and copies the stored Id and IsGenerated onto
                ' the payment, so a skipped payment still ends up with its existing Id.
                If Not ExistePago(Pago) Then
                    ' The payment is inserted first because every related document needs the
                    ' payment's Id as OperacionId before Insert3.
                    PagoList(i).Id = Insert2(Pago)

                    For Each DocRelItem As CLS_DoctoRelacionado In Pago.Documentos
                        DocRelItem.OperacionId = PagoList(i).Id
                        IdDocRel = Insert3(DocRelItem)

                        ' A document with an empty Serie is given the Id returned by Insert3 and
                        ' is then written once more through Update3.
                        If DocRelItem.Serie = "" Then
                            DocRelItem.Id = IdDocRel
                            Update3(DocRelItem)
                        End If


                    Next
                End If


                ' i follows the position of Pago in PagoList, so PagoList(i) and Pago refer to the
                ' same entry.
                i += 1
            Next

            Return PagoList(0).Id

        Else

            Throw New Exception("No recibí ningun pago para guardar.")

        End If

    End Function

    ''' <summary>
    ''' When no stored payment has the same NoDeControl, PagoInfo.Id is reset to 0 before Save
    ''' inserts it.
    ''' </summary>
    Private Function ExistePago(ByVal PagoInfo As CLS_Pago) As Boolean
        Try
            Dim PagoRes As CLS_Pago = _RecepcionPagosDAO.GetPagoByNoDeControl(PagoInfo.NoDeControl)
            If PagoRes IsNot Nothing Then
                PagoInfo.Id = PagoRes.Id
                PagoInfo.IsGenerated = PagoRes.IsGenerated
                Return True
            Else
                PagoInfo.Id = 0
                Return False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Runs the same insert sequence as Save but without the NoDeControl duplicate check. Every
    ''' payment in the list is inserted, and the list comes back with its Ids filled in.
    ''' </summary>
    Public Function SaveMulti(ByRef PagoList As List(Of CLS_Pago)) As List(Of CLS_Pago)

        If PagoList IsNot Nothing AndAlso PagoList.Count > 0 Then

            Dim IdDocRel As Integer = 0
            Dim i As Integer = 0
            For Each Pago As CLS_Pago In PagoList
                PagoList(i).Id = Insert2(Pago)

                For Each DocRelItem As CLS_DoctoRelacionado In Pago.Documentos

                    DocRelItem.OperacionId = PagoList(i).Id
                    IdDocRel = Insert3(DocRelItem)

                    If DocRelItem.Serie = "" Then
                        DocRelItem.Id = IdDocRel
                        Update3(DocRelItem)
                    End If

                Next

                i += 1

            Next

            Return PagoList

        Else

            Throw New Exception("No recibí ningun pago para guardar.")

        End If

    End Function

    ''' <summary>
    ''' Updates the stored payment IdPago with each payment's data, then updates the partial-payment
    ''' data of each related document.
    ''' </summary>
    Public Function ActualizarPagos(ByVal IdPago As Integer, ByVal PagoList As List(Of CLS_Pago)) As Integer

        Dim ListaDocsRel As New List(Of CLS_DoctoRelacionado)

        If PagoList IsNot Nothing AndAlso PagoList.Count > 0 Then
            For Each Pago As CLS_Pago In PagoList
                PagoList(0).Id = _RecepcionPagosDAO.UpdatePago(IdPago, Pago)

                For Each DocRelItem As CLS_DoctoRelacionado In Pago.Documentos
                    ' The stored document is found by its UUID and the first match is updated, so
                    ' every IdDocumento must already be stored; an empty result makes
                    ' ListaDocsRel(0) throw.
                    ListaDocsRel = _RecepcionPagosDAO.GetDocByUUID(DocRelItem.IdDocumento)
                    _RecepcionPagosDAO.UpdateParcialidadDoc(ListaDocsRel(0).Id, DocRelItem)
                Next
            Next
            Return PagoList(0).Id
        Else
            Throw New Exception("No recibí ningun pago para guardar.")
        End If
    End Function


#Region " Subsets "

    ''' <summary>
    ''' Returns the payment-complement subset for suppliers ('Proveedores') or, for any other
    ''' Origen, for clients. A stored subset that lacks processes or a detail link is completed; a
    ''' missing subset is created when its header report exists; otherwise the method returns
    ''' Nothing.
    ''' </summary>
    Public Function GetOrCreateSubsetGenericPagosProveedoresClientes(ByVal Satellite As Integer, ByVal Origen As String) As CLS_SubsetInfo

        Dim Result As CLS_SubsetInfo = Nothing

        Dim SubsetCode As String = String.Empty, ReportCode As String = String.Empty

        'Determinate ReportCode and Subset Code
        '``````````````````````````````````````
        If Satellite = 0 Then

            ' Satellite 0 selects the Zalrevik reports and 1 the AuditaNET reports. Any other
            ' value leaves both codes empty, while the subset code below still uses the AuditaNET
            ' suffix.
            If Origen = "Proveedores" Then

                ReportCode = "Zalrevik_ComplementosPagosRecibidos"
                SubsetCode = "Zalrevik_Facturas_ComplementosPagosRecibidos"

            Else

                ReportCode = "Zalrevik_ComplementosPagosEmitidos"
                SubsetCode = "Zalrevik_Facturas_ComplementosPagosEmitidos"

            End If

        End If

        If Satellite = 1 Then

            If Origen = "Proveedores" Then

                ReportCode = "AuditaNET_ComplementosPagosRecibidos"
                SubsetCode = "AuditaNET_Facturas_ComplementosPagosRecibidos"

            Else

                ReportCode = "AuditaNET_ComplementosPagosEmitidos"
                SubsetCode = "AuditaNET_Facturas_ComplementosPagosEmitidos"

            End If

        End If

        Dim subset As New CLS_SubSet
        ' The stored subset code is the origin's default code plus 'Zalrevik' for Satellite 0 or
        ' 'AuditaNET' for any other value; for example, 'Proveedores' with Satellite 1 gives
        ' m_DefaultSubsetCodePagosProveedores followed by 'AuditaNET'.
        Result = subset.GetSubSetConfiguration(String.Format("{0}{1}", If(Origen = "Proveedores", m_DefaultSubsetCodePagosProveedores, m_DefaultSubsetCodePagosClientes), If(Satellite = 0, "Zalrevik", "AuditaNET")))

        If Result IsNot Nothing Then

            ' A stored subset is completed, not replaced. Processes are added only when it has
            ' none, and the detail link is set only when RelationShipFieldEnc is empty; then the
            ' subset is saved once.
            If Result.Processes.Count = 0 Or String.IsNullOrEmpty(Result.RelationShipFieldEnc) Then

                Dim Rbal As New CLS_ReportBAL

                ' The detail report is looked up by SubsetCode, the same code used as the detail
                ' source when a new subset is created below.
                Dim ReportId As Integer = Rbal.GetId(SubsetCode)

                Dim ProcessList As New List(Of CLS_SubsetProcessInfo)

                ProcessList = Conf_ProcesosPagos()

                If Result.Processes.Count = 0 Then

                    For Each Process As CLS_SubsetProcessInfo In ProcessList
                        Result.Processes.Add(Process)
                    Next

                End If

                If String.IsNullOrEmpty(Result.RelationShipFieldEnc) Then
                    'Parte Detallada
                    Result.SourceDetail = True
                    Result.SourceIdDetail = ReportId
                    Result.SourceTypeDetail = CLS_SubsetInfo.eSubSetSourceType.Repor
                    ' Header rows are joined to detail rows by matching the header's UUID to the
                    ' detail's UUIDP.
                    Result.RelationShipFieldEnc = "UUID"
                    Result.RelationShipFieldDet = "UUIDP"
                End If


                Result.Id = subset.Save(Result)

            End If

        Else

            Dim newReportId As Integer = 0

            Dim Rbal As New CLS_ReportBAL

            ' ReportCode names the header report and SubsetCode names the detail report. When
            ' GetId does not return a value above 0 for the header, nothing is created and Nothing
            ' is returned.
            Dim ReportId As Integer = Rbal.GetId(ReportCode)
            newReportId = Rbal.GetId(SubsetCode)

            If ReportId > 0 Then

                Result = New CLS_SubsetInfo

                Result.Processes = New List(Of CLS_SubsetProcessInfo)

                With Result

                    .AllowEdit = False
                    .AllowNew = False
                    .Code = String.Format("{0}{1}", If(Origen = "Proveedores", m_DefaultSubsetCodePagosProveedores, m_DefaultSubsetCodePagosClientes), If(Satellite = 0, "Zalrevik", "AuditaNET"))
                    .DisplayEmailButton = False
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    .MultiSelect = True
                    .SourceId = ReportId
                    .SourceType = CLS_SubsetInfo.eSubSetSourceType.Repor
                    .Title = String.Format("{0}{1}", If(Origen = "Proveedores", "Complementos de Pagos Recibidos ", "Complementos de Pagos Emitidos "), If(Satellite = 0, "Zalrevik", "AuditaNET"))

                    'Parte Detallada
                    .SourceDetail = True
                    .SourceIdDetail = newReportId
                    .SourceTypeDetail = CLS_SubsetInfo.eSubSetSourceType.Repor
                    .RelationShipFieldEnc = "UUID"
                    .RelationShipFieldDet = "UUIDP"

                End With

                Dim ProcessList As New List(Of CLS_SubsetProcessInfo)

                ProcessList = Conf_ProcesosPagos()

                For Each Process As CLS_SubsetProcessInfo In ProcessList
                    Result.Processes.Add(Process)
                Next

                ' Save returns the stored Id, which replaces the new subset's Id before the subset
                ' is returned.
                Result.Id = subset.Save(Result)

            Else

                'No encontro el reporte.

            End If

        End If


        Return Result

    End Function

#End Region


End Class
End Namespace
