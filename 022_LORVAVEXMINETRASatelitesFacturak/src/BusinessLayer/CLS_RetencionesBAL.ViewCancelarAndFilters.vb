' Builds and saves an eBook view over the book's template, cancels an issued withholding-tax
' (retención) document through the configured certification provider, creates or reuses two saved
' eBook filters, and fills a retención entity with issuer data. The view and filter methods locate
' the book through the class field m_BookName, and the view method compares the requested name
' against m_ViewName. The cancellation needs, in order, a loaded general configuration in
' production mode, the certificate active on the document's issue date and provider credentials.
' Only after the provider call returns does it record the cancelled status through
' m_RetencionesDAL.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports CFDLib
Imports CFDLib.PacService
Imports LORVAVEX.Cryptography.v4
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports CFDlibSerializer
Imports CFDLib.Entities

Namespace BusinessLayer
    Partial Public Class CLS_RetencionesBAL


#Region "ebook funciones"



        ''' <summary>
        ''' Returns the value of Save for a view named ViewName that copies the field list of the
        ''' book's template; any failure along the way is rethrown with the method name prefixed.
        ''' </summary>
        Public Function GetOrCreateView(ViewName As String) As Integer

            Try

                Dim mView As New CLS_View
                Dim m_BookBal As New CLS_Book

                Dim m_BookInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                ' The book is looked up by the class field m_BookName, and its TemplateId is the
                ' template the view inherits its fields from.
                m_BookInfo = m_BookBal.GetBook(m_BookName)

                Dim oTemplate As New CLS_Template(m_BookInfo.TemplateId)
                ' A template looked up by the view's own name is used to check whether that view
                ' already exists.
                Dim oView As New CLS_Template(ViewName)


                CType(mView, CLS_Template).Description = ViewName
                CType(mView, CLS_Template).Fields = oTemplate.Fields
                CType(mView, CLS_Template).BookId = m_BookInfo.Id
                CType(mView, CLS_Template).ParentTemplate = m_BookInfo.TemplateId
                ' oView is created with New, so it is never Nothing; an Id above zero means a
                ' template already exists under ViewName, and copying that Id makes the save
                ' target it.
                If oView IsNot Nothing And oView.Id > 0 Then
                    CType(mView, CLS_Template).Id = oView.Id
                End If


                ' The variable names do not match the fields they hold (fldEstacion is "serie",
                ' fldFecha is "NacionalidadRec" and so on); go by the quoted field names. All
                ' lookups use section "E", and a lookup that returns Nothing makes the Hide
                ' assignment below throw, which the Catch wraps.
                Dim fldEstacion As CLS_Template_Fields = CType(mView, CLS_Template).Fields.GetField("serie", "E"c)
                Dim fldCaja As CLS_Template_Fields = CType(mView, CLS_Template).Fields.GetField("Folio", "E"c)
                Dim fldFecha As CLS_Template_Fields = CType(mView, CLS_Template).Fields.GetField("NacionalidadRec", "E"c)
                Dim fldCajero As CLS_Template_Fields = CType(mView, CLS_Template).Fields.GetField("CurpReceptor", "E"c)
                Dim fldReportZ As CLS_Template_Fields = CType(mView, CLS_Template).Fields.GetField("RFCReceptor", "E"c)
                Dim fldFechaFinal As CLS_Template_Fields = CType(mView, CLS_Template).Fields.GetField("RaznSocialRecep", "E"c)
                Dim fldNoTickets As CLS_Template_Fields = CType(mView, CLS_Template).Fields.GetField("Registrodeident", "E"c)
                Dim fldImporte As CLS_Template_Fields = CType(mView, CLS_Template).Fields.GetField("CURPE", "E"c)
                Dim fldImporteImpue As CLS_Template_Fields = CType(mView, CLS_Template).Fields.GetField("FechaExp", "E"c)
                Dim fldIsGenerated As CLS_Template_Fields = CType(mView, CLS_Template).Fields.GetField("isGenerated", "E"c)


                ' Visibility is set only when ViewName equals m_ViewName; any other name is saved
                ' with whatever Hide values the copied template fields already carry.
                Select Case ViewName
                    Case m_ViewName

                        fldImporte.Hide = True
                        fldCaja.Hide = False
                        fldEstacion.Hide = False
                        fldFecha.Hide = True
                        fldCajero.Hide = True
                        fldReportZ.Hide = True
                        fldFechaFinal.Hide = False
                        fldNoTickets.Hide = True
                        fldImporteImpue.Hide = False
                        fldIsGenerated.Hide = True

                End Select


                Return CType(mView, CLS_Template).Save()

            Catch ex As Exception
                ' The original exception is kept as InnerException, so the stack trace of the real
                ' failure is preserved.
                Dim newEx As New Exception(String.Format("CLS_RetencionesBAL.GetOrCreateView: {0}", ex.Message), ex)
                Throw newEx
            End Try

        End Function


#End Region


#Region "retenciones"


#Region "Cancelar"
        ''' <summary>
        ''' Returns the provider's raw response string. A missing configuration, test mode, an
        ''' unsupported provider or any exception from the provider call leaves the stored status
        ''' unchanged.
        ''' </summary>
        Public Function CancelarRetencion(RetencionInfo As CFDLib.Entities.Retenciones.RetencionesEntity) As String

            Dim Respuesta = ""

            'Obtiene la configuracion general.
            Dim setBLL As New CLS_GeneralConfigBAL
            Dim s_config_gen As CLS_GeneralConfigInfo
            s_config_gen = setBLL.LoadGeneralConfiguracion()

            ' Test mode is refused before any certificate or provider work is done, and so is a
            ' configuration that cannot be loaded.
            If s_config_gen Is Nothing Then
                Throw New Exception("No fue posible cargar la configuración general.")
            End If
            If s_config_gen IsNot Nothing Then
                If s_config_gen.CFDIEnProduccion = False Then
                    Throw New Exception("No es posible cancelar en modo de pruebas.")
                End If
            End If
            'Se recupera los datos de la compañia
            Dim m_CompaniaBAL As New CLS_CompaniaBAL
            Dim m_CompaniaInfo As CLS_CompaniaInfo
            m_CompaniaInfo = m_CompaniaBAL.GetCompaniaInfo


            'Se recupera la informacion del certificado
            Dim CertificadoBAL As New CLS_CertificadoBAL
            Dim m_Cert_Info As CLS_CertificadoInfo
            ' The certificate is chosen by the document's issue date (FechaExp), not by today's
            ' date, so a document issued under an older certificate is cancelled with that
            ' certificate.
            m_Cert_Info = CertificadoBAL.GetCertificadoActivo(RetencionInfo.Retenciones.FechaExp)


            'Se envia llamar al PAC para cancelar la retencion.
            Dim g_Comprobante As New CFDLib.Bussines.RetencionHandler
            Dim strResp As String = ""

            ' Each provider takes its own credentials and a different argument order.
            ' ComercioDigital and SolucionFactible receive the key and certificate bytes plus the
            ' certificate password and the production flag. INVOICEONE receives a PFX file and its
            ' password, and the UUID wrapped in a one-element array.
            Select Case s_config_gen.PSECFDI
                Case CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                    Dim ComercioCredencials As PacService.CLS_Credentials_Info
                    ComercioCredencials = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital)
                    strResp = g_Comprobante.ComercioDigitalCancelaCFDIRetencion(RetencionInfo.Emisor.RFCEmisor, ComercioCredencials.Username, ComercioCredencials.Password, RetencionInfo.Retenciones.UUID,
                                                                                m_Cert_Info.Password, m_Cert_Info.KeyFileBytes, m_Cert_Info.CetificateFileBytes, s_config_gen.CFDIEnProduccion)

                Case CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                    Dim FacturacccredencialsSolution As PacService.CLS_Credentials_Info
                    FacturacccredencialsSolution = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible)
                    strResp = g_Comprobante.SolucionFactibleCancelarCFDIRetencion(FacturacccredencialsSolution.Username, FacturacccredencialsSolution.Password, m_Cert_Info.Password,
                                                                RetencionInfo.Emisor.RFCEmisor, RetencionInfo.Retenciones.UUID, m_Cert_Info.KeyFileBytes, m_Cert_Info.CetificateFileBytes, s_config_gen.CFDIEnProduccion)

                Case CLS_GeneralConfigInfo.ePSECFDI.INVOICEONE

                    ' This provider's call takes an array of UUIDs, so the single UUID is wrapped
                    ' into an array of length one.
                    Dim uid As String() = {RetencionInfo.Retenciones.UUID}
                    Dim InvoiceOneCrendencials As PacService.CLS_Credentials_Info
                    InvoiceOneCrendencials = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.INVOICEONE)
                    strResp = g_Comprobante.InvoiceOneCancelaCFDIRetencion(InvoiceOneCrendencials.Username, InvoiceOneCrendencials.Password, RetencionInfo.Emisor.RFCEmisor,
                                                               uid, m_Cert_Info.PfxFile, m_Cert_Info.PfxPassword)
                ' Any other configured provider stops here with an exception, before the status
                ' update, so nothing is marked cancelled.
                Case Else
                    Throw New Exception("PAC no soportado por el momento")
            End Select

            'actualiza estatus del cancelado
            With RetencionInfo
                .Retenciones.CancelledOn = Now
                .Retenciones.IsCancelled = True
                .Retenciones.IsCancelledSAT = True
                m_RetencionesDAL.UpdateEstatusCancelado(.Retenciones)
            End With
            Return strResp
        End Function

        Public Function RetryCancelarRetencion(RetencionInfp As CFDLib.Entities.Retenciones.RetencionesEntity) As Integer
            Dim result As Integer
            Return result
        End Function

#End Region


#End Region

#Region "eBook Filters"

        ''' <summary>
        ''' Returns the FilterId of the "Retenciones Emitidas" filter on the book's template,
        ''' creating it on first use. An existing filter is found by template Id plus description,
        ''' and the first match wins.
        ''' </summary>
        Public Function GetOrCreateretencionesFilter() As Integer
            Dim m_OpFiltersId As Integer = 0
            Dim m_BookTemplate As New CLS_Template(m_BookName)
            If m_BookTemplate IsNot Nothing AndAlso m_BookTemplate.Id > 0 Then
                Dim filterName = "Retenciones Emitidas"
                Dim m_TemplateFilter As New InternalBooks.CLS_TemplateFilters
                m_TemplateFilter.TemplateId = m_BookTemplate.Id
                m_TemplateFilter.FilterDescription = filterName

                Dim lstFilter = InternalBooks.CLS_TemplateFilters.FindBy(m_TemplateFilter)
                ' A Nothing result and an empty result are handled the same way, so the filter is
                ' built and saved once and reused on later calls.
                If lstFilter Is Nothing OrElse lstFilter.Count <= 0 Then
                    If m_TemplateFilter.FilterCollection Is Nothing Then
                        m_TemplateFilter.FilterCollection = New List(Of CLS_TemplateFilters_Detail)
                    End If
                    ' Two mandatory prompted date parameters on FechaExp feed @INITIALDATE and
                    ' @FINALDATE in the selection text below. The Operator values ">=" and "<="
                    ' describe the bounds, and the query itself uses BETWEEN.
                    m_TemplateFilter.FilterCollection.Add(New CLS_TemplateFilters_Detail With {
                                                              .Ask = True,
                                                              .FieldBookType = "FECHA",
                                                              .FieldDescription = "Fecha Inicial",
                                                              .FieldName = "FechaExp",
                                                              .Obligatorio = True,
                                                              .Operator = ">=",
                                                              .SectionType = "E",
                                                              .VariableName = "@INITIALDATE"
                                                              })
                    m_TemplateFilter.FilterCollection.Add(New CLS_TemplateFilters_Detail With {
                                                              .Ask = True,
                                                              .FieldBookType = "FECHA",
                                                              .FieldDescription = "Fecha Final",
                                                              .FieldName = "FechaExp",
                                                              .Obligatorio = True,
                                                              .Operator = "<=",
                                                              .SectionType = "E",
                                                              .VariableName = "@FINALDATE"
                                                              })


                    ' Selects generated documents (a null isGenerated counts as 0) that have
                    ' num_doc above zero. DATEADD(DD, DATEDIFF(DD, 0, x), 0) cuts each date to
                    ' midnight, so a document issued at 15:30 on a given day is included when both
                    ' bounds are that same day.
                    m_TemplateFilter.FilterSelection = String.Format("isnull({0},0) = 1 and {1} > 0 and DATEADD(DD, DATEDIFF(DD, 0, {2}), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, @INITIALDATE), 0) AND DATEADD(DD, DATEDIFF(DD, 0, @FINALDATE), 0)", "isGenerated", "num_doc", "FechaExp")
                    m_TemplateFilter.ModifiedQuery = True
                    ' The Id returned by Save becomes the method's result, so callers get the new
                    ' filter's Id on the first call and the stored one afterwards.
                    m_OpFiltersId = m_TemplateFilter.Save
                Else
                    m_OpFiltersId = lstFilter(0).FilterId
                End If
            Else
                ' A book whose template cannot be found (Id not above zero) raises an exception
                ' instead of returning 0.
                Throw New Exception(String.Format("No fue posible encontra la plantilla del book {0}", m_BookName))
            End If
            Return m_OpFiltersId
        End Function

        ''' <summary>
        ''' Returns the FilterId of the "Retenciones Generadas" filter, creating it once. It follows
        ''' the same find-or-save pattern as GetOrCreateretencionesFilter but has no date
        ''' parameters.
        ''' </summary>
        Public Function GetOrCreatePreRetencionesFilter() As Integer
            Dim m_OpFiltersId As Integer = 0
            Dim m_BookTemplate As New CLS_Template(m_BookName)
            If m_BookTemplate IsNot Nothing AndAlso m_BookTemplate.Id > 0 Then
                Dim filterName = "Retenciones Generadas"
                Dim m_TemplateFilter As New InternalBooks.CLS_TemplateFilters
                m_TemplateFilter.TemplateId = m_BookTemplate.Id
                m_TemplateFilter.FilterDescription = filterName

                Dim lstFilter = InternalBooks.CLS_TemplateFilters.FindBy(m_TemplateFilter)
                If lstFilter Is Nothing OrElse lstFilter.Count <= 0 Then
                    ' An empty detail list is assigned so the filter is saved with no prompted
                    ' parameters instead of a Nothing collection.
                    If m_TemplateFilter.FilterCollection Is Nothing Then
                        m_TemplateFilter.FilterCollection = New List(Of CLS_TemplateFilters_Detail)
                    End If

                    ' Selects the opposite set from the issued filter: rows whose isGenerated is 0
                    ' or null but which already have num_doc above zero, for any date.
                    m_TemplateFilter.FilterSelection = String.Format("isnull({0},0) = 0 and {1} > 0 ", "isGenerated", "num_doc")
                    m_TemplateFilter.ModifiedQuery = True
                    m_OpFiltersId = m_TemplateFilter.Save
                Else
                    m_OpFiltersId = lstFilter(0).FilterId
                End If
            Else
                Throw New Exception(String.Format("No fue posible encontra la plantilla del book {0}", m_BookName))
            End If
            Return m_OpFiltersId
        End Function


#End Region

#Region "Retenciones"


        ''' <summary>
        ''' Builds the entity to be issued from an operation's data. Complementos, Periodo, Receptor
        ''' and Totales are taken from Op_Info unchanged, and the header and issuer get
        ''' company-specific values.
        ''' </summary>
        Public Function ComplementRetencion(Op_Info As CFDLib.Entities.Retenciones.RetencionesEntity,
                                       m_CompaniaInfo As CLS_CompaniaInfo) As CFDLib.Entities.Retenciones.RetencionesEntity

            Dim ret As New CFDLib.Entities.Retenciones.RetencionesEntity
            ret.Complementos = Op_Info.Complementos
            ret.Periodo = Op_Info.Periodo

            'Encabezado
            ret.Retenciones = Op_Info.Retenciones

            'Asigna lugar de expedicion
            ret.Retenciones.LugarExpRetenc = m_CompaniaInfo.DomicilioFical.CodigoPostal

            'Emisor 
            ret.Emisor = Op_Info.Emisor
            ' The issuer's name and RFC come from the company record, and the tax regime comes
            ' from the global configuration in MOD_General rather than from the company.
            ret.Emisor.NomDenRazSocE = m_CompaniaInfo.RazonSocial
            ret.Emisor.RFCEmisor = m_CompaniaInfo.Rfc
            ret.Emisor.RegimenFiscalE = MOD_General.gGeneralConfig.RegimenFiscal

            'Receptor
            ret.Receptor = Op_Info.Receptor

            'Totales y conceptos
            ret.Totales = Op_Info.Totales

            Return ret
        End Function


#End Region


    End Class
End Namespace
