' Stores Soldenia operations by serie and folio, and turns one operation into a signed CFD XML
' through CFDLib, saving the result as a comprobante. Save first calls
' ExisteOperacionBySerieFolio, which writes the stored Id onto the operation or sets it to 0;
' SaveOperacion then reads that Id to pick its return value. CreateCfdWithLorvavexLibrary runs in
' a fixed order: it validates the serie, opens connections, checks folio availability, loads the
' active certificate, maps operation, company and receptor data onto CFDLib entities, and
' generates the XML. Only after the comprobante row is saved does it advance the serie folio and
' mark the operation generated. The inherited m_OperacionDAO field is shared state that Save,
' ExisteOperacionBySerieFolio and CreateCfdWithLorvavexLibrary each reassign, so the DAO type it
' holds depends on the last call.
Imports CLS_GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports System.Xml

Imports System.Security.Cryptography

Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Soldenia
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace BusinessLayer.Soldenia
''' <summary>
''' Soldenia operation business layer. Save stores an operation by serie and folio, and
''' CreateCfdWithLorvavexLibrary builds, signs and stores the tax XML for an operation.
''' </summary>
Public Class CLS_SoldeniaOperacionBAL
    Inherits CLS_OperacionBAL

    ''' <summary>
    ''' Inserts when no stored operation has the same serie and folio, otherwise updates, and
    ''' returns whatever the DAO call returns. By the time Insert or Update runs, the lookup has
    ''' already set OperacionInfo.Id to the stored Id or to 0.
    ''' </summary>
    Public Overrides Function Save(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            ' ExisteOperacionBySerieFolio replaces this field again with another Soldenia DAO, and
            ' Insert or Update then run on that instance.
            m_OperacionDAO = New DataLayer.Soldenia.CLS_SoldeniaOperacionDAO
            ' The lookup must run before the branch because it is what fills OperacionInfo.Id.
            If ExisteOperacionBySerieFolio(SerieInfo, OperacionInfo) = False Then
                Return m_OperacionDAO.Insert(SerieInfo, OperacionInfo)
            Else
                Return m_OperacionDAO.Update(SerieInfo, OperacionInfo)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Stores the operation read from an interface file through Save (insert, or update of the one with the same serie and
    ''' folio) and returns its Id: the new one on insert, the stored one on update.
    ''' </summary>
    Public Function SaveOperacion(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Dim Result As Integer = Save(SerieInfo, OperacionInfo)
        ' ExisteOperacionBySerieFolio left OperacionInfo.Id at 0 on insert, so the DAO result is
        ' returned. On update it holds the stored Id, for example 57, and 57 is returned whatever
        ' Update returned.
        Return If(OperacionInfo.Id > 0, OperacionInfo.Id, Result)
    End Function

    ''' <summary>
    ''' Returns the saved comprobante. Returns Nothing without doing any work when the operation has
    ''' no TipoComprobante or no serie matches FolioSerie. Every validation failure surfaces as an
    ''' exception with a Spanish message.
    ''' </summary>
    Public Function CreateCfdWithLorvavexLibrary(ByVal OperacionInfo As CLS_OperacionInfo) As CLS_ComprobanteInfo
        Dim NewComprobante As CLS_ComprobanteInfo = Nothing
        Dim ComprobanteId As Integer
        Dim cht As PROCNASA.Clases.CLS_CHKConnections = Nothing
        Dim CompaniaBal As CLS_CompaniaBAL
        Dim CompaniaInfo As CLS_CompaniaInfo
        Dim FolioControlBAL As New CLS_FoliosControlBAL
        Dim FolioControlInfo As New CLS_FoliosControlInfo

        Try
            ' Each nested entity (emisor addresses, receptor address, concept list, tax list) is
            ' created up front because later lines assign straight into their properties and would
            ' fail on Nothing.
            Dim CFD As New CFDLib.CFD
            'local vars to store cfd information
            Dim ComprobanteToCFD As New CFDLib.Entities.ComprobanteEntity
            Dim pathxml As String
            ComprobanteToCFD.Emisor = New CFDLib.Entities.EmisorEntity
            ComprobanteToCFD.Emisor.DomicilioFiscal = New CFDLib.Entities.UbicacionEntity
            ComprobanteToCFD.Emisor.ExpedidoEn = New CFDLib.Entities.UbicacionEntity
            ComprobanteToCFD.Receptor = New CFDLib.Entities.ReceptorEntity
            ComprobanteToCFD.Receptor.Domicilio = New CFDLib.Entities.UbicacionEntity
            ComprobanteToCFD.Conceptos = New List(Of CFDLib.Entities.ConceptoEntity)
            ComprobanteToCFD.Impuestos = New CFDLib.Entities.ImpuestosEntity
            ComprobanteToCFD.Impuestos.Traslados = New List(Of CFDLib.Entities.TrasladoEntity)
            Dim Traslado As New CFDLib.Entities.TrasladoEntity


            'get serie information if exist
            Dim SerieBAL As New CLS_SerieBAL
            Dim SerieInfo As CLS_SerieInfo
            ' A Nothing result here is not an error. It makes the method skip all generation and
            ' fall through to return Nothing.
            SerieInfo = SerieBAL.GetSeriesBySerie(OperacionInfo.FolioSerie)
            If Not OperacionInfo.TipoComprobante Is Nothing Then
                If Not SerieInfo Is Nothing Then
                    ' A serie is rejected when it is inactive or when its approval number or
                    ' approval year is zero or negative. Because this is Or rather than OrElse,
                    ' all three parts are evaluated.
                    If Not SerieInfo.Active Or SerieInfo.ApprovalNumber <= 0 Or SerieInfo.ApprovalYear <= 0 Then
                        Throw New Exception("La serie indicada [" & SerieInfo.Serie & "] no es una serie valida")
                    End If

                    'folios timbre
                    Dim FolioTimbreBAL As New CLS_FoliosConsumidos_BAL
                    Dim FolioTimbreInfo As CLS_FoliosConsumidos_Info = Nothing
                    cht = New PROCNASA.Clases.CLS_CHKConnections
                    cht.StartConnectionsAndTransactions()
                    ' Reflection reads every public property of the connection holder. Only when
                    ' all of them are Nothing is the connection treated as failed.
                    If cht.GetType().GetProperties().All(Function(p) p.GetValue(cht) Is Nothing) Then
                        Throw New Exception("Fallo al intentar conectar a la base de datos.")

                    End If
                    ' Publishes the opened connections on the shared SqlHelper member, before any
                    ' of the data-layer calls that follow.
                    PROCNASA.DataAccess.SqlHelper.CHKConnections = cht

                    ' With CFDI 3.3 configured, availability comes from the
                    ' purchased-versus-consumed folio counters. Other versions check the serie's
                    ' own folio range instead.
                    If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        'busca los folios disponibles
                        FolioControlInfo = FolioControlBAL.GetFoliosControl
                        ' Throws when no control record exists or when consumed exceeds purchased.
                        ' With 10 purchased, a consumed count of 10 passes and 11 throws.
                        If FolioControlInfo Is Nothing OrElse FolioControlInfo.FolioConsumidos > FolioControlInfo.FoliosComprados Then
                            Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar", OperacionInfo.FolioSerie))
                        End If
                        CompaniaBal = New CLS_CompaniaBAL
                        CompaniaInfo = CompaniaBal.GetCompaniaInfo
                        FolioTimbreInfo = FolioTimbreBAL.CreateNewObject(CompaniaInfo.Rfc, CompaniaInfo.RazonSocial, "TIMBRADO", String.Empty)

                    ElseIf SerieInfo.NextFolio > SerieInfo.LastFolio Then
                        Throw New Exception(String.Format("No hay folios disponibles para la serie [{0}]. Favor de verificar su serie.", SerieInfo.Serie))
                    End If

                    Dim CertificadoBal As New CLS_CertificadoBAL
                    Dim CertificadoInfo As CLS_CertificadoInfo
                    ' The active certificate is chosen by the operation's invoice date, not the
                    ' current date.
                    CertificadoInfo = CertificadoBal.GetCertificadoActivo(OperacionInfo.InvoiceDate)
                    If CertificadoInfo Is Nothing Then
                        Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
                    End If
                    ' The value restored here becomes certificado_path, which is handed to
                    ' GeneraFacturaEx together with the certificate entity.
                    CertificadoInfo.ResultKeyFile = CertificadoBal.RestoreCertificadoFileFromDb(CertificadoInfo)


                    Dim Certificado As New CFDLib.Entities.CertificadoEntity
                    Certificado.Active = CertificadoInfo.Active
                    Certificado.Data = CertificadoInfo.Data
                    Certificado.SerialNumber = CertificadoInfo.SerialNumber
                    Certificado.ValidFrom = CertificadoInfo.ValidFrom
                    Certificado.ValidTo = CertificadoInfo.ValidTo
                    ' Copies the serie's folio settings into the CFDLib folio entity, so the
                    ' library receives the serie's current NextFolio.
                    Dim FolioLorvavex As New CFDLib.Entities.FoliosEntity
                    FolioLorvavex.ApprovalNumber = SerieInfo.ApprovalNumber
                    FolioLorvavex.ApprovalYear = SerieInfo.ApprovalYear
                    FolioLorvavex.FirstFolio = SerieInfo.FirstFolio
                    FolioLorvavex.LastFolio = SerieInfo.LastFolio
                    FolioLorvavex.NextFolio = SerieInfo.NextFolio
                    FolioLorvavex.Rfc = SerieInfo.Rfc
                    FolioLorvavex.SerialKey = SerieInfo.SerialKey
                    FolioLorvavex.Serie = SerieInfo.Serie
                    ' When the configured license serial, after trimming, equals either of these
                    ' two fixed values, the next folio is taken from the operation's NumeroOrden
                    ' instead of the serie.
                    If PROCNASA.GLOBAL.CONFIG.LicenseSerial.Trim = "DEMO-CLIE-NTE1-0000" _
                       Or PROCNASA.GLOBAL.CONFIG.LicenseSerial.Trim = "DEMO-CLIE-NTE2-0000" Then

                        FolioLorvavex.NextFolio = CLng(OperacionInfo.NumeroOrden)
                    End If
                    ' Keeps the calendar day of InvoiceDate but replaces its time of day with the
                    ' current hour, minute and second. The same value is later stored as the
                    ' comprobante's date.
                    ComprobanteToCFD.Fecha = New DateTime(OperacionInfo.InvoiceDate.Year, OperacionInfo.InvoiceDate.Month, OperacionInfo.InvoiceDate.Day, Now.Hour, Now.Minute, Now.Second)
                    ComprobanteToCFD.CondicionesDePago = OperacionInfo.CondicionesPago
                    ComprobanteToCFD.Descuento = OperacionInfo.DescuentoImporte
                    ComprobanteToCFD.FormaDePago = OperacionInfo.FormaPago
                    ComprobanteToCFD.MetodoDePago = OperacionInfo.MetodoPago
                    ComprobanteToCFD.MotivoDescuento = OperacionInfo.MotivoDescuento
                    ComprobanteToCFD.SubTotal = OperacionInfo.Subtotal
                    ComprobanteToCFD.Total = OperacionInfo.TotalImporte
                    'reglas del SAT
                    Select Case OperacionInfo.TipoComprobante.TipoCfd
                        Case TypeCFD.Ingreso
                            ComprobanteToCFD.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.ingreso
                        Case TypeCFD.Egreso
                            ComprobanteToCFD.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.egreso
                        Case TypeCFD.Traslado
                            ComprobanteToCFD.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.traslado

                    End Select
                    'add concepts
                    Dim Concepto As CFDLib.Entities.ConceptoEntity
                    ' An operation with no detail lines cannot be invoiced. Each detail line
                    ' becomes one CFDLib concept, in list order.
                    If OperacionInfo.Detalle.Count > 0 Then
                        For Each DetalleInfo As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                            Concepto = New CFDLib.Entities.ConceptoEntity
                            Concepto.Cantidad = DetalleInfo.Cantidad
                            Concepto.Descripcion = DetalleInfo.Descripcion
                            Concepto.ValorUnitario = DetalleInfo.ValorUnitario
                            Concepto.Importe = DetalleInfo.Importe
                            Concepto.NoIdentificacion = DetalleInfo.Identificacion
                            Concepto.Unidad = DetalleInfo.Unidades
                            ComprobanteToCFD.Conceptos.Add(Concepto)
                        Next
                    Else
                        Throw New Exception("No se han indicado conceptos [DETALLE] para la factura.")
                    End If
                    CompaniaBal = New CLS_CompaniaBAL
                    CompaniaInfo = CompaniaBal.GetCompaniaInfo()
                    ' Company data is required for the emisor block, so its absence stops
                    ' generation before any XML is produced.
                    If CompaniaInfo Is Nothing Then Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
                    'assign Emisor info
                    ComprobanteToCFD.Emisor.RFC = CompaniaInfo.Rfc
                    ComprobanteToCFD.Emisor.Nombre = CompaniaInfo.RazonSocial
                    ComprobanteToCFD.Emisor.DomicilioFiscal.Calle = CompaniaInfo.DomicilioFical.Calle
                    ComprobanteToCFD.Emisor.DomicilioFiscal.NoExterior = CompaniaInfo.DomicilioFical.noExterior
                    ComprobanteToCFD.Emisor.DomicilioFiscal.NoInterior = CompaniaInfo.DomicilioFical.noInterior
                    ComprobanteToCFD.Emisor.DomicilioFiscal.Colonia = CompaniaInfo.DomicilioFical.Colonia
                    ComprobanteToCFD.Emisor.DomicilioFiscal.Localidad = CompaniaInfo.DomicilioFical.Localidad
                    ComprobanteToCFD.Emisor.DomicilioFiscal.Referencia = CompaniaInfo.DomicilioFical.Referencia
                    ComprobanteToCFD.Emisor.DomicilioFiscal.Municipio = CompaniaInfo.DomicilioFical.Municipio
                    ComprobanteToCFD.Emisor.DomicilioFiscal.Estado = CompaniaInfo.DomicilioFical.Estado
                    ComprobanteToCFD.Emisor.DomicilioFiscal.Pais = CompaniaInfo.DomicilioFical.Pais
                    ComprobanteToCFD.Emisor.DomicilioFiscal.CodigoPostal = CompaniaInfo.DomicilioFical.CodigoPostal
                    'expedido en
                    ComprobanteToCFD.Emisor.ExpedidoEn.Calle = OperacionInfo.ExpedidoEn.Calle
                    ComprobanteToCFD.Emisor.ExpedidoEn.NoExterior = OperacionInfo.ExpedidoEn.NoExterior
                    ComprobanteToCFD.Emisor.ExpedidoEn.NoInterior = OperacionInfo.ExpedidoEn.NoInterior
                    ComprobanteToCFD.Emisor.ExpedidoEn.Colonia = OperacionInfo.ExpedidoEn.Colonia
                    ComprobanteToCFD.Emisor.ExpedidoEn.Localidad = OperacionInfo.ExpedidoEn.Localidad
                    ComprobanteToCFD.Emisor.ExpedidoEn.Referencia = OperacionInfo.ExpedidoEn.Referencia
                    ComprobanteToCFD.Emisor.ExpedidoEn.Municipio = OperacionInfo.ExpedidoEn.Municipio
                    ComprobanteToCFD.Emisor.ExpedidoEn.Estado = OperacionInfo.ExpedidoEn.Estado
                    ComprobanteToCFD.Emisor.ExpedidoEn.Pais = OperacionInfo.ExpedidoEn.Pais
                    ComprobanteToCFD.Emisor.ExpedidoEn.CodigoPostal = OperacionInfo.ExpedidoEn.CodigoPostal
                    'assign Receptor info
                    ComprobanteToCFD.Receptor.RFC = OperacionInfo.Receptor.Rfc
                    ComprobanteToCFD.Receptor.Nombre = OperacionInfo.Receptor.RazonSocial
                    ComprobanteToCFD.Receptor.Domicilio.Calle = OperacionInfo.Receptor.DomicilioFical.Calle
                    ComprobanteToCFD.Receptor.Domicilio.NoExterior = OperacionInfo.Receptor.DomicilioFical.noExterior
                    ComprobanteToCFD.Receptor.Domicilio.NoInterior = OperacionInfo.Receptor.DomicilioFical.noInterior
                    ComprobanteToCFD.Receptor.Domicilio.Colonia = OperacionInfo.Receptor.DomicilioFical.Colonia
                    ComprobanteToCFD.Receptor.Domicilio.Localidad = OperacionInfo.Receptor.DomicilioFical.Localidad
                    ComprobanteToCFD.Receptor.Domicilio.Referencia = OperacionInfo.Receptor.DomicilioFical.Referencia
                    ComprobanteToCFD.Receptor.Domicilio.Municipio = OperacionInfo.Receptor.DomicilioFical.Municipio
                    ComprobanteToCFD.Receptor.Domicilio.Estado = OperacionInfo.Receptor.DomicilioFical.Estado
                    ComprobanteToCFD.Receptor.Domicilio.Pais = OperacionInfo.Receptor.DomicilioFical.Pais
                    ComprobanteToCFD.Receptor.Domicilio.CodigoPostal = OperacionInfo.Receptor.DomicilioFical.CodigoPostal
                    'add traslados
                    Traslado.Tasa = OperacionInfo.TasaIva
                    Traslado.Importe = OperacionInfo.TotalIva
                    ComprobanteToCFD.Impuestos.Traslados.Add(Traslado)
                    'generate cfd
                    Try
                        Dim certificado_path As String = CertificadoInfo.ResultKeyFile
                        Dim cfdxmlresults As CFDLib.Entities.CfdEntity
                        ' The output file name is fixed, so each call writes factura.xml in the
                        ' same TempPath folder.
                        pathxml = String.Format("{0}\factura.xml", TempPath)

                        ' The library signs and builds the XML. A Nothing result is treated as a
                        ' generation failure and raises the retry message below.
                        cfdxmlresults = CFD.GeneraFacturaEx(Certificado, FolioLorvavex, ComprobanteToCFD, certificado_path, pathxml)
                        If Not cfdxmlresults Is Nothing Then
                            ' Copies the date used to build the comprobante onto the library
                            ' result.
                            cfdxmlresults.Fecha = ComprobanteToCFD.Fecha 'store comprobante date
                            ' Certificate number, seal, original string, folio and version come
                            ' from the library result. Receptor, subtotal and total come from the
                            ' entity sent to it. Email and IVA come from the operation.
                            NewComprobante = New CLS_ComprobanteInfo
                            NewComprobante.CertificateSerialNumber = cfdxmlresults.NoCertificado
                            NewComprobante.CFDXML = cfdxmlresults.CFDXML.Trim
                            NewComprobante.DigitalSeal = cfdxmlresults.Sello
                            NewComprobante.FolioApprovalNumber = cfdxmlresults.ApprovalNumber
                            NewComprobante.FolioApprovalYear = cfdxmlresults.ApprovalYear
                            NewComprobante.FolioSeries = cfdxmlresults.Serie
                            NewComprobante.FolioNumber = CStr(cfdxmlresults.Folio)
                            NewComprobante.OriginalString = cfdxmlresults.CadenaOriginal
                            NewComprobante.Version = cfdxmlresults.Version
                            NewComprobante.InvoiceDate = ComprobanteToCFD.Fecha
                            NewComprobante.ReceptorRfc = ComprobanteToCFD.Receptor.RFC
                            NewComprobante.ReceptorName = ComprobanteToCFD.Receptor.Nombre

                            NewComprobante.Email = OperacionInfo.Receptor.Email
                            NewComprobante.SubTotal = ComprobanteToCFD.SubTotal
                            NewComprobante.Iva = OperacionInfo.TotalIva
                            NewComprobante.Total = ComprobanteToCFD.Total
                            NewComprobante.IsCancelled = False
                            NewComprobante.IsSent = False
                            'agregado para integrar nomina
                            NewComprobante.OperationType = OperacionInfo.TipoComprobante.Id
                            NewComprobante.OperationId = OperacionInfo.Id
                            'store cfd into database
                            Dim ComprobanteBal As New CLS_ComprobanteBAL
                            ' Only an Id greater than 0 counts as a successful save. Any other
                            ' value raises the database error below, and then the folio is not
                            ' advanced.
                            ComprobanteId = ComprobanteBal.Save(NewComprobante, Date.MinValue)
                            'assign id
                            If ComprobanteId > 0 Then
                                'set new folio
                                SerieBAL.SetNextFolio(SerieInfo)
                                ' The serie's folio has just been advanced, so the operation is
                                ' marked generated and tied to the serie's BookId only after the
                                ' comprobante row exists.
                                OperacionInfo.IsGenerated = True
                                OperacionInfo.BookId = SerieInfo.BookId
                                ' UpdateStatusGenerado is called through the base
                                ' CLS_OperacionDAO, which replaces the Soldenia DAO held in the
                                ' field.
                                m_OperacionDAO = New CLS_OperacionDAO
                                m_OperacionDAO.UpdateStatusGenerado(OperacionInfo, "")
                            Else
                                Throw New Exception("Problema al guardar [CFD] en Base de Datos. Contacte a su administrador de sistemas.")
                            End If

                            ' This is the success exit. The final return below is reached only
                            ' when the serie or TipoComprobante checks skipped generation, and
                            ' then it returns Nothing.
                            Return NewComprobante

                        Else
                            Throw New Exception("No se pudo generar [CFD] en este momento. Intente nuevamente.")
                        End If
                    Catch ex As Exception
                        Throw ex
                    End Try
                End If

            End If


        Catch ex As Exception
            Throw ex
        End Try
        Return NewComprobante
    End Function

    ''' <summary>
    ''' Returns True when an operation with the same serie and folio is stored, and also has the
    ''' side effect of setting OperacionInfo.Id to that operation's Id, or to 0 when none is found.
    ''' Save and SaveOperacion both depend on that Id.
    ''' </summary>
    Private Function ExisteOperacionBySerieFolio(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
        Try
            m_OperacionDAO = New DataLayer.Soldenia.CLS_SoldeniaOperacionDAO
            Dim OperacionResultInfo As CLS_OperacionInfo
            ' DirectCast exposes GetOperacionBySerieFolio, which is called on the Soldenia DAO
            ' type. The assignment just above guarantees the field holds that type at this point.
            OperacionResultInfo = DirectCast(m_OperacionDAO, CLS_SoldeniaOperacionDAO).GetOperacionBySerieFolio(SerieInfo, OperacionInfo)
            If Not OperacionResultInfo Is Nothing Then
                OperacionInfo.Id = OperacionResultInfo.Id
                Return True
            Else
                OperacionInfo.Id = 0
                Return False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function


End Class

End Namespace
