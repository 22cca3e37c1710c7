' Handles withholding (retenciones) documents in the book named by m_BookName. It builds a view of
' the book's template fields with some fields hidden, and cancels a stamped retention through
' whichever provider the general configuration selects before saving its cancelled status. It also
' creates or reuses two saved filters that split issued records from pending ones, and fills
' issuer data from company information. The filter methods look up an existing filter by template
' id and description before creating one, so repeated calls return the same filter id.
' Cancellation depends on the general configuration, the active certificate and the provider
' credentials all loading first.
Imports System.ServiceModel

Imports LORVAVEX.MINETRA.CoreFoundation.Security.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.log4NB
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObject
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Imports CFDLib
Imports CFDLib.Bussines

Imports CFDLib.Entities.Retenciones
Imports CFDLib.Entities
Imports CFDLib.Entities.Retenciones.Complemento
Imports CFDLib.Utils

Namespace BusinessLayer
    Partial Public Class CLS_RetencionesBAL

        ''' <summary>
        ''' Exact name for which GetOrCreateView applies its field-visibility layout; any other name
        ''' gets the template fields with their visibility unchanged.
        ''' </summary>
        Public Const m_ViewName As String = "RetencionGeneradaView"

        ''' <summary>
        ''' Builds a view from the fields of the book's template and saves it, returning whatever
        ''' Save returns. It reuses the id of a template already registered under ViewName, so
        ''' calling it again carries that id into the saved view.
        ''' </summary>
        Public Function GetOrCreateView(ByVal ViewName As String) As Integer
            Try

                Dim _View As New CLS_View()
                Dim _BookInfo As CLS_BookInfo = New CLS_Book().GetBook(m_BookName)
                Dim _Token As CLS_Template = New CLS_Template(_BookInfo.TemplateId)
                ' A template looked up by the view name; an Id above zero means a view with this
                ' name already exists.
                Dim _TokenExist As CLS_Template = New CLS_Template(ViewName)

                _View.Description = ViewName
                _View.Fields = _Token.Fields
                _View.BookId = _BookInfo.Id
                _View.ParentTemplate = _BookInfo.TemplateId

                ' When such a template is found, its id goes onto the new view instead of leaving
                ' it unset.
                If _TokenExist IsNot Nothing And _TokenExist.Id > 0 Then
                    _View.Id = _TokenExist.Id
                End If

                ' Every field is looked up in section "E" of the view's field collection, and
                ' setting Hide below changes those field objects before Save.
                Dim _FieldSerie As CLS_Template_Fields = _View.Fields.GetField("serie", "E")
                Dim _FieldFolio As CLS_Template_Fields = _View.Fields.GetField("Folio", "E")
                Dim _FieldNacionalidadRec As CLS_Template_Fields = _View.Fields.GetField("NacionalidadRec", "E")
                Dim _FieldCurpReceptor As CLS_Template_Fields = _View.Fields.GetField("CurpReceptor", "E")
                Dim _FieldRFCReceptor As CLS_Template_Fields = _View.Fields.GetField("RFCReceptor", "E")
                Dim _FieldRaznSocialRecep As CLS_Template_Fields = _View.Fields.GetField("RaznSocialRecep", "E")
                Dim _FieldRegistrodeident As CLS_Template_Fields = _View.Fields.GetField("Registrodeident", "E")
                Dim _FieldCURPE1 As CLS_Template_Fields = _View.Fields.GetField("CURPE", "E")
                Dim _FieldFechaExp As CLS_Template_Fields = _View.Fields.GetField("FechaExp", "E")
                Dim _FieldIsGenerated As CLS_Template_Fields = _View.Fields.GetField("isGenerated", "E")

                ' Under m_ViewName, Serie, Folio, RaznSocialRecep and FechaExp stay visible, while
                ' the CURP, nationality, receiver RFC, identity registration and isGenerated
                ' fields are hidden.
                Select Case ViewName
                    Case m_ViewName
                        _FieldCURPE1.Hide = True
                        _FieldFolio.Hide = False
                        _FieldSerie.Hide = False
                        _FieldNacionalidadRec.Hide = True
                        _FieldCurpReceptor.Hide = True
                        _FieldRFCReceptor.Hide = True
                        _FieldRaznSocialRecep.Hide = False
                        _FieldRegistrodeident.Hide = True
                        _FieldFechaExp.Hide = False
                        _FieldIsGenerated.Hide = True
                End Select

                Return _View.Save()
            Catch ex As Exception
                ' Adds the method name to the message and keeps the original exception as the
                ' inner exception.
                Throw New Exception(String.Format("CLS_RetencionesBAL.GetOrCreateView: {0}", ex.Message), ex)
            End Try
        End Function

        ''' <summary>
        ''' Cancels the retention with the configured provider and returns that provider's response
        ''' text unchanged. The local record is marked cancelled only after the provider call
        ''' returns without throwing.
        ''' </summary>
        Public Function CancelarRetencion(RetencionInfo As RetencionesEntity) As String

            Dim _GeneralConfigInfo As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

            ' Cancellation is refused when the configuration cannot be loaded or is not in
            ' production mode.
            If _GeneralConfigInfo Is Nothing Then
                Throw New Exception("No fue posible cargar la configuración general.")
            End If

            If _GeneralConfigInfo IsNot Nothing AndAlso _GeneralConfigInfo.CFDIEnProduccion = False Then
                Throw New Exception("No es posible cancelar en modo de pruebas.")
            End If

            Dim _CompaniaInfo As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()
            Dim _CertificadoBAL As New CLS_CertificadoBAL
            ' The certificate is the one active on the retention's issue date (FechaExp), not the
            ' one active today.
            Dim _CertificadoInfo As CLS_CertificadoInfo = _CertificadoBAL.GetCertificadoActivo(RetencionInfo.Retenciones.FechaExp)
            Dim _CFDIBussines As New Bussines.RetencionHandler

            Dim _Response As String = ""
            ' Each provider branch loads its own credentials. In every branch CFDIEnProduccion is
            ' True at this point, because test mode was rejected above.
            Select Case _GeneralConfigInfo.PSECFDI
                Case CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                    Dim _PacCredentials = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital)
                    _Response = _CFDIBussines.ComercioDigitalCancelaCFDIRetencion(RetencionInfo.Emisor.RFCEmisor,
                                            _PacCredentials.Username, _PacCredentials.Password, RetencionInfo.Retenciones.UUID,
                                            _CertificadoInfo.Password, _CertificadoInfo.KeyFileBytes,
                                            _CertificadoInfo.CetificateFileBytes, _GeneralConfigInfo.CFDIEnProduccion)
                Case CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                    Dim _PacCredentials = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible)
                    _Response = _CFDIBussines.SolucionFactibleCancelarCFDIRetencion(_PacCredentials.Username, _PacCredentials.Password,
                                            _CertificadoInfo.Password, RetencionInfo.Emisor.RFCEmisor,
                                            RetencionInfo.Retenciones.UUID, _CertificadoInfo.KeyFileBytes,
                                            _CertificadoInfo.CetificateFileBytes, _GeneralConfigInfo.CFDIEnProduccion)
                Case CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                    ' The InvoiceOne call takes an array of UUIDs, so the single UUID goes into a
                    ' one-element array. This branch signs with the PFX file and its password
                    ' instead of separate key and certificate bytes.
                    Dim UUID_PARA_CANCELAR As String() = {RetencionInfo.Retenciones.UUID}
                    Dim _PacCredentials = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne)
                    _Response = _CFDIBussines.InvoiceOneCancelaCFDIRetencion(_PacCredentials.Username, _PacCredentials.Password,
                                                                         RetencionInfo.Emisor.RFCEmisor, UUID_PARA_CANCELAR,
                                                                         _CertificadoInfo.PfxFile, _CertificadoInfo.PfxPassword)
                Case Else
                    ' An unsupported provider throws before any status change, so the record stays
                    ' uncancelled.
                    Throw New Exception("PAC no soportado por el momento")
            End Select

            ' The response text is not examined here, so any return from the provider call sets
            ' these flags. CancelledOn takes local server time.
            RetencionInfo.Retenciones.CancelledOn = Now()
            RetencionInfo.Retenciones.IsCancelled = True
            RetencionInfo.Retenciones.IsCancelledSAT = True
            ' Saves the cancellation date and both cancelled flags through the data layer.
            m_RetencionesDAL.UpdateEstatusCancelado(RetencionInfo.Retenciones)
            Return _Response

        End Function

        Public Function RetryCancelarRetencion(ByVal RetencionInfp As RetencionesEntity) As Integer

        End Function

        ''' <summary>
        ''' Returns the id of the "Retenciones Emitidas" filter on the book's template, creating it
        ''' on first use. If several filters match the template id and description, the first one's
        ''' id is used. It throws when the book's template cannot be found.
        ''' </summary>
        Public Function GetOrCreateretencionesFilter() As Integer
            Dim filterId As Integer = 0
            Dim _Book As New CoreFoundation.eBook.BusinessLayer.CLS_Template(m_BookName)
            If _Book IsNot Nothing AndAlso _Book.Id > 0 Then
                Dim filterDescription As String = "Retenciones Emitidas"
                Dim _Filtro As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters With {.TemplateId = _Book.Id, .FilterDescription = filterDescription}
                Dim _ListaFiltros As List(Of CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters) = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(_Filtro)
                If _ListaFiltros IsNot Nothing AndAlso _ListaFiltros.Count > 0 Then
                    filterId = _ListaFiltros(0).FilterId
                Else

                    If _Filtro.FilterCollection Is Nothing Then
                        _Filtro.FilterCollection = New List(Of CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail)
                    End If

                    ' Two mandatory, prompted date parameters on FechaExp supply @INITIALDATE and
                    ' @FINALDATE for the selection below.
                    _Filtro.FilterCollection.Add(New CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail With {
                                                .Ask = True, .FieldBookType = "FECHA", .FieldDescription = "Fecha Inicial",
                                                .FieldName = "FechaExp", .Obligatorio = True, .Operator = ">=",
                                                .SectionType = "E", .VariableName = "@INITIALDATE"
                                              })
                    _Filtro.FilterCollection.Add(New CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail With {
                                                .Ask = True, .FieldBookType = "FECHA", .FieldDescription = "Fecha Final",
                                                .FieldName = "FechaExp", .Obligatorio = True, .Operator = "<=",
                                                .SectionType = "E", .VariableName = "@FINALDATE"
                                              })

                    ' Selects generated records (isGenerated null counts as 0, so it must be
                    ' exactly 1) with num_doc above zero. DATEADD(DD, DATEDIFF(DD, 0, x), 0) cuts
                    ' each date to midnight on both sides of the comparison. For example, a
                    ' FechaExp at 18:30 on the final day becomes midnight of that day and still
                    ' falls within the range.
                    _Filtro.FilterSelection = String.Format("isnull({0},0) = 1 and {1} > 0 and " +
                                                            "DATEADD(DD, DATEDIFF(DD, 0, {2}), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, @INITIALDATE), 0) AND DATEADD(DD, DATEDIFF(DD, 0, @FINALDATE), 0)",
                                                            "isGenerated", "num_doc", "FechaExp")
                    _Filtro.ModifiedQuery = True

                    ' The new filter's id comes from Save; until then filterId is still 0.
                    filterId = _Filtro.Save()
                End If
            Else
                Throw New Exception(String.Format("No fue posible encontra la plantilla del book {0}", m_BookName))
            End If

            Return filterId
        End Function

        ''' <summary>
        ''' Same get-or-create pattern as GetOrCreateretencionesFilter, for the "Retenciones
        ''' Generadas" filter. Its selection is the opposite on isGenerated: null or 0, with num_doc
        ''' still above zero.
        ''' </summary>
        Public Function GetOrCreatePreRetencionesFilter() As Integer
            Dim filterId As Integer = 0
            Dim _Book As New CoreFoundation.eBook.BusinessLayer.CLS_Template(m_BookName)
            If _Book IsNot Nothing AndAlso _Book.Id > 0 Then
                Dim filterDescription As String = "Retenciones Generadas"
                Dim _Filtro As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters With {.TemplateId = _Book.Id, .FilterDescription = filterDescription}
                Dim _ListaFiltros As List(Of CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters) = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(_Filtro)
                If _ListaFiltros IsNot Nothing AndAlso _ListaFiltros.Count > 0 Then
                    filterId = _ListaFiltros(0).FilterId
                Else
                    ' This filter takes no prompted parameters, so an empty detail collection is
                    ' saved with it.
                    If _Filtro.FilterCollection Is Nothing Then
                        _Filtro.FilterCollection = New List(Of CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail)
                    End If

                    ' There is no date range here, so every pending record with a document number
                    ' matches.
                    _Filtro.FilterSelection = String.Format("isnull({0},0) = 0 and {1} > 0 ", "isGenerated", "num_doc")
                    _Filtro.ModifiedQuery = True

                    filterId = _Filtro.Save()
                End If
            Else
                Throw New Exception(String.Format("No fue posible encontra la plantilla del book {0}", m_BookName))
            End If

            Return filterId
        End Function

        ''' <summary>
        ''' Returns a new entity that takes Complementos, Periodo, Receptor and Totales from Op_Info
        ''' as they are. It overwrites issuer identity and place of issue with company data: the
        ''' fiscal postal code, legal name and RFC come from m_CompaniaInfo, and the tax regime
        ''' comes from gGeneralConfig.
        ''' </summary>
        Public Function ComplementRetencion(ByVal Op_Info As RetencionesEntity, ByVal m_CompaniaInfo As CLS_CompaniaInfo) As RetencionesEntity

            Dim _Retenciones As New RetencionesEntity

            _Retenciones.Complementos = Op_Info.Complementos
            _Retenciones.Periodo = Op_Info.Periodo
            _Retenciones.Retenciones = Op_Info.Retenciones
            ' The place of issue is the company's fiscal address postal code, so
            ' m_CompaniaInfo.DomicilioFical must be set.
            _Retenciones.Retenciones.LugarExpRetenc = m_CompaniaInfo.DomicilioFical.CodigoPostal
            _Retenciones.Emisor = Op_Info.Emisor
            _Retenciones.Emisor.NomDenRazSocE = m_CompaniaInfo.RazonSocial
            _Retenciones.Emisor.RFCEmisor = m_CompaniaInfo.Rfc
            ' The regime comes from the global configuration, not from the company info passed in.
            _Retenciones.Emisor.RegimenFiscalE = gGeneralConfig.RegimenFiscal

            _Retenciones.Receptor = Op_Info.Receptor
            _Retenciones.Totales = Op_Info.Totales

            Return _Retenciones

        End Function

    End Class
End Namespace
