' Turns received payments (CLS_Pago with their related documents) into accounting policies, stores
' and updates those payments, and sets up the report subset that lists them. Both
' GenerarPolizaPago variants need ConnectionString set, look the client up by RFC and require the
' SINF accounting-system configuration. Each of them maps every related document to one policy
' line with account, reference, credit and exchange-rate fields. Only the dataset variant passes
' those lines to CLS_ContabilizaBAL and logs the folio it gets back. Save, SaveMulti and
' ActualizarPagos write payments and documents through Insert2, Insert3 and Update3 or the shared
' _RecepcionPagosDAO.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.DataAccess

Namespace BusinessLayer.Complementos
Partial Public Class CLS_RecepcionPagosBAL


    ''' <summary>
    ''' Runs the same checks and the same per-document mapping as GenerarPolizaPago_DorlaTix, but
    ''' builds CLS_PolizaInfo objects instead of dataset rows.
    ''' </summary>
    Public Function GenerarPolizaPago_DorlaTixEntityObject(Pago As CLS_Pago, Optional EsCancelacion As Boolean = False) As String
        ' The empty string is what callers get when Pago is Nothing or no positive folio is
        ' produced.
        Dim polizaCreada As String = ""
        If Not Pago Is Nothing Then

            ' Checked before any parsing or lookup, so a missing connection fails first with its
            ' own message.
            If String.IsNullOrEmpty(ConnectionString) Then
                Throw New Exception("No estableció la conexión para el sistema contable.")
            End If

            Dim Monto As String = Pago.Monto
            ' Date.Parse throws a FormatException for an unparsable FechaPago, before the client
            ' is looked up.
            Dim fecha As Date = Date.Parse(Pago.FechaPago)
            Dim clienteCuentaContable = ""
            Dim clienteRazonSocial = ""

            ' The client is resolved only by RFC here, and a missing client stops the whole
            ' payment rather than skipping it.
            Dim cliente As CLS_ClientInfo = New Client() With {.ConnectionString = ConnectionString}.GetClient(Pago.RFC)
            If cliente Is Nothing Then
                Throw New Exception(String.Format("No es posible contabilizar este pago debido a que el cliente [{0}] no se encuentra en el catalogo.", Pago.RFC))
            End If

            clienteCuentaContable = cliente.CveCtaContable
            clienteRazonSocial = cliente.RazonSocial
            Dim cuentaPago = Pago.CuentaPago
            Dim importe As Integer = 0

            ' A Nothing result means there is no SINF configuration, which raises the exception
            ' further down instead of producing empty lines.
            Dim sinfconfig = New CLS_AccountingSystemBAL() With {.ConnectionString = ConnectionString}.GetEntityObjects("SINF")
            Dim contabilidadModuloPorCliente = New List(Of CLS_PolizaInfo)

            If Not sinfconfig Is Nothing Then
                ' One CLS_PolizaInfo per related document, all sharing the client's account and
                ' business name.
                For Each depago In Pago.Documentos

                    Dim nuevoDocumento As New CLS_PolizaInfo
                    With nuevoDocumento
                        .CveCtaContable = clienteCuentaContable
                        .ReferPoliza = clienteRazonSocial
                        .NumReferencia = depago.Folio
                        .Credito = depago.ImpPagado
                        .SerieReferencia = depago.Serie
                        ' Val yields 0 for an empty or non-numeric TipoCambioP, so any
                        ' non-positive or unreadable rate falls back to 1. For example, "18.5"
                        ' gives 18.5 and "" gives 1.
                        .Paridad = IIf(Val(Pago.TipoCambioP) <= 0, 1, Val(Pago.TipoCambioP))
                        .Moneda = Pago.MonedaP

                        If Pago.MonedaP <> depago.MonedaDR Then
                            ' With no usable TipoCambioDR, the rate is the payment total over this
                            ' document's paid amount. For example, Monto 1000 and ImpPagado 50
                            ' give 20.
                            .Paridad = If(Val(depago.TipoCambioDR) > 0, 1 / Val(depago.TipoCambioDR), Pago.Monto / depago.ImpPagado)
                        End If

                        ' MontoXML keeps the document's raw TipoCambioDR, or 1 when it is zero,
                        ' empty or negative.
                        .MontoXML = IIf(Val(depago.TipoCambioDR) <= 0, 1, Val(depago.TipoCambioDR))
                        .RFCxml = Pago.RFC
                        .UUIDxml = depago.IdDocumento
                    End With
                    contabilidadModuloPorCliente.Add(nuevoDocumento)
                Next
            Else
                Throw New Exception("No fue posible encontrar la configuración del sistema contable SINF.")
            End If

            ' Only a positive folio is logged to the bitacora and returned, converted to a string.
            If importe > 0 Then
                Dim bitacora = New CLS_Bitacora
                bitacora.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Generacion, "GSM: Póliza fué Grabada con éxito, con el Folio #" & importe)
                polizaCreada = importe
            End If
        End If
        Return polizaCreada
    End Function

    ''' <summary>
    ''' Genera la poliza automatica de pagos
    ''' </summary>
    ''' <param name="Pago">Pago a contabilizar</param>
    ''' <param name="EsCancelacion">Bandera que indica si lsolo se esta cancelando el pago</param>
    ''' <returns>Folio generado en poliza</returns>
    Public Function GenerarPolizaPago_DorlaTix(Pago As CLS_Pago, Optional EsCancelacion As Boolean = False, Optional IDCliente As Integer = 0) As String
        Dim polizaCreada As String = ""
        If Not Pago Is Nothing Then

            If String.IsNullOrEmpty(ConnectionString) Then
                Throw New Exception("No estableció la conexión para el sistema contable.")
            End If

            Dim Monto As String = Pago.Monto
            Dim fecha As Date = Date.Parse(Pago.FechaPago)
            Dim clienteCuentaContable = ""
            Dim clienteRazonSocial = ""
            ' The type is fully qualified to pin down which CLS_ClientInfo and Client classes are
            ' meant among the imported namespaces.
            Dim cliente As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ClientInfo
            Dim objCliente = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client With {.ConnectionString = ConnectionString}

            ' An IDCliente of 0 (the default) searches by RFC alone, and any other value narrows
            ' the search to that client id as well.
            If IDCliente = 0 Then
                cliente = objCliente.GetClient(Pago.RFC)
            Else
                cliente = objCliente.GetClient(Pago.RFC, IDCliente)
            End If

            If cliente Is Nothing Then
                Throw New Exception(String.Format("No es posible contabilizar este pago debido a que el cliente [{0}] no se encuentra en el catalogo.", Pago.RFC))
            End If

            clienteCuentaContable = cliente.CveCtaContable
            clienteRazonSocial = cliente.RazonSocial
            Dim cuentaPago = Pago.CuentaPago
            Dim importe As Integer = 0

            Dim sinfconfig = New CLS_AccountingSystemBAL() With {.ConnectionString = ConnectionString}.GetEntityObjects("SINF")

            If Not sinfconfig Is Nothing Then
                ' The header table is filled below with one row per related document, and the
                ' whole dataset is then handed to ContabilizaPagoCxC.
                Dim contabilidadModuloPorCliente As New CLS_BookDataset("ePoliza", "1 <0", "", ConnectionString)

                For Each depago In Pago.Documentos
                    Dim fila As DataRow = contabilidadModuloPorCliente.HeaderTable.NewRow()
                    fila("CveCtaContable") = clienteCuentaContable
                    fila("ReferPoliza") = clienteRazonSocial
                    fila("NumReferencia") = depago.Folio
                    fila("Credito") = depago.ImpPagado
                    fila("SerieReferencia") = depago.Serie
                    ' Same rate rule as the entity version: an unreadable or non-positive
                    ' TipoCambioP becomes 1.
                    fila("Paridad") = IIf(Val(Pago.TipoCambioP) <= 0, 1, Val(Pago.TipoCambioP))
                    fila("Moneda") = Pago.MonedaP

                    If Pago.MonedaP <> depago.MonedaDR Then
                        ' When the payment and document currencies differ, the rate comes from the
                        ' document's own TipoCambioDR instead. For example, TipoCambioDR 0.05 gives
                        ' a Paridad of 20.
                        fila("Paridad") = If(Val(depago.TipoCambioDR) > 0, 1 / Val(depago.TipoCambioDR), Pago.Monto / depago.ImpPagado)
                    End If

                    ' The document's own rate is kept in MontoXML, defaulting to 1 when
                    ' TipoCambioDR is not positive.
                    fila("MontoXML") = IIf(Val(depago.TipoCambioDR) <= 0, 1, Val(depago.TipoCambioDR))
                    fila("RFCxml") = Pago.RFC
                    fila("UUIDxml") = depago.IdDocumento
                    contabilidadModuloPorCliente.HeaderTable.Rows.Add(fila)
                Next

                Dim contabilidad = New CLS_ContabilizaBAL With {.ConnectionString = ConnectionString}
                ' The payment total, currency, payment account and date go in as header data, and
                ' EsCancelacion is passed through unchanged; the returned integer is treated as
                ' the policy folio.
                importe = contabilidad.ContabilizaPagoCxC(clienteCuentaContable, Monto, Pago.MonedaP, cuentaPago, fecha, contabilidadModuloPorCliente, EsCancelacion, Date.MinValue)

            Else
                Throw New Exception("No fue posible encontrar la configuración del sistema contable SINF.")
            End If

            If importe > 0 Then
                Dim bitacora = New CLS_Bitacora
                bitacora.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Generacion, "GSM: Póliza fué Grabada con éxito, con el Folio #" & importe)
                polizaCreada = importe
            End If
        End If
        Return polizaCreada
    End Function

    ''' <summary>
    ''' Cancela la poliza automatica de pagos
    ''' </summary>
    ''' <param name="cxcFolioPoliza_Pago">Folio de la poliza a cancelar</param>
    ''' <returns>Folio de la poliza cancelada</returns>
    Public Function GenerarPolizaPagoCancela_DorlaTix(cxcFolioPoliza_Pago As String) As String
        Try
            Dim folioPoliza As Long
            ' Only a folio that parses as Long reaches the SQL text, so the concatenated value is
            ' always numeric.
            If Not Long.TryParse(cxcFolioPoliza_Pago, folioPoliza) Then
                Throw New ArgumentException("El folio de la póliza no es válido.")
            End If
            ' Negating num_doc only where it is still positive means a second call leaves
            ' already-cancelled rows unchanged instead of flipping them back. It uses the system
            ' connection, not this object's ConnectionString.
            SqlHelper.ExecuteNonQuery("UPDATE ePoliza SET num_doc = (num_doc * -1) WHERE folioPoliza=" & folioPoliza.ToString() & " AND num_Doc>0", CONFIG.SystemConnectionString)
            ' The caller gets back the folio string it passed in, not a value read from the
            ' database.
            Return cxcFolioPoliza_Pago
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the Id of the first payment in the list, whether that payment was just inserted or
    ''' already existed.
    ''' </summary>
    Public Function Save(PagoList As List(Of CLS_Pago)) As Integer

        Dim idPadre As Integer
        Dim idHijo As Integer
        Dim contadorpago As Integer

        If PagoList IsNot Nothing AndAlso PagoList.Count > 0 Then
            idPadre = 0
            idHijo = 0
            For Each Pago In PagoList
                ' ExistePago also copies the stored Id onto an already-stored payment, which is
                ' why PagoList(0).Id is still meaningful when the first payment is skipped.
                If Not ExistePago(Pago) Then
                    ' contadorpago tracks the position of Pago in the list, so this assigns the
                    ' new Id to the same object the loop is on.
                    PagoList(contadorpago).Id = Insert2(Pago)
                    For Each DoctoRelacionadoInfo In Pago.Documentos
                        ' Each related document is linked to its parent through OperacionId before
                        ' it is inserted.
                        DoctoRelacionadoInfo.OperacionId = PagoList(contadorpago).Id
                        idHijo = Insert3(DoctoRelacionadoInfo)
                        ' Only documents with an empty Serie get their new Id written back and are
                        ' passed to Update3.
                        If DoctoRelacionadoInfo.Serie = "" Then
                            DoctoRelacionadoInfo.Id = idHijo
                            Update3(DoctoRelacionadoInfo)
                        End If
                    Next
                End If
                ' The counter advances for skipped payments too, keeping it aligned with the loop
                ' position.
                contadorpago = contadorpago + 1
            Next
            idPadre = PagoList(0).Id
        Else
            Throw New Exception("No recibí ningun pago para guardar.")
        End If
        Return idPadre
    End Function

    ''' <summary>
    ''' Looks the payment up by NoDeControl and, as a side effect, sets Id and IsGenerated on the
    ''' given object, or resets Id to 0 when it is not found.
    ''' </summary>
    Private Function ExistePago(PagoInfo As CLS_Pago) As Boolean
        Try
            Dim Pago As CLS_Pago = _RecepcionPagosDAO.GetPagoByNoDeControl(PagoInfo.NoDeControl)
            If Not Pago Is Nothing Then
                PagoInfo.Id = Pago.Id
                PagoInfo.IsGenerated = Pago.IsGenerated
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
    ''' Unlike Save, this inserts every payment without checking NoDeControl, and it returns the
    ''' same list with the Ids filled in.
    ''' </summary>
    Public Function SaveMulti(ByRef PagoList As List(Of CLS_Pago)) As List(Of CLS_Pago)
        Dim idPadre As Integer
        Dim idHijo As Integer
        Dim contadorpago As Integer
        If PagoList IsNot Nothing AndAlso PagoList.Count > 0 Then
            idPadre = 0
            idHijo = 0
            For Each Pago In PagoList

                PagoList(contadorpago).Id = Insert2(Pago)

                For Each DoctoRelacionadoInfo In Pago.Documentos
                    DoctoRelacionadoInfo.OperacionId = PagoList(contadorpago).Id
                    idHijo = Insert3(DoctoRelacionadoInfo)
                    If DoctoRelacionadoInfo.Serie = "" Then
                        DoctoRelacionadoInfo.Id = idHijo
                        Update3(DoctoRelacionadoInfo)
                    End If
                Next
                contadorpago = contadorpago + 1
            Next
            Return PagoList
        Else
            Throw New Exception("No recibí ningun pago para guardar.")
        End If
    End Function

    ''' <summary>
    ''' Updates the payment identified by IdPago with each payment in the list and refreshes each
    ''' related document found by its UUID.
    ''' </summary>
    Public Function ActualizarPagos(IdPago As Integer, PagoList As List(Of CLS_Pago)) As Integer
        Dim listadoDoctos As List(Of CLS_DoctoRelacionado) = New List(Of CLS_DoctoRelacionado)

        If PagoList IsNot Nothing AndAlso PagoList.Count > 0 Then
            For Each Pago In PagoList
                ' Every iteration overwrites the first payment's Id, so with several payments the
                ' value returned is the one from the last UpdatePago call.
                PagoList(0).Id = _RecepcionPagosDAO.UpdatePago(IdPago, Pago)
                For Each DoctoRelacionadoInfo In Pago.Documentos
                    ' Only the first stored document with that UUID is updated; if none is found,
                    ' Item(0) throws an ArgumentOutOfRangeException.
                    listadoDoctos = _RecepcionPagosDAO.GetDocByUUID(DoctoRelacionadoInfo.IdDocumento)
                    _RecepcionPagosDAO.UpdateParcialidadDoc(listadoDoctos.Item(0).Id, DoctoRelacionadoInfo)
                Next
            Next
        Else
            Throw New Exception("No recibí ningun pago para guardar.")
        End If

        Return PagoList(0).Id
    End Function

#Region "Subset"

    ''' <summary>
    ''' The subset codes are built by appending "Zalrevik" or "AuditaNET" to these constants.
    ''' </summary>
    Public Const m_DefaultSubsetCodePagosProveedores As String = "ComplementosPagosRecibidosSubset"
    Public Const m_DefaultSubsetCodePagosClientes As String = "ComplementosPagosEmitidoSubset"

    ''' <summary>
    ''' Returns the stored subset, completing it first if needed, or creates one from the report
    ''' codes. It returns Nothing when the subset does not exist and no report is found for
    ''' ReportCodeDet.
    ''' </summary>
    Public Function GetOrCreateSubsetGenericPagosProveedoresClientes(Satellite As Integer, Origen As String) As CLS_SubsetInfo
        Dim result As CLS_SubsetInfo = Nothing

        Dim ReportCode As String = String.Empty
        Dim ReportCodeDet As String = String.Empty

        ' Satellite 0 selects the Zalrevik reports and 1 the AuditaNET ones; any other value
        ' leaves both report codes empty.
        If Satellite = 0 Then
            If Origen = "Proveedores" Then
                ReportCodeDet = "Zalrevik_ComplementosPagosRecibidos"
                ReportCode = "Zalrevik_Facturas_ComplementosPagosRecibidos"
            Else
                ReportCodeDet = "Zalrevik_ComplementosPagosEmitidos"
                ReportCode = "Zalrevik_Facturas_ComplementosPagosEmitidos"
            End If
        End If

        If Satellite = 1 Then
            If Origen = "Proveedores" Then
                ReportCodeDet = "AuditaNET_ComplementosPagosRecibidos"
                ReportCode = "AuditaNET_Facturas_ComplementosPagosRecibidos"
            Else
                ReportCodeDet = "AuditaNET_ComplementosPagosEmitidos"
                ReportCode = "AuditaNET_Facturas_ComplementosPagosEmitidos"
            End If
        End If

        Dim subsetBAL = New CLS_SubSet
        ' The subset code is the default code plus "Zalrevik" for Satellite 0, or "AuditaNET" for
        ' any other value.
        Dim subsetPagos As CLS_SubsetInfo = subsetBAL.GetSubSetConfiguration(String.Format("{0}{1}", If((Origen = "Proveedores"), m_DefaultSubsetCodePagosProveedores, m_DefaultSubsetCodePagosClientes), If(Satellite = 0, "Zalrevik", "AuditaNET")))

        If Not subsetPagos Is Nothing Then
            ' An existing subset is saved again only when it has no processes or no header
            ' relationship field; otherwise it is returned as loaded.
            If subsetPagos.Processes.Count = 0 Or String.IsNullOrEmpty(subsetPagos.RelationShipFieldEnc) Then

                Dim reportId As Integer = New CLS_ReportBAL().GetId(ReportCode)
                Dim listadoProcesosPadre = New List(Of CLS_SubsetProcessInfo)
                listadoProcesosPadre = Conf_ProcesosPagos

                If subsetPagos.Processes.Count = 0 Then
                    For Each proceso In listadoProcesosPadre
                        subsetPagos.Processes.Add(proceso)
                    Next
                End If

                ' The detail source is set to the ReportCode report, and the two levels are joined
                ' on UUID in the header and UUIDP in the detail.
                If String.IsNullOrEmpty(subsetPagos.RelationShipFieldEnc) Then
                    subsetPagos.SourceDetail = True
                    subsetPagos.SourceIdDetail = reportId
                    subsetPagos.SourceTypeDetail = CLS_SubsetInfo.eSubSetSourceType.Reporte

                    subsetPagos.RelationShipFieldEnc = "UUID"
                    subsetPagos.RelationShipFieldDet = "UUIDP"
                End If

                ' Save's result replaces the Id, so the returned object reflects what was stored.
                subsetPagos.Id = subsetBAL.Save(subsetPagos)
            End If
            result = subsetPagos
        Else
            Dim reportbal = New CLS_ReportBAL

            ' The header source comes from ReportCodeDet and the detail from ReportCode, matching
            ' the detail setup used for existing subsets.
            Dim repEncId As Integer = reportbal.GetId(ReportCodeDet)

            Dim repDetId As Integer = reportbal.GetId(ReportCode)

            ' A new subset is created only if the header report exists, and a missing detail
            ' report does not block creation.
            If repEncId > 0 Then
                subsetPagos = New CLS_SubsetInfo

                subsetPagos.Processes = New List(Of CLS_SubsetProcessInfo)

                subsetPagos.AllowEdit = False
                subsetPagos.AllowNew = False
                With subsetPagos
                    ' The code is built with the same expression used in the lookup above, so the
                    ' next call finds this subset instead of creating another.
                    .Code = String.Format("{0}{1}", If((Origen = "Proveedores"), m_DefaultSubsetCodePagosProveedores, m_DefaultSubsetCodePagosClientes), If(Satellite = 0, "Zalrevik", "AuditaNET"))
                    .DisplayEmailButton = False
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    .MultiSelect = True
                    .SourceId = repEncId
                    .SourceType = CLS_SubsetInfo.eSubSetSourceType.Reporte

                    .Title = String.Format("{0}{1}", If((Origen = "Proveedores"), "Complementos de Pagos Recibidos ", "Complementos de Pagos Emitidos "), If(Satellite = 0, "Zalrevik", "AuditaNET"))

                    .SourceDetail = True
                    .SourceIdDetail = repDetId
                    .SourceTypeDetail = CLS_SubsetInfo.eSubSetSourceType.Reporte

                    .RelationShipFieldEnc = "UUID"
                    .RelationShipFieldDet = "UUIDP"
                End With

                Dim listadoProcesosPadre As New List(Of CLS_SubsetProcessInfo)
                ' A newly created subset always starts with the full process list from
                ' Conf_ProcesosPagos.
                listadoProcesosPadre = Conf_ProcesosPagos()
                For Each proceso In listadoProcesosPadre
                    subsetPagos.Processes.Add(proceso)
                Next

                subsetPagos.Id = subsetBAL.Save(subsetPagos)
                result = subsetPagos
            End If

        End If

        Return result
    End Function

#End Region

End Class
End Namespace
