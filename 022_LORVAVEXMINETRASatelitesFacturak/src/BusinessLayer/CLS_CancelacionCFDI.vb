' Runs the SAT cancellation workflow for CFDI invoices through a PAC, on two sides: requests the
' company sent to its clients, and requests it received from suppliers. For the first side,
' EsCancelable and RequiereAceptacion decide whether a cancellation can go ahead and whether the
' receiver must accept it. The status, supplier-consult, accept and reject paths open a
' CLS_CHKConnections transaction and publish it in SqlHelper.CHKConnections. For CFDI 3.3 and 4.0
' they check and record folio consumption, call the PAC, and save a CLS_FacturasCancelacion_Info
' with a new history detail numbered from a SeriesDefault series. Confirmed cancellations then
' spread to the operation, comprobante and received-invoice books, the Zalrevik project database,
' accounting and acuse mailing. LastConsultedUUIDs passes the latest consult's UUIDs to the
' summary mail, and VerifyMailTemplate and VerifySeries* create the templates and series the other
' methods need.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eCore.EntityObjects.Internals.Integrations
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports MinetraLogic.PAC
Imports CFDLib
Imports CFDLib.Bussines
Imports CFDLib.PacService
Imports CFDLib.Serializer
Imports CFDLib.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports CFDLib.Entities.Complementos
Imports System.Math
Imports LORVAVEX.PROCNASA.Exceptions
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.PROCNASA.Clases
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.eCompras.Entity

Namespace BusinessLayer
    ''' <summary>
    ''' Instances share global state. The constructor and the consult, accept and reject methods
    ''' overwrite the global gGeneralConfig, and every method that opens connections assigns the
    ''' shared SqlHelper.CHKConnections, so two instances working at once see each other's settings
    ''' and connections.
    ''' </summary>
    Public Class CLS_CancelacionCFDI

#Region "Atributos"
        Private m_OperacionBAL As CLS_OperacionBAL
        Private m_OperacionDAO As CLS_OperacionDAO
        Private m_ComprobanteDAO As CLS_ComprobanteDAO
        Private m_ComprobanteBAL As CLS_ComprobanteBAL
        ''' <summary>
        ''' Two separate instances of CLS_FacturasCancelacion_BAL are held.
        ''' ObtenerEstatusDeCancelacion and the client consult read and save through this one. The
        ''' supplier consult and AutoCompletarInformacionComprobantes save through
        ''' m_FacturasCancelacionBAL. AceptarCancelacion and RechazarCancelacion read through this
        ''' one and save through the other.
        ''' </summary>
        Private m_CancelacionBAL As CLS_FacturasCancelacion_BAL
        ''' <summary>
        ''' Reloaded with the certificate that is active at the current time at the start of the
        ''' client consult, AceptarCancelacion and RechazarCancelacion. Its PFX file and password go
        ''' with the accept and reject requests sent to the PAC; a missing active certificate stops
        ''' those methods before any connection is opened.
        ''' </summary>
        Private m_CertificadoInfo As CLS_CertificadoInfo
        Private m_SerieBAL As CLS_SerieBAL
        Private m_CertificateBAL As CLS_CertificadoBAL
        Private m_GeneralConfigBAL As CLS_GeneralConfigBAL
        Private m_CompaniaBAL As CLS_CompaniaBAL
        Private m_FacturasCancelacionBAL As CLS_FacturasCancelacion_BAL
#End Region


#Region "Constructores"
        ''' <summary>
        ''' Besides building the helper objects, the constructor fills ConnectionString from the
        ''' system connection string when it is blank. It also loads the general configuration into
        ''' the global gGeneralConfig, so merely creating an instance replaces whatever value that
        ''' global held before.
        ''' </summary>
        Public Sub New()
            m_SerieBAL = New CLS_SerieBAL()
            If String.IsNullOrWhiteSpace(ConnectionString) Then
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
            If m_GeneralConfigBAL Is Nothing Then
                m_GeneralConfigBAL = New CLS_GeneralConfigBAL()
            End If
            gGeneralConfig = m_GeneralConfigBAL.LoadGeneralConfiguracion()
            If m_CompaniaBAL Is Nothing Then m_CompaniaBAL = New CLS_CompaniaBAL()
            If m_FacturasCancelacionBAL Is Nothing Then m_FacturasCancelacionBAL = New CLS_FacturasCancelacion_BAL()
            If m_CertificateBAL Is Nothing Then m_CertificateBAL = New CLS_CertificadoBAL()
            If m_ComprobanteBAL Is Nothing Then m_ComprobanteBAL = New CLS_ComprobanteBAL()
            If m_ComprobanteDAO Is Nothing Then m_ComprobanteDAO = New CLS_ComprobanteDAO()
            If m_CancelacionBAL Is Nothing Then m_CancelacionBAL = New CLS_FacturasCancelacion_BAL()
            If m_OperacionDAO Is Nothing Then m_OperacionDAO = New CLS_OperacionDAO()
            If m_OperacionBAL Is Nothing Then m_OperacionBAL = New CLS_OperacionBAL()
        End Sub
#End Region

#Region "Enumeraciones Cancelaciones en SAT"
        Public Enum ComercioDigitalEstatusCancelacion
            Cancelado = 0
            EnProceso = 901
            Rechazado = 902
            NoCancelable = 903
        End Enum

#End Region

#Region "Structuras EmailTemplate"
        ''' <summary>
        ''' Keys under which CLS_EmailTemplate stores the notification templates. VerifyMailTemplate
        ''' seeds one template per key when it is absent, and the Notificar methods fetch them by
        ''' these keys. The three designed-template constants hold values that differ from their
        ''' member names, so look them up in the store by value.
        ''' </summary>
        Public Structure EmailTemplateNames
            Public Const SolicitudCancelacionFacturas As String = "SolicitudCancelacionFacturas"
            Public Const ConsultaCancelacionFacturas As String = "ConsultaCancelacionFacturas"
            Public Const AceptarCancelacionDeProveedor As String = "AceptarCancelacionDeProveedor"
            Public Const RechazarCancelacionDeProveedor As String = "RechazarCancelacionDeProveedor"
            Public Const PlantillaDeCorreoConDiseñoConsulta As String = "PlantillaDeConsultaDeCancelaciones"
            Public Const PlantillaDeCorreoConDiseñoAceptacion As String = "PlantillaDeAceptacionDeCancelaciones"
            Public Const PlantillaDeCorreoConDiseñoRechazo As String = "PlantillaDeRechazoDeCancelaciones"
        End Structure
#End Region

#Region "Structuras Series Default"
        ''' <summary>
        ''' Folio series that number the cancellation history details: CANC and CONS for issued
        ''' invoices, CANCREC and CONSREC for received ones. ObtenerEstatusDeCancelacion,
        ''' AceptarCancelacion, RechazarCancelacion and the supplier consult throw when their series
        ''' is not found. VerifySeriesCancelacionEmitidas and VerifySeriesCancelacionRecibidas
        ''' create them.
        ''' </summary>
        Public Structure SeriesDefault

            Public Const Cancelacion As String = "CANC"
            Public Const ConsultasCancelacion As String = "CONS"
            Public Const RecibidasCancelacion As String = "CANCREC"
            Public Const RecibidasConsultasCancelacion As String = "CONSREC"
        End Structure
#End Region

#Region "Structuras Estatus Cancelacion"
        ''' <summary>
        ''' Status texts in normalized form (trimmed, uppercased, spaces turned into underscores).
        ''' GetEnumEstatusCancelacion, ActualizarEstatusCfdi, AceptarCancelacion and
        ''' RechazarCancelacion compare PAC and SAT answers against them. Rechazado holds RECHAZO,
        ''' the text RechazarCancelacion expects back from the PAC for a successful rejection.
        ''' </summary>
        Public Structure sEstatusCancelacion
            Public Const Vigente As String = "VIGENTE"
            Public Const Cancelado As String = "CANCELADO"
            Public Const CanceladoSinAceptacion As String = "CANCELADO_SIN_ACEPTACION"
            Public Const CanceladoConAceptacion As String = "CANCELADO_CON_ACEPTACION"
            Public Const PlazoVencido As String = "PLAZO_VENCIDO"
            Public Const EnProceso As String = "EN_PROCESO"
            Public Const Rechazado As String = "RECHAZO"
            Public Const NoCancelable As String = "NO_CANCELABLE"
        End Structure
#End Region

#Region "Propiedades"

        ''' <summary>
        ''' Set by the caller when the client consult should cancel in Zalrevik through the
        ''' four-argument CancelarEnZalrevik. The Shared overload used by ActualizarEstatusCfdi,
        ''' AceptarCancelacion and RechazarCancelacion works without it.
        ''' </summary>
        Public Property Interface2Zalrevik As Object
        ''' <summary>
        ''' Late-bound object whose SendByMailSelector is called by name from EnviarAcuse. If the
        ''' client consult runs with IsAutoSendAcuse enabled while this is Nothing, that call fails
        ''' and only its error text reaches the log.
        ''' </summary>
        Public Property InvoiceFunctions As Object
        ''' <summary>
        ''' Handed to the series, folio-control and folio-consumption business objects created
        ''' inside the methods, and to the company lookup in ObtenerEstatusDeCancelacion. The m_*
        ''' helpers built in the constructor are created without it.
        ''' </summary>
        Public Property ConnectionString As String

        ''' <summary>
        ''' Only AutoCompletarInformacionComprobantes touches this, resetting it to an empty string
        ''' at its start.
        ''' </summary>
        Public Property EnviarUUID As String

        ''' <summary>
        ''' Holds the UUIDs handled by the latest consult. Both consult methods set it to Nothing
        ''' first. The client consult fills it with every pending request it processes; the supplier
        ''' consult sets it to the PAC list after already-known UUIDs have been pruned from it.
        ''' NotificarResumenCancelacionAdministrador reads it to pick its summary sentence.
        ''' </summary>
        Private m_LastConsultedUUIDs As List(Of String)
        Public ReadOnly Property LastConsultedUUIDs As List(Of String)
            Get
                Return m_LastConsultedUUIDs
            End Get
        End Property
#End Region

#Region "Metodos"

#Region "Protegidos"
#End Region

#Region "Privados"
#End Region

#Region "Públicos"
        ''' <summary>
        ''' Five statuses count as cancelled: Cancelado, CanceladoSinAceptacion,
        ''' CanceladoConAceptacion, AceptacionCancelacion and PlazoVencido. Ninguno, EnProceso,
        ''' SolicitudRechazada and RechazoCancelacion return False. The client consult uses the
        ''' answer to decide whether to run the post-cancellation steps. ObtenerEstatusDeCancelacion
        ''' uses it to choose between the CANC and CONS series for the history folio.
        ''' </summary>
        Public Shared Function IsCancelled(ByVal EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion)
            Try
                If EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado _
                    OrElse EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoSinAceptacion _
                    OrElse EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoConAceptacion _
                    OrElse EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion _
                    OrElse EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido Then
                    Return True
                End If
                Return False
            Catch ex As Exception
                Throw New Exception(String.Format("IsCancelled: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Spanish display label for a status, used in the consult log lines and in the HTML
        ''' summary table. Any value not listed, including an integer read from a DataRow that
        ''' matches no member, yields an empty string.
        ''' </summary>
        Public Shared Function GetEstatusCancelacion(ByVal EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion) As String
            Select Case EstatusCancelacion
                Case CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno
                    Return "Vigente"
                Case CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
                    Return "Cancelado"
                Case CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoSinAceptacion
                    Return "Cancelado Sin Aceptación"
                Case CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoConAceptacion
                    Return "Cancelado Con Aceptación"
                Case CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion
                    Return "Aceptación Cancelación"
                Case CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                    Return "Plazo Vencido"
                Case CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso
                    Return "En Proceso"
                Case CLS_ComprobanteInfo.eEstatusCancelacion.SolicitudRechazada
                    Return "Solicitud Rechazada"
                Case CLS_ComprobanteInfo.eEstatusCancelacion.RechazoCancelacion
                    Return "Rechazo Cancelación"
            End Select
            Return String.Empty
        End Function
        ''' <summary>
        ''' Returns False as soon as one related document blocks the cancellation, and True when
        ''' none does. Two sources are checked in order: related-document rows for this invoice's
        ''' series, folio and UUID, then payment-receipt complements found by UUID. An empty or
        ''' Nothing result from either source counts as nothing blocking.
        ''' </summary>
        Public Function EsCancelable(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
            Try
                'Verificar documentos relacionados a la factura, para saber si se puede cancelar
                Dim drBAL As New DataLayer.CLS_DocumentoRelacionDAO
                ' The UUID is embedded in a literal filter clause, so single quotes are doubled
                ' and a Nothing UUID becomes empty. For example, a UUID a'b produces the clause
                ' and UUID = 'a''b'.
                Dim uuidLiteral As String = If(ComprobanteInfo.UUID, String.Empty).Replace("'", "''")
                ' Relations are matched on series and folio plus that UUID clause, so rows for the
                ' same series and folio under another UUID are not considered.
                Dim lstDocsRelacionados As List(Of CLS_DocumentoRelacionInfo) = drBAL.GetDocumentosRelacionTableBySerieAndFolio(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, $"and UUID = '{uuidLiteral}'")
                If Not lstDocsRelacionados Is Nothing AndAlso lstDocsRelacionados.Count > 0 Then
                    For Each doc As CLS_DocumentoRelacionInfo In lstDocsRelacionados
                        Dim complemento As New CLS_ComprobanteInfo
                        complemento.Id = doc.ComprobanteId
                        complemento.ComprobanteBookId = doc.ComprobanteBookId
                        ' Each related comprobante is reloaded by its id and book id. One that
                        ' cannot be loaded or has a blank UUID is skipped; one with a UUID that is
                        ' not cancelled in the SAT makes the whole check return False.
                        complemento = m_ComprobanteBAL.GetComprobante(complemento)
                        If Not complemento Is Nothing AndAlso Not String.IsNullOrWhiteSpace(complemento.UUID) Then
                            If Not complemento.isCancelledSAT Then
                                Return False
                            End If
                        End If
                    Next
                End If

                'Verificar documentos relacionados a complemntos por recepcion de pagos
                Dim recepcionBAL As New Complementos.CLS_RecepcionPagosBAL
                ' Complements are searched by the invoice UUID as passed, without the quote
                ' doubling used for the relation filter above.
                Dim dtComplementosDeRecepcion As DataTable = recepcionBAL.GetComprobantesByUUID(ComprobanteInfo.UUID)
                If Not dtComplementosDeRecepcion Is Nothing AndAlso dtComplementosDeRecepcion.Rows.Count > 0 Then
                    For Each dr As DataRow In dtComplementosDeRecepcion.Rows
                        ' A complement row blocks only when it carries a PUUID and its IsCancelled
                        ' column is False; rows with a blank PUUID are ignored whatever their
                        ' flag.
                        If Not String.IsNullOrWhiteSpace(dr("PUUID").ToString) AndAlso CBool(dr("IsCancelled")) = False Then
                            Return False
                        End If
                    Next
                End If
                Return True
            Catch ex As Exception
                Throw New Exception(String.Format("EsCancelable: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Decides whether the receiver must accept the cancellation. Each exemption exits early
        ''' with False, and only an invoice that passes all of them reaches True. Example: a total
        ''' of 4,999.00 returns False at once. A total of 8,000.00 on a type other than Nomina,
        ''' Egreso, Traslado or Pago, not a retention, sent to an ordinary receiver and stamped 100
        ''' hours ago returns True. The same invoice stamped 10 hours ago returns False, because 10
        ''' hours ago plus 72 is still in the future.
        ''' </summary>
        Public Function RequiereAceptacion(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
            Try
                RequiereAceptacion = False
                ' The threshold is inclusive: a total of exactly 5000 is exempt, while 5000.01
                ' goes on to the type checks.
                If ComprobanteInfo.Total <= 5000D Then
                    RequiereAceptacion = False
                    Exit Function
                Else
                    Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                    Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo
                    ' The type is looked up through the invoice's OperationType. A Nothing result
                    ' makes the next comparison throw, which surfaces as a RequiereAceptacion
                    ' exception.
                    TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)
                    If TipoComprobanteInfo.TipoCfd = TypeCFD.Nomina Then
                        RequiereAceptacion = False
                        Exit Function
                    ElseIf TipoComprobanteInfo.TipoCfd = TypeCFD.Egreso Then
                        RequiereAceptacion = False
                        Exit Function
                    ElseIf TipoComprobanteInfo.TipoCfd = TypeCFD.Traslado Then
                        RequiereAceptacion = False
                        Exit Function
                    ElseIf TipoComprobanteInfo.IsRetencion OrElse TipoComprobanteInfo.TipoCfd = TypeCFD.Pago Then
                        RequiereAceptacion = False
                        Exit Function
                    ElseIf ComprobanteInfo.ReceptorRfc = "XAXX010101000" Then
                        RequiereAceptacion = False
                        Exit Function
                    ElseIf ComprobanteInfo.ReceptorRfc = "XEXX010101000" Then
                        RequiereAceptacion = False
                        Exit Function
                    ElseIf ComprobanteInfo.FechaTimbrado.AddHours(72D) > Now Then
                        RequiereAceptacion = False
                        Exit Function
                    End If
                End If
                RequiereAceptacion = True
            Catch ex As Exception
                Throw New Exception(String.Format("RequiereAceptacion: {0}", ex.Message))
            End Try
        End Function

        Public Function GetPlantilla(ByVal dt As DataTable) As String
            Try
                Dim Mensaje As New StringBuilder
                Dim fechaStr As Date = Nothing

                Mensaje.AppendLine("<center><table width='1582' border='1' style='font-size:18px; font-family:arial ;color: black; text-align:center'>")
                Mensaje.AppendLine("  <tr  bgcolor='#2D3E6E'>")
                Mensaje.AppendLine("    <td width='145' style='color: #fff' ><b >RFC Emisor</b></td>")
                Mensaje.AppendLine("    <td width='187' style='color: #fff' ><b >Razon Social</b></td>")
                Mensaje.AppendLine("    <td width='153' style='color: #fff' ><b >UUID</b></td>")
                Mensaje.AppendLine("    <td width='46' style='color: #fff' ><b >Monto</b></td>")
                Mensaje.AppendLine("    <td width='192' style='color: #fff' ><b >Fecha Timbrado</b></td>")
                Mensaje.AppendLine("    <td width='192' style='color: #fff'><b ><p>Estatus de Cancelacion</b></p></td>")
                Mensaje.AppendLine("  </tr>")

                Dim fechaEmisionStr As String
                Dim montoTotal As Double
                For Each dR As DataRow In dt.Rows
                    ' A blank FechaEmision leaves the date cell empty. Otherwise the text is
                    ' converted to a Date with the current culture and printed as a short date, so
                    ' the column headed Fecha Timbrado shows FechaEmision.
                    If String.IsNullOrWhiteSpace(dR("FechaEmision").ToString) Then
                        fechaEmisionStr = ""
                    Else
                        fechaStr = dR("FechaEmision").ToString
                        fechaEmisionStr = fechaStr.ToShortDateString.ToString
                    End If

                    Mensaje.AppendLine("  <tr>")
                    ' Total is converted to Double and formatted as currency in the current
                    ' culture; for example, 1234.5 prints with two decimals and the culture's
                    ' symbol. A DBNull total makes this conversion throw, which ends the whole
                    ' table with a GetPlantilla error.
                    montoTotal = dR("Total")
                    Mensaje.AppendLine($"    <td style='font-size:16px; font-family:arial ' width='145'>{dR("RFCEmisor").ToString}</td>")
                    Mensaje.AppendLine($"    <td style='font-size:16px; font-family:arial ' width='187'>{dR("EmisorRazonSocial").ToString}</td>")
                    Mensaje.AppendLine($"    <td style='font-size:16px; font-family:arial ' width='153'>{dR("UUID").ToString}</td>")
                    Mensaje.AppendLine($"    <td style='font-size:16px; font-family:arial ' width='46'>{montoTotal.ToString("C")}</td>")
                    Mensaje.AppendLine($"    <td style='font-size:16px; font-family:arial ' width='192'><p>{fechaEmisionStr}</p></td>")
                    ' The status column goes through GetEstatusCancelacion, so a numeric code with
                    ' no mapping prints as an empty cell.
                    Mensaje.AppendLine($"    <td style='font-size:16px; font-family:arial ' width='192'>{GetEstatusCancelacion(dR("EstatusCancelacion"))}</td>")
                    Mensaje.AppendLine("  </tr>")
                Next
                Mensaje.AppendLine("</table>")
                Mensaje.AppendLine("</center>")
                Return Mensaje.ToString
            Catch ex As Exception
                Throw New Exception(String.Format("GetPlantilla: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Builds a one-row HTML table for the designed accept and reject templates. The last cell,
        ''' headed Fecha Rechazo, always shows today's date whichever of the two answers is being
        ''' notified.
        ''' </summary>
        Public Function GetPlantillaCancelacion(ByVal CancelacionInfo As CLS_FacturasCancelacion_Info) As String
            Try

                Dim FechaEmision As String
                ' An unset date (Date.MinValue) gives an empty cell instead of printing the
                ' minimum date. UUID, RFCReceptor and ReceptorRazonSocial must not be Nothing,
                ' because ToString is called on each of them.
                If Date.MinValue = CancelacionInfo.FechaEmision Or String.IsNullOrWhiteSpace(CancelacionInfo.FechaEmision) Then
                    FechaEmision = String.Empty
                Else
                    FechaEmision = CancelacionInfo.FechaEmision.ToShortDateString.ToString
                End If

                Dim Mensaje As New StringBuilder
                Mensaje.AppendLine("<center><table width='1582' border='1' style='font-size:18px; font-family:arial ;color: black; text-align:center'>")
                Mensaje.AppendLine("  <tr bgcolor='#2D3E6E'>")
                Mensaje.AppendLine("    <td  width='145'style=""color:white""><b>Folio Fiscal</b></td>")
                Mensaje.AppendLine("    <td  width='187'style=""color:white""><b>RFC Receptor</b></td>")
                Mensaje.AppendLine("    <td  width='153'style=""color:white""><b>Razon Social Receptor</b></td>")
                Mensaje.AppendLine("    <td  width='192'style=""color:white""><b>Fecha Timbrado</b></td>")
                Mensaje.AppendLine("    <td  width='46'style=""color:white""><b>Monto</b></td>")
                Mensaje.AppendLine("    <td  width='192'style=""color:white""><b><p>Fecha Rechazo</b></p></td>")
                Mensaje.AppendLine("  </tr>")
                Mensaje.AppendLine("  <tr>")
                Mensaje.AppendLine($"    <td style=' font-size:16px;font-family:arial ' width='145'>{CancelacionInfo.UUID.ToString}</td>")
                Mensaje.AppendLine($"    <td style=' font-size:16px;font-family:arial ' width='187'>{CancelacionInfo.RFCReceptor.ToString}</td>")
                Mensaje.AppendLine($"    <td style=' font-size:16px;font-family:arial ' width='153'>{CancelacionInfo.ReceptorRazonSocial.ToString}</td>")
                Mensaje.AppendLine($"    <td style=' font-size:16px;font-family:arial ' width='192'>{FechaEmision}</td>")
                Mensaje.AppendLine($"    <td style=' font-size:16px;font-family:arial ' width='46'>{CancelacionInfo.Total.ToString("C")}</td>")
                Mensaje.AppendLine($"    <td style=' font-size:16px;font-family:arial ' width='192'>{Date.Now.ToShortDateString.ToString}</td>")
                Mensaje.AppendLine("  </tr>")
                Mensaje.AppendLine("</table>")
                Mensaje.AppendLine("</center>")
                Return Mensaje.ToString
            Catch ex As Exception
                Throw New Exception(String.Format("GetPlantillaCancelacion: {0}", ex.Message))
            End Try
        End Function


        '''<summary> Consulta las cancelaciones solicitadas por mis clientes y que esas cancelaciones estan pendientes por responder.</summary>
        '''<param name="Horas">Numero de horas que se etiparón por el sistema.</param>
        '''<param name="Mensajes">Lista de mensajes Informativos de lo que se va processando.</param>
        '''<param name="UUIDs">Lista de UUIds que se procesaran.</param>
        '''<param name="ThrowExceptions">Sirve para que las excepciones englobadas que se van manejando se lancen y suspendan el proceso.</param>
        Public Function ConsultarRespuestasPendientesDeClientes(ByVal Horas As Integer, ByRef Mensajes As List(Of String), Optional UUIDs As List(Of String) = Nothing, Optional ByVal ThrowExceptions As Boolean = False) As Boolean
            ' The result starts True and turns False when a status query fails or the whole run
            ' fails. Failures in the later update, FACTURAS, Zalrevik, accounting and acuse steps
            ' only add a message and leave it True. Every log line starts with the time to the
            ' millisecond.
            Dim result As Boolean = True
            ' Mensajes is ByRef, so a caller that passes Nothing gets a new list back with the
            ' log.
            If Mensajes Is Nothing Then Mensajes = New List(Of String)

            Try
                ' Cleared before anything can fail, so after an early error LastConsultedUUIDs is
                ' Nothing rather than the previous run's list.
                m_LastConsultedUUIDs = Nothing

                'Se carga el certificado
                m_CertificadoInfo = m_CertificateBAL.GetCertificadoActivo(Now)
                If m_CertificadoInfo Is Nothing Then
                    Throw New Exception("No se fue posible cargar el Certificado.")
                End If
                'se realiza la carga de la configuración
                gGeneralConfig = m_GeneralConfigBAL.LoadGeneralConfiguracion()
                If gGeneralConfig Is Nothing Then
                    Throw New Exception("No se fue posible cargar la configuración general.")
                End If

                Dim PendientesDeCliente As List(Of CLS_FacturasCancelacion_Info) = Nothing
                ' An empty or missing UUIDs list means a scheduled run:
                ' RespuestaPendienteDeCliente requests still EnProceso are selected using the
                ' Horas argument. A non-empty list restricts the run to those UUIDs with the same
                ' type and status and ignores Horas.
                If UUIDs Is Nothing OrElse Not UUIDs.Count > 0 Then
                    PendientesDeCliente = (m_CancelacionBAL.GetEntityObjects(CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente, CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso, Horas))
                Else
                    PendientesDeCliente = (m_CancelacionBAL.GetCancelacionesInfo(UUIDs, CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente, CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso))
                End If

                'Se consulta en la SAT, si la SOLICITUD de Cliente ya fue respondida.
                If Not PendientesDeCliente Is Nothing AndAlso PendientesDeCliente.Count > 0 Then
                    Mensajes.Add($"{Date.Now.ToString("HH:mm:ss:fff")} - Cancelaciones pendientes por respuesta de clientes: {PendientesDeCliente.Count}")
                    ' The list is created only when there is work, so a run with no pending
                    ' requests leaves LastConsultedUUIDs as Nothing, not as an empty list.
                    m_LastConsultedUUIDs = New List(Of String)
                    For Each PD In PendientesDeCliente
                        Dim EsCancelado As Boolean = False
                        Dim EstatusCancelado As String = String.Empty
                        Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing
                        Mensajes.Add($"{Date.Now.ToString("HH:mm:ss:fff")} - Procesando comprobante. {PD.FolioSerie}{PD.FolioNumber}: {PD.UUID}")
                        m_LastConsultedUUIDs.Add(PD.UUID)
                        'Consultar el estatus de cancelación e ir actualizando. 
                        '(mientras no se obtenga el estado de cancelado o rechazo en la SAT, se intentara 
                        '72hrs antes de la caducidad de la réplica de notificación de aceptar cancelación)
                        Try
                            ' The comprobante is reloaded from its own book using the ids stored
                            ' on the request, then ObtenerEstatusDeCancelacion queries the SAT,
                            ' saves a history detail and returns the new status. When that call
                            ' throws, PD.EstatusCancelacion keeps its previous value and
                            ' EsCancelado stays False. The request is still written back below
                            ' with that old status.
                            ComprobanteInfo = New CLS_ComprobanteInfo() With {.Id = PD.ComprobanteId, .ComprobanteBookId = PD.ComprobanteBookId}
                            ComprobanteInfo = m_ComprobanteBAL.GetComprobante(ComprobanteInfo)
                            PD.EstatusCancelacion = ObtenerEstatusDeCancelacion(ComprobanteInfo, PD, EstatusCancelado)
                            EsCancelado = IsCancelled(PD.EstatusCancelacion)
                            Mensajes.Add($"{Date.Now.ToString("HH:mm:ss:fff")} - Estatus de cancelación: {GetEstatusCancelacion(PD.EstatusCancelacion)}")
                        Catch ex As Exception
                            Mensajes.Add($"{Date.Now.ToString("HH:mm:ss:fff")} - {ex.Message}")
                            result = False
                            If ThrowExceptions Then
                                Throw New Exception(ex.Message)
                            End If
                        End Try

                        'Se actualiza o cancela la Cancelación de la SAT
                        Try
                            ' Estatus is reset to VIGENTE on every pass and switched to CANCELADO
                            ' only when the returned status counts as cancelled.
                            PD.Estatus = "VIGENTE"
                            If EsCancelado Then
                                'Se Actualiza la Informacion de facturas
                                PD.FechaCancelacion = Now
                                PD.Estatus = "CANCELADO"
                                'Se actualizan los registros en las tablas 
                                If Not PD.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno Then
                                    m_CancelacionBAL.UpdateEstatusCancelacion(PD)
                                End If

                                'Se cambia el estatus de cancelar a la operacion
                                Dim op As New CLS_OperacionInfo
                                ' The originating operation, identified by the operation ids
                                ' stored on the request, is flagged as cancelled both locally and
                                ' in the SAT, with the current time for both.
                                With op
                                    .Id = PD.OperacionId
                                    .BookId = PD.OperacionBookId
                                    .IsCancelled = True
                                    .IsCancelledonSAT = True
                                    .CancelledOn = Now
                                    .CancelledOnSAT = Now
                                End With
                                ' This runs before the comprobante write below. If it throws, that
                                ' write is skipped for this request, although the request row was
                                ' already updated.
                                m_OperacionDAO.UpdateStatusCanceladoCFDI(op)
                                op = Nothing

                                'Se actualiza el comprobante
                                With ComprobanteInfo
                                    .IsCancelled = True
                                    .CancelledOn = Now
                                    .isCancelledSAT = True
                                    .CancelledOnSAT = Now
                                End With
                            End If
                            ' The acuse text, when the status query filled it, and the new status
                            ' are copied onto the comprobante. The comprobante is then written for
                            ' every processed request whose status is not negative, whether it was
                            ' cancelled or not.
                            If Not ComprobanteInfo Is Nothing Then
                                If Not String.IsNullOrWhiteSpace(EstatusCancelado) Then
                                    ComprobanteInfo.AcuseCancelado = EstatusCancelado
                                End If
                                If Not PD.EstatusCancelacion < 0 Then
                                    ComprobanteInfo.EstatusCancelacion = PD.EstatusCancelacion
                                    m_ComprobanteDAO.UpdateStatusComprobante(ComprobanteInfo)
                                End If
                            End If
                        Catch ex As Exception
                            Mensajes.Add($"{Date.Now.ToString("HH:mm:ss:fff")} - {ex.Message}")
                        End Try

                        'Si es recibida, se cancela en FACTURAS
                        Try
                            ' Only cancelled invoices are removed from the invoice-control table.
                            ' The service proxy's CancelaCFDI is called only when that Delete
                            ' reports True, and its result is not inspected.
                            If EsCancelado Then
                                Dim facBAL As New CLS_InvoiceControlBAL
                                If facBAL.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.EmisorRFC) Then
                                    Dim Facturak As New CLS_FacturakServiceProxy
                                    Dim sc = Facturak.CancelaCFDI(ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID)
                                End If
                            End If
                        Catch ex As Exception
                            Mensajes.Add($"{Date.Now.ToString("HH:mm:ss:fff")} - {ex.Message}")
                        End Try

                        ' The remaining steps run only for cancelled invoices. Each is wrapped so
                        ' that its failure becomes a log line without stopping the loop or
                        ' changing the result.
                        If EsCancelado AndAlso Not gGeneralConfig Is Nothing Then
                            'Cancelar en zalrevik
                            If gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                Dim ErrMsg As String = String.Empty
                                Try
                                    Dim IsInZalrevik As Boolean
                                    Dim IsCancelledInZalrevik As Boolean
                                    ' The Zalrevik project id must be positive. With
                                    ' Interface2Zalrevik left as Nothing the call does nothing,
                                    ' IsCancelledInZalrevik stays False and no success line is
                                    ' logged.
                                    If Not gGeneralConfig Is Nothing AndAlso gGeneralConfig.IdZalrevikProject > 0 Then
                                        If gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                            Me.CancelarEnZalrevik(ComprobanteInfo.UUID, gGeneralConfig.IdZalrevikProject, IsInZalrevik, IsCancelledInZalrevik)
                                        End If
                                    End If
                                    If IsCancelledInZalrevik Then
                                        Mensajes.Add($"{Date.Now.ToString("HH:mm:ss:fff")} - Cancelado en Zalrevik.")
                                    End If
                                Catch ex As Exception
                                    ErrMsg = ex.Message
                                End Try
                                If Not String.IsNullOrWhiteSpace(ErrMsg) Then
                                    Mensajes.Add($"{Date.Now.ToString("HH:mm:ss:fff")} - {ErrMsg}")
                                End If
                            End If
                            'Contabilizar Cancelacion
                            If gGeneralConfig.CxCContabilizaAutomatica Then
                                Dim Msg As String = String.Empty
                                Try
                                    Msg = Me.ContabilizarCancelacion(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber)
                                Catch ex As Exception
                                    Msg = ex.Message
                                End Try
                                If Not String.IsNullOrWhiteSpace(Msg) Then
                                    Mensajes.Add($"{Date.Now.ToString("HH:mm:ss:fff")} - {Msg}")
                                End If
                            End If

                            'Envio de acuse automatico si está configurado
                            If gGeneralConfig.IsAutoSendAcuse Then
                                Dim Msg As String = String.Empty
                                Try
                                    ' The acuse goes to the receiver e-mail stored on the request.
                                    ' EnviarAcuse returns a text for success, for a failed send or
                                    ' for a missing acuse, and each of these is logged.
                                    ComprobanteInfo.Email = PD.EmailReceptor
                                    Msg = Me.EnviarAcuse(ComprobanteInfo)
                                Catch ex As Exception
                                    Msg = ex.Message
                                End Try
                                If Not String.IsNullOrWhiteSpace(Msg) Then
                                    Mensajes.Add($"{Date.Now.ToString("HH:mm:ss:fff")} - {Msg}")
                                End If
                            End If
                        End If
                    Next
                Else
                    Mensajes.Add($"{Date.Now.ToString("HH:mm:ss:fff")} - Cancelaciones pendientes por respuesta de clientes: 0")
                End If

            Catch ex As Exception
                ' Errors outside the per-request blocks end the run here: certificate,
                ' configuration, or loading the pending list. A per-request rethrow under
                ' ThrowExceptions also lands here, so its message is logged a second time before
                ' being rethrown with only the original message.
                Mensajes.Add($"{Date.Now.ToString("HH:mm:ss:fff")} - ConsultarRespuestasPendientesDeClientes: {ex.Message}")
                result = False
                If ThrowExceptions Then
                    Throw New Exception(ex.Message)
                End If
            End Try
            Return result
        End Function

        '''<summary> Consulta las cancelaciones recibidas y que esas cancelaciones estan pendientes por responder a los Proveedores.</summary>
        '''<param name="Mensajes">Lista de mensajes Informativos de lo que se va processando.</param>
        '''<param name="ThrowExceptions">Sirve para que las excepciones englobadas que se van manejando se lancen y suspendan el proceso.</param>
        Public Function ConsultarRespuestasPendientesAProveedores(ByVal Mensajes As List(Of String), Optional ByVal ThrowExceptions As Boolean = False) As Boolean
            ' Mensajes is ByVal here and must not be Nothing. The order is: refresh existing
            ' supplier-side requests from their SAT status; load configuration and company RFC;
            ' open the transaction; ask the PAC for pending requests; close local requests the PAC
            ' no longer lists; save a request and history detail for each remaining UUID; commit.
            Dim result As Boolean = True
            Dim clink As CLS_CHKConnections = Nothing
            Try
                m_LastConsultedUUIDs = Nothing

                ' This runs before the transaction is opened, so its updates are not part of the
                ' rollback performed if this method fails later.
                ActualizarEstatusCfdi(CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor)

                'se realiza la carga de la configuración
                gGeneralConfig = m_GeneralConfigBAL.LoadGeneralConfiguracion()
                If gGeneralConfig Is Nothing Then
                    Throw New Exception("No fue posible cargar la configuración general.")
                End If

                'se carga solo la compañia para usar el RFC
                Dim CompaniaInfo As CLS_CompaniaInfo = m_CompaniaBAL.GetCompaniaInfo()
                ' The company RFC is the receiver RFC sent to the PAC and stored on every request
                ' saved below, so a missing company or blank RFC stops the run before any PAC
                ' call.
                If CompaniaInfo Is Nothing Then
                    Throw New Exception("No fue posible cargar la configuración de la compañia. Verifique que esté configurado.")
                ElseIf String.IsNullOrWhiteSpace(CompaniaInfo.Rfc) Then
                    Throw New Exception("No está configurado el RFC de la compañia.")
                End If

                Dim hand As New FacturaHandler
                Dim SolicitudesRecibidasVencidas As List(Of String) = Nothing
                'Clink y transacciones
                clink = New CLS_CHKConnections
                ' StartConnectionsAndTransactions opens the connections. The reflection test that
                ' follows throws only when every public property of clink is Nothing, so a single
                ' open connection is enough to continue. The instance is then published in the
                ' shared SqlHelper.CHKConnections.
                clink.StartConnectionsAndTransactions()

                'Verifica que esten todas las conexiones activas
                If clink.GetType.GetProperties.All(Function(p) p.GetValue(clink) Is Nothing) Then
                    Throw New Exception("Fallo al intentar conectar a la base de datos.")
                End If
                SqlHelper.CHKConnections = clink

                Dim SerieBAL As New CLS_SerieBAL With {.ConnectionString = Me.ConnectionString}
                ' The CONSREC series must exist. Its Serie and NextFolio, read once here, number
                ' every history detail saved in this run, so all UUIDs from one consult share the
                ' same folio.
                Dim SerieInfo As CLS_SerieInfo = SerieBAL.GetSerieFolio(SeriesDefault.RecibidasConsultasCancelacion, 0, False)
                If SerieInfo Is Nothing Then
                    Throw New Exception($"No se encontró la serie {SeriesDefault.RecibidasConsultasCancelacion}.")
                End If
                Dim consumidosBAL As New CLS_FoliosConsumidos_BAL
                Dim consumidosInfo As CLS_FoliosConsumidos_Info = Nothing
                Dim fcbal As New CLS_FoliosControlBAL With {.ConnectionString = Me.ConnectionString}
                Dim fcInfo As New CLS_FoliosControlInfo
                ' Folio control applies only to CFDI 3.3 and 4.0. For example, with 100 folios
                ' bought, 100 consumed still passes and 101 consumed throws. A consumption record
                ' is created before the PAC call and updated after it.
                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    'Validar que haya Folios disponibles para generar esta cancelación
                    fcInfo = fcbal.GetFoliosControl
                    If fcInfo Is Nothing OrElse (fcInfo.FolioConsumidos > fcInfo.FoliosComprados) Then
                        Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar.", SeriesDefault.RecibidasConsultasCancelacion))
                    End If
                    consumidosInfo = consumidosBAL.CreateNewObject(CompaniaInfo.Rfc, CompaniaInfo.RazonSocial, "CONSULTA", "CANCELACIONES_PENDIENTES")
                End If

                ' Both branches request the same PAC credentials and call the same
                ' pending-requests service, so the configured consult PAC does not change the
                ' outcome. Outside production a modal message box is shown first, and an
                ' unattended run waits until someone closes it.
                Select Case gGeneralConfig.PSECFDIconsultas
                    Case CLS_GeneralConfigInfo.ePSECFDI.DIverza
                        If gGeneralConfig.CFDIEnProduccion = True Then
                        Else
                            MessageBox.Show("Modo Prueba")
                        End If
                        Dim Credenciales As CLS_Credentials_Info = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.DIverza)
                        ' The PAC call receives the production flag, the credentials and the
                        ' company RFC, and returns the UUID strings of requests pending an answer,
                        ' or Nothing.
                        SolicitudesRecibidasVencidas = hand.InvoiceOneCancelacionesPendientesPorResponder(gGeneralConfig.CFDIEnProduccion, Credenciales.Username, Credenciales.Password, CompaniaInfo.Rfc)
                    Case Else
                        If gGeneralConfig.CFDIEnProduccion = True Then
                        Else
                            MessageBox.Show("Modo Prueba")
                        End If
                        Dim Credenciales As CLS_Credentials_Info = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.DIverza)
                        SolicitudesRecibidasVencidas = hand.InvoiceOneCancelacionesPendientesPorResponder(gGeneralConfig.CFDIEnProduccion, Credenciales.Username, Credenciales.Password, CompaniaInfo.Rfc)
                End Select

                ' Only a consumption record that was actually created (Id greater than zero) is
                ' updated.
                If Not consumidosInfo Is Nothing AndAlso consumidosInfo.Id > 0 Then
                    consumidosBAL.UpdateObject(consumidosInfo.Id, CLS_GeneralConfigInfo.ePSECFDI.Diverza)
                End If

                ' Compares the local pending supplier requests with the PAC list. Local requests
                ' absent from the list are closed as expired, and matched UUIDs are removed from
                ' the list in place, so the loop below sees only UUIDs with no pending local row.
                ' A Nothing list closes every local pending request.
                SolicitudesCanceladasVencidas(SolicitudesRecibidasVencidas)

                m_LastConsultedUUIDs = SolicitudesRecibidasVencidas

                Dim Counter As Integer = 0
                If Not SolicitudesRecibidasVencidas Is Nothing Then
                    Counter = SolicitudesRecibidasVencidas.Count
                End If
                ' The logged count is taken after that pruning, so it counts only UUIDs that had
                ' no pending local request.
                Mensajes.Add($"{Date.Now.ToString("HH:mm:ss:fff")} - Cancelaciones pendientes por responder a proveedores: {Counter}")

                If Counter > 0 Then
                    Dim fechaConsulta As DateTime = Now
                    For Each UUID As String In SolicitudesRecibidasVencidas
                        ' An existing request for the UUID is reused, so its history and original
                        ' request date are kept. Otherwise a new record is saved with only type,
                        ' UUID, request date, status and receiver RFC filled in.
                        Dim CancelacionInfo As CLS_FacturasCancelacion_Info = m_FacturasCancelacionBAL.GetCancelacionInfo(UUID)
                        If CancelacionInfo Is Nothing Then
                            CancelacionInfo = New CLS_FacturasCancelacion_Info
                        End If
                        With CancelacionInfo
                            .Tipo = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor
                            .UUID = UUID
                            ' A request date that is not after the cutoff in the code, including
                            ' the unset Date value, is replaced by the time of this consult; a
                            ' real earlier date is kept.
                            If Not .FechaSolicitud > #1/1/1900# Then
                                .FechaSolicitud = fechaConsulta
                            End If
                            ' Status and receiver RFC are overwritten on every consult, even for a
                            ' reused request.
                            .EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso
                            .RFCReceptor = CompaniaInfo.Rfc
                        End With

                        Dim det As New CLS_FacturasCancelacion_Info.DetailsInfo
                        With det
                            .FechaConsulta_ = fechaConsulta
                            ' The global gUsuario must be set, because its Login is stored on each
                            ' history detail.
                            .Usuario_ = gUsuario.Login
                            .UUID_ = CancelacionInfo.UUID
                            .FolioSerie_ = SerieInfo.Serie
                            .FolioNumber_ = SerieInfo.NextFolio
                            .PSECFDI_ = CLS_GeneralConfigInfo.ePSECFDI.Diverza
                        End With

                        If CancelacionInfo.Details Is Nothing Then
                            CancelacionInfo.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                        End If
                        CancelacionInfo.Details.Add(det)

                        m_FacturasCancelacionBAL.Save(CancelacionInfo)

                    Next
                End If

                ' The commit happens only after every UUID is saved; any exception before it leads
                ' to the rollback below.
                clink.CloseWithCommit()

            Catch ex As Exception
                ' Rollback is attempted only when the ebook transaction still has a connection. A
                ' failing rollback is ignored so that the original error is the one reported.
                If Not clink Is Nothing Then
                    If Not clink.TransactionEbook.Connection Is Nothing Then
                        Try
                            clink.CloseWithRollBack()
                        Catch
                        End Try
                    End If
                End If
                Mensajes.Add($"{Date.Now.ToString("HH:mm:ss:fff")} - ConsultarRespuestasPendientesAProveedores: {ex.Message}")
                ' With ThrowExceptions the error is rethrown with this method's prefix and the
                ' result is never returned; without it the method returns False and the log holds
                ' the message.
                If ThrowExceptions Then
                    Throw New Exception($"ConsultarRespuestasPendientesAProveedores: {ex.Message}")
                Else
                    result = False
                End If
            Finally
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Queries the SAT status of one invoice and stores it on both ComprobanteInfo and
        ''' CancelacionInfo. It then appends a history detail numbered from the CANC series when the
        ''' invoice is cancelled, or the CONS series otherwise, saves, commits and returns the new
        ''' status. When the status service reports the invoice as not cancelable, the save and
        ''' commit still happen before the exception.
        ''' </summary>
        Public Function ObtenerEstatusDeCancelacion(ComprobanteInfo As CLS_ComprobanteInfo, CancelacionInfo As CLS_FacturasCancelacion_Info, ByRef AcuseXML As String) As CLS_ComprobanteInfo.eEstatusCancelacion
            Dim clink As CLS_CHKConnections = Nothing
            Try
                If Not gGeneralConfig Is Nothing AndAlso gGeneralConfig.CFDIEnProduccion Then
                Else
                End If

                ' The company record comes from the default-books business object on this
                ' instance's ConnectionString. Its RFC and name are needed for the consumption
                ' record below.
                Dim bal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = Me.ConnectionString}
                Dim Compania As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = bal.GetCompaniaInfo()
                If Compania Is Nothing Then
                    Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
                End If

                'Clink y transacciones
                clink = New CLS_CHKConnections
                clink.StartConnectionsAndTransactions()

                'Verifica que esten todas las conexiones activas
                If clink.GetType.GetProperties.All(Function(p) p.GetValue(clink) Is Nothing) Then
                    Throw New Exception("Fallo al intentar conectar a la base de datos.")
                End If
                SqlHelper.CHKConnections = clink

                'Obtener la version de CFDI
                Dim SerieInfo As CLS_SerieInfo
                ' Both the CANC and CONS series must exist. Each row is passed to LockBookByUpdate
                ' inside the open transaction before any folio is read from it.
                SerieInfo = m_SerieBAL.GetSeriesBySerie(SeriesDefault.Cancelacion)
                If SerieInfo Is Nothing Then
                    Throw New Exception($"No se encontró la Serie para cancelaciones: {SeriesDefault.Cancelacion}")
                Else
                    LockBookByUpdate(CLS_SerieDAO.BookName, SerieInfo.Id)
                End If


                SerieInfo = m_SerieBAL.GetSeriesBySerie(SeriesDefault.ConsultasCancelacion)
                If SerieInfo Is Nothing Then
                    Throw New Exception($"No se encontró la Serie para consultas de Estatus de cancelación: {SeriesDefault.ConsultasCancelacion}")
                Else
                    LockBookByUpdate(CLS_SerieDAO.BookName, SerieInfo.Id)
                End If

                Dim consumidosBAL As New CLS_FoliosConsumidos_BAL
                Dim consumidosInfo As CLS_FoliosConsumidos_Info = Nothing
                Dim fcbal As New CLS_FoliosControlBAL With {.ConnectionString = Me.ConnectionString}
                Dim fcInfo As CLS_FoliosControlInfo
                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    'Validar que haya Folios disponibles para generar esta cancelación
                    fcInfo = fcbal.GetFoliosControl
                    If fcInfo Is Nothing OrElse (fcInfo.FolioConsumidos > fcInfo.FoliosComprados) Then
                        Throw New Exception("No hay folios disponibles. Favor de verificar.")
                    End If
                    ' The consumption record is tagged as a status consult, as opposed to the
                    ' cancellation tags used by AceptarCancelacion and RechazarCancelacion.
                    consumidosInfo = consumidosBAL.CreateNewObject(Compania.Rfc, Compania.RazonSocial, "CONSULTA", "ESTATUS_CFDI")
                End If

                'Conexion con facturatotal para obtener el estatus del comprobante 
                Dim hand As New FacturaHandler
                ' The query is keyed by emisor RFC, receptor RFC, total and UUID taken from the
                ' cancellation request, not from the comprobante. The answer is copied into the
                ' handler's status type, which SetComprobanteEstatusCancelacion takes; PAC is not
                ' one of the copied fields.
                Dim StatusFT As CLS_CfdiStatusInfo = CLS_ComprobanteBAL.GetCfdiStatus(CancelacionInfo.RFCEmisor, CancelacionInfo.RFCReceptor, CancelacionInfo.Total, CancelacionInfo.UUID)
                Dim CfdiSt As FacturaHandler.CfdiStatusInfo = Nothing
                If Not StatusFT Is Nothing Then
                    CfdiSt = New FacturaHandler.CfdiStatusInfo With {.CodigoEstatus = StatusFT.CodigoEstatus, .Estatus = StatusFT.Estado, .EsCancelable = StatusFT.EsCancelable, .EstatusCancelacion = StatusFT.EstatusCancelacion, .RfcEmisor = StatusFT.RfcEmisor, .RfcReceptor = StatusFT.RfcReceptor, .UUID = StatusFT.UUID}
                End If

                'Actualiza el estatus
                Dim CanCancelar As Boolean = True
                ' Without a status answer, CanCancelar stays True and ComprobanteInfo keeps its
                ' existing status. With one, SetComprobanteEstatusCancelacion receives the
                ' comprobante, the answer and the consult PAC setting, and its Boolean becomes
                ' CanCancelar. The status read below is whatever ComprobanteInfo holds afterwards.
                If Not CfdiSt Is Nothing Then
                    CanCancelar = m_ComprobanteBAL.SetComprobanteEstatusCancelacion(ComprobanteInfo, CfdiSt, gGeneralConfig.PSECFDIconsultas)
                End If

                Dim FolioCancelacion As Long
                'Si el comprobante se ha cancelado entonces se actualiza el RFC del proveedor con el acuse de cancelación.
                If IsCancelled(ComprobanteInfo.EstatusCancelacion) Then
                    ' A cancelled invoice keeps a folio it already has: a FolioCancelacion of 12
                    ' stays 12. A FolioCancelacion of 0 takes the CANC series' NextFolio, for
                    ' example 57, which is written back onto the comprobante. A query that is not
                    ' cancelled takes the CONS series' NextFolio and leaves the comprobante's
                    ' FolioCancelacion as it was.
                    SerieInfo = m_SerieBAL.GetSerieFolio(SeriesDefault.Cancelacion, ComprobanteInfo.FolioCancelacion, False)
                    FolioCancelacion = If(ComprobanteInfo.FolioCancelacion > 0, ComprobanteInfo.FolioCancelacion, SerieInfo.NextFolio)
                    ComprobanteInfo.FolioCancelacion = FolioCancelacion
                    ' TryParse assigns its out argument even when parsing fails, in which case
                    ' PSECFDICAN receives the enum's zero value.
                    If Not CfdiSt Is Nothing Then [Enum].TryParse(Of CLS_GeneralConfigInfo.ePSECFDI)(CfdiSt.PAC, ComprobanteInfo.PSECFDICAN)
                Else
                    SerieInfo = m_SerieBAL.GetSerieFolio(SeriesDefault.ConsultasCancelacion, 0, False)
                    FolioCancelacion = SerieInfo.NextFolio
                End If

                ' The request takes the comprobante's status and cancelability, so the Save below
                ' stores the same values the caller reads back.
                CancelacionInfo.EstatusCancelacion = ComprobanteInfo.EstatusCancelacion
                CancelacionInfo.EsCancelable = ComprobanteInfo.EsCancelable

                Dim det As New CLS_FacturasCancelacion_Info.DetailsInfo
                With det
                    .FechaConsulta_ = Now
                    .Usuario_ = gUsuario.Login
                    .UUID_ = CancelacionInfo.UUID
                    .FolioSerie_ = SerieInfo.Serie
                    .FolioNumber_ = FolioCancelacion
                    If Not CfdiSt Is Nothing Then [Enum].TryParse(Of CLS_GeneralConfigInfo.ePSECFDI)(CfdiSt.PAC, .PSECFDI_)
                End With

                If CancelacionInfo.Details Is Nothing Then
                    CancelacionInfo.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                End If
                CancelacionInfo.Details.Add(det)

                ' Save and commit come before the cancelability check, so a not-cancelable answer
                ' is still recorded with its history detail and only then reported to the caller
                ' as an exception.
                m_CancelacionBAL.Save(CancelacionInfo)
                clink.CloseWithCommit()

                If Not CanCancelar Then
                    Throw New Exception($"El comprobante Serie: {ComprobanteInfo.FolioSeries} Folio: {ComprobanteInfo.FolioNumber} No es cancelable. Primero cancele los documentos relacionados.")
                End If

                Return ComprobanteInfo.EstatusCancelacion
            Catch ex As Exception
                If Not clink Is Nothing Then
                    If Not clink.TransactionEbook.Connection Is Nothing Then
                        Try
                            clink.CloseWithRollBack()
                        Catch
                        End Try
                    End If
                End If
                ' The message gets this method's prefix. The client consult logs it inside its own
                ' timestamped line, so the two prefixes appear nested.
                Throw New Exception($"ObtenerEstatusDeCancelacion: {ex.Message}")
            Finally
            End Try
        End Function

        ''' <summary>
        ''' Closes local supplier-side requests that the PAC no longer reports as pending. With a
        ''' UUID list, each local pending row whose UUID is not in the list is marked PlazoVencido
        ''' and CANCELADO, and each matched UUID is removed from the caller's list. Example: local A
        ''' and B, PAC list B and C gives A closed, B removed, and the list returns holding only C.
        ''' </summary>
        Public Function SolicitudesCanceladasVencidas(UUID As List(Of String))
            Try
                Dim FacturasCancelacionBAL As New CLS_FacturasCancelacion_BAL
                Dim DtCanceladas As DataTable = Nothing
                DtCanceladas = FacturasCancelacionBAL.GetCancelacionesPendientes(CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, True)
                ' An empty DataTable enters this branch and closes nothing, but the caller's list
                ' is left untouched.
                If Not DtCanceladas Is Nothing And Not UUID Is Nothing Then
                    'Devuelve facturas pendientes que el SAT no las mando en el WS de Consult Pending
                    Dim LstPendientesSinResp As New List(Of CLS_FacturasCancelacion_Info)
                    For Each row As DataRow In DtCanceladas.Rows
                        Dim CancelacionesInfo As New CLS_FacturasCancelacion_Info
                        With CancelacionesInfo
                            ' Each column is located by name and read by ordinal. A column absent
                            ' from the table makes Columns return Nothing and this read throw,
                            ' which is rethrown with this method's prefix. Dates are parsed with
                            ' the current culture and only when their text is not empty.
                            .Id = row(Convert.ToInt32(DtCanceladas.Columns("NUM_DOC").Ordinal.ToString())).ToString()
                            .Tipo = Convert.ToInt32(row(Convert.ToInt32(DtCanceladas.Columns("TIPO").Ordinal.ToString())).ToString())
                            .RFCEmisor = row(Convert.ToInt32(DtCanceladas.Columns("RFCEMISOR").Ordinal.ToString())).ToString()
                            .RFCReceptor = row(Convert.ToInt32(DtCanceladas.Columns("RFCRECEPTOR").Ordinal.ToString())).ToString()
                            .EmailEmisor = row(Convert.ToInt32(DtCanceladas.Columns("EMAILEMISOR").Ordinal.ToString())).ToString()
                            .EmailReceptor = row(Convert.ToInt32(DtCanceladas.Columns("EMAILRECEPTOR").Ordinal.ToString())).ToString()
                            .UUID = row(Convert.ToInt32(DtCanceladas.Columns("UUID").Ordinal.ToString())).ToString()
                            .FolioSerie = row(Convert.ToInt32(DtCanceladas.Columns("FOLIOSERIE").Ordinal.ToString())).ToString()
                            .FolioNumber = row(Convert.ToInt32(DtCanceladas.Columns("FOLIONUMBER").Ordinal.ToString())).ToString()
                            .TipoComprobante = row(Convert.ToInt32(DtCanceladas.Columns("TIPOCOMPROBANTE").Ordinal.ToString())).ToString()
                            If Not String.IsNullOrEmpty(row(Convert.ToInt32(DtCanceladas.Columns("FECHAEMISION").Ordinal.ToString())).ToString()) Then
                                .FechaEmision = Date.Parse(row(Convert.ToInt32(DtCanceladas.Columns("FECHAEMISION").Ordinal.ToString())).ToString())
                            End If
                            .Total = Convert.ToDouble(row(Convert.ToInt32(DtCanceladas.Columns("TOTAL").Ordinal.ToString())).ToString())
                            .EstatusCancelacion = Convert.ToInt32(row(Convert.ToInt32(DtCanceladas.Columns("ESTATUSCANCELACION").Ordinal.ToString())).ToString())
                            If Not String.IsNullOrEmpty(row(Convert.ToInt32(DtCanceladas.Columns("FECHACANCELACION").Ordinal.ToString())).ToString()) Then
                                .FechaCancelacion = Date.Parse(row(Convert.ToInt32(DtCanceladas.Columns("FECHACANCELACION").Ordinal.ToString())).ToString())
                            End If
                            If Not String.IsNullOrEmpty(row(Convert.ToInt32(DtCanceladas.Columns("FECHASOLICITUD").Ordinal.ToString())).ToString()) Then
                                .FechaSolicitud = Date.Parse(row(Convert.ToInt32(DtCanceladas.Columns("FECHASOLICITUD").Ordinal.ToString())).ToString())
                            End If
                            .ComprobanteBookId = row(Convert.ToInt32(DtCanceladas.Columns("COMPROBANTEBOOKID").Ordinal.ToString())).ToString()
                            .ComprobanteId = row(Convert.ToInt32(DtCanceladas.Columns("COMPROBANTEID").Ordinal.ToString())).ToString()
                            .OperacionBookId = row(Convert.ToInt32(DtCanceladas.Columns("OPERACIONBOOKID").Ordinal.ToString())).ToString()
                            .OperacionId = row(Convert.ToInt32(DtCanceladas.Columns("OPERACIONID").Ordinal.ToString())).ToString()
                            .EmisorRazonSocial = row(Convert.ToInt32(DtCanceladas.Columns("EMISORRAZONSOCIAL").Ordinal.ToString())).ToString()
                            .ReceptorRazonSocial = row(Convert.ToInt32(DtCanceladas.Columns("RECEPTORRAZONSOCIAL").Ordinal.ToString())).ToString()
                            ' The stored motive is replaced by a fixed text, and the status is
                            ' read from its column again as text and converted to the enum.
                            .MotivoCancelacion = "UUID no encontrado"
                            .EstatusCancelacion = row(Convert.ToInt32(DtCanceladas.Columns("ESTATUSCANCELACION").Ordinal.ToString())).ToString()
                            .UsuarioEstatus = ""
                        End With
                        LstPendientesSinResp.Add(CancelacionesInfo)
                    Next
                    'Poner estado de facturas vencidas
                    Dim noExist As Integer = 0
                    For Each CancelacionInfo As CLS_FacturasCancelacion_Info In LstPendientesSinResp
                        For Each uid In UUID
                            If uid = CancelacionInfo.UUID Then
                                noExist = 1
                                ' The removal from the list being enumerated is followed at once
                                ' by Exit For, so that enumeration does not continue. When a UUID
                                ' is duplicated in the PAC list, only its first occurrence is
                                ' removed per matching row.
                                UUID.Remove(uid)
                                Exit For
                            End If
                        Next
                        ' Only rows with no match in the PAC list are closed as expired and saved;
                        ' matched rows are left as stored.
                        If noExist = 0 Or UUID Is Nothing Then
                            'Actualizar estatus de cancelacion
                            CancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                            CancelacionInfo.Estatus = "CANCELADO"
                            FacturasCancelacionBAL.Save(CancelacionInfo)
                        End If
                        noExist = 0
                    Next
                ElseIf Not DtCanceladas Is Nothing And UUID Is Nothing Then
                    'Estatus Plazo Vencido de cancelaciones pendientes de respuesta a clientes
                    Dim LstPendientesSinResp As New List(Of CLS_FacturasCancelacion_Info)
                    ' With no PAC list at all, the same row mapping runs and every local pending
                    ' row is closed as expired.
                    For Each row As DataRow In DtCanceladas.Rows
                        Dim CancelacionesInfo As New CLS_FacturasCancelacion_Info
                        With CancelacionesInfo
                            .Id = row(Convert.ToInt32(DtCanceladas.Columns("NUM_DOC").Ordinal.ToString())).ToString()
                            .Tipo = Convert.ToInt32(row(Convert.ToInt32(DtCanceladas.Columns("TIPO").Ordinal.ToString())).ToString())
                            .RFCEmisor = row(Convert.ToInt32(DtCanceladas.Columns("RFCEMISOR").Ordinal.ToString())).ToString()
                            .RFCReceptor = row(Convert.ToInt32(DtCanceladas.Columns("RFCRECEPTOR").Ordinal.ToString())).ToString()
                            .EmailEmisor = row(Convert.ToInt32(DtCanceladas.Columns("EMAILEMISOR").Ordinal.ToString())).ToString()
                            .EmailReceptor = row(Convert.ToInt32(DtCanceladas.Columns("EMAILRECEPTOR").Ordinal.ToString())).ToString()
                            .UUID = row(Convert.ToInt32(DtCanceladas.Columns("UUID").Ordinal.ToString())).ToString()
                            .FolioSerie = row(Convert.ToInt32(DtCanceladas.Columns("FOLIOSERIE").Ordinal.ToString())).ToString()
                            .FolioNumber = row(Convert.ToInt32(DtCanceladas.Columns("FOLIONUMBER").Ordinal.ToString())).ToString()
                            .TipoComprobante = row(Convert.ToInt32(DtCanceladas.Columns("TIPOCOMPROBANTE").Ordinal.ToString())).ToString()
                            If Not String.IsNullOrEmpty(row(Convert.ToInt32(DtCanceladas.Columns("FECHAEMISION").Ordinal.ToString())).ToString()) Then
                                .FechaEmision = Date.Parse(row(Convert.ToInt32(DtCanceladas.Columns("FECHAEMISION").Ordinal.ToString())).ToString())
                            End If
                            .Total = Convert.ToDouble(row(Convert.ToInt32(DtCanceladas.Columns("TOTAL").Ordinal.ToString())).ToString())
                            .EstatusCancelacion = Convert.ToInt32(row(Convert.ToInt32(DtCanceladas.Columns("ESTATUSCANCELACION").Ordinal.ToString())).ToString())
                            If Not String.IsNullOrEmpty(row(Convert.ToInt32(DtCanceladas.Columns("FECHACANCELACION").Ordinal.ToString())).ToString()) Then
                                .FechaCancelacion = Date.Parse(row(Convert.ToInt32(DtCanceladas.Columns("FECHACANCELACION").Ordinal.ToString())).ToString())
                            End If
                            If Not String.IsNullOrEmpty(row(Convert.ToInt32(DtCanceladas.Columns("FECHASOLICITUD").Ordinal.ToString())).ToString()) Then
                                .FechaSolicitud = Date.Parse(row(Convert.ToInt32(DtCanceladas.Columns("FECHASOLICITUD").Ordinal.ToString())).ToString())
                            End If
                            .ComprobanteBookId = row(Convert.ToInt32(DtCanceladas.Columns("COMPROBANTEBOOKID").Ordinal.ToString())).ToString()
                            .ComprobanteId = row(Convert.ToInt32(DtCanceladas.Columns("COMPROBANTEID").Ordinal.ToString())).ToString()
                            .OperacionBookId = row(Convert.ToInt32(DtCanceladas.Columns("OPERACIONBOOKID").Ordinal.ToString())).ToString()
                            .OperacionId = row(Convert.ToInt32(DtCanceladas.Columns("OPERACIONID").Ordinal.ToString())).ToString()
                            .EmisorRazonSocial = row(Convert.ToInt32(DtCanceladas.Columns("EMISORRAZONSOCIAL").Ordinal.ToString())).ToString()
                            .ReceptorRazonSocial = row(Convert.ToInt32(DtCanceladas.Columns("RECEPTORRAZONSOCIAL").Ordinal.ToString())).ToString()
                            .MotivoCancelacion = "UUID no encontrado"
                            .EstatusCancelacion = row(Convert.ToInt32(DtCanceladas.Columns("ESTATUSCANCELACION").Ordinal.ToString())).ToString()
                            .UsuarioEstatus = ""
                        End With
                        LstPendientesSinResp.Add(CancelacionesInfo)
                    Next
                    For Each CancelacionInfo As CLS_FacturasCancelacion_Info In LstPendientesSinResp
                        'Actualizar estatus de cancelacion

                        CancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                        CancelacionInfo.Estatus = "CANCELADO"
                        FacturasCancelacionBAL.Save(CancelacionInfo)
                    Next
                End If
            Catch ex As Exception
                Throw New Exception($"SolicitudesCanceladasVencidas() : {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Refreshes each pending request of the given type from the SAT status service. For those
        ''' now cancelled, it also cancels in the Zalrevik project and in the received-invoice book.
        ''' Each row runs inside its own Try with an empty Catch, so a failing row is skipped
        ''' without trace; only a failure to load the pending list escapes with this method's
        ''' prefix.
        ''' </summary>
        Public Sub ActualizarEstatusCfdi(TipoPendiente As CLS_FacturasCancelacion_Info.eTipoCancelacion)
            Try
                Dim cancelacionesBAL As New CLS_FacturasCancelacion_BAL()
                Dim dtPendientesGral As DataTable = cancelacionesBAL.GetCancelacionesPendientes(TipoPendiente, True)

                If Not dtPendientesGral Is Nothing AndAlso dtPendientesGral.Rows.Count > 0 Then
                    Dim dtDetalle As New CLS_ReceivedComprobanteDAO()

                    Dim cbook As New CLS_Book
                    ' The received-invoice book is checked once per call. When it does not exist,
                    ' cancelled requests still get their status update and Zalrevik step but no
                    ' book cancellation.
                    Dim ExistBook As Boolean = cbook.ChkifBookExists("eFact_ReceivedCFD")

                    For Each row As DataRow In dtPendientesGral.Rows
                        Try
                            Dim Cancelacion As New CLS_FacturasCancelacion_Info

                            With Cancelacion
                                .Id = row("NUM_DOC").ToString()
                                .RFCEmisor = row("RFCEmisor").ToString()
                                .RFCReceptor = row("RFCReceptor").ToString()
                                ' The total is read as text and converted on assignment, so a
                                ' non-numeric total throws and only that row is skipped.
                                .Total = row("Total").ToString()
                                .UUID = row("UUID").ToString()
                                .Estatus = row("Estatus").ToString()
                            End With
                            With Cancelacion
                                ' Rows missing the emisor RFC, receptor RFC or UUID are left
                                ' untouched, because the status query needs all three plus the
                                ' total.
                                If Not String.IsNullOrWhiteSpace(.RFCEmisor) AndAlso String.IsNullOrWhiteSpace(.RFCReceptor) = False AndAlso Not String.IsNullOrWhiteSpace(.UUID) Then
                                    Dim cfdiStatus As CLS_CfdiStatusInfo = CLS_ComprobanteBAL.GetCfdiStatus(.RFCEmisor, .RFCReceptor, .Total, .UUID)
                                    ' The answer is ignored when it is missing, when its
                                    ' cancellation status is blank, or when its Estado normalizes
                                    ' to NO_ENCONTRADO. For example, No encontrado trims and
                                    ' uppercases to NO ENCONTRADO and becomes NO_ENCONTRADO before
                                    ' RemoveSpecialCharacters.
                                    If cfdiStatus IsNot Nothing AndAlso String.IsNullOrWhiteSpace(cfdiStatus.EstatusCancelacion) = False AndAlso Not Funciones.RemoveSpecialCharacters(cfdiStatus.Estado.Trim.ToUpper.Replace(" ", "_")) = "NO_ENCONTRADO" Then

                                        .EstatusCancelacion = GetEnumEstatusCancelacion(cfdiStatus.EstatusCancelacion)
                                        .EsCancelable = GetEnumEsCancelable(cfdiStatus.EsCancelable)
                                        ' An unrecognized status maps to Ninguno, and the row is
                                        ' skipped without any update.
                                        If .EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno Then
                                            Continue For
                                        End If
                                        ' Whether the invoice is cancelled is decided from Estado,
                                        ' the invoice state, not from the cancellation status.
                                        ' This local Boolean hides the Shared IsCancelled function
                                        ' inside this block.
                                        Dim IsCancelled As Boolean = cfdiStatus.Estado.Trim.ToUpper = sEstatusCancelacion.Cancelado
                                        .Estatus = "VIGENTE"
                                        If IsCancelled Then
                                            .FechaCancelacion = Now
                                            .MotivoCancelacion = cfdiStatus.EstatusCancelacion
                                            .Estatus = "CANCELADO"
                                            ' For an expired request the motive gets a suffix: a
                                            ' status text of Plazo vencido becomes Plazo vencido.
                                            ' followed by No se respondió antes de 72hrs.
                                            If .EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido Then
                                                If Not String.IsNullOrWhiteSpace(.MotivoCancelacion) Then
                                                    .MotivoCancelacion += ". "
                                                End If
                                                .MotivoCancelacion += "No se respondió antes de 72hrs"
                                            End If
                                        End If

                                        'Actualizar los estados a cancelados en el libro de cancelaciones
                                        cancelacionesBAL.UpdateEstatusCancelacion(Cancelacion)
                                        If IsCancelled Then
                                            'cancelar en el libro de recibidos
                                            If Not gGeneralConfig Is Nothing AndAlso gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                                Dim comp As New CLS_ComprobanteInfo With {.UUID = Cancelacion.UUID, .CancelledOnSAT = Cancelacion.FechaCancelacion}
                                                ' The Shared overload is called with ThrowException
                                                ' False, so Zalrevik errors are swallowed. Only UUID
                                                ' and SAT date are set on the temporary comprobante,
                                                ' so no acuse text is passed on.
                                                CancelarEnZalrevik(comp, gGeneralConfig.IdZalrevikProject, False)
                                            End If
                                            If ExistBook Then
                                                ' The received comprobante is cancelled through
                                                ' CancelaComprobante, with the second argument True
                                                ' when its type's TipoOperacion is Pago. A UUID that
                                                ' is not in the book is skipped.
                                                Dim recInfo = dtDetalle.GetComprobante(.UUID)
                                                If Not recInfo Is Nothing Then

                                                    Dim tbal As New CLS_TipoComprobanteBAL
                                                    Dim tinfo = tbal.GetTipoComprobante(recInfo.OperationType)

                                                    m_ComprobanteBAL.CancelaComprobante(recInfo, tinfo.TipoOperacion = TipoOperacion.Pago)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                            End With
                        Catch
                        End Try
                    Next
                End If
            Catch ex As Exception
                Throw New Exception($"ActualizarEstatusCfdi: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Sends the acceptance of one supplier cancellation request to the PAC with the active
        ''' certificate, completes the folio consumption, commits, and only then records each answer
        ''' the PAC returns. Per-answer errors therefore surface after the commit, wrapped with this
        ''' method's prefix.
        ''' </summary>
        Public Sub AceptarCancelacion(UUID As String, Optional ByVal Motivo As String = "")
            Dim clink As CLS_CHKConnections = Nothing
            Try
                ' A blank UUID is rejected before any configuration or connection work.
                If String.IsNullOrWhiteSpace(UUID) Then
                    Throw New [Exception]("No se recibió el UUID de un comprobante para cancelar.")
                End If

                'Se carga el certificado
                m_CertificadoInfo = m_CertificateBAL.GetCertificadoActivo(Now)
                If m_CertificadoInfo Is Nothing Then
                    Throw New Exception("No fue posible cargar el Certificado. Verifique que este configurado.")
                End If
                'se realiza la carga de la configuración
                gGeneralConfig = m_GeneralConfigBAL.LoadGeneralConfiguracion()
                If gGeneralConfig Is Nothing Then
                    Throw New Exception("No fue posible cargar la configuración general.")
                End If

                Dim compaBAL As New CLS_CompaniaBAL()
                Dim compania As CLS_CompaniaInfo = compaBAL.GetCompaniaInfo()
                If compania Is Nothing Then
                    Throw New Exception("No fue posible cargar la configuración de la compañia. Verifique que este configurado.")
                End If

                'Clink y transacciones
                clink = New CLS_CHKConnections
                clink.StartConnectionsAndTransactions()

                'Verifica que esten todas las conexiones activas
                If clink.GetType.GetProperties.All(Function(p) p.GetValue(clink) Is Nothing) Then
                    Throw New Exception("Fallo al intentar conectar a la base de datos.")
                End If
                SqlHelper.CHKConnections = clink

                'Obtener el Siguente Folio de la Serie
                Dim sbal As New CLS_SerieBAL() With {.ConnectionString = Me.ConnectionString}
                ' The CANCREC series must exist. Its Serie and NextFolio are read once and used
                ' for every history detail saved from this answer.
                Dim sinfo As CLS_SerieInfo = sbal.GetSerieFolio(SeriesDefault.RecibidasCancelacion, 0, False)
                If sinfo Is Nothing Then
                    Throw New Exception($"No se encontró la serie {SeriesDefault.RecibidasCancelacion}.")
                End If
                Dim consumidosBAL As New CLS_FoliosConsumidos_BAL() With {.ConnectionString = Me.ConnectionString}
                Dim consumidosInfo As CLS_FoliosConsumidos_Info = Nothing
                Dim fcbal As New CLS_FoliosControlBAL() With {.ConnectionString = Me.ConnectionString}
                Dim fcInfo As New CLS_FoliosControlInfo()
                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    'Validar que haya Folios disponibles para generar esta cancelación
                    fcInfo = fcbal.GetFoliosControl()
                    If fcInfo Is Nothing OrElse (fcInfo.FolioConsumidos > fcInfo.FoliosComprados) Then
                        Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar.", SeriesDefault.RecibidasCancelacion))
                    End If
                    ' The consumption record is tagged as an accepted cancellation;
                    ' RechazarCancelacion uses the matching rejected tag.
                    consumidosInfo = consumidosBAL.CreateNewObject(compania.Rfc, compania.RazonSocial, "CANCELACION", "CANCELACION_ACEPTADA")
                End If

                'Conexion con facturatotal para aceptar cancelación
                Dim hand As New FacturaHandler
                Dim RecibidasAcepCancel As List(Of FacturaHandler.CfdiStatusInfo)
                Dim Credenciales As CLS_Credentials_Info
                ' Both branches request the same PAC credentials and the same acceptance service,
                ' so the configured consult PAC does not change the call.
                Select Case gGeneralConfig.PSECFDIconsultas
                    Case CLS_GeneralConfigInfo.ePSECFDI.DIverza
                        Credenciales = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.DIverza)
                        RecibidasAcepCancel = hand.InvoiceOneAceptaCancelacion(gGeneralConfig.CFDIEnProduccion, Credenciales.Username, Credenciales.Password, compania.Rfc, New String() {UUID}, m_CertificadoInfo.PfxFile, m_CertificadoInfo.PfxPassword)
                    Case Else
                        Credenciales = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.DIverza)
                        RecibidasAcepCancel = hand.InvoiceOneAceptaCancelacion(gGeneralConfig.CFDIEnProduccion, Credenciales.Username, Credenciales.Password, compania.Rfc, New String() {UUID}, m_CertificadoInfo.PfxFile, m_CertificadoInfo.PfxPassword)
                End Select

                If Not consumidosInfo Is Nothing AndAlso consumidosInfo.Id > 0 Then
                    ' The consumption record is completed with the PAC code from the credentials
                    ' and the UUID that was answered.
                    consumidosBAL.UpdateObject(consumidosInfo.Id, Credenciales.PacCode, UUID)
                End If

                ' The commit comes before the loop over the PAC answers.
                clink.CloseWithCommit()

                If Not RecibidasAcepCancel Is Nothing Then
                    'Actualizar lista de facturas con acuse
                    Dim dtDetalle As New CLS_ReceivedComprobanteDAO()
                    Dim cbook As New CLS_Book
                    Dim ExistBook As Boolean = cbook.ChkifBookExists("eFact_ReceivedCFD")
                    For Each CanceladaInfo As FacturaHandler.CfdiStatusInfo In RecibidasAcepCancel
                        ' The answer is normalized before comparison: Plazo vencido with
                        ' surrounding spaces becomes PLAZO_VENCIDO, apart from whatever
                        ' RemoveSpecialCharacters strips.
                        Dim EstatusCancel As String = Funciones.RemoveSpecialCharacters(CanceladaInfo.EstatusCancelacion.Trim.Replace(" ", "_")).ToUpper
                        Dim GeneraRecepcionPago As Boolean = False
                        ' A local cancellation record must exist for each UUID the PAC returns; a
                        ' Nothing here ends the method with an exception after the commit.
                        Dim CancelacionInfo As CLS_FacturasCancelacion_Info = m_CancelacionBAL.GetCancelacionInfo(CanceladaInfo.UUID)
                        ' ACEPTACION and PLAZO_VENCIDO both close the request as CANCELADO and
                        ' trigger the cancellation in Zalrevik and the received-invoice book. Only
                        ' an explicit acceptance records the current user as the one who answered.
                        ' Any other answer leaves the status fields unchanged but still adds a
                        ' history detail.
                        If EstatusCancel = "ACEPTACION" Then
                            GeneraRecepcionPago = True
                            CancelacionInfo.FechaCancelacion = CanceladaInfo.Fecha
                            CancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion
                            CancelacionInfo.MotivoCancelacion = Motivo
                            CancelacionInfo.UsuarioEstatus = gUsuario.Login
                            CancelacionInfo.Estatus = "CANCELADO"
                        ElseIf EstatusCancel = sEstatusCancelacion.PlazoVencido Then
                            GeneraRecepcionPago = True
                            CancelacionInfo.FechaCancelacion = CanceladaInfo.Fecha
                            CancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                            CancelacionInfo.MotivoCancelacion = Motivo
                            CancelacionInfo.Estatus = "CANCELADO"
                        End If

                        Dim det As New CLS_FacturasCancelacion_Info.DetailsInfo
                        With det
                            ' The detail takes its date from the PAC answer and always records
                            ' Diverza as the PAC, whatever the configured consult PAC.
                            .FechaConsulta_ = CanceladaInfo.Fecha
                            .Usuario_ = gUsuario.Login
                            .UUID_ = CancelacionInfo.UUID
                            .FolioSerie_ = sinfo.Serie
                            .FolioNumber_ = sinfo.NextFolio
                            .PSECFDI_ = CLS_GeneralConfigInfo.ePSECFDI.Diverza
                        End With

                        If CancelacionInfo.Details Is Nothing Then
                            CancelacionInfo.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                        End If
                        CancelacionInfo.Details.Add(det)

                        m_FacturasCancelacionBAL.Save(CancelacionInfo)
                        If GeneraRecepcionPago Then
                            'ActualizarEstatus de cancelacion de la factura recibida
                            If Not gGeneralConfig Is Nothing AndAlso gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                ' Unlike ActualizarEstatusCfdi, this path passes the acuse XML
                                ' from the PAC answer, so it is stored in gMaestra along with the
                                ' SAT date.
                                Dim comp As New CLS_ComprobanteInfo With {.UUID = CanceladaInfo.UUID, .AcuseCancelado = CanceladaInfo.AcuseXml, .CancelledOnSAT = CanceladaInfo.Fecha}
                                CancelarEnZalrevik(comp, gGeneralConfig.IdZalrevikProject, False)
                            End If
                            If ExistBook Then
                                Dim recInfo = dtDetalle.GetComprobante(CanceladaInfo.UUID)
                                If Not recInfo Is Nothing Then

                                    Dim tbal As New CLS_TipoComprobanteBAL
                                    Dim tinfo = tbal.GetTipoComprobante(recInfo.OperationType)

                                    m_ComprobanteBAL.CancelaComprobante(recInfo, tinfo.TipoOperacion = TipoOperacion.Pago)
                                End If
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                ' The rollback runs only if the ebook transaction still has a connection, and its
                ' own failure is ignored so the original error is reported.
                If Not clink Is Nothing Then
                    If Not clink.TransactionEbook.Connection Is Nothing Then
                        Try
                            clink.CloseWithRollBack()
                        Catch
                        End Try
                    End If
                End If
                Throw New [Exception]($"AceptarCancelacion: {ex.Message}")
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' Follows the same sequence as AceptarCancelacion but asks the PAC to reject. A RECHAZO
        ''' answer marks the request RechazoCancelacion, with the motive and the current user, and
        ''' leaves Estatus and the received-invoice book untouched. A PLAZO_VENCIDO answer closes
        ''' the request and runs the downstream cancellation as in an acceptance.
        ''' </summary>
        Public Sub RechazarCancelacion(UUID As String, Optional ByVal Motivo As String = "")
            Dim clink As CLS_CHKConnections = Nothing
            Try
                If String.IsNullOrWhiteSpace(UUID) Then
                    Throw New Exception("No se recibió el UUID de un comprobante para cancelar.")
                End If
                'Se carga el certificado
                m_CertificadoInfo = m_CertificateBAL.GetCertificadoActivo(Now)
                If m_CertificadoInfo Is Nothing Then
                    Throw New Exception("No se fue posible cargar el Certificado.")
                End If
                'se realiza la carga de la configuración
                gGeneralConfig = m_GeneralConfigBAL.LoadGeneralConfiguracion()
                If gGeneralConfig Is Nothing Then
                    Throw New Exception("No se fue posible cargar la configuración general.")
                End If

                Dim compaBAL As New CLS_CompaniaBAL()
                Dim compania As CLS_CompaniaInfo = compaBAL.GetCompaniaInfo()
                If compania Is Nothing Then
                    Throw New Exception("No fue posible cargar la configuración de la compañia. Verifique que este configurado.")
                End If

                'Clink y transacciones
                clink = New CLS_CHKConnections
                clink.StartConnectionsAndTransactions()

                'Verifica que esten todas las conexiones activas
                If clink.GetType.GetProperties.All(Function(p) p.GetValue(clink) Is Nothing) Then
                    Throw New Exception("Fallo al intentar conectar a la base de datos.")
                End If
                SqlHelper.CHKConnections = clink

                'Obtener el Siguente Folio de la Serie
                Dim sbal As New CLS_SerieBAL() With {.ConnectionString = Me.ConnectionString}
                Dim sinfo As CLS_SerieInfo = sbal.GetSerieFolio(SeriesDefault.RecibidasCancelacion, 0, False)
                If sinfo Is Nothing Then
                    Throw New Exception($"No se encontró la serie {SeriesDefault.RecibidasCancelacion}.")
                End If
                Dim consumidosBAL As New CLS_FoliosConsumidos_BAL() With {.ConnectionString = Me.ConnectionString}
                Dim consumidosInfo As CLS_FoliosConsumidos_Info = Nothing
                Dim fcbal As New CLS_FoliosControlBAL() With {.ConnectionString = Me.ConnectionString}
                Dim fcInfo As New CLS_FoliosControlInfo()
                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    'Validar que haya Folios disponibles para generar esta cancelación
                    fcInfo = fcbal.GetFoliosControl()
                    If fcInfo Is Nothing OrElse (fcInfo.FolioConsumidos > fcInfo.FoliosComprados) Then
                        ' The consumption record is tagged as a rejected cancellation.
                        Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar.", SeriesDefault.RecibidasConsultasCancelacion))
                    End If
                    consumidosInfo = consumidosBAL.CreateNewObject(compania.Rfc, compania.RazonSocial, "CANCELACION", "CANCELACION_RECHAZADA")
                End If

                'Conexion con facturatotal para rechazar cancelación
                Dim hand As New FacturaHandler
                Dim RecibidasRechaCancel As List(Of FacturaHandler.CfdiStatusInfo)
                Dim Credenciales As CLS_Credentials_Info
                Select Case gGeneralConfig.PSECFDIconsultas
                    Case CLS_GeneralConfigInfo.ePSECFDI.DIverza
                        Credenciales = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.DIverza)
                        RecibidasRechaCancel = hand.InvoiceOneRechazaCancelacion(gGeneralConfig.CFDIEnProduccion, Credenciales.Username, Credenciales.Password, compania.Rfc, New String() {UUID}, m_CertificadoInfo.PfxFile, m_CertificadoInfo.PfxPassword)
                    Case Else
                        Credenciales = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.DIverza)
                        RecibidasRechaCancel = hand.InvoiceOneRechazaCancelacion(gGeneralConfig.CFDIEnProduccion, Credenciales.Username, Credenciales.Password, compania.Rfc, New String() {UUID}, m_CertificadoInfo.PfxFile, m_CertificadoInfo.PfxPassword)
                End Select

                If Not consumidosInfo Is Nothing AndAlso consumidosInfo.Id > 0 Then
                    consumidosBAL.UpdateObject(consumidosInfo.Id, Credenciales.PacCode, UUID)
                End If

                clink.CloseWithCommit()

                If Not RecibidasRechaCancel Is Nothing Then
                    'Actualizar lista de facturas con Rechazo
                    Dim dtDetalle As New CLS_ReceivedComprobanteDAO()
                    Dim cbook As New CLS_Book
                    Dim ExistBook As Boolean = cbook.ChkifBookExists("eFact_ReceivedCFD")
                    For Each CanceladaInfo As FacturaHandler.CfdiStatusInfo In RecibidasRechaCancel
                        Dim EstatusCancel As String = Funciones.RemoveSpecialCharacters(CanceladaInfo.EstatusCancelacion.Trim.Replace(" ", "_")).ToUpper
                        Dim GeneraRecepcionPago As Boolean = False
                        Dim CancelacionInfo As CLS_FacturasCancelacion_Info = m_CancelacionBAL.GetCancelacionInfo(CanceladaInfo.UUID)
                        ' Only the RECHAZO and PLAZO_VENCIDO answers change status fields; any
                        ' other answer still gets a history detail and is saved as it was.
                        If EstatusCancel = sEstatusCancelacion.Rechazado Then
                            CancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.RechazoCancelacion
                            CancelacionInfo.MotivoCancelacion = Motivo
                            CancelacionInfo.UsuarioEstatus = gUsuario.Login
                        ElseIf EstatusCancel = sEstatusCancelacion.PlazoVencido Then
                            GeneraRecepcionPago = True
                            CancelacionInfo.FechaCancelacion = CanceladaInfo.Fecha
                            CancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                            CancelacionInfo.MotivoCancelacion = Motivo
                            CancelacionInfo.Estatus = "CANCELADO"

                        End If

                        Dim det As New CLS_FacturasCancelacion_Info.DetailsInfo
                        With det
                            .FechaConsulta_ = CanceladaInfo.Fecha
                            .Usuario_ = gUsuario.Login
                            .UUID_ = CancelacionInfo.UUID
                            .FolioSerie_ = sinfo.Serie
                            .FolioNumber_ = sinfo.NextFolio
                            .PSECFDI_ = CLS_GeneralConfigInfo.ePSECFDI.Diverza
                        End With

                        If CancelacionInfo.Details Is Nothing Then
                            CancelacionInfo.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                        End If
                        CancelacionInfo.Details.Add(det)

                        ' The save happens for every answer, including those whose status fields
                        ' were not changed.
                        m_FacturasCancelacionBAL.Save(CancelacionInfo)

                        'ActualizarEstatus de cancelacion de la factura recibida
                        If GeneraRecepcionPago Then
                            If Not gGeneralConfig Is Nothing AndAlso gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                Dim comp As New CLS_ComprobanteInfo With {.UUID = CanceladaInfo.UUID, .AcuseCancelado = CanceladaInfo.AcuseXml, .CancelledOnSAT = CanceladaInfo.Fecha}
                                CancelarEnZalrevik(comp, gGeneralConfig.IdZalrevikProject, False)
                            End If
                            If ExistBook Then
                                Dim recInfo = dtDetalle.GetComprobante(CanceladaInfo.UUID)
                                If Not recInfo Is Nothing Then

                                    Dim tbal As New CLS_TipoComprobanteBAL
                                    Dim tinfo = tbal.GetTipoComprobante(recInfo.OperationType)

                                    m_ComprobanteBAL.CancelaComprobante(recInfo, tinfo.TipoOperacion = TipoOperacion.Pago)
                                End If
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                If Not clink Is Nothing Then
                    If Not clink.TransactionEbook.Connection Is Nothing Then
                        Try
                            clink.CloseWithRollBack()
                        Catch
                        End Try
                    End If
                End If
                Throw New Exception($"RechazarCancelacion: {ex.Message}")
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' Fills in invoice data for requests that have no emisor yet. It tries the gMaestra table
        ''' of the Zalrevik project first and the received-invoice book second, and leaves a request
        ''' found in neither as it is. gGeneralConfig must already be loaded, because the project
        ''' connection comes from its IdZalrevikProject.
        ''' </summary>
        Public Sub AutoCompletarInformacionComprobantes()
            Try
                Dim facturasPorResponder As List(Of CLS_FacturasCancelacion_Info) = m_FacturasCancelacionBAL.GetCancelacionesPorResponderSinEmisor

                EnviarUUID = String.Empty
                If Not facturasPorResponder Is Nothing AndAlso facturasPorResponder.Count > 0 Then

                    Dim dtDetalle As New CLS_ReceivedComprobanteDAO()

                    'Checar si ya existe el libro de recibidos
                    Dim gMaestraConnection As String = MOD_Funciones.GetProjectConnectionString(gGeneralConfig.IdZalrevikProject)

                    Dim gMaestraBAL As New CLS_gMaestraBAL() With {.ConnectionString = gMaestraConnection}

                    Dim cbook As CLS_Book
                    Dim ExistBookCFDI As Boolean
                    Dim ExistBookgMaestra As Boolean
                    ' The same CLS_Book instance checks the received book on its default
                    ' connection first, and only then is pointed at the project database to check
                    ' gMaestra. Swapping these steps would check both books in the project
                    ' database.
                    cbook = New CLS_Book
                    ExistBookCFDI = cbook.ChkifBookExists("eFact_ReceivedCFD")
                    cbook.ConnectionString = gMaestraConnection
                    ExistBookgMaestra = cbook.ChkifBookExists("gMaestra")
                    For Each solicitud As CLS_FacturasCancelacion_Info In facturasPorResponder
                        Dim Ok As Boolean = False
                        If ExistBookgMaestra Then
                            ' The project connection is passed explicitly to the lookup as well as
                            ' being set on gMaestraBAL.
                            Dim gMaestra As CLS_gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(solicitud.UUID, gMaestraConnection)
                            If Not gMaestra Is Nothing Then

                                With solicitud
                                    ' The type is reduced to its first letter, uppercased; a type
                                    ' text starting with ingreso stores I. An empty type text
                                    ' makes Substring throw, and that ends the whole method.
                                    .TipoComprobante = gMaestra.TipoComprobante.ToString.Substring(0, 1).ToUpper
                                    .FechaEmision = gMaestra.FechaFacturacion
                                    .RFCEmisor = gMaestra.RFCEmisor  ' Solicitudes por responder siempre deben ser seleccionadas por el proveedor en el libro de comprobantes recibidos
                                    .RFCReceptor = gMaestra.RFCReceptor
                                    .FolioNumber = gMaestra.Folio
                                    .FolioSerie = gMaestra.Serie
                                    .Total = gMaestra.Total
                                    .EmisorRazonSocial = gMaestra.RazonSocialEmisor
                                    .ReceptorRazonSocial = gMaestra.RazonSocialReceptor
                                    ' All four local ids are reset to zero for gMaestra matches;
                                    ' only the received-book path fills them.
                                    .ComprobanteId = 0
                                    .ComprobanteBookId = 0
                                    .OperacionId = 0
                                    .OperacionBookId = 0
                                End With
                                ' Each match is saved right away, and Ok skips the received-book
                                ' lookup for this request.
                                m_FacturasCancelacionBAL.Save(solicitud)
                                Ok = True
                            End If
                        End If
                        If Not Ok Then
                            If ExistBookCFDI Then
                                Dim recInfo As CLS_ComprobanteInfo = dtDetalle.GetComprobante(solicitud.UUID)
                                If Not recInfo Is Nothing Then

                                    With solicitud
                                        ' Here the letter comes from the TypeCFD name of the
                                        ' operation type, without uppercasing; for example, Egreso
                                        ' gives E.
                                        .TipoComprobante = CType(m_ComprobanteDAO.GetCFDTypeByOperType(recInfo.OperationType), TypeCFD).ToString.Substring(0, 1)
                                        .FechaEmision = recInfo.InvoiceDate
                                        .RFCEmisor = recInfo.EmisorRFC ' Solicitudes por responder siempre deben ser seleccionadas por el proveedor en el libro de comprobantes recibidos
                                        .RFCReceptor = recInfo.ReceptorRfc
                                        .FolioNumber = recInfo.FolioNumber
                                        .FolioSerie = recInfo.FolioSeries
                                        .Total = recInfo.Total
                                        .ComprobanteId = recInfo.Id
                                        .ComprobanteBookId = recInfo.ComprobanteBookId
                                        .OperacionId = recInfo.OperationId
                                        .OperacionBookId = recInfo.OperationBookId
                                        .EmisorRazonSocial = recInfo.EmisorName
                                        .ReceptorRazonSocial = recInfo.ReceptorName
                                    End With

                                    m_FacturasCancelacionBAL.Save(solicitud)
                                End If
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                Throw New Exception($"AutoCompletarInformacionComprobantes: {ex.Message}")
            End Try
        End Sub
        ''' <summary>
        ''' Goes through the late-bound Interface2Zalrevik. When it is Nothing, or its runtime type
        ''' is not named CLS_Interface2Zalrevik, nothing happens and both ByRef flags keep the
        ''' caller's values. Calls with four arguments reach this overload; calls with three reach
        ''' the Shared one below.
        ''' </summary>
        Public Sub CancelarEnZalrevik(UUID As String, IdZalrevikProject As Integer, ByRef IsInZalrevik As Boolean, ByRef IsCancelledInZalrevik As Boolean)
            Try
                ' The project connection is resolved, and a satellite alert for Zalrevik aborts
                ' the call with the alert as the error message.
                If Not Interface2Zalrevik Is Nothing AndAlso Interface2Zalrevik.GetType.Name = "CLS_Interface2Zalrevik" Then
                    'Notificar a Zalrevik
                    Dim ConnectionString As String = MOD_Funciones.GetProjectConnectionString(IdZalrevikProject)

                    Dim AlertMsg As String = MOD_Funciones.GetSatelliteAlert(ConnectionString, "Zalrevik")
                    If AlertMsg IsNot Nothing Then
                        Throw New Exception(AlertMsg)
                    End If
                    If Not String.IsNullOrEmpty(UUID) Then
                        Try
                            Dim UsuarioId As Integer = 0
                            ' StartCancelacion is called by name on the late-bound object. Any
                            ' entry in the returned Hashtable counts as failure, with the error
                            ' text looked up under this UUID. Both flags turn True only when the
                            ' result is Nothing or empty; an empty UUID skips the call and leaves
                            ' them as they were.
                            Dim Users As Hashtable = Interface2Zalrevik.StartCancelacion(UUID, ConnectionString, Nothing, "Clientes", UsuarioId)
                            If Users IsNot Nothing AndAlso Users.Keys.Count > 0 Then
                                Throw New Exception(Users.Item(UUID))
                            End If
                            'Caso de Exito 
                            IsInZalrevik = True
                            IsCancelledInZalrevik = True
                        Catch ex As Exception
                            Throw New Exception(ex.Message)
                        End Try
                    End If
                End If
            Catch ex As Exception
                Throw New Exception($"CancelarEnZalrevik: {ex.Message}")
            End Try
        End Sub
        ''' <summary>
        ''' Marks the gMaestra row with this UUID as cancelled in the project database of
        ''' IdZalrevikProject, storing the acuse and the SAT cancellation date. ComprobanteInfo is
        ''' ByRef and receives the IsInZalrevik and IsCancelledInZalrevik flags. With ThrowException
        ''' False every error is swallowed, a satellite alert included.
        ''' </summary>
        Public Shared Sub CancelarEnZalrevik(ByRef ComprobanteInfo As CLS_ComprobanteInfo, IdZalrevikProject As Integer, Optional ByVal ThrowException As Boolean = True)
            ' IsInZalrevik is set only to False here, when no gMaestra row with a positive ID
            ' exists for the UUID. IsCancelledInZalrevik follows whether Save returned a value
            ' above zero.
            Try
                Dim ConnectionString As String = MOD_Funciones.GetProjectConnectionString(IdZalrevikProject)

                Dim AlertMsg As String = MOD_Funciones.GetSatelliteAlert(ConnectionString, "Zalrevik")
                If AlertMsg IsNot Nothing Then
                    Throw New Exception(AlertMsg)
                End If
                Dim gMaestraBAL As New CLS_gMaestraBAL() With {.ConnectionString = ConnectionString}
                Dim gMaestra As CLS_gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(ComprobanteInfo.UUID)
                If Not gMaestra Is Nothing AndAlso gMaestra.ID > 0 Then
                    gMaestra.Cancelado = True
                    gMaestra.Informacion = "Cancelado"
                    gMaestra.AcuseCancelado = ComprobanteInfo.AcuseCancelado
                    ComprobanteInfo.IsCancelledInZalrevik = (gMaestraBAL.Save(gMaestra) > 0)
                    'Fecha de Cancelacion SAT
                    gMaestra.FechaCambioEstatus = ComprobanteInfo.CancelledOnSAT
                    gMaestraBAL.ActualizarFechaCambioEstatus(gMaestra)
                Else
                    ComprobanteInfo.IsInZalrevik = False
                    ComprobanteInfo.IsCancelledInZalrevik = False

                End If
            Catch ex As Exception
                If ThrowException Then
                    Throw New Exception($"CancelarEnZalrevik: {ex.Message}")
                End If
            End Try
        End Sub
        ''' <summary>
        ''' Looks up the series by name and the operation id for the folio, then selects a branch
        ''' from the accounting-process setting. The method returns an empty string whenever it does
        ''' not throw, so the client consult logs nothing from it on success.
        ''' </summary>
        Public Function ContabilizarCancelacion(FolioSerie As String, FolioNumber As String) As String
            Try
                Dim IdOperacion As String = Nothing
                Dim SerieInfo As CLS_SerieInfo = m_SerieBAL.GetSeriesBySerie(FolioSerie)
                IdOperacion = m_OperacionBAL.GetOperacionByFolioNumber(SerieInfo, FolioNumber)
                'Se valida si la Operacion por cancelar es diferente de 0, significa que ya ha sido cancelada 
                If Not String.IsNullOrWhiteSpace(IdOperacion) AndAlso Not IdOperacion = "0" Then
                    Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                    Dim TipoComp As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)

                    Dim msg As String = String.Empty
                    If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                        If Not TipoComp Is Nothing Then
                            Select Case TipoComp.TipoCfd
                                Case TypeCFD.Ingreso
                                Case Else
                            End Select
                        End If
                    ElseIf gGeneralConfig.idCxCProcesoDeContabilizacion = 1 Then
                    ElseIf gGeneralConfig.idCxCProcesoDeContabilizacion = 2 Then
                    End If

                End If
                Return String.Empty
            Catch ex As Exception
                Throw New Exception($"ContabilizarCancelacion: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Returns Nothing for a missing comprobante or one without a positive Id, and the caller
        ''' treats that as nothing to log. A Nothing acuse compares equal to an empty string in
        ''' Visual Basic, so it is reported as not found just like an empty one.
        ''' </summary>
        Public Function EnviarAcuse(ComprobanteInfo As CLS_ComprobanteInfo) As String
            Try
                If Not ComprobanteInfo Is Nothing AndAlso ComprobanteInfo.Id > 0 Then
                    If Not If(IsDBNull(ComprobanteInfo.AcuseCancelado), "", ComprobanteInfo.AcuseCancelado) = "" Then

                        ' SendByMailSelector is called late-bound on InvoiceFunctions. A result
                        ' above zero is success; zero or a negative value is reported as a send
                        ' that ended with errors.
                        Dim result As Integer = InvoiceFunctions.SendByMailSelector(ComprobanteInfo)
                        If result > 0 Then
                            Return "El acuse de cancelación se envió correctamente."
                        End If
                        Return "El proceso de envío del acuse de cancelación finalizó con errores."
                    Else
                        Return "No se encontró el acuse de cancelación."
                    End If
                End If
                Return Nothing
            Catch ex As Exception
                Throw New Exception($"EnviarAcuse: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Mails the run log to the administrator addresses as an attached text file, using the
        ''' plain ConsultaCancelacionFacturas template as stored. An empty log, incomplete SMTP
        ''' settings, no valid address or a missing template each throw before anything is sent.
        ''' </summary>
        Public Function NotificarAdministrador(Mensajes As List(Of String)) As Boolean
            Try
                If Mensajes Is Nothing OrElse Not Mensajes.Count > 0 Then
                    Throw New Exception("No se ha recibido el resultado de la ejecución del proceso.")
                End If

                Dim config As New Estuder.DataLayer.CLS_CONFIG99
                ' SMTP settings and administrator addresses come from the CLS_CONFIG99
                ' configuration; server, login and password must be non-blank and the port
                ' positive.
                Dim oConfig As Estuder.EntityObjects.CLS_EstuderConfigurationInfo = config.GetConfig
                If oConfig Is Nothing Then
                    Throw New Exception("No se ha cargado correctamente la configuración del sistema. Verifique su configuración [F5].")
                ElseIf String.IsNullOrWhiteSpace(oConfig.SmtpServer) OrElse oConfig.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(oConfig.SmtpLogin) OrElse String.IsNullOrWhiteSpace(oConfig.SmtpPass) Then
                    Throw New Exception("No se ha configurado correctamente el protocolo para el envío de correos (SMTP). Verifique su configuración [F5].")
                End If

                Dim destinatario As New List(Of String)
                ' AdministratorEmail is split on semicolons with empty pieces dropped, and each
                ' piece is validated. A value with one valid address, an empty piece and a
                ' malformed address yields one recipient; zero recipients throw.
                Dim mails As String() = oConfig.AdministratorEmail.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                For i As Integer = 0 To mails.Length - 1
                    Dim mail As String = mails(i)
                    If Not String.IsNullOrWhiteSpace(mail) AndAlso CLS_Email.IsValidEmailAddress(mail) Then
                        destinatario.Add(mail)
                    End If
                Next i
                If Not destinatario.Count > 0 Then
                    Throw New Exception("No se ha configurado correctamente el correo del Administrador del sistema. Verifique su configuración [F5].")
                End If
                'Cargar el template de correo
                Dim mailTemnplate As New CLS_EmailTemplate
                Dim info As CLS_EmailTemplateInfo = mailTemnplate.GetEmailTemplate(EmailTemplateNames.ConsultaCancelacionFacturas)
                If info Is Nothing Then
                    Throw New Exception($"No se encontró la plantilla de correo: {EmailTemplateNames.ConsultaCancelacionFacturas}")
                End If

                Dim mensajesStr As String = String.Empty
                ' Lines are joined with CRLF, and the separator is added before a message whenever
                ' text already exists, even if that message is blank. For example, a, a blank line
                ' and b join as a, an empty line, then b.
                For Each msg As String In Mensajes
                    If Not String.IsNullOrWhiteSpace(mensajesStr) Then
                        mensajesStr += vbCrLf
                    End If
                    If Not String.IsNullOrWhiteSpace(msg) Then
                        mensajesStr += msg
                    End If
                Next
                'Cargar el archivo adjunto
                Dim archivos As New List(Of String)
                If Not String.IsNullOrWhiteSpace(mensajesStr) Then
                    ' The file lives under the current directory in eFactTMP, is overwritten on
                    ' every call and starts with the long date. It is attached only when the
                    ' joined log has text.
                    Dim directory As String = System.IO.Path.Combine(Environment.CurrentDirectory, "eFactTMP")
                    If Not System.IO.Directory.Exists(directory) Then
                        System.IO.Directory.CreateDirectory(directory)
                    End If
                    directory = System.IO.Path.Combine(directory, "ResultadoCancelacion.txt")
                    mensajesStr = String.Format("{0}{1}{2}", Now.ToString("D"), vbNewLine, mensajesStr)
                    System.IO.File.WriteAllText(directory, mensajesStr)
                    archivos.Add(directory)
                End If
                'Enviar el correo
                CLS_Email.SendEmailMessage(oConfig.SmtpServer, oConfig.SmtpPort, oConfig.SmtpLogin, oConfig.SmtpPass, info.EmailSender, info.DisplayName, destinatario, info.Subject, info.Body, False, True, archivos, oConfig.SmtpSSL)
                Return True
            Catch ex As Exception
                Throw New Exception("NotificarAdministrador: " & ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Uses the ConsultaCancelacionFacturas template only for sender, display name and subject;
        ''' the body is replaced by a short HTML note with the current date and time and the error
        ''' text inserted as given. An empty message returns False without reading any
        ''' configuration. Errors are rethrown with the NotificarAdministrador prefix, as in every
        ''' notification method in this class.
        ''' </summary>
        Public Function NotificarErrorAdministrador(Message As String) As Boolean
            Try
                If String.IsNullOrEmpty(Message) Then Return False
                Dim config As New Estuder.DataLayer.CLS_CONFIG99
                Dim oConfig As Estuder.EntityObjects.CLS_EstuderConfigurationInfo = config.GetConfig
                If oConfig Is Nothing Then
                    Throw New Exception("No se ha cargado correctamente la configuración del sistema. Verifique su configuración [F5].")
                ElseIf String.IsNullOrWhiteSpace(oConfig.SmtpServer) OrElse oConfig.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(oConfig.SmtpLogin) OrElse String.IsNullOrWhiteSpace(oConfig.SmtpPass) Then
                    Throw New Exception("No se ha configurado correctamente el protocolo para el envío de correos (SMTP). Verifique su configuración [F5].")
                End If

                Dim destinatario As New List(Of String)
                Dim mails As String() = oConfig.AdministratorEmail.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                For i As Integer = 0 To mails.Length - 1
                    Dim mail As String = mails(i)
                    If Not String.IsNullOrWhiteSpace(mail) AndAlso CLS_Email.IsValidEmailAddress(mail) Then
                        destinatario.Add(mail)
                    End If
                Next i
                If Not destinatario.Count > 0 Then
                    Throw New Exception("No se ha configurado correctamente el correo del Administrador del sistema. Verifique su configuración [F5].")
                End If
                'Cargar el template de correo
                Dim mailTemnplate As New CLS_EmailTemplate
                Dim info As CLS_EmailTemplateInfo = mailTemnplate.GetEmailTemplate(EmailTemplateNames.ConsultaCancelacionFacturas)
                If info Is Nothing Then
                    Throw New Exception($"No se encontró la plantilla de correo: {EmailTemplateNames.ConsultaCancelacionFacturas}")
                End If
                Dim bodyBuilder As New Text.StringBuilder
                bodyBuilder.AppendFormat("<h3><b>Consulta: {0}</b></h3>", Now.ToString("F"))
                bodyBuilder.AppendFormat("<p>Estimado Administrador,<br/>Ocurrio un error durante la consulta:<br/>{0}</p>", Message)
                Dim body As String = bodyBuilder.ToString
                If Not String.IsNullOrEmpty(body) Then
                    CLS_Email.SendEmailMessage(oConfig.SmtpServer, oConfig.SmtpPort, oConfig.SmtpLogin, oConfig.SmtpPass, info.EmailSender, info.DisplayName, destinatario, info.Subject, bodyBuilder.ToString, False, True, Nothing, oConfig.SmtpSSL)
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Throw New Exception("NotificarAdministrador: " & ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Sends the designed consult summary. It reads LastConsultedUUIDs of this same instance,
        ''' so on a fresh instance it always reports that no new requests were found. The table
        ''' comes from GetPlantilla over the given DataTable.
        ''' </summary>
        Public Function NotificarResumenCancelacionAdministrador(dt As DataTable) As Boolean
            Try
                Dim config As New Estuder.DataLayer.CLS_CONFIG99
                Dim oConfig As Estuder.EntityObjects.CLS_EstuderConfigurationInfo = config.GetConfig
                If oConfig Is Nothing Then
                    Throw New Exception("No se ha cargado correctamente la configuración del sistema. Verifique su configuración [F5].")
                ElseIf String.IsNullOrWhiteSpace(oConfig.SmtpServer) OrElse oConfig.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(oConfig.SmtpLogin) OrElse String.IsNullOrWhiteSpace(oConfig.SmtpPass) Then
                    Throw New Exception("No se ha configurado correctamente el protocolo para el envío de correos (SMTP). Verifique su configuración [F5].")
                End If

                Dim destinatario As New List(Of String)
                Dim mails As String() = oConfig.AdministratorEmail.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                For i As Integer = 0 To mails.Length - 1
                    Dim mail As String = mails(i)
                    If Not String.IsNullOrWhiteSpace(mail) AndAlso CLS_Email.IsValidEmailAddress(mail) Then
                        destinatario.Add(mail)
                    End If
                Next i
                If Not destinatario.Count > 0 Then
                    Throw New Exception("No se ha configurado correctamente el correo del Administrador del sistema. Verifique su configuración [F5].")
                End If
                'Cargar el template de correo
                Dim mailTemnplate As New CLS_EmailTemplate
                Dim info As CLS_EmailTemplateInfo = mailTemnplate.GetEmailTemplate(EmailTemplateNames.PlantillaDeCorreoConDiseñoConsulta)
                If info Is Nothing Then
                    Throw New Exception($"No se encontró la plantilla de correo: {EmailTemplateNames.PlantillaDeCorreoConDiseñoConsulta}")
                End If
                'Varaibles para enviar dentro de las plantillas
                Dim CBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                Dim mensajesSolicitudesCancelacion As String = String.Empty
                Dim NombreEmpresa As String = String.Empty
                Dim AdmProv As Object = "Administrador"
                If Not LastConsultedUUIDs Is Nothing AndAlso LastConsultedUUIDs.Count > 0 Then
                    mensajesSolicitudesCancelacion = "Se encontraron nuevas solicitudes de cancelación"
                Else
                    mensajesSolicitudesCancelacion = "No se encontraron nuevas solicitudes de cancelación."
                End If
                'Carga de variables en "Body" de la Plantilla
                info.Body = info.Body.Replace("@NombreEmpresa", CBAL.GetCompaniaInfo.RazonSocial)
                info.Body = info.Body.Replace("@FechaCompleta", FormatDateTime(Date.Now, DateFormat.LongDate))
                info.Body = info.Body.Replace("@AdmProv", AdmProv)
                info.Body = info.Body.Replace("@HoraCompleta", Date.Now.ToLongTimeString)
                info.Body = info.Body.Replace("@MSJSolicitudesCancelacion", mensajesSolicitudesCancelacion)

                info.Body = info.Body.Replace("@Tabla", GetPlantilla(dt))
                'Enviar el correo
                If Not String.IsNullOrEmpty(info.Body) Then
                    CLS_Email.SendEmailMessage(oConfig.SmtpServer, oConfig.SmtpPort, oConfig.SmtpLogin, oConfig.SmtpPass, info.EmailSender, info.DisplayName, destinatario, info.Subject, info.Body, False, True, Nothing, oConfig.SmtpSSL)
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Throw New Exception("NotificarAdministrador: " & ex.Message)
            End Try
        End Function
        Public Function NotificarRespuestaAProveedor(CancelacionInfo As CLS_FacturasCancelacion_Info, IsDecline As Boolean, Comments As String) As Boolean
            Try
                If CancelacionInfo Is Nothing Then
                    Throw New Exception("No se ha recibido el resultado de la ejecución del proceso.")
                End If

                Dim config As New Estuder.DataLayer.CLS_CONFIG99
                Dim oConfig As Estuder.EntityObjects.CLS_EstuderConfigurationInfo = config.GetConfig
                If oConfig Is Nothing Then
                    Throw New Exception("No se ha cargado correctamente la configuración del sistema. Verifique su configuración [F5].")
                ElseIf String.IsNullOrWhiteSpace(oConfig.SmtpServer) OrElse oConfig.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(oConfig.SmtpLogin) OrElse String.IsNullOrWhiteSpace(oConfig.SmtpPass) Then
                    Throw New Exception("No se ha configurado correctamente el protocolo para el envío de correos (SMTP). Verifique su configuración [F5].")
                End If

                Dim destinatario As New List(Of String)
                Dim mails As String() = CancelacionInfo.EmailEmisor.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                For i As Integer = 0 To mails.Length - 1
                    Dim mail As String = mails(i)
                    If Not String.IsNullOrWhiteSpace(mail) AndAlso CLS_Email.IsValidEmailAddress(mail) Then
                        destinatario.Add(mail)
                    End If
                Next i
                If Not destinatario.Count > 0 Then
                    Throw New Exception("No se ha recibido el correo del proveedor.")
                End If
                'Cargar el template de correo
                Dim mailTemnplate As New CLS_EmailTemplate
                Dim info As CLS_EmailTemplateInfo = mailTemnplate.GetEmailTemplate(If(IsDecline, EmailTemplateNames.RechazarCancelacionDeProveedor, EmailTemplateNames.AceptarCancelacionDeProveedor))
                If info Is Nothing Then
                    Throw New Exception($"No se encontró la plantilla de correo: {If(IsDecline, EmailTemplateNames.RechazarCancelacionDeProveedor, EmailTemplateNames.AceptarCancelacionDeProveedor)}")
                End If
                info.Body = info.Body.Replace("@UUID", CancelacionInfo.UUID)
                info.Body = info.Body.Replace("@RFCEMISOR", CancelacionInfo.RFCEmisor)
                info.Body = info.Body.Replace("@RFCRECEPTOR", CancelacionInfo.RFCReceptor)
                ' The dates are converted to text with the current culture. An unset date prints
                ' as the minimum date value, unlike GetPlantillaCancelacion, which leaves it
                ' blank.
                info.Body = info.Body.Replace("@FECHAEMISION", CancelacionInfo.FechaEmision)
                info.Body = info.Body.Replace("@TOTAL", CancelacionInfo.Total.ToString("C"))
                info.Body = info.Body.Replace("@FECHACANCELACION", CancelacionInfo.FechaCancelacion)
                info.Body = info.Body.Replace("@COMENTARIOS", Comments)

                info.Subject = info.Subject.Replace("@RFCRECEPTOR", CancelacionInfo.RFCReceptor)
                'Enviar el correo
                CLS_Email.SendEmailMessage(oConfig.SmtpServer, oConfig.SmtpPort, oConfig.SmtpLogin, oConfig.SmtpPass, info.EmailSender, info.DisplayName, destinatario, info.Subject, info.Body, False, True, Nothing, oConfig.SmtpSSL)
                Return True
            Catch ex As Exception
                Throw New Exception("NotificarAdministrador: " & ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Designed-template version with the same recipients and checks. The body gets company
        ''' name, long date, time, the greeting Proveedor, the one-row table from
        ''' GetPlantillaCancelacion and the comments; the subject is sent unchanged.
        ''' </summary>
        Public Function NotificarRespuestaAProveedorPlantilla(CancelacionInfo As CLS_FacturasCancelacion_Info, IsDecline As Boolean, Comments As String) As Boolean
            Try
                Dim NombreEmpresa As String = ""
                Dim mensajesSolicitudesCancelacion As String = ""
                Dim ComentarioEnTabla As String = ""
                Dim ComentarioAladoDeLaTabla As String = ""
                Dim AdmProv As Object = "Proveedor"

                If CancelacionInfo Is Nothing Then
                    Throw New Exception("No se ha recibido el resultado de la ejecución del proceso.")
                End If

                Dim config As New Estuder.DataLayer.CLS_CONFIG99
                Dim oConfig As Estuder.EntityObjects.CLS_EstuderConfigurationInfo = config.GetConfig
                If oConfig Is Nothing Then
                    Throw New Exception("No se ha cargado correctamente la configuración del sistema. Verifique su configuración [F5].")
                ElseIf String.IsNullOrWhiteSpace(oConfig.SmtpServer) OrElse oConfig.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(oConfig.SmtpLogin) OrElse String.IsNullOrWhiteSpace(oConfig.SmtpPass) Then
                    Throw New Exception("No se ha configurado correctamente el protocolo para el envío de correos (SMTP). Verifique su configuración [F5].")
                End If

                Dim destinatario As New List(Of String)
                Dim mails As String() = CancelacionInfo.EmailEmisor.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                For i As Integer = 0 To mails.Length - 1
                    Dim mail As String = mails(i)
                    If Not String.IsNullOrWhiteSpace(mail) AndAlso CLS_Email.IsValidEmailAddress(mail) Then
                        destinatario.Add(mail)
                    End If
                Next i
                If Not destinatario.Count > 0 Then
                    Throw New Exception("No se ha recibido el correo del proveedor.")
                End If
                'Cargar el template de correo
                Dim mailTemnplate As New CLS_EmailTemplate
                Dim info As CLS_EmailTemplateInfo = mailTemnplate.GetEmailTemplate(If(IsDecline, EmailTemplateNames.PlantillaDeCorreoConDiseñoRechazo, EmailTemplateNames.PlantillaDeCorreoConDiseñoAceptacion))
                If info Is Nothing Then
                    Throw New Exception($"No se encontró la plantilla de correo: {If(IsDecline, EmailTemplateNames.RechazarCancelacionDeProveedor, EmailTemplateNames.AceptarCancelacionDeProveedor)}")
                End If

                Dim CBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL

                info.Body = info.Body.Replace("@NombreEmpresa", CBAL.GetCompaniaInfo.RazonSocial)
                info.Body = info.Body.Replace("@FechaCompleta", FormatDateTime(Date.Now, DateFormat.LongDate))
                info.Body = info.Body.Replace("@AdmProv", AdmProv)
                info.Body = info.Body.Replace("@HoraCompleta", Date.Now.ToLongTimeString)
                info.Body = info.Body.Replace("@Tabla", GetPlantillaCancelacion(CancelacionInfo))
                info.Body = info.Body.Replace("@TextoComentario", Comments)

                'Enviar el correo
                CLS_Email.SendEmailMessage(oConfig.SmtpServer, oConfig.SmtpPort, oConfig.SmtpLogin, oConfig.SmtpPass, info.EmailSender, info.DisplayName, destinatario, info.Subject, info.Body, False, True, Nothing, oConfig.SmtpSSL)
                Return True
            Catch ex As Exception
                Throw New Exception("NotificarAdministrador: " & ex.Message)
            End Try
        End Function

#End Region

#End Region

#Region "Métodos Compartidos"
        ''' <summary>
        ''' Maps a status text to the enum after trimming, uppercasing, turning spaces into
        ''' underscores and applying RemoveSpecialCharacters; for example, En proceso becomes
        ''' EN_PROCESO and maps to EnProceso. Three of the accepted texts are literals not found in
        ''' sEstatusCancelacion. Anything unmatched returns Ninguno, and a Nothing argument throws
        ''' at Trim.
        ''' </summary>
        Public Shared Function GetEnumEstatusCancelacion(EstatusCancelacion As String) As CLS_ComprobanteInfo.eEstatusCancelacion
            Dim EstatusCancel As String = Funciones.RemoveSpecialCharacters(EstatusCancelacion.Trim.ToUpper.Replace(" ", "_"))
            Select Case EstatusCancel
                Case sEstatusCancelacion.Cancelado
                    Return CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
                Case sEstatusCancelacion.CanceladoSinAceptacion
                    Return CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoSinAceptacion
                Case sEstatusCancelacion.CanceladoConAceptacion
                    Return CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoConAceptacion
                Case "ACEPTACION_CANCELACION"
                    Return CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion
                Case sEstatusCancelacion.PlazoVencido
                    Return CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                Case sEstatusCancelacion.EnProceso
                    Return CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso
                Case "SOLICITUD_RECHAZADA"
                    Return CLS_ComprobanteInfo.eEstatusCancelacion.SolicitudRechazada
                Case "RECHAZO_CANCELACION"
                    Return CLS_ComprobanteInfo.eEstatusCancelacion.RechazoCancelacion
                Case Else
                    Return CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno
            End Select
        End Function

        ''' <summary>
        ''' Compares the normalized text with the enum member names themselves; for example, No
        ''' cancelable becomes NO_CANCELABLE. Anything else returns NINGUNO, and a Nothing argument
        ''' throws at Trim.
        ''' </summary>
        Public Shared Function GetEnumEsCancelable(EsCancelable As String) As CLS_ComprobanteInfo.eEsCancelable
            Dim EsCancelableStr As String = Funciones.RemoveSpecialCharacters(EsCancelable.Trim.ToUpper.Replace(" ", "_"))
            If EsCancelableStr = CLS_ComprobanteInfo.eEsCancelable.CANCELABLE_SIN_ACEPTACION.ToString Then
                Return CLS_ComprobanteInfo.eEsCancelable.CANCELABLE_SIN_ACEPTACION
            ElseIf EsCancelableStr = CLS_ComprobanteInfo.eEsCancelable.CANCELABLE_CON_ACEPTACION.ToString Then
                Return CLS_ComprobanteInfo.eEsCancelable.CANCELABLE_CON_ACEPTACION
            ElseIf EsCancelableStr = CLS_ComprobanteInfo.eEsCancelable.NO_CANCELABLE.ToString Then
                Return CLS_ComprobanteInfo.eEsCancelable.NO_CANCELABLE
            Else
                Return CLS_ComprobanteInfo.eEsCancelable.NINGUNO
            End If
        End Function

        ''' <summary>
        ''' Seeds seven notification templates, each only when no template with that name exists.
        ''' Stored templates, edited ones included, are never overwritten, so changing the texts
        ''' here affects only databases where a template is missing.
        ''' </summary>
        Public Shared Sub VerifyMailTemplate()
            Try
                'Se verifica si existe el template en la base de datos de Libreria de Correos, y se agrega en caso de no encontrarlo
                Dim ebal As New CLS_EmailTemplate
                Dim einfo As CLS_EmailTemplateInfo = ebal.GetEmailTemplate(EmailTemplateNames.ConsultaCancelacionFacturas)
                If einfo Is Nothing Then
                    einfo = New CLS_EmailTemplateInfo
                    With einfo
                        .Name = EmailTemplateNames.ConsultaCancelacionFacturas
                        .EmailSender = "notificaciones@empresa.example"
                        .DisplayName = "FACTURAK"
                        .Subject = "Consulta Cancelación Facturas"
                        .Body = "<P><FONT face=Arial>El proceso autómatico para consultar los comprobantes que están en proceso de cancelación se ha ejecutado. El resultado lo puede ver en el archivo adjunto.</FONT></P>"
                    End With
                    ebal.Save(einfo)
                End If
                einfo = ebal.GetEmailTemplate(EmailTemplateNames.SolicitudCancelacionFacturas)
                If einfo Is Nothing Then
                    einfo = New CLS_EmailTemplateInfo
                    With einfo
                        .Name = EmailTemplateNames.SolicitudCancelacionFacturas
                        .EmailSender = "notificaciones@empresa.example"
                        .DisplayName = "Cancelación de factura"
                        .Subject = "Solicitud de cancelación"
                        .Body = "<FONT face=Arial>" & _
                                "  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Estimado cliente:</SPAN><?xml:namespace prefix = ""o"" ns = ""urn:schemas-microsoft-com:office:office"" /><o:p></o:p></P>" & _
                                "  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Se le notifica que la factura que se&nbsp;incluye en este correo se encuentra en proceso de cancelación, por lo que se requiere su pronta respuesta.</SPAN></P>" & _
                                "  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Favor de revisar su buzón tributario para proceder a tomar una acción sobre esta petición.</SPAN></FONT></P>"
                    End With
                    ebal.Save(einfo)
                End If

                einfo = ebal.GetEmailTemplate(EmailTemplateNames.AceptarCancelacionDeProveedor)
                If einfo Is Nothing Then
                    einfo = New CLS_EmailTemplateInfo
                    With einfo
                        .Name = EmailTemplateNames.AceptarCancelacionDeProveedor
                        .EmailSender = "notificaciones@empresa.example"
                        .DisplayName = "Cancelación Acepatada"
                        ' The accept and reject bodies carry the placeholders
                        ' NotificarRespuestaAProveedor replaces: @UUID, @RFCEMISOR, @RFCRECEPTOR,
                        ' @FECHAEMISION, @TOTAL, @FECHACANCELACION and @COMENTARIOS. The subject
                        ' also carries @RFCRECEPTOR.
                        .Subject = "Aceptación de Cancelación de Factura [@RFCRECEPTOR]"
                        Dim Message As String = "<FONT face=Arial>" & _
                                "  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Estimado proveedor:</SPAN><?xml:namespace prefix = ""o"" ns = ""urn:schemas-microsoft-com:office:office"" /><o:p></o:p></P>" & _
                                "  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Se le notifica que ya fue ACEPTADA la cancelación de la factura que se incluye en este correo.</SPAN></P>"
                        Message &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Folio Fiscal:    @UUID          </SPAN></P>"
                        Message &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>RFC Emisor:      @RFCEMISOR     </SPAN></P>"
                        Message &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>RFC Receptor:    @RFCRECEPTOR   </SPAN></P>"
                        Message &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Fecha Emisión:   @FECHAEMISION  </SPAN></P>"
                        Message &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Total:           @TOTAL         </SPAN></P>"
                        Message &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Fecha Aceptación:@FECHACANCELACION    </SPAN></P>"
                        Message &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Comentarios:     @COMENTARIOS    </SPAN></P>"
                        Message &= "<BR><BR><P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Puede revisar su buzón tributario para confirmar esta información.</SPAN></FONT></P>"
                        .Body = Message
                    End With
                    ebal.Save(einfo)
                End If

                einfo = ebal.GetEmailTemplate(EmailTemplateNames.RechazarCancelacionDeProveedor)
                If einfo Is Nothing Then
                    einfo = New CLS_EmailTemplateInfo
                    With einfo
                        .Name = EmailTemplateNames.RechazarCancelacionDeProveedor
                        .EmailSender = "notificaciones@empresa.example"
                        .DisplayName = "Cancelación Rechazada"
                        .Subject = "Rechazo de Cancelación de Factura [@RFCRECEPTOR]"
                        Dim Message As String = "<FONT face=Arial>" & _
                            "  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Estimado proveedor:</SPAN><?xml:namespace prefix = ""o"" ns = ""urn:schemas-microsoft-com:office:office"" /><o:p></o:p></P>" & _
                            "  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Se le notifica que fue RECHAZADA la cancelación de la factura que se incluye en este correo.</SPAN></P> "
                        Message &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Folio Fiscal:    @UUID          </SPAN></P>"
                        Message &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>RFC Emisor:      @RFCEMISOR     </SPAN></P>"
                        Message &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>RFC Receptor:    @RFCRECEPTOR   </SPAN></P>"
                        Message &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Fecha Emisión:   @FECHAEMISION  </SPAN></P>"
                        Message &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Total:           @TOTAL         </SPAN></P>"
                        Message &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Fecha Rechazo:   @FECHACANCELACION    </SPAN></P>"
                        Message &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Comentarios:     @COMENTARIOS    </SPAN></P>"
                        Message &= "<BR><BR><P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Puede revisar su buzón tributario para confirmar esta información.</SPAN></FONT></P>"
                        .Body = Message
                    End With
                    ebal.Save(einfo)
                End If

                'Plantillas de Correo con Diseño
                einfo = ebal.GetEmailTemplate(EmailTemplateNames.PlantillaDeCorreoConDiseñoConsulta)
                If einfo Is Nothing Then
                    einfo = New CLS_EmailTemplateInfo
                    With einfo
                        .Name = EmailTemplateNames.PlantillaDeCorreoConDiseñoConsulta
                        .EmailSender = "notificaciones@empresa.example"
                        .DisplayName = "FACTURAK"
                        .Subject = "Consulta Cancelación Facturas"
                        ' The designed consult body holds @NombreEmpresa, @FechaCompleta,
                        ' @HoraCompleta, @AdmProv, @MSJSolicitudesCancelacion and @Tabla, the
                        ' names NotificarResumenCancelacionAdministrador replaces.
                        Dim Message As String = _
                            "
                            <FONT face=Arial> 
                            <BR> 
                            <div style='background-color:#2D3E6E; color: white; font-weight: bold; font-size:34px;text-align:center'>@NombreEmpresa </div>
                            <body marginheight=""50"" marginwidth=""100"">
 	                        <br><br><br>
 	                        <p  style='text-align:right;font-size:18px;'> @FechaCompleta  @HoraCompleta </p>
 	                        <br><br><br>
 	                        <p style='text-align:left;font-size:18px'>Estimado @AdmProv, </p> 	                         
 	                        <p  style='text-align:left;font-size:18px'>@MSJSolicitudesCancelacion </p> 	
                            <p  style='text-align:left;font-size:18px'>Resumen de Solicitudes de Cancelación: </p>                           
                            @Tabla
 	                        <br>                          
                            <p  style='text-align:left;font-size:18px'>Puede revisar su buzón Tributario para confirmar esta información</p>
                            </body>"

                        .Body = Message
                    End With
                    ebal.Save(einfo)
                End If

                einfo = ebal.GetEmailTemplate(EmailTemplateNames.PlantillaDeCorreoConDiseñoAceptacion)
                If einfo Is Nothing Then
                    einfo = New CLS_EmailTemplateInfo
                    With einfo
                        .Name = EmailTemplateNames.PlantillaDeCorreoConDiseñoAceptacion
                        .EmailSender = "notificaciones@empresa.example"
                        .DisplayName = "FACTURAK"
                        .Subject = "Aceptacion Cancelación Facturas"
                        ' The designed accept and reject bodies use @TextoComentario instead of
                        ' @COMENTARIOS and have no @MSJSolicitudesCancelacion, matching what
                        ' NotificarRespuestaAProveedorPlantilla replaces.
                        Dim Message As String = _
                            "
                            <FONT face=Arial> 
                            <div style='background-color:#2D3E6E; color: white; font-weight: bold; font-size:34px;text-align:center'>@NombreEmpresa </div>
                            <body marginheight=""50"" marginwidth=""100"">
 	                        <br><br><br>
 	                        <p  style='text-align:right;font-size:18px;'> @FechaCompleta  @HoraCompleta </p>
 	                        <br><br><br>
 	                        <p style='text-align:left;font-size:18px'>Estimado @AdmProv, </p>
 	                         
 	                        <p  style='text-align:left;font-size:18px'>Se le notifica que fue ACEPTADA la cancelación de la factura que se incluye en este correo. <br> </p>
                                        
                            @Tabla
 	                        <br>
                            <div style='background-color:#FAF0A0;  font-weight: bold; font-size: 18px; border: 1px solid #E8C424 ; border-radius: 0px;text-align:left; font-family:sans-serif'>Comentarios:@TextoComentario </div>
                            <p  style='text-align:left;font-size:18px'>Puede revisar su buzón Tributario para confirmar esta información</p>
                            </body>"

                        .Body = Message
                    End With
                    ebal.Save(einfo)
                End If

                einfo = ebal.GetEmailTemplate(EmailTemplateNames.PlantillaDeCorreoConDiseñoRechazo)
                If einfo Is Nothing Then
                    einfo = New CLS_EmailTemplateInfo
                    With einfo
                        .Name = EmailTemplateNames.PlantillaDeCorreoConDiseñoRechazo
                        .EmailSender = "notificaciones@empresa.example"
                        .DisplayName = "FACTURAK"
                        .Subject = "Rechazo Cancelación Facturas"
                        Dim Message As String = _
                            "
                            <FONT face=Arial> 
                            <div style='background-color:#2D3E6E; color: white; font-weight: bold; font-size:34px;text-align:center'>@NombreEmpresa </div>
                            <body marginheight=""50"" marginwidth=""100"">
 	                        <br><br><br>
 	                        <p  style='text-align:right;font-size:18px;'> @FechaCompleta  @HoraCompleta </p>
 	                        <br><br><br>
 	                        <p style='text-align:left;font-size:18px'>Estimado @AdmProv, </p>
 	                         
 	                        <p  style='text-align:left;font-size:18px'>Se le notifica que fue RECHAZADA la cancelación de la factura que se incluye en este correo. <br>  </p>
 	                            
                            @Tabla
 	                        <br>
                            <div style='background-color:#FAF0A0;  font-weight: bold; font-size: 18px; border: 1px solid #E8C424 ; border-radius: 0px;text-align:left; font-family:sans-serif'>Comentarios:@TextoComentario </div>
                            <p  style='text-align:left;font-size:18px'>Puede revisar su buzón Tributario para confirmar esta información</p>
                            </body>"

                        .Body = Message
                    End With
                    ebal.Save(einfo)
                End If

            Catch ex As Exception
                Throw New Exception($"VerifyMailTemplate: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Makes sure the CANC and CONS series exist for issued invoices. For each, it takes the
        ''' first invoice type whose direction is FacturasEmitidas and builds an inactive series
        ''' with a single folio range from 1 to 1,000,000. It saves the series when the book table
        ''' named after it is not registered, and otherwise only calls CheckFields on that table.
        ''' With no issued-direction type, nothing is created.
        ''' </summary>
        Public Shared Function VerifySeriesCancelacionEmitidas() As Boolean
            Try
                'Se verifica si existe la serie para cancelaciones de Emitidas, se agrega en caso de que no exista
                Dim TipoComprobanteInfo As New CLS_TipoComprobanteInfo With {.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas}
                Dim tdal As New DataLayer.CLS_TipoComprobanteDAO
                Dim dt As List(Of CLS_TipoComprobanteInfo) = tdal.FindBy(TipoComprobanteInfo)
                If Not dt Is Nothing AndAlso dt.Count > 0 Then
                    TipoComprobanteInfo = dt(0)
                    Dim SerieInfo As New CLS_SerieInfo
                    SerieInfo.Rfc = String.Empty
                    SerieInfo.Serie = SeriesDefault.Cancelacion '"CANC"
                    SerieInfo.ApprovalNumber = 1234
                    SerieInfo.ApprovalYear = Now.Year
                    SerieInfo.FirstFolio = 1
                    SerieInfo.LastFolio = 1000000
                    SerieInfo.SerialKey = "ABCD"
                    SerieInfo.Active = False
                    SerieInfo.OperationType = TipoComprobanteInfo.Id
                    Dim FolioInfo As New CLS_FoliosInfo
                    With FolioInfo
                        .ApprovalNumber = SerieInfo.ApprovalNumber
                        .ApprovalYear = SerieInfo.ApprovalYear
                        .FirstFolio = SerieInfo.FirstFolio
                        .LastFolio = SerieInfo.LastFolio
                        .SerialKey = "ABCD"
                    End With
                    SerieInfo.Folios.Add(FolioInfo)
                    ' The table name is built from the series, so CANC gives eFact_SCANC09; GetId
                    ' returning zero or less counts as not registered.
                    Dim TableName As String = $"eFact_S{SerieInfo.Serie}09"
                    Dim ChkIfExists As Integer = (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book).GetId(TableName)
                    If ChkIfExists <= 0 Then
                        Dim serieBAL As New CLS_SerieBAL
                        ' Saving with the second argument True is the path taken only for a table
                        ' that is not yet registered.
                        serieBAL.Save(SerieInfo, True)
                    Else
                        Dim OperacionDAO As New CLS_OperacionDAO
                        ' For an existing table only its fields are checked, so series settings
                        ' changed here do not reach a series that already exists.
                        OperacionDAO.CheckFields(TableName)
                    End If
                End If
                'Se verifica si existe la serie para consultas de Estatus de cancelación, se agrega en caso de que no exista
                TipoComprobanteInfo = New CLS_TipoComprobanteInfo With {.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas}
                dt = tdal.FindBy(TipoComprobanteInfo)
                If Not dt Is Nothing AndAlso dt.Count > 0 Then
                    TipoComprobanteInfo = dt(0)
                    Dim SerieInfo As New CLS_SerieInfo
                    SerieInfo.Rfc = String.Empty
                    SerieInfo.Serie = SeriesDefault.ConsultasCancelacion '"CONS"
                    SerieInfo.ApprovalNumber = 1234
                    SerieInfo.ApprovalYear = Now.Year
                    SerieInfo.FirstFolio = 1
                    SerieInfo.LastFolio = 1000000
                    SerieInfo.SerialKey = "ABCD"
                    SerieInfo.Active = False
                    SerieInfo.OperationType = TipoComprobanteInfo.Id
                    Dim FolioInfo As New CLS_FoliosInfo
                    With FolioInfo
                        .ApprovalNumber = SerieInfo.ApprovalNumber
                        .ApprovalYear = SerieInfo.ApprovalYear
                        .FirstFolio = SerieInfo.FirstFolio
                        .LastFolio = SerieInfo.LastFolio
                        .SerialKey = "ABCD"
                    End With
                    SerieInfo.Folios.Add(FolioInfo)
                    Dim TableName As String = $"eFact_S{SerieInfo.Serie}09"
                    Dim ChkIfExists As Integer = (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book).GetId(TableName)
                    If ChkIfExists <= 0 Then
                        Dim serieBAL As New CLS_SerieBAL
                        serieBAL.Save(SerieInfo, True)
                    Else
                        Dim OperacionDAO As New CLS_OperacionDAO
                        OperacionDAO.CheckFields(TableName)
                    End If
                End If

            Catch ex As Exception
                Throw New Exception($"VerifySeriesCancelacionEmitidas: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' Same procedure as for issued invoices, but the invoice type is the first with direction
        ''' FacturasRecibidas and the series are CANCREC and CONSREC. For example, the table for
        ''' CANCREC is eFact_SCANCREC09.
        ''' </summary>
        Public Shared Function VerifySeriesCancelacionRecibidas() As Boolean
            Try
                'Se verifica si existe la serie para cancelaciones, se agrega en caso de que no exista
                Dim TipoComprobanteInfo As New CLS_TipoComprobanteInfo With {.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas}
                Dim tdal As New DataLayer.CLS_TipoComprobanteDAO
                Dim dt As List(Of CLS_TipoComprobanteInfo) = tdal.FindBy(TipoComprobanteInfo)
                If Not dt Is Nothing AndAlso dt.Count > 0 Then
                    TipoComprobanteInfo = dt(0)
                    Dim SerieInfo As New CLS_SerieInfo
                    SerieInfo.Rfc = String.Empty
                    SerieInfo.Serie = SeriesDefault.RecibidasCancelacion '"CANCREC"
                    SerieInfo.ApprovalNumber = 1234
                    SerieInfo.ApprovalYear = Now.Year
                    SerieInfo.FirstFolio = 1
                    SerieInfo.LastFolio = 1000000
                    SerieInfo.SerialKey = "ABCD"
                    SerieInfo.Active = False
                    SerieInfo.OperationType = TipoComprobanteInfo.Id
                    Dim FolioInfo As New CLS_FoliosInfo
                    With FolioInfo
                        .ApprovalNumber = SerieInfo.ApprovalNumber
                        .ApprovalYear = SerieInfo.ApprovalYear
                        .FirstFolio = SerieInfo.FirstFolio
                        .LastFolio = SerieInfo.LastFolio
                        .SerialKey = "ABCD"
                    End With
                    SerieInfo.Folios.Add(FolioInfo)
                    ' AceptarCancelacion and RechazarCancelacion need the series created from this
                    ' block, and the supplier consult needs the CONSREC one created below.
                    Dim TableName As String = $"eFact_S{SerieInfo.Serie}09"
                    Dim ChkIfExists As Integer = (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book).GetId(TableName)
                    If ChkIfExists <= 0 Then
                        Dim serieBAL As New CLS_SerieBAL
                        serieBAL.Save(SerieInfo, True)
                    Else
                        Dim OperacionDAO As New CLS_OperacionDAO
                        OperacionDAO.CheckFields(TableName)
                    End If
                End If
                'Se verifica si existe la serie para consultas, se agrega en caso de que no exista
                TipoComprobanteInfo = New CLS_TipoComprobanteInfo With {.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas}
                dt = tdal.FindBy(TipoComprobanteInfo)
                If Not dt Is Nothing AndAlso dt.Count > 0 Then
                    TipoComprobanteInfo = dt(0)
                    Dim SerieInfo As New CLS_SerieInfo
                    SerieInfo.Rfc = String.Empty
                    SerieInfo.Serie = SeriesDefault.RecibidasConsultasCancelacion '"CONSREC"
                    SerieInfo.ApprovalNumber = 1234
                    SerieInfo.ApprovalYear = Now.Year
                    SerieInfo.FirstFolio = 1
                    SerieInfo.LastFolio = 1000000
                    SerieInfo.SerialKey = "ABCD"
                    SerieInfo.Active = False
                    SerieInfo.OperationType = TipoComprobanteInfo.Id
                    Dim FolioInfo As New CLS_FoliosInfo
                    With FolioInfo
                        .ApprovalNumber = SerieInfo.ApprovalNumber
                        .ApprovalYear = SerieInfo.ApprovalYear
                        .FirstFolio = SerieInfo.FirstFolio
                        .LastFolio = SerieInfo.LastFolio
                        .SerialKey = "ABCD"
                    End With
                    SerieInfo.Folios.Add(FolioInfo)
                    Dim TableName As String = $"eFact_S{SerieInfo.Serie}09"
                    Dim ChkIfExists As Integer = (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book).GetId(TableName)
                    If ChkIfExists <= 0 Then
                        Dim serieBAL As New CLS_SerieBAL
                        serieBAL.Save(SerieInfo, True)
                    Else
                        Dim OperacionDAO As New CLS_OperacionDAO
                        OperacionDAO.CheckFields(TableName)
                    End If
                End If

            Catch ex As Exception
                Throw New Exception($"VerifySeriesCancelacionRecibidas: {ex.Message}")
            End Try
        End Function
#End Region


    End Class

End Namespace
