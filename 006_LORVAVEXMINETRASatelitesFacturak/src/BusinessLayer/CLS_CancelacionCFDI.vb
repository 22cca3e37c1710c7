' Runs the cancellation life cycle of CFDI comprobantes. It asks the configured PAC for
' cancellation status, answers suppliers' cancellation requests, and carries each final status to
' the comprobante, the operation, gMaestra (Zalrevik), accounting and the mail steps.
' ObtenerEstatusDeCancelacion, AceptarCancelacion, RechazarCancelacion and the provider query each
' open a CLS_CHKConnections transaction and publish it in SqlHelper.CHKConnections. Each may
' record a consumed folio, and each saves CLS_FacturasCancelacion_Info records with a new detail.
' PAC status text is mapped through GetEnumEstatusCancelacion, and IsCancelled decides which
' statuses trigger downstream work, while the Notificar methods fill the mail templates that
' VerifyMailTemplate seeds.
Imports System.Reflection
Imports System.IO
Imports System.Text
Imports System.Xml
Imports cBase = LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CoreFoundation.Base
Imports cBook = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book
Imports cEntityBase = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityBase
Imports Common = LORVAVEX.PROCNASA.Funciones.Common
Imports LORVAVEX.PROCNASA.Funciones
Imports PROC = LORVAVEX.PROCNASA
Imports SqlHelper = LORVAVEX.PROCNASA.DataAccess.SqlHelper
Imports WsSmarter = CFDLib.PAC.WsSmarter
Imports System.Data.OleDb
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer
''' <summary>
''' Instances hold their BAL and DAO helpers and the UUID lists of the last run. The shared members
''' need no instance: the status helpers, the UUID-based CancelarEnZalrevik and the Verify* setup
''' methods. Several methods write the module-wide MOD_General.gGeneralConfig and
''' PROC.DataAccess.SqlHelper.CHKConnections, so every cancellation run in the same process reads
''' and replaces the same global values.
''' </summary>
Public Class CLS_CancelacionCFDI

#Region " Constants "

    ''' <summary>
    ''' These are the names that the Notificar methods pass to CLS_EmailTemplate.GetEmailTemplate.
    ''' VerifyMailTemplate creates a default template under each of these seven names when none
    ''' exists. If a constant is renamed, the lookup no longer finds the stored template, and a
    ''' fresh default is created under the new name.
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

    ''' <summary>
    ''' Series codes whose folios number the cancellation details. CANC and CONS serve issued
    ''' invoices in ObtenerEstatusDeCancelacion. CANCREC and CONSREC serve received ones in
    ''' AceptarCancelacion, RechazarCancelacion and ConsultarRespuestasPendientesAProveedores. The
    ''' VerifySeriesCancelacion methods create these series from the same literal codes, so a change
    ''' here has to be made there too.
    ''' </summary>
    Public Structure SeriesDefault
        Public Const Cancelacion As String = "CANC"
        Public Const ConsultasCancelacion As String = "CONS"
        Public Const RecibidasCancelacion As String = "CANCREC"
        Public Const RecibidasConsultasCancelacion As String = "CONSREC"
    End Structure

    ''' <summary>
    ''' Cancellation status strings in upper-case underscore form, the same shape
    ''' GetEnumEstatusCancelacion produces while normalizing PAC text. Rechazado is RECHAZO, the
    ''' value RechazarCancelacion compares the normalized PAC answer against.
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

    Public Enum ComercioDigitalEstatusCancelacion

        ''' <summary>
        ''' El comercio digital lo toma como cancelado para recepciones de pagos.
        ''' </summary>
        ''' <remarks></remarks>
        Cancelado = 0

        ''' <summary>
        ''' EnProceso, el comercia digital lo toma como no cancelado
        ''' </summary>
        ''' <remarks></remarks>
        EnProceso = 901

        ''' <summary>
        ''' Rechazado, el comercia digital lo toma como no cancelado 
        ''' </summary>
        ''' <remarks></remarks>
        Rechazado = 902

        ''' <summary>
        ''' No cancelable: el comerio digital la toma como cancelado
        ''' </summary>
        ''' <remarks></remarks>
        NoCancelable = 903
    End Enum

#End Region

#Region " Class Objects Declarations "
    'Ebook
    Private m_OperacionBAL As CLS_OperacionBAL
    ''' <summary>
    ''' m_OperacionDAO writes the cancelled flags and dates of the operation in
    ''' ConsultarRespuestasPendientesDeClientes. m_OperacionBAL, declared just before it, finds the
    ''' operation by folio for ContabilizarCancelacion.
    ''' </summary>
    Private m_OperacionDAO As CLS_OperacionDAO
    ''' <summary>
    ''' Writes the comprobante's cancellation status and acuse after each status query in
    ''' ConsultarRespuestasPendientesDeClientes.
    ''' </summary>
    Private m_ComprobanteDAO As CLS_ComprobanteDAO
    ''' <summary>
    ''' Loads comprobantes by Id and book, and stores PAC results through
    ''' SetComprobanteEstatusCancelacion. It also cancels received comprobantes locally with
    ''' CancelaComprobante, including from the parallel tasks of ActualizarEstatusCfdi.
    ''' </summary>
    Private m_ComprobanteBAL As CLS_ComprobanteBAL


    ''' <summary>
    ''' m_CancelacionBAL and m_FacturasCancelacionBAL are two separate instances of the same class.
    ''' The methods below use either one to load and save cancellation records.
    ''' </summary>
    Private m_CancelacionBAL As CLS_FacturasCancelacion_BAL
    ''' <summary>
    ''' Active certificate, loaded with GetCertificadoActivo(Now) by
    ''' ConsultarRespuestasPendientesDeClientes, AceptarCancelacion and RechazarCancelacion.
    ''' ObtenerEstatusDeCancelacion reads it for the ComercioDigital request without loading it. It
    ''' must therefore already have been set on this instance by one of those methods.
    ''' </summary>
    Private m_CertificadoInfo As CLS_CertificadoInfo
    ''' <summary>
    ''' Created with the field rather than in the constructor. It looks up the CANC and CONS series
    ''' and their next folio, and the series of an invoice for ContabilizarCancelacion.
    ''' </summary>
    Private m_SerieBAL As New CLS_SerieBAL
    Private m_CertificateBAL As CLS_CertificadoBAL
    ''' <summary>
    ''' Reloads the general configuration. The Consultar*, AceptarCancelacion and
    ''' RechazarCancelacion methods reassign MOD_General.gGeneralConfig from it at their start, so
    ''' each of those runs uses the stored settings as they are at that moment.
    ''' </summary>
    Private m_GeneralConfigBAL As CLS_GeneralConfigBAL
    ''' <summary>
    ''' Supplies the company RFC and razón social for the provider query, where the company is the
    ''' receptor being asked to answer.
    ''' </summary>
    Private m_CompaniaBAL As CLS_CompaniaBAL
    Private m_FacturasCancelacionBAL As CLS_FacturasCancelacion_BAL
#End Region

#Region " Properties "

    ''' <summary>
    ''' Untyped and late-bound; CancelarEnZalrevik by UUID does nothing unless this is set.
    ''' </summary>
    Public Property Interface2Zalrevik
    ''' <summary>
    ''' Late-bound object used by EnviarAcuse through SendByMailSelector. It must be set before an
    ''' acuse can be sent. Its return value is read as a number, and only a value greater than zero
    ''' counts as sent.
    ''' </summary>
    Public Property InvoiceFunctions

    ''' <summary>
    ''' The property has no initializer, so the constructor always fills it with the system
    ''' connection string. Callers may replace it afterwards. It is handed to the series,
    ''' folio-control, folio-consumption and company objects that the methods create.
    ''' </summary>
    Public Property ConnectionString As String
    ''' <summary>
    ''' The only place this class touches it is AutoCompletarInformacionComprobantes, which resets
    ''' it to an empty string.
    ''' </summary>
    Public Property EnviarUUID As String

    ''' <summary>
    ''' UUIDs handled by the last ConsultarRespuestasPendientesDeClientes or
    ''' ConsultarRespuestasPendientesAProveedores run. Both set it to Nothing first, so it stays
    ''' Nothing when a run finds nothing or fails before the list is built.
    ''' </summary>
    Private m_LastConsultedUUIDs As List(Of String)

    ''' <summary>
    ''' NotificarResumenCancelacionAdministrador reads it to choose between the found and the
    ''' not-found message. A non-empty list counts as new requests.
    ''' </summary>
    Public ReadOnly Property LastConsultedUUIDs As List(Of String)
        Get
            Return m_LastConsultedUUIDs
        End Get
    End Property

    ''' <summary>
    ''' Every UUID the PAC returned in ConsultarRespuestasPendientesAProveedores. It is copied
    ''' before SolicitudesCanceladasVencidas removes the already-stored ones from that list, so it
    ''' can hold more UUIDs than LastConsultedUUIDs.
    ''' </summary>
    Private m_TotalLastConsultedUUIDs As List(Of String)

    Public ReadOnly Property TotalLastConsultedUUIDs As List(Of String)
        Get
            Return m_TotalLastConsultedUUIDs
        End Get
    End Property

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Creates the helper objects and loads the general configuration at construction. The If
    ''' Nothing guards always pass here, because none of these fields has an initializer.
    ''' </summary>
    Public Sub New()
        ' ConnectionString is still empty at this point, so this always takes
        ' PROC.GLOBAL.CONFIG.SystemConnectionString.
        If String.IsNullOrWhiteSpace(ConnectionString) Then ConnectionString = PROC.[GLOBAL].CONFIG.SystemConnectionString
        If m_GeneralConfigBAL Is Nothing Then m_GeneralConfigBAL = New CLS_GeneralConfigBAL
        ' Writes a module-level value that every instance shares. The Consultar*,
        ' AceptarCancelacion and RechazarCancelacion methods reload it later.
        MOD_General.gGeneralConfig = m_GeneralConfigBAL.LoadGeneralConfiguracion()
        If m_CompaniaBAL Is Nothing Then m_CompaniaBAL = New CLS_CompaniaBAL
        If m_FacturasCancelacionBAL Is Nothing Then m_FacturasCancelacionBAL = New CLS_FacturasCancelacion_BAL
        If m_CertificateBAL Is Nothing Then m_CertificateBAL = New CLS_CertificadoBAL
        If m_ComprobanteBAL Is Nothing Then m_ComprobanteBAL = New CLS_ComprobanteBAL
        If m_ComprobanteDAO Is Nothing Then m_ComprobanteDAO = New CLS_ComprobanteDAO
        If m_CancelacionBAL Is Nothing Then m_CancelacionBAL = New CLS_FacturasCancelacion_BAL
        If m_OperacionDAO Is Nothing Then m_OperacionDAO = New CLS_OperacionDAO
        If m_OperacionBAL Is Nothing Then m_OperacionBAL = New CLS_OperacionBAL
    End Sub

#End Region

#Region " Shared Methods "

#Region " Comprobantes Emitidos "

    ''' <summary>
    ''' Five statuses count as cancelled: Cancelado, CanceladoSinAceptacion, CanceladoConAceptacion,
    ''' AceptacionCancelacion and PlazoVencido. EnProceso, SolicitudRechazada, RechazoCancelacion
    ''' and Ninguno return False. A pending or rejected request therefore never starts the
    ''' downstream updates in ConsultarRespuestasPendientesDeClientes and never takes a CANC folio
    ''' in ObtenerEstatusDeCancelacion.
    ''' </summary>
    Public Shared Function IsCancelled(ByVal EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion)
        Try
            If EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado OrElse
           EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoSinAceptacion OrElse
           EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoConAceptacion OrElse
           EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion OrElse
           EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Throw New Exception($"IsCancelled: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Returns the display label for a status, used in log lines and in the GetPlantilla table.
    ''' Ninguno is shown as Vigente. Any value outside the listed members returns an empty string,
    ''' which leaves the table cell blank.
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
            Case Else
                Return String.Empty
        End Select
    End Function

#End Region

#End Region

#Region " Instance Methods "

#Region " Comprobantes Emitidos "

    ''' <summary>
    ''' Returns False while the invoice still has live dependants. One case is a related document
    ''' for this serie, folio and UUID that has a UUID and is not cancelled at SAT. The other is a
    ''' payment receipt row whose PUUID is set and whose IsCancelled is False. Only when neither
    ''' check finds a match does it return True.
    ''' </summary>
    Public Function EsCancelable(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        Try
            Dim bkDAO As New DataLayer.CLS_DocumentoRelacionDAO
            ' The UUID is embedded in an SQL text fragment. Doubling single quotes keeps the
            ' quoted literal closed, and a Nothing UUID becomes an empty string, so the fragment
            ' is still well formed.
            Dim lstDocRel = bkDAO.GetDocumentosRelacionTableBySerieAndFolio(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, $"and UUID = '{If(ComprobanteInfo.UUID, "").Replace("'", "''")}'")
            If lstDocRel IsNot Nothing AndAlso lstDocRel.Count > 0 Then
                For Each DocumentoRelacionInfo In lstDocRel
                    Dim current As New CLS_ComprobanteInfo
                    current.Id = CInt(DocumentoRelacionInfo.ComprobanteId)
                    current.ComprobanteBookId = CInt(DocumentoRelacionInfo.ComprobanteBookId)
                    current = m_ComprobanteBAL.GetComprobante(current)
                    ' Related documents without a UUID, or already cancelled at SAT, do not block
                    ' the cancellation. The first blocking one returns at once, without checking
                    ' the payment receipts.
                    If current IsNot Nothing AndAlso (Not String.IsNullOrWhiteSpace(current.UUID)) AndAlso (Not current.isCancelledSAT) Then
                        Return False
                    End If
                Next
            End If

            'Revisar recepción de pagos
            Dim rp_bal As New Complementos.CLS_RecepcionPagosBAL
            ' Payment receipt rows linked to this UUID. PUUID is read as text and IsCancelled with
            ' CBool, so a DBNull IsCancelled on a row with a PUUID throws and surfaces as an
            ' EsCancelable exception.
            Dim dt = rp_bal.GetComprobantesByUUID(ComprobanteInfo.UUID)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                For Each r As DataRow In dt.Rows
                    Dim puuid = r.Item("PUUID").ToString
                    If (Not String.IsNullOrWhiteSpace(puuid)) AndAlso (Not CBool(r.Item("IsCancelled"))) Then
                        Return False
                    End If
                Next
            End If
            Return True

        Catch ex As Exception
            Throw New Exception($"EsCancelable: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Acceptance is never required for totals of 5000 or less, for nómina, egreso, traslado, pago
    ''' or retención types, for the two listed receptor RFCs, or within 72 hours of stamping;
    ''' otherwise it is required. Example: 5000.00 returns False, while 5000.01 goes on to the type
    ''' checks.
    ''' </summary>
    Public Function RequiereAceptacion(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Boolean

        Try
            Dim Result As Boolean = False

            If ComprobanteInfo.Total <= 5000 Then Return False

            Dim tBAL As New CLS_TipoComprobanteBAL
            ' The type is looked up by the comprobante's OperationType. A Nothing result throws on
            ' the next check and is rethrown with the method prefix.
            Dim tInfo As CLS_TipoComprobanteInfo = tBAL.GetTipoComprobante(ComprobanteInfo.OperationType)

            If tInfo.TipoCfd = TypeCFD.Nomina Then Return False
            If tInfo.TipoCfd = TypeCFD.Egreso Then Return False
            If tInfo.TipoCfd = TypeCFD.Traslado Then Return False
            If tInfo.IsRetencion OrElse tInfo.TipoCfd = TypeCFD.Pago Then Return False

            If ComprobanteInfo.ReceptorRfc = "XAXX010101000" Then Return False
            If ComprobanteInfo.ReceptorRfc = "XEXX010101000" Then Return False

            ' Worked example: an invoice stamped Monday at 10:00 and checked Thursday at 09:00, 71
            ' hours later, gives a limit of Thursday 10:00. That limit is later than now, so
            ' Compare returns 1 and the result is False. From Thursday 10:00 onwards, Compare
            ' returns 0 or -1 and acceptance is required.
            Dim ContraStuff = ComprobanteInfo.FechaTimbrado.AddHours(72)
            Dim Comp = Date.Compare(ContraStuff, Now)
            Return Comp <= 0

        Catch ex As Exception
            Throw New Exception($"RequiereAceptacion: {ex.Message}")
        End Try

    End Function

#End Region

#End Region

#Region " Conversiones "

    ''' <summary>
    ''' Maps PAC status text to the enum. The text is trimmed, upper-cased and has its spaces turned
    ''' into underscores before RemoveSpecialCharacters runs, so " En proceso " is EN_PROCESO at
    ''' that point. The cleaned result must equal a case label exactly, or Ninguno is returned. A
    ''' Nothing argument throws on Trim.
    ''' </summary>
    Public Shared Function GetEnumEstatusCancelacion(ByVal EstatusCancelacion As String) As CLS_ComprobanteInfo.eEstatusCancelacion
        Dim EstatusCancelacionStr As String = PROC.Funciones.RemoveSpecialCharacters(EstatusCancelacion.Trim.ToUpper.Replace(" ", "_"))
        Select Case EstatusCancelacionStr
            Case "CANCELADO" : Return CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
            Case "CANCELADO_SIN_ACEPTACION" : Return CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoSinAceptacion
            Case "CANCELADO_CON_ACEPTACION" : Return CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoConAceptacion
            Case "ACEPTACION_CANCELACION" : Return CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion
            Case "PLAZO_VENCIDO" : Return CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
            Case "EN_PROCESO" : Return CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso
            Case "SOLICITUD_RECHAZADA" : Return CLS_ComprobanteInfo.eEstatusCancelacion.SolicitudRechazada
            Case "RECHAZO_CANCELACION" : Return CLS_ComprobanteInfo.eEstatusCancelacion.RechazoCancelacion
            Case Else : Return CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno
        End Select
    End Function

    ''' <summary>
    ''' Uses the same normalization as GetEnumEstatusCancelacion, then compares with the enum member
    ''' names through ToString. Before RemoveSpecialCharacters runs, "No cancelable" is
    ''' NO_CANCELABLE. Anything that matches no member gives NINGUNO.
    ''' </summary>
    Public Shared Function GetEnumEsCancelable(ByVal EsCancelable As String) As CLS_ComprobanteInfo.eEsCancelable
        Dim EsCancelableStr As String = PROC.Funciones.RemoveSpecialCharacters(EsCancelable.Trim.ToUpper.Replace(" ", "_"))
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
    ''' Esta estructura de tabla es usada para notificar al administrador los resultados de la consulta de cancelaciones.
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <returns></returns>
    Public Function GetPlantilla(ByVal dt As DataTable) As String
        ' Builds the HTML table that NotificarResumenCancelacionAdministrador puts in place of
        ' @Tabla. The DataTable needs the columns FechaEmision, Total, RFCEmisor,
        ' EmisorRazonSocial, UUID and EstatusCancelacion. A missing column, or a DBNull Total or
        ' EstatusCancelacion, makes the indexer or the conversion throw, and the error is rethrown
        ' with the method name.
        Try
            Dim sb As New System.Text.StringBuilder
            Dim fechatimbraado As Date = Nothing
            Dim fechatimbraadostring As String

            sb.AppendLine("<center><table width='1582' border='1' style='font-size:18px; font-family:arial ;color: black; text-align:center'>")
            sb.AppendLine("  <tr  bgcolor='#2D3E6E'>")
            sb.AppendLine("    <td width='145' style='color: #fff'" & " >" & "<b " & ">RFC Emisor</b>" & "</td>")
            sb.AppendLine("    <td width='187' style='color: #fff'" & " >" & "<b " & ">Razon Social</b>" & "</td>")
            sb.AppendLine("    <td width='153' style='color: #fff'" & " >" & "<b " & ">UUID</b>" & "</td>")
            sb.AppendLine("    <td width='46' style='color: #fff'" & " >" & "<b " & ">Monto</b>" & "</td>")
            sb.AppendLine("    <td width='192' style='color: #fff'" & " >" & "<b " & ">Fecha Timbrado</b>" & "</td>")
            sb.AppendLine("    <td width='192' style='color: #fff'" & ">" & "<b " & "><p>Estatus de Cancelacion</b></p>" & "</td>")
            sb.AppendLine("  </tr>")

            ' Writes one row for each DataTable row, in table order. An empty table still yields
            ' the header row and the closing tags.
            For Each r As System.Data.DataRow In dt.Rows

                ' A blank FechaEmision leaves the date cell empty. Otherwise the text is parsed
                ' with CDate and shown as a short date in the current culture.
                If String.IsNullOrWhiteSpace(r("FechaEmision").ToString) Then
                    fechatimbraadostring = ""
                Else
                    fechatimbraado = CDate(r("FechaEmision").ToString)
                    fechatimbraadostring = fechatimbraado.ToShortDateString.ToString
                End If
                sb.AppendLine("  <tr>")
                ' Total is converted with CDbl and rendered with the C format, so the currency
                ' symbol and separators follow the current culture.
                Dim totalmontostring As Double = CDbl(r("Total"))

                sb.AppendLine($"    <td style='font-size:16px; font-family:arial ' width='145'>{r("RFCEmisor").ToString}</td>")
                sb.AppendLine($"    <td style='font-size:16px; font-family:arial ' width='187'>{r("EmisorRazonSocial").ToString}</td>")
                sb.AppendLine($"    <td style='font-size:16px; font-family:arial ' width='153'>{r("UUID").ToString}</td>")
                sb.AppendLine($"    <td style='font-size:16px; font-family:arial ' width='46'>{totalmontostring.ToString("C")}</td>")
                sb.AppendLine($"    <td style='font-size:16px; font-family:arial ' width='192'><p>{fechatimbraadostring}</p></td>")
                ' The stored integer is turned back into the enum. An unknown value renders as an
                ' empty cell through GetEstatusCancelacion.
                sb.AppendLine($"    <td style='font-size:16px; font-family:arial ' width='192'>{GetEstatusCancelacion(CInt(r("EstatusCancelacion")))}</td>")
                sb.AppendLine("  </tr>")

            Next
            sb.AppendLine("</table>")
            sb.AppendLine("</center>")
            Return sb.ToString

        Catch ex As Exception
            Throw New Exception($"GetPlantilla: {ex.Message}")
        End Try
    End Function

    Public Function GetPlantillaCancelacion(ByVal CancelacionInfo As EntityObjects.CLS_FacturasCancelacion_Info) As String
        Try
            Dim fechatimbraadostring As String

            ' Date.MinValue is treated as having no date, so an unset FechaEmision prints an empty
            ' cell rather than the minimum date.
            If Date.Compare(Date.MinValue, CancelacionInfo.FechaEmision) = 0 Or
            String.IsNullOrWhiteSpace(CancelacionInfo.FechaEmision) Then
                fechatimbraadostring = String.Empty
            Else
                fechatimbraadostring = CancelacionInfo.FechaEmision.ToShortDateString.ToString
            End If

            Dim sb As New System.Text.StringBuilder
            sb.AppendLine("<center><table width='1582' border='1' style='font-size:18px; font-family:arial ;color: black; text-align:center'>")
            sb.AppendLine("  <tr bgcolor='#2D3E6E'>")
            sb.AppendLine("    <td  width='145'" & "style=""color:white""" & "><b>Folio Fiscal</b>" & "</td>")
            sb.AppendLine("    <td  width='187'" & "style=""color:white""" & "><b>RFC Receptor</b>" & "</td>")
            sb.AppendLine("    <td  width='153'" & "style=""color:white""" & "><b>Razon Social Receptor</b>" & "</td>")
            sb.AppendLine("    <td  width='192'" & "style=""color:white""" & "><b>Fecha Timbrado</b>" & "</td>")
            sb.AppendLine("    <td  width='46'" & "style=""color:white""" & "><b>Monto</b>" & "</td>")
            sb.AppendLine("    <td  width='192'" & "style=""color:white""" & "><b><p>Fecha Rechazo</b></p>" & "</td>")
            sb.AppendLine("  </tr>")
            sb.AppendLine("  <tr>")

            ' UUID, RFCReceptor and ReceptorRazonSocial must not be Nothing, because ToString is
            ' called on each of them.
            sb.AppendLine($"    <td style=' font-size:16px;font-family:arial ' width='145'>{CancelacionInfo.UUID.ToString}</td>")
            sb.AppendLine($"    <td style=' font-size:16px;font-family:arial ' width='187'>{CancelacionInfo.RFCReceptor.ToString}</td>")
            sb.AppendLine($"    <td style=' font-size:16px;font-family:arial ' width='153'>{CancelacionInfo.ReceptorRazonSocial.ToString}</td>")
            sb.AppendLine($"    <td style=' font-size:16px;font-family:arial ' width='192'>{fechatimbraadostring}</td>")
            sb.AppendLine($"    <td style=' font-size:16px;font-family:arial ' width='46'>{CancelacionInfo.Total.ToString("C")}</td>")
            ' The last column holds the date the mail is built, not a date stored on the record.
            sb.AppendLine($"    <td style=' font-size:16px;font-family:arial ' width='192'>{Date.Now.ToShortDateString.ToString}</td>")
            sb.AppendLine("  </tr>")
            sb.AppendLine("</table>")
            sb.AppendLine("</center>")
            Return sb.ToString

        Catch ex As Exception
            Throw New Exception($"GetPlantillaCancelacion: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Queries every cancellation still waiting for the customer's answer. For each one found
    ''' cancelled, it updates the operation and comprobante, the invoice control, Zalrevik,
    ''' accounting and the acuse email. Returns False if any status query failed; other per-UUID
    ''' failures are only logged in Mensajes.
    ''' </summary>
    Public Function ConsultarRespuestasPendientesDeClientes(ByVal Horas As Integer, ByRef Mensajes As List(Of String), Optional ByVal UUIDs As List(Of String) = Nothing, Optional ByVal ThrowExceptions As Boolean = False, Optional ByVal splash As DevExpress.XtraSplashScreen.SplashScreenManager = Nothing) As Boolean
        ' Actualizado becomes the return value. NvoDocCancel and DocCancel receive the ByRef flags
        ' of the instance CancelarEnZalrevik and are declared once for the whole loop.
        Dim Actualizado As Boolean = True
        Dim NvoDocCancel As Boolean
        Dim DocCancel As Boolean

        ' Mensajes is ByRef, so a caller that passes Nothing gets back a new list holding the log
        ' lines.
        If Mensajes Is Nothing Then Mensajes = New List(Of String)

        Try
            ' Cleared before anything can fail, so a run that throws early leaves
            ' LastConsultedUUIDs as Nothing.
            m_LastConsultedUUIDs = Nothing

            ' The certificate is loaded here so that ObtenerEstatusDeCancelacion can read
            ' m_CertificadoInfo for the ComercioDigital call. A missing certificate fails the
            ' whole run before any UUID is processed.
            m_CertificadoInfo = m_CertificateBAL.GetCertificadoActivo(Now)
            If m_CertificadoInfo Is Nothing Then
                Throw New Exception("No se fue posible cargar el Certificado.")
            End If

            MOD_General.gGeneralConfig = m_GeneralConfigBAL.LoadGeneralConfiguracion()
            If MOD_General.gGeneralConfig Is Nothing Then
                Throw New Exception("No se fue posible cargar la configuración general.")
            End If

            Dim lista As List(Of EntityObjects.CLS_FacturasCancelacion_Info) = Nothing

            ' Without UUIDs, the pending client responses are selected using the Horas argument.
            ' With UUIDs, only those records are loaded. Both paths filter by
            ' RespuestaPendienteDeCliente and EnProceso.
            If UUIDs Is Nothing OrElse UUIDs.Count <= 0 Then
                lista = m_CancelacionBAL.GetEntityObjects(EntityObjects.CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente, CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso, Horas)
            Else
                lista = m_CancelacionBAL.GetCancelacionesInfo(UUIDs, EntityObjects.CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente, CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso)
            End If

            If lista IsNot Nothing AndAlso lista.Count > 0 Then
                Mensajes.Add(String.Format("{0} - Cancelaciones pendientes por respuesta de clientes: {1}", Now.ToString("HH:mm:ss:fff"), lista.Count))

                ' Created only when there is something to process. Each UUID is added before its
                ' status query, so UUIDs whose query fails are listed too.
                m_LastConsultedUUIDs = New List(Of String)

                For Each CancelacionInfo In lista
                    Dim EsCancelado As Boolean = False
                    Dim AcuseXml As String = String.Empty
                    Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing

                    Mensajes.Add(String.Format("{0} - Procesando comprobante. {1}{2}: {3}", Now.ToString("HH:mm:ss:fff"), CancelacionInfo.FolioSerie, CancelacionInfo.FolioNumber, CancelacionInfo.UUID))
                    m_LastConsultedUUIDs.Add(CancelacionInfo.UUID)

                    ' First stage: reload the comprobante and ask the PAC. A failure sets
                    ' Actualizado to False. With ThrowExceptions, it ends the loop and is caught
                    ' and rethrown again by the outer catch. Without it, EsCancelado stays False,
                    ' so the later stages skip every cancellation step for this UUID.
                    Try
                        'Obtener estatus de cancelación del comprobante
                        ComprobanteInfo = New CLS_ComprobanteInfo
                        ComprobanteInfo.Id = CancelacionInfo.ComprobanteId
                        ComprobanteInfo.ComprobanteBookId = CancelacionInfo.ComprobanteBookId
                        ' GetComprobante replaces the probe object, so from here on
                        ' ComprobanteInfo is whatever the BAL returns for that Id and book.
                        ComprobanteInfo = m_ComprobanteBAL.GetComprobante(ComprobanteInfo)

                        ' ObtenerEstatusDeCancelacion runs its own transaction, saves a consulta
                        ' detail and returns the status it stored on ComprobanteInfo.
                        CancelacionInfo.EstatusCancelacion = ObtenerEstatusDeCancelacion(ComprobanteInfo, CancelacionInfo, AcuseXml, splash)
                        EsCancelado = IsCancelled(CancelacionInfo.EstatusCancelacion)
                        Mensajes.Add(String.Format("{0} - Estatus de cancelación: {1}", Now.ToString("HH:mm:ss:fff"), GetEstatusCancelacion(CancelacionInfo.EstatusCancelacion)))

                    Catch ex As Exception
                        Mensajes.Add(String.Format("{0} - {1}", Now.ToString("HH:mm:ss:fff"), ex.Message))
                        Actualizado = False
                        If ThrowExceptions Then Throw New Exception(ex.Message)
                    End Try

                    ' Second stage: persist the outcome. Estatus starts as VIGENTE and switches to
                    ' CANCELADO only when IsCancelled accepted the status.
                    Try
                        'Actualizar estatus y fecha de cancelación en facturasEmitidas
                        CancelacionInfo.Estatus = "VIGENTE"

                        If EsCancelado Then
                            CancelacionInfo.FechaCancelacion = Now
                            CancelacionInfo.Estatus = "CANCELADO"
                            ' The cancellation record is updated through UpdateEstatusCancelacion
                            ' only when the status is not Ninguno.
                            If CancelacionInfo.EstatusCancelacion <> CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno Then

                                'Salvar registro de consulta
                                m_CancelacionBAL.UpdateEstatusCancelacion(CancelacionInfo)
                            End If

                            'Guarda el folio de cancelación SAT
                            Dim xAcuseXml As New XmlDocument
                            ' The acuse must be well-formed XML whose root Acuse element carries a
                            ' Fecha attribute. An empty or differently shaped document throws here
                            ' and is logged by the catch below. The operation and the comprobante
                            ' are then not updated for this UUID.
                            xAcuseXml.LoadXml(AcuseXml)
                            ' That Fecha becomes CancelledOnSAT on both the operation and the
                            ' comprobante, while CancelledOn takes the local time of this run.
                            Dim xFechaCancelacion As Date = CDate(xAcuseXml.SelectSingleNode("/Acuse/@Fecha").Value)

                            'Actualiza la operación (Facturas_Emitidas/Facturas_Personaline)
                            Dim Operacion As New CLS_OperacionInfo
                            Operacion.Id = CancelacionInfo.OperacionId
                            Operacion.BookId = CancelacionInfo.OperacionBookId
                            Operacion.IsCancelled = True
                            Operacion.IsCancelledonSAT = True
                            Operacion.CancelledOn = Now
                            Operacion.CancelledOnSAT = xFechaCancelacion
                            ' Marks the operation as cancelled both locally and at SAT, with the
                            ' two dates set above.
                            m_OperacionDAO.UpdateStatusCanceladoCFDI(Operacion)

                            ComprobanteInfo.IsCancelled = True
                            ComprobanteInfo.CancelledOn = Now
                            ComprobanteInfo.isCancelledSAT = True
                            ComprobanteInfo.CancelledOnSAT = xFechaCancelacion
                        End If

                        ' Runs for cancelled and non-cancelled results alike, so a query that
                        ' returned EnProceso still writes that status and any acuse to the
                        ' comprobante.
                        If ComprobanteInfo IsNot Nothing Then
                            If Not String.IsNullOrWhiteSpace(AcuseXml) Then
                                ComprobanteInfo.AcuseCancelado = AcuseXml
                            End If
                            ' Only non-negative enum values are written to the comprobante through
                            ' UpdateStatusComprobante.
                            If CancelacionInfo.EstatusCancelacion >= 0 Then
                                ComprobanteInfo.EstatusCancelacion = CancelacionInfo.EstatusCancelacion
                                m_ComprobanteDAO.UpdateStatusComprobante(ComprobanteInfo)
                            End If

                        End If

                    Catch ex As Exception
                        Mensajes.Add(String.Format("{0} - {1}", Now.ToString("HH:mm:ss:fff"), ex.Message))
                    End Try

                    ' Third stage: the invoice-control entry is deleted first. Only when Delete
                    ' returns True does CLS_FacturakServiceProxy send CancelaCFDI with the emisor
                    ' RFC and the UUID. Errors are logged without touching Actualizado.
                    Try
                        'Pedir al servicio de respuestas que marque la cancelación, vigencia o estatus actualizado. Para volver a consultar.
                        If EsCancelado AndAlso (New Interfaces.CLS_InvoiceControlBAL).Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.EmisorRFC) Then
                            Dim ProxyServices As New CLS_FacturakServiceProxy
                            ProxyServices.CancelaCFDI(ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID)
                        End If

                    Catch ex As Exception
                        Mensajes.Add(String.Format("{0} - {1}", Now.ToString("HH:mm:ss:fff"), ex.Message))
                    End Try

                    'Actualizar estatus en Zalrevik (gMaestra)
                    If EsCancelado AndAlso MOD_General.gGeneralConfig IsNot Nothing Then
                        ' The Zalrevik step and the accounting and acuse steps below run only for
                        ' a cancelled result with a loaded configuration. The inner check adds the
                        ' project-id test. Errors are collected in ex_ and logged, so they never
                        ' stop the accounting and acuse steps.
                        If MOD_General.gGeneralConfig.IsAutomaticSending2Zalrevik Then
                            Dim ex_ As String = String.Empty
                            Try
                                ' A Zalrevik project id of 0 or less skips Zalrevik without any
                                ' message.
                                If MOD_General.gGeneralConfig IsNot Nothing AndAlso MOD_General.gGeneralConfig.IdZalrevikProject > 0 AndAlso MOD_General.gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                    CancelarEnZalrevik(ComprobanteInfo.UUID, MOD_General.gGeneralConfig.IdZalrevikProject, NvoDocCancel, DocCancel)
                                End If
                                ' DocCancel becomes True only after a StartCancelacion call that
                                ' returned no error entries.
                                If DocCancel Then
                                    Mensajes.Add(String.Format("{0} - Cancelado en Zalrevik.", Now.ToString("HH:mm:ss:fff")))
                                End If
                            Catch ex As Exception
                                ex_ = ex.Message
                            End Try
                            If Not String.IsNullOrWhiteSpace(ex_) Then
                                Mensajes.Add(String.Format("{0} - {1}", Now.ToString("HH:mm:ss:fff"), ex_))
                            End If
                        End If

                        'Contabilizar Cancelación
                        If MOD_General.gGeneralConfig.CxCContabilizaAutomatica Then
                            ' ContabilizarCancelacion returns an empty string when nothing was
                            ' posted. Any non-empty result, success text included, is logged as it
                            ' is.
                            Dim ex_c As String = String.Empty
                            Try
                                ex_c = ContabilizarCancelacion(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber)
                            Catch ex As Exception
                                ex_c = ex.Message
                            End Try

                            If Not String.IsNullOrWhiteSpace(ex_c) Then
                                Mensajes.Add(String.Format("{0} - {1}", Now.ToString("HH:mm:ss:fff"), ex_c))
                            End If
                        End If

                        'Enviar acuse de cancelación
                        If MOD_General.gGeneralConfig.IsAutoSendAcuse Then
                            ' Runs only when IsAutoSendAcuse is on. The receptor email of the
                            ' cancellation record is copied onto the comprobante before sending.
                            ' EnviarAcuse's message is logged whether it reports success or
                            ' failure.
                            Dim ex_c As String = String.Empty
                            Try
                                ComprobanteInfo.Email = CancelacionInfo.EmailReceptor
                                ex_c = EnviarAcuse(ComprobanteInfo)
                            Catch ex As Exception
                                ex_c = ex.Message
                            End Try

                            If Not String.IsNullOrWhiteSpace(ex_c) Then
                                Mensajes.Add(String.Format("{0} - {1}", Now.ToString("HH:mm:ss:fff"), ex_c))
                            End If
                        End If

                    End If

                Next

            Else
                ' Logged when the selection returned Nothing or an empty list.
                Mensajes.Add(String.Format("{0} - Cancelaciones pendientes por respuesta de clientes: 0", Now.ToString("HH:mm:ss:fff")))
            End If

        Catch ex As Exception
            ' Setup failures (certificate, configuration, selection) and per-UUID failures
            ' rethrown under ThrowExceptions end up here.
            Mensajes.Add(String.Format("{0} - ConsultarRespuestasPendientesDeClientes: {1}", Now.ToString("HH:mm:ss:fff"), ex.Message))
            Actualizado = False
            If ThrowExceptions Then Throw New Exception(ex.Message)

        End Try

        ' True only when the setup and every status query succeeded.
        Return Actualizado

    End Function

    ''' <summary>
    ''' Asks the PAC which cancellation requests still await this company's answer as receptor.
    ''' Stored pending requests that are missing from that answer are closed as PlazoVencido, and
    ''' each new UUID is saved as a pending record with a CONSREC detail. Mensajes must be a list
    ''' the caller already holds, since the lines are added to it. Any exception rolls back, is
    ''' logged and returns False, unless ThrowExceptions rethrows it.
    ''' </summary>
    Public Function ConsultarRespuestasPendientesAProveedores(ByVal Mensajes As List(Of String), Optional ByVal ThrowExceptions As Boolean = False) As Boolean

        Dim DataManager As PROC.Clases.CLS_CHKConnections = Nothing

        Try
            m_LastConsultedUUIDs = Nothing

            'Actualizar estatus de cancelación de los CFDIs enviados anteriormente
            ActualizarEstatusCfdi(EntityObjects.CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor)

            ' ActualizarEstatusCfdi has just refreshed the stored requests from SAT, outside the
            ' transaction opened below. The configuration is reloaded only afterwards, so that
            ' refresh used whatever gGeneralConfig was already set.
            MOD_General.gGeneralConfig = m_GeneralConfigBAL.LoadGeneralConfiguracion()
            If MOD_General.gGeneralConfig Is Nothing Then
                Throw New Exception("No fue posible cargar la configuración general.")
            End If

            'Cargar datos de configuración de la compañía (Datos emisor)
            Dim CompaniaInfo As CLS_CompaniaInfo = m_CompaniaBAL.GetCompaniaInfo()
            If CompaniaInfo Is Nothing Then Throw New Exception("No fue posible cargar la configuración de la compañia. Verifique que esté configurado.")
            If String.IsNullOrWhiteSpace(CompaniaInfo.Rfc) Then Throw New Exception("No está configurado el RFC de la compañia.")

            'Crear instancia
            Dim moHandler As New CFDLib.Bussines.FacturaHandler()
            Dim Result As List(Of String) = Nothing

            DataManager = New PROC.Clases.CLS_CHKConnections
            DataManager.StartConnectionsAndTransactions()
            ' Reflection check: if every public property of the manager is still Nothing after
            ' StartConnectionsAndTransactions, no connection was opened, and the method fails
            ' before calling the PAC.
            If DataManager.GetType().GetProperties().All(Function(p) p.GetValue(DataManager) Is Nothing) Then Throw New System.Exception("Fallo al intentar conectar a la base de datos.")
            ' Publishes the open manager in the shared SqlHelper.CHKConnections property,
            ' replacing any manager that was set there before.
            PROC.DataAccess.SqlHelper.CHKConnections = DataManager

            'Prepara y valida Serie y Folio
            Dim serie_bal As New CLS_SerieBAL() With {.ConnectionString = Me.ConnectionString}
            ' Only the serie and its NextFolio are read. Every detail saved in this run gets that
            ' same NextFolio.
            Dim serie_info As CLS_SerieInfo = serie_bal.GetSerieFolio(SeriesDefault.RecibidasConsultasCancelacion, 0, False)

            If serie_info Is Nothing Then Throw New Exception($"No se encontró la serie {SeriesDefault.RecibidasConsultasCancelacion}.")

            'Registra el folio consumido
            Dim folio_consumido_bal As New CLS_FoliosConsumidos_BAL
            Dim folios_consumidos_info As CLS_FoliosConsumidos_Info = Nothing

            Dim foliocontrol_bal As New CLS_FoliosControlBAL() With {.ConnectionString = Me.ConnectionString}
            Dim foliocontrol_info As New CLS_FoliosControlInfo

            ' Folio availability is checked, and a consumption record created, only when
            ' CFDIEnProduccion is set. The record is created before the PAC call and completed
            ' with the PAC code afterwards.
            If MOD_General.gGeneralConfig.CFDIEnProduccion Then
                foliocontrol_info = foliocontrol_bal.GetFoliosControl
                ' The check fails only when FolioConsumidos is greater than FoliosComprados. Equal
                ' counts still pass: 100 bought and 100 consumed goes ahead.
                If (foliocontrol_info Is Nothing) OrElse (foliocontrol_info.FolioConsumidos > foliocontrol_info.FoliosComprados) Then Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar.", SeriesDefault.RecibidasConsultasCancelacion))
                folios_consumidos_info = folio_consumido_bal.CreateNewObject(CompaniaInfo.Rfc, CompaniaInfo.RazonSocial, "CONSULTA", "CANCELACIONES_PENDIENTES")
            End If

            Dim PacCredentialsInfo As CFDLib.PacService.CLS_Credentials_Info = Nothing

            'Ejecuta la solicitud en el proveedor de servicios de timbrado
            Select Case MOD_General.gGeneralConfig.PSECFDIconsultas
                Case CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                    PacCredentialsInfo = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne)
                    Result = moHandler.InvoiceOneCancelacionesPendientesPorResponder(MOD_General.gGeneralConfig.CFDIEnProduccion, PacCredentialsInfo.Username, PacCredentialsInfo.Password, CompaniaInfo.Rfc)
                Case CLS_GeneralConfigInfo.ePSECFDI.Sw_Smarter
                    PacCredentialsInfo = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.Sw_Smarter)
                    Result = moHandler.WsSmarterSolicitudesPendientes(MOD_General.gGeneralConfig.CFDIEnProduccion, PacCredentialsInfo.Username, PacCredentialsInfo.Password, CompaniaInfo.Rfc)
                Case Else
                    PacCredentialsInfo = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne)
                    Result = moHandler.InvoiceOneCancelacionesPendientesPorResponder(MOD_General.gGeneralConfig.CFDIEnProduccion, PacCredentialsInfo.Username, PacCredentialsInfo.Password, CompaniaInfo.Rfc)
            End Select

            ' A Nothing answer is treated as having no pending requests, so the rest of the method
            ' still runs with an empty list.
            If Result Is Nothing Then Result = New List(Of String)

            ' The consumption record is completed only if it was created with a positive Id, which
            ' happens only in production mode.
            If (folios_consumidos_info IsNot Nothing) AndAlso (folios_consumidos_info.Id > 0) Then
                folio_consumido_bal.UpdateObject(folios_consumidos_info.Id, PacCredentialsInfo.PacCode, String.Empty)
            End If

            'Salvar datos de las cancelaciones pendientes por responder
            m_TotalLastConsultedUUIDs = (From x In Result Select x).ToList
            ' SolicitudesCanceladasVencidas removes from Result every UUID already stored as
            ' pending, so Result and LastConsultedUUIDs keep only new requests. Example: A and B
            ' are stored and the PAC returns A and C. A is removed from the list, B is saved as
            ' PlazoVencido and CANCELADO, and only C is saved by the loop below.
            SolicitudesCanceladasVencidas(Result)
            m_LastConsultedUUIDs = Result

            Dim TotalAprovar As Integer = 0
            ' TotalAprovar counts only the new UUIDs left after that pruning.
            If Result IsNot Nothing Then TotalAprovar = Result.Count
            Mensajes.Add(String.Format("{0} - Cancelaciones pendientes por responder a proveedores: {1}", Date.Now.ToString("HH:mm:ss:fff"), TotalAprovar))
            If TotalAprovar > 0 Then
                ' One timestamp is shared by every record and detail saved in this loop.
                Dim FechaConsulta As Date = Date.Now
                For Each UUID As String In Result
                    Dim CancelacionInfo As EntityObjects.CLS_FacturasCancelacion_Info = m_FacturasCancelacionBAL.GetCancelacionInfo(UUID)
                    ' An unknown UUID starts a new record. A known one keeps its existing details
                    ' and gets one more.
                    If CancelacionInfo Is Nothing Then CancelacionInfo = New EntityObjects.CLS_FacturasCancelacion_Info

                    Console.WriteLine(Result.IndexOf(UUID))

                    ' RFCReceptor is set to the company RFC, because the company is the receptor
                    ' whose answer is pending.
                    CancelacionInfo.Tipo = EntityObjects.CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor
                    CancelacionInfo.UUID = UUID
                    CancelacionInfo.FechaSolicitud = FechaConsulta
                    CancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso
                    CancelacionInfo.RFCReceptor = CompaniaInfo.Rfc

                    'Salvar movimiento
                    Dim CancelacionConsultaDetailsInfo As New EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo
                    With CancelacionConsultaDetailsInfo
                        .FechaConsulta_ = FechaConsulta
                        .Usuario_ = PROC.[GLOBAL].gUsuario.Login
                        .UUID_ = CancelacionInfo.UUID
                        .FolioSerie_ = serie_info.Serie
                        .FolioNumber_ = serie_info.NextFolio
                        .PSECFDI_ = CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                    End With
                    If CancelacionInfo.Details Is Nothing Then CancelacionInfo.Details = New List(Of EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo)
                    CancelacionInfo.Details.Add(CancelacionConsultaDetailsInfo)

                    m_FacturasCancelacionBAL.Save(CancelacionInfo)

                Next
            End If

            ' The commit covers the folio consumption and the records saved in the loop.
            DataManager.CloseWithCommit()

            Return True

        Catch ex As Exception
            ' Rollback runs only while the transaction still has a connection. A failure during
            ' rollback is ignored, so the original error is the one that gets logged.
            If DataManager IsNot Nothing AndAlso DataManager.TransactionEbook.Connection IsNot Nothing Then
                Try
                    DataManager.CloseWithRollBack()
                Catch ex2 As Exception
                End Try
            End If
            Mensajes.Add(String.Format("{0} - ConsultarRespuestasPendientesAProveedores: {1}", Date.Now.ToString("HH:mm:ss:fff"), ex.Message))
            If ThrowExceptions Then Throw New Exception($"ConsultarRespuestasPendientesAProveedores: {ex.Message}")
            Return False
        End Try

    End Function

    ''' <summary>
    '''   Valida los estatus usados por cada interface de pac.
    ''' </summary>
    ''' <param name="ComprobanteInfo"></param>
    ''' <param name="CancelacionInfo"></param>
    Public Function ObtenerEstatusDeCancelacion(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal CancelacionInfo As EntityObjects.CLS_FacturasCancelacion_Info, ByRef AcuseXML As String, Optional ByVal splash As DevExpress.XtraSplashScreen.SplashScreenManager = Nothing) As CLS_ComprobanteInfo.eEstatusCancelacion

        ' Queries the cancellation status of one issued comprobante through the configured PAC,
        ' inside its own transaction, and stores it through SetComprobanteEstatusCancelacion. It
        ' then assigns a CANC or CONS folio, saves a consulta detail on CancelacionInfo and
        ' returns the stored status. ComprobanteInfo and CancelacionInfo are both modified in
        ' place.
        Dim DataManager As PROC.Clases.CLS_CHKConnections = Nothing

        Try

            If MOD_General.gGeneralConfig IsNot Nothing Then Dim CFDIEnProduccion As Boolean = MOD_General.gGeneralConfig.CFDIEnProduccion

            'Cargar datos de configuración de la compañía (Datos emisor)
            Dim CompaniaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = (New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = Me.ConnectionString}).GetCompaniaInfo()
            ' The company is loaded through the DefaultBooks CLS_CompaniaBAL with this instance's
            ' ConnectionString.
            If CompaniaInfo Is Nothing Then Throw New Exception($"No existen datos de la compañia. Favor de revisar su configuración.")

            'Compañia Emisora, Seria y folio para el estatus de la cancelación
            DataManager = New PROC.Clases.CLS_CHKConnections
            DataManager.StartConnectionsAndTransactions()
            If DataManager.GetType().GetProperties().All(Function(p) p.GetValue(DataManager) Is Nothing) Then Throw New System.Exception("Fallo al intentar conectar a la base de datos.")
            ' Publishes the manager through SqlHelper.CHKConnections. Every later failure rolls
            ' back through the catch below.
            PROC.DataAccess.SqlHelper.CHKConnections = DataManager

            Dim serie_info As CLS_SerieInfo = Me.m_SerieBAL.GetSeriesBySerie(SeriesDefault.Cancelacion)
            If serie_info Is Nothing Then Throw New Exception($"No se encontró la Serie para cancelaciones: {SeriesDefault.Cancelacion}")
            ' Both series are locked by id with LockBookByUpdate before either folio is read
            ' further down. The CANC serie must exist even when the result will take a CONS folio.
            MOD_Funciones.LockBookByUpdate(DataLayer.CLS_SerieDAO.BookName, serie_info.Id)

            serie_info = Me.m_SerieBAL.GetSeriesBySerie(SeriesDefault.ConsultasCancelacion)
            If serie_info Is Nothing Then Throw New Exception($"No se encontró la Serie para consultas de Estatus de cancelación: {SeriesDefault.ConsultasCancelacion}")
            MOD_Funciones.LockBookByUpdate(DataLayer.CLS_SerieDAO.BookName, serie_info.Id)

            'Prepara y valida Folio
            Dim koFoliosConsumidos As New CLS_FoliosConsumidos_BAL
            Dim koFoliosControl As New CLS_FoliosControlBAL() With {.ConnectionString = Me.ConnectionString}
            ' Folio availability is checked, and a consumption record created, only for CFDI33 and
            ' CFDI40 configurations. Unlike the provider query, this does not depend on
            ' CFDIEnProduccion.
            If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                Dim koFoliosControlInfo As CLS_FoliosControlInfo = koFoliosControl.GetFoliosControl
                If koFoliosControlInfo Is Nothing OrElse (koFoliosControlInfo.FolioConsumidos > koFoliosControlInfo.FoliosComprados) Then
                    Throw New Exception("No hay folios disponibles. Favor de verificar.")
                End If
                koFoliosConsumidos.CreateNewObject(CompaniaInfo.Rfc, CompaniaInfo.RazonSocial, "CONSULTA", "ESTATUS_CFDI")
            End If

            Dim moFacturaHandler As New CFDLib.Bussines.FacturaHandler
            Dim CfdiStatusInfo As CFDLib.Bussines.FacturaHandler.CfdiStatusInfo = Nothing

            Dim PacCredentials As CFDLib.PacService.CLS_Credentials_Info = Nothing
            CancelacionInfo.RFCEmisor.Replace("&", "&amp;")
            CancelacionInfo.RFCReceptor.Replace("&", "&amp;")
            ' The configured query provider selects the call. Two members share one credential
            ' set, and five members all go through the InvoiceOne query. Any other value leaves
            ' CfdiStatusInfo as Nothing, which skips the status update below, but a folio and a
            ' detail are still saved.
            Select Case MOD_General.gGeneralConfig.PSECFDIconsultas
                Case CLS_GeneralConfigInfo.ePSECFDI.Edicom, CLS_GeneralConfigInfo.ePSECFDI.Diverza
                    PacCredentials = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.Edicom)
                    CfdiStatusInfo = moFacturaHandler.EdicomConsultaCFDI(MOD_General.gGeneralConfig.CFDIEnProduccion, PacCredentials.Username, PacCredentials.Password, CancelacionInfo.RFCEmisor, CancelacionInfo.RFCReceptor, CancelacionInfo.UUID, CancelacionInfo.Total)
                Case CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                    Dim TokenManager = "cfdi3.3"
                    PacCredentials = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital)
                    ' The ComercioDigital member calls its CFDI 3.3 cancel method. It passes the
                    ' key and certificate from m_CertificadoInfo as Base64, together with both
                    ' emails, the receptor RFC, the total and the comprobante type.
                    CfdiStatusInfo = moFacturaHandler.ComercioDigitalCancelaCFDI33(MOD_General.gGeneralConfig.CFDIEnProduccion, PacCredentials.Username, PacCredentials.Password, TokenManager, CancelacionInfo.RFCEmisor, CancelacionInfo.UUID, m_CertificadoInfo.Password, Convert.ToBase64String(m_CertificadoInfo.KeyFileBytes), Convert.ToBase64String(m_CertificadoInfo.CetificateFileBytes), CancelacionInfo.EmailEmisor, CancelacionInfo.EmailReceptor, CancelacionInfo.RFCReceptor, CancelacionInfo.Total, CancelacionInfo.TipoComprobante)
                Case CLS_GeneralConfigInfo.ePSECFDI.Arvato, CLS_GeneralConfigInfo.ePSECFDI.IPAX, CLS_GeneralConfigInfo.ePSECFDI.feater, CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne, CLS_GeneralConfigInfo.ePSECFDI.Sw_Smarter
                    PacCredentials = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne)
                    CfdiStatusInfo = moFacturaHandler.InvoiceOneConsultaCFDI(MOD_General.gGeneralConfig.CFDIEnProduccion, PacCredentials.Username, PacCredentials.Password, CancelacionInfo.UUID, CancelacionInfo.RFCEmisor, CancelacionInfo.RFCReceptor, CancelacionInfo.Total)
            End Select

            ' SavePlantilla holds the result of SetComprobanteEstatusCancelacion. It stays True
            ' when no status was set, and False makes the method throw after the commit below.
            Dim SavePlantilla = True

            'Guarda el folio de cancelación SAT
            If CfdiStatusInfo IsNot Nothing Then

                ' When the PAC returned no acuse, the one already stored on the comprobante is
                ' used instead.
                If (String.IsNullOrWhiteSpace(CfdiStatusInfo.AcuseXml) Or CfdiStatusInfo.AcuseXml Is Nothing) Then
                    CfdiStatusInfo.AcuseXml = ComprobanteInfo.AcuseCancelado

                End If


                ' If there is still no acuse, a DevExpress input box asks the user for the SAT
                ' cancellation date. The splash form is closed first so that the dialog can be
                ' used.
                If (String.IsNullOrWhiteSpace(CfdiStatusInfo.AcuseXml) Or CfdiStatusInfo.AcuseXml Is Nothing) Then
                    If (splash IsNot Nothing AndAlso splash.IsSplashFormVisible) Then splash.CloseWaitForm()
                    Dim Args As New DevExpress.XtraEditors.XtraInputBoxArgs
                    Dim MYDATEEDIT As New DevExpress.XtraEditors.DateEdit
                    With Args
                        .AllowHtmlText = DevExpress.Utils.DefaultBoolean.True
                        .Caption = $"Fecha cancelación SAT"
                        .DefaultButtonIndex = 0
                        AddHandler .Showing, AddressOf Args_Showing
                        MYDATEEDIT.Properties.Mask.EditMask = "MMMM d, yyyy"
                        .Editor = MYDATEEDIT
                        .DefaultResponse = DateTime.Now
                    End With


                    ' The loop body runs once. A Date.MinValue answer, the default Date, exits
                    ' with IsSet False; any other answer sets IsSet and ends the loop.
                    Dim IsSet As Boolean = False
                    Dim FechaRes As Date
                    Do Until IsSet
                        Args.Prompt = $"<b>El documeto no tiene Acuse</b><br><br><b>Serie:</b> {ComprobanteInfo.FolioSeries} <b>Folio:</b> {ComprobanteInfo.FolioNumber}<br><br>Seleccionar la fecha en la que el SAT cancelo el documento."
                        FechaRes = DevExpress.XtraEditors.XtraInputBox.Show(Args)
                        If Date.Compare(FechaRes, Date.MinValue) = 0 Then Exit Do
                        IsSet = True
                    Loop
                    ' Without a chosen date, the status is not updated and SavePlantilla stays
                    ' True. With a date, it becomes CancelledOnSAT before the status is stored,
                    ' and the splash form is shown again with a new description.
                    If IsSet Then
                        If (splash IsNot Nothing AndAlso Not splash.IsSplashFormVisible) Then
                            splash.ShowWaitForm()
                            splash.SetWaitFormDescription("Consultando en el SAT.")
                        End If

                        ComprobanteInfo.CancelledOnSAT = FechaRes
                        SavePlantilla = m_ComprobanteBAL.SetComprobanteEstatusCancelacion(ComprobanteInfo, CfdiStatusInfo, MOD_General.gGeneralConfig.PSECFDIconsultas)
                    End If
                Else
                    SavePlantilla = m_ComprobanteBAL.SetComprobanteEstatusCancelacion(ComprobanteInfo, CfdiStatusInfo, MOD_General.gGeneralConfig.PSECFDIconsultas)
                End If

            End If

            'Si está cancelada, toma el foliocancel, si no el cons.
            Dim Folio As Long
            ' The folio depends on the status just stored. A cancelled result reuses the
            ' comprobante's FolioCancelacion when it is positive, or else takes the next CANC
            ' folio; any other result takes the next CONS folio. Example: FolioCancelacion 0 and a
            ' CANC NextFolio of 42 give folio 42, which is also stored back as FolioCancelacion.
            If IsCancelled(ComprobanteInfo.EstatusCancelacion) Then

                serie_info = Me.m_SerieBAL.GetSerieFolio(SeriesDefault.Cancelacion, ComprobanteInfo.FolioCancelacion, False)
                Folio = If(ComprobanteInfo.FolioCancelacion > 0, ComprobanteInfo.FolioCancelacion, serie_info.NextFolio)
                ComprobanteInfo.FolioCancelacion = Folio
                ' The PAC name in the status reply is parsed into PSECFDICAN. A missing or unknown
                ' name makes TryParse fail and leaves the enum's default value.
                [Enum].TryParse(Of CLS_GeneralConfigInfo.ePSECFDI)(CfdiStatusInfo?.PAC, ComprobanteInfo.PSECFDICAN)
            Else

                serie_info = Me.m_SerieBAL.GetSerieFolio(SeriesDefault.ConsultasCancelacion, 0, False)
                Folio = serie_info.NextFolio
            End If

            'Guardar consulta
            CancelacionInfo.EstatusCancelacion = ComprobanteInfo.EstatusCancelacion
            ' Status and cancelability are copied from the comprobante, so the saved record shows
            ' what SetComprobanteEstatusCancelacion stored.
            CancelacionInfo.EsCancelable = ComprobanteInfo.EsCancelable

            Dim CancelacionConsultaDetailsInfo As New EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo
            With CancelacionConsultaDetailsInfo
                .FechaConsulta_ = Now
                .Usuario_ = PROC.[GLOBAL].gUsuario.Login
                .UUID_ = CancelacionInfo.UUID
                .FolioSerie_ = serie_info.Serie
                .FolioNumber_ = Folio
                [Enum].TryParse(Of CLS_GeneralConfigInfo.ePSECFDI)(CfdiStatusInfo?.PAC, .PSECFDI_)

            End With
            If CancelacionInfo.Details Is Nothing Then CancelacionInfo.Details = New List(Of EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo)
            CancelacionInfo.Details.Add(CancelacionConsultaDetailsInfo)

            ' The save includes the details list, which grows by one entry per query.
            Me.m_CancelacionBAL.Save(CancelacionInfo)

            DataManager.CloseWithCommit()

            ' The not-cancelable error is raised only after the consulta detail is committed. The
            ' query therefore stays recorded even though the caller receives an exception.
            If SavePlantilla = False Then
                Throw New Exception($"El comprobante Serie: {ComprobanteInfo.FolioSeries} Folio: {ComprobanteInfo.FolioNumber} No es cancelable. Primero cancele los documentos relacionados.")
            End If

            Return ComprobanteInfo.EstatusCancelacion

        Catch ex As Exception
            ' Rollback errors are ignored, and the original exception is rethrown with the method
            ' prefix.
            If DataManager IsNot Nothing AndAlso DataManager.TransactionEbook.Connection IsNot Nothing Then
                Try
                    DataManager.CloseWithRollBack()
                Catch ex2 As Exception : End Try
            End If
            Throw New Exception($"ObtenerEstatusDeCancelacion: {ex.Message}")
        End Try

    End Function

    ''' <summary>
    ''' Renames the Cancel and OK buttons of the SAT date prompt. ObtenerEstatusDeCancelacion
    ''' attaches it with AddHandler.
    ''' </summary>
    Private Sub Args_Showing(sender As Object, e As DevExpress.XtraEditors.XtraMessageShowingArgs)
        e.Buttons(DialogResult.Cancel).Text = "cancelar"
        e.Buttons(DialogResult.OK).Text = "Aceptar"
    End Sub

    ''' <summary>
    ''' Confirmacion de que todo lo que diga vencido sin ser encontrado, se valide que se cancele
    ''' </summary>
    Public Function SolicitudesCanceladasVencidas(ByVal UUID As List(Of String))
        ' Reconciles the stored requests awaiting a provider answer with the UUID list the PAC
        ' just returned. Stored requests still in the list are removed from it. Those no longer
        ' listed are saved as PlazoVencido and CANCELADO with the reason "UUID no encontrado".
        ' With a Nothing list, every stored pending request is closed that way; with no DataTable,
        ' nothing happens. It returns Nothing.
        Try
            Dim BusinessLayer As New CLS_FacturasCancelacion_BAL
            Dim datoscanceladosvencidos As DataTable = Nothing
            ' Loaded through a new BAL instance rather than through the class fields.
            datoscanceladosvencidos = BusinessLayer.GetCancelacionesPendientes(EntityObjects.CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, True)
            ' The caller's list is changed in place. ConsultarRespuestasPendientesAProveedores
            ' relies on this to keep only the new UUIDs.
            If datoscanceladosvencidos IsNot Nothing And UUID IsNot Nothing Then
                Dim ListaVigente As New List(Of EntityObjects.CLS_FacturasCancelacion_Info)

                Dim Info As EntityObjects.CLS_FacturasCancelacion_Info = Nothing
                ' Each row is copied field by field, and numeric columns are converted from their
                ' text form. An empty TIPO, TOTAL or ESTATUSCANCELACION therefore throws and fails
                ' the whole call with the method prefix. Empty date columns are simply skipped.
                For Each row As DataRow In datoscanceladosvencidos.Rows
                    Info = New EntityObjects.CLS_FacturasCancelacion_Info
                    With Info
                        .Id = row("NUM_DOC").ToString()
                        .Tipo = Convert.ToInt32(row("TIPO").ToString())
                        .RFCEmisor = row("RFCEMISOR").ToString()
                        .RFCReceptor = row("RFCRECEPTOR").ToString()
                        .EmailEmisor = row("EMAILEMISOR").ToString()
                        .EmailReceptor = row("EMAILRECEPTOR").ToString()
                        .UUID = row("UUID").ToString()
                        .FolioSerie = row("FOLIOSERIE").ToString()
                        .FolioNumber = row("FOLIONUMBER").ToString()
                        .TipoComprobante = row("TIPOCOMPROBANTE").ToString
                        If Not String.IsNullOrEmpty(row("FECHAEMISION").ToString()) Then .FechaEmision = Date.Parse(row("FECHAEMISION").ToString())
                        .Total = Convert.ToDouble(row("TOTAL").ToString())
                        .EstatusCancelacion = Convert.ToInt32(row("ESTATUSCANCELACION").ToString())
                        If Not String.IsNullOrEmpty(row("FECHACANCELACION").ToString()) Then .FechaCancelacion = Date.Parse(row("FECHACANCELACION").ToString())
                        If Not String.IsNullOrEmpty(row("FECHASOLICITUD").ToString()) Then .FechaSolicitud = Date.Parse(row("FECHASOLICITUD").ToString())
                        .ComprobanteBookId = row("COMPROBANTEBOOKID").ToString()
                        .ComprobanteId = row("COMPROBANTEID").ToString()
                        .OperacionBookId = row("OPERACIONBOOKID").ToString()
                        .OperacionId = row("OPERACIONID").ToString()
                        .EmisorRazonSocial = row("EMISORRAZONSOCIAL").ToString()
                        .ReceptorRazonSocial = row("RECEPTORRAZONSOCIAL").ToString()

                        ' Every copied record carries this reason, but it is saved only for the
                        ' requests closed below.
                        .MotivoCancelacion = "UUID no encontrado"
                        .EstatusCancelacion = CInt(row("ESTATUSCANCELACION").ToString())
                        .UsuarioEstatus = ""
                    End With
                    ListaVigente.Add(Info)

                Next


                For Each objeto As EntityObjects.CLS_FacturasCancelacion_Info In ListaVigente
                    ' Remove deletes only the first matching entry, so a UUID listed twice by the
                    ' PAC keeps one copy in the list.
                    If UUID IsNot Nothing AndAlso UUID.Contains(objeto.UUID) Then
                        UUID.Remove(objeto.UUID)
                    Else
                        ' A request the PAC no longer lists is treated as expired and closed.
                        objeto.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                        objeto.Estatus = "CANCELADO"
                        BusinessLayer.Save(objeto)
                    End If

                Next

            ElseIf datoscanceladosvencidos IsNot Nothing And UUID Is Nothing Then
                ' The same row copy as in the first branch. With no list to compare against, every
                ' stored pending request is closed.
                Dim ListaVigente As New List(Of EntityObjects.CLS_FacturasCancelacion_Info)

                Dim Info As EntityObjects.CLS_FacturasCancelacion_Info = Nothing
                For Each row As DataRow In datoscanceladosvencidos.Rows
                    Info = New EntityObjects.CLS_FacturasCancelacion_Info
                    With Info
                        .Id = row("NUM_DOC").ToString()
                        .Tipo = Convert.ToInt32(row("TIPO").ToString())
                        .RFCEmisor = row("RFCEMISOR").ToString()
                        .RFCReceptor = row("RFCRECEPTOR").ToString()
                        .EmailEmisor = row("EMAILEMISOR").ToString()
                        .EmailReceptor = row("EMAILRECEPTOR").ToString()
                        .UUID = row("UUID").ToString()
                        .FolioSerie = row("FOLIOSERIE").ToString()
                        .FolioNumber = row("FOLIONUMBER").ToString()
                        .TipoComprobante = row("TIPOCOMPROBANTE").ToString
                        If Not String.IsNullOrEmpty(row("FECHAEMISION").ToString()) Then .FechaEmision = Date.Parse(row("FECHAEMISION").ToString())
                        .Total = Convert.ToDouble(row("TOTAL").ToString())
                        .EstatusCancelacion = Convert.ToInt32(row("ESTATUSCANCELACION").ToString())
                        If Not String.IsNullOrEmpty(row("FECHACANCELACION").ToString()) Then .FechaCancelacion = Date.Parse(row("FECHACANCELACION").ToString())
                        If Not String.IsNullOrEmpty(row("FECHASOLICITUD").ToString()) Then .FechaSolicitud = Date.Parse(row("FECHASOLICITUD").ToString())
                        .ComprobanteBookId = row("COMPROBANTEBOOKID").ToString()
                        .ComprobanteId = row("COMPROBANTEID").ToString()
                        .OperacionBookId = row("OPERACIONBOOKID").ToString()
                        .OperacionId = row("OPERACIONID").ToString()
                        .EmisorRazonSocial = row("EMISORRAZONSOCIAL").ToString()
                        .ReceptorRazonSocial = row("RECEPTORRAZONSOCIAL").ToString()

                        .MotivoCancelacion = "UUID no encontrado"
                        .EstatusCancelacion = CInt(row("ESTATUSCANCELACION").ToString())
                        .UsuarioEstatus = ""
                    End With
                    ListaVigente.Add(Info)

                Next
                ' Each record is saved one by one. A failure stops the loop, leaving the earlier
                ' records saved and the rest untouched.
                For Each objeto As EntityObjects.CLS_FacturasCancelacion_Info In ListaVigente
                    objeto.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                    objeto.Estatus = "CANCELADO"
                    BusinessLayer.Save(objeto)
                Next
            End If

        Catch ex As Exception
            Throw New Exception($"SolicitudesCanceladasVencidas() : {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Analiza las respuestas pendientes por SAT u otro medio.
    ''' </summary>
    Public Sub ActualizarEstatusCfdi(ByVal TipoPendiente As EntityObjects.CLS_FacturasCancelacion_Info.eTipoCancelacion)
        ' Refreshes the stored pending requests of the given type from SAT, in parallel batches.
        ' For each row that has an emisor, a receptor and a UUID, it calls GetCfdiStatus and
        ' updates the record. When the CFDI turns out to be cancelled, it also updates Zalrevik
        ' and cancels the received comprobante locally. Errors in a row are swallowed and counted,
        ' so only a failure to load the rows escapes.
        Try
            Dim bFacCA As New CLS_FacturasCancelacion_BAL
            Dim dt As DataTable = bFacCA.GetCancelacionesPendientes(TipoPendiente, True)

            If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then

                Dim bCR As New DataLayer.CLS_ReceivedComprobanteDAO

                Dim bkBase_bal As New cBook()
                ' EsEmitida is True when the eFact_ReceivedCFD book exists. Only then are
                ' cancelled UUIDs also cancelled in the received comprobantes.
                Dim EsEmitida As Boolean = bkBase_bal.ChkifBookExists("eFact_ReceivedCFD")

                'Sólo por esta vez 200, después usar 150
                Dim Rows As New List(Of List(Of DataRow))
                ' Rows are split into batches of 200. For example, 450 rows give batches of 200,
                ' 200 and 50, and therefore three tasks.
                Dim currentRows As New List(Of DataRow)
                For i = 0 To dt.Rows.Count - 1
                    ' A full batch is closed before the next row is added, so no batch ever
                    ' exceeds 200 rows.
                    If currentRows.Count >= 200 Then
                        Rows.Add(currentRows)
                        currentRows = New List(Of DataRow)
                    End If
                    currentRows.Add(dt.Rows(i))
                Next
                ' The last batch, partial or full, is added here, because the loop closes a batch
                ' only when another row arrives.
                If currentRows.Count > 0 Then Rows.Add(currentRows)

                Dim currentTask As New List(Of Threading.Tasks.Task)
                Dim total_updated As Integer = 0
                ' Each batch runs on its own thread-pool task. All the tasks share bFacCA, bCR,
                ' m_ComprobanteBAL and the total_updated counter.
                For Each rows_set In Rows
                    'Salvado todo lo referente a la cancelación
                    Dim task As Threading.Tasks.Task = Threading.Tasks.Task.Run(
                        Sub()
                            For Each r As DataRow In rows_set
                                ' Holds Ok or Error for the progress line written in Finally,
                                ' whichever path the row takes.
                                Dim current_uuid = "Ok"
                                Try
                                    Dim ci As New EntityObjects.CLS_FacturasCancelacion_Info
                                    ci.Id = r("NUM_DOC").ToString()
                                    ci.RFCEmisor = r("RFCEmisor").ToString()
                                    ci.RFCReceptor = r("RFCReceptor").ToString()
                                    ci.Total = CDbl(r("Total").ToString())
                                    ci.UUID = r("UUID").ToString
                                    ci.Estatus = r("Estatus").ToString()
                                    Dim cfdi As CLS_CfdiStatusInfo = Nothing
                                    With ci
                                        ' Rows missing an emisor, a receptor or a UUID are
                                        ' skipped. Continue For still passes through Finally, so
                                        ' these rows are counted as processed with Ok.
                                        If String.IsNullOrWhiteSpace(.RFCEmisor) OrElse
                                            String.IsNullOrWhiteSpace(.RFCReceptor) OrElse
                                            String.IsNullOrWhiteSpace(.UUID) Then Continue For

                                        ' Up to five attempts, with a 5-second pause after each
                                        ' failure except the last. A lookup that fails every time
                                        ' waits 20 seconds in total before the fifth exception is
                                        ' rethrown to the row's catch.
                                        Dim Attemps As Integer = 5

                                        While Attemps > 0
                                            Try
                                                cfdi = CLS_ComprobanteBAL.GetCfdiStatus(.RFCEmisor, .RFCReceptor, .Total, .UUID)
                                                Exit While
                                            Catch ex As Exception
                                                Attemps -= 1
                                                If Attemps <= 0 Then
                                                    Throw ex
                                                Else
                                                    System.Threading.Thread.Sleep(5000)
                                                End If
                                            End Try
                                        End While
                                    End With

                                    ' When there is no status, or the state normalizes to
                                    ' NO_ENCONTRADO, the record is left untouched.
                                    If cfdi Is Nothing OrElse RemoveSpecialCharacters(cfdi.Estado.Trim.ToUpper.Replace(" ", "_")) = "NO_ENCONTRADO" Then
                                        Continue For
                                    End If

                                    With ci
                                        .EstatusCancelacion = CLS_CancelacionCFDI.GetEnumEstatusCancelacion(cfdi.EstatusCancelacion)
                                        .EsCancelable = CLS_CancelacionCFDI.GetEnumEsCancelable(cfdi.EsCancelable)
                                        ' Cancellation is decided by Estado alone, trimmed and
                                        ' upper-cased and compared with CANCELADO, independently
                                        ' of the mapped EstatusCancelacion.
                                        Dim EstaCancelado As Boolean = cfdi.Estado.Trim.ToUpper = "CANCELADO"
                                        .Estatus = "VIGENTE"
                                        If EstaCancelado Then
                                            .FechaCancelacion = Date.Now
                                            .MotivoCancelacion = cfdi.EstatusCancelacion
                                            .Estatus = "CANCELADO"
                                            ' For PlazoVencido, the reason becomes the SAT status
                                            ' text followed by ". " and the 72-hour note. With an
                                            ' empty status text, only the note is stored.
                                            If .EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido Then
                                                If Not String.IsNullOrWhiteSpace(.MotivoCancelacion) Then .MotivoCancelacion &= ". "
                                                .MotivoCancelacion &= "No se respondió antes de 72hrs"
                                            End If
                                        End If


                                        ' The record is updated for every status found, cancelled
                                        ' or not, so EstatusCancelacion and EsCancelable follow
                                        ' SAT even while the request is still Vigente.
                                        bFacCA.UpdateEstatusCancelacion(ci)


                                        If EstaCancelado Then
                                            'Actualizar estatus en Zalrevik (gMaestra)
                                            If MOD_General.gGeneralConfig IsNot Nothing AndAlso MOD_General.gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                                ' FechaCancelacion was set a few steps earlier
                                                ' because EstaCancelado is True, so .Value is
                                                ' present here.
                                                Dim Ext As New CLS_ComprobanteInfo With {.UUID = ci.UUID, .CancelledOnSAT = ci.FechaCancelacion.Value}
                                                ' Zalrevik is updated with ThrowException False, so
                                                ' a failure there does not stop the local
                                                ' cancellation below.
                                                CancelarEnZalrevik(Ext, MOD_General.gGeneralConfig.IdZalrevikProject, False)
                                            End If
                                            If EsEmitida Then
                                                Dim comprobante As CLS_ComprobanteInfo = bCR.GetComprobante(.UUID)
                                                If comprobante IsNot Nothing Then
                                                    Dim tBAL As New CLS_TipoComprobanteBAL
                                                    Dim tInfo As CLS_TipoComprobanteInfo = tBAL.GetTipoComprobante(comprobante.OperationType)
                                                    ' The second argument is the text form of a Boolean:
                                                    ' "True" for payment operation types and "False"
                                                    ' otherwise.
                                                    m_ComprobanteBAL.CancelaComprobante(comprobante, CStr(tInfo.TipoOperacion = TipoOperacion.Pago), Nothing, False)
                                                End If
                                            End If

                                        End If

                                    End With

                                Catch ex As Exception
                                    ' Any error in the row, including the fifth failed lookup, is
                                    ' swallowed here so that the rest of the batch keeps going.
                                    current_uuid = "Error"
                                Finally
                                    ' Interlocked.Increment keeps the shared counter exact across
                                    ' tasks. The printed count follows completion order, not row
                                    ' order.
                                    Dim processed As Integer = Threading.Interlocked.Increment(total_updated)
                                    Console.WriteLine($"Procesados {processed} de {dt.Rows.Count}: {current_uuid}")
                                End Try
                            Next
                        End Sub)
                    currentTask.Add(task)
                Next
                ' Waits for every batch, so ActualizarEstatusCfdi returns only after all rows have
                ' been processed.
                Threading.Tasks.Task.WaitAll(currentTask.ToArray)

            End If

        Catch ex As Exception
            Throw New Exception($"ActualizarEstatusCfdi: {ex.Message}")

        End Try
    End Sub

    Public Sub AceptarCancelacion(ByVal UUID As String, Optional ByVal Motivo As String = "")
        ' Sends this company's acceptance of a supplier's cancellation request for one UUID
        ' through the configured PAC and records a consumed folio. It then updates the stored
        ' request from each status the PAC returns. Accepted or expired requests also update
        ' Zalrevik and cancel the received comprobante locally. Motivo is stored as
        ' MotivoCancelacion.
        Dim DataManager As PROC.Clases.CLS_CHKConnections = Nothing

        Try
            ' A blank UUID fails before any certificate, configuration or connection is loaded.
            If String.IsNullOrWhiteSpace(UUID) Then Throw New Exception("No se recibió el UUID de un comprobante para cancelar.")

            'Cargar Datos del Certificado activo para el PAC
            m_CertificadoInfo = m_CertificateBAL.GetCertificadoActivo(Now)
            If m_CertificadoInfo Is Nothing Then Throw New Exception("No fue posible cargar el Certificado. Verifique que este configurado.")

            'Cargar configuracion general
            MOD_General.gGeneralConfig = m_GeneralConfigBAL.LoadGeneralConfiguracion()
            If MOD_General.gGeneralConfig Is Nothing Then Throw New Exception("No fue posible cargar la configuración general.")

            'Cargar datos de configuración de la compañía (Datos emisor))
            Dim Compania_BAL As New CLS_CompaniaBAL
            Dim CompaniaInfo As CLS_CompaniaInfo = Compania_BAL.GetCompaniaInfo()
            If CompaniaInfo Is Nothing Then Throw New Exception("No fue posible cargar la configuración de la compañia. Verifique que este configurado.")

            'Crear instancia
            DataManager = New PROC.Clases.CLS_CHKConnections
            DataManager.StartConnectionsAndTransactions()
            ' The same reflection check as in the other transactional methods: a manager with
            ' every property still Nothing means no connection was opened.
            If DataManager.GetType().GetProperties().All(Function(p) p.GetValue(DataManager) Is Nothing) Then Throw New System.Exception("Fallo al intentar conectar a la base de datos.")
            PROC.DataAccess.SqlHelper.CHKConnections = DataManager


            'Prepara y valida Serie y Folio
            Dim serie_bal As New CLS_SerieBAL() With {.ConnectionString = Me.ConnectionString}
            ' The CANCREC serie is read once, and every detail saved below uses its NextFolio.
            Dim serie_info As CLS_SerieInfo = serie_bal.GetSerieFolio(SeriesDefault.RecibidasCancelacion, 0, False)

            If serie_info Is Nothing Then Throw New Exception($"No se encontró la serie {SeriesDefault.RecibidasCancelacion}.")

            'Registra el folio consumido
            Dim folio_consumido_bal As New CLS_FoliosConsumidos_BAL() With {.ConnectionString = ConnectionString}
            Dim folios_consumidos_info As CLS_FoliosConsumidos_Info = Nothing

            Dim foliocontrol_bal As New CLS_FoliosControlBAL() With {.ConnectionString = Me.ConnectionString}
            Dim foliocontrol_info As New CLS_FoliosControlInfo

            ' Folio control applies only to CFDI33 and CFDI40 configurations. FolioConsumidos
            ' greater than FoliosComprados stops the acceptance before the PAC call.
            If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                foliocontrol_info = foliocontrol_bal.GetFoliosControl
                If (foliocontrol_info Is Nothing) OrElse (foliocontrol_info.FolioConsumidos > foliocontrol_info.FoliosComprados) Then Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar.", SeriesDefault.RecibidasCancelacion))
                folios_consumidos_info = folio_consumido_bal.CreateNewObject(CompaniaInfo.Rfc, CompaniaInfo.RazonSocial, "CANCELACION", "CANCELACION_ACEPTADA")
            End If

            Dim PacCredentialsInfo As CFDLib.PacService.CLS_Credentials_Info
            Dim moHandler As New CFDLib.Bussines.FacturaHandler()
            Dim Result As List(Of CFDLib.Bussines.FacturaHandler.CfdiStatusInfo)

            ' The Sw_Smarter member receives one AcceptRejectItem per UUID with the Accept action,
            ' plus the key and certificate as Base64. Every other value goes through the
            ' InvoiceOne call with the PFX file and its password.
            Select Case MOD_General.gGeneralConfig.PSECFDIconsultas

                Case CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                    PacCredentialsInfo = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne)
                    Result = moHandler.InvoiceOneAceptaCancelacion(MOD_General.gGeneralConfig.CFDIEnProduccion, PacCredentialsInfo.Username, PacCredentialsInfo.Password, CompaniaInfo.Rfc, New String() {UUID}, m_CertificadoInfo.PfxFile, m_CertificadoInfo.PfxPassword)

                Case CLS_GeneralConfigInfo.ePSECFDI.Sw_Smarter
                    PacCredentialsInfo = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.Sw_Smarter)
                    Result = moHandler.WsSmarterAceptarRechazarCancelacionReceptor(MOD_General.gGeneralConfig.CFDIEnProduccion, PacCredentialsInfo.Username, PacCredentialsInfo.Password, CompaniaInfo.Rfc, ConvertTypeWsSmarter(New String() {UUID}, WsSmarter.Dto.eAcceptReject.Accept), Convert.ToBase64String(m_CertificadoInfo.KeyFileBytes), Convert.ToBase64String(m_CertificadoInfo.CetificateFileBytes), m_CertificadoInfo.Password)

                Case Else
                    PacCredentialsInfo = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne)
                    Result = moHandler.InvoiceOneAceptaCancelacion(MOD_General.gGeneralConfig.CFDIEnProduccion, PacCredentialsInfo.Username, PacCredentialsInfo.Password, CompaniaInfo.Rfc, New String() {UUID}, m_CertificadoInfo.PfxFile, m_CertificadoInfo.PfxPassword)

            End Select

            ' Once the PAC call has returned without throwing, the consumption record gets the PAC
            ' code and the UUID.
            If (folios_consumidos_info IsNot Nothing) AndAlso (folios_consumidos_info.Id > 0) Then
                folio_consumido_bal.UpdateObject(folios_consumidos_info.Id, PacCredentialsInfo.PacCode, UUID)
            End If

            ' The commit comes before the PAC results are processed, so the saves below run after
            ' it.
            DataManager.CloseWithCommit()

            If Result IsNot Nothing Then
                Dim CRDAO As New DataLayer.CLS_ReceivedComprobanteDAO()
                Dim bkBase_bal As New cBook()
                ' Received comprobantes are cancelled locally only when the eFact_ReceivedCFD book
                ' exists.
                Dim IsReceived_B As Boolean = bkBase_bal.ChkifBookExists("eFact_ReceivedCFD")
                For Each StatusCfdi As CFDLib.Bussines.FacturaHandler.CfdiStatusInfo In Result
                    ' The status is trimmed, its spaces become underscores,
                    ' RemoveSpecialCharacters runs, and the result is upper-cased before the
                    ' comparisons below.
                    Dim EstatusCancelacion = RemoveSpecialCharacters(StatusCfdi.EstatusCancelacion.Trim.Replace(" ", "_")).ToUpper
                    Dim IsAutomaticSending2Zalrevik As Boolean = False
                    ' The request is expected to be stored already. Its fields are overwritten
                    ' below and saved with one more detail.
                    Dim CancelacionInfo As EntityObjects.CLS_FacturasCancelacion_Info = m_CancelacionBAL.GetCancelacionInfo(StatusCfdi.UUID)
                    ' Only "ACEPTACION" and "PLAZO_VENCIDO" mark the record cancelled and trigger
                    ' Zalrevik and the local cancellation. Any other status is still saved with
                    ' Respuesta "ACEPTADA" and a new detail.
                    If EstatusCancelacion = "ACEPTACION" Then
                        IsAutomaticSending2Zalrevik = True
                        CancelacionInfo.FechaCancelacion = StatusCfdi.Fecha
                        CancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion
                        CancelacionInfo.MotivoCancelacion = Motivo
                        CancelacionInfo.UsuarioEstatus = PROC.[GLOBAL].gUsuario.Login
                        CancelacionInfo.Estatus = "CANCELADO"
                    ElseIf EstatusCancelacion = "PLAZO_VENCIDO" Then
                        IsAutomaticSending2Zalrevik = True
                        CancelacionInfo.FechaCancelacion = StatusCfdi.Fecha
                        CancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                        CancelacionInfo.MotivoCancelacion = Motivo
                        CancelacionInfo.Estatus = "CANCELADO"
                    End If
                    CancelacionInfo.UsuarioRespondio = PROC.[GLOBAL].gUsuario.Nombre
                    CancelacionInfo.Respuesta = "ACEPTADA"

                    'Salvar movimiento
                    Dim CancelacionConsultaDetailsInfo As New EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo
                    ' Each answer appends a detail timed with the PAC's Fecha and numbered with
                    ' the CANCREC NextFolio. PSECFDI_ is always recorded as the InvoiceOne member.
                    With CancelacionConsultaDetailsInfo
                        .FechaConsulta_ = StatusCfdi.Fecha
                        .Usuario_ = PROC.[GLOBAL].gUsuario.Login
                        .UUID_ = CancelacionInfo.UUID
                        .FolioSerie_ = serie_info.Serie
                        .FolioNumber_ = serie_info.NextFolio
                        .PSECFDI_ = CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                    End With
                    If CancelacionInfo.Details Is Nothing Then CancelacionInfo.Details = New List(Of EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo)
                    CancelacionInfo.Details.Add(CancelacionConsultaDetailsInfo)

                    ' Saved before Zalrevik and the local cancellation, so the request keeps its
                    ' new status even if a later step throws.
                    m_FacturasCancelacionBAL.Save(CancelacionInfo)

                    ' Zalrevik errors are not thrown here, so the received comprobante is still
                    ' cancelled locally.
                    If IsAutomaticSending2Zalrevik Then
                        'Actualizar estatus en Zalrevik (gMaestra)
                        If MOD_General.gGeneralConfig IsNot Nothing Then
                            If MOD_General.gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                Dim ComprobanteParam As New CLS_ComprobanteInfo With {.UUID = StatusCfdi.UUID, .AcuseCancelado = StatusCfdi.AcuseXml, .CancelledOnSAT = StatusCfdi.Fecha}
                                CancelarEnZalrevik(ComprobanteParam, MOD_General.gGeneralConfig.IdZalrevikProject, False)
                            End If
                        End If
                        If IsReceived_B Then
                            Dim ComprobanteInfo As CLS_ComprobanteInfo = CRDAO.GetComprobante(StatusCfdi.UUID)
                            If ComprobanteInfo IsNot Nothing Then
                                Dim tBAL As New CLS_TipoComprobanteBAL
                                Dim tInfo As CLS_TipoComprobanteInfo = tBAL.GetTipoComprobante(ComprobanteInfo.OperationType)
                                m_ComprobanteBAL.CancelaComprobante(ComprobanteInfo, CStr(tInfo.TipoOperacion = TipoOperacion.Pago), Nothing, False)
                            End If
                        End If
                    End If
                Next

            End If

        Catch ex As Exception
            If DataManager IsNot Nothing AndAlso DataManager.TransactionEbook.Connection IsNot Nothing Then
                Try
                    DataManager.CloseWithRollBack()
                Catch ex2 As Exception
                End Try
            End If
            Throw New Exception($"AceptarCancelacion: {ex.Message}")
        End Try
    End Sub

    Public Sub RechazarCancelacion(ByVal UUID As String, Optional ByVal Motivo As String = "")
        ' Sends this company's rejection of a supplier's cancellation request for one UUID. It
        ' follows the same setup, folio and commit sequence as AceptarCancelacion, then records
        ' each status the PAC returns on the stored request.
        Dim DataManager As PROC.Clases.CLS_CHKConnections = Nothing

        Try
            If String.IsNullOrWhiteSpace(UUID) Then Throw New Exception("No se recibió el UUID de un comprobante para cancelar.")

            'Cargar Datos del Certificado activo para el PAC
            m_CertificadoInfo = m_CertificateBAL.GetCertificadoActivo(Now)
            If m_CertificadoInfo Is Nothing Then Throw New Exception("No se fue posible cargar el Certificado.")

            MOD_General.gGeneralConfig = m_GeneralConfigBAL.LoadGeneralConfiguracion()
            If MOD_General.gGeneralConfig Is Nothing Then Throw New Exception("No se fue posible cargar la configuración general.")

            'Cargar datos de configuración de la compañía (Datos emisor))
            Dim Compania_BAL As New CLS_CompaniaBAL
            Dim CompaniaInfo As CLS_CompaniaInfo = Compania_BAL.GetCompaniaInfo()
            If CompaniaInfo Is Nothing Then Throw New Exception("No fue posible cargar la configuración de la compañia. Verifique que este configurado.")

            'Crear instancia
            DataManager = New PROC.Clases.CLS_CHKConnections
            DataManager.StartConnectionsAndTransactions()
            If DataManager.GetType().GetProperties().All(Function(p) p.GetValue(DataManager) Is Nothing) Then Throw New System.Exception("Fallo al intentar conectar a la base de datos.")
            PROC.DataAccess.SqlHelper.CHKConnections = DataManager

            'Prepara y valida Serie y Folio
            Dim serie_bal As New CLS_SerieBAL() With {.ConnectionString = Me.ConnectionString}
            ' The CANCREC serie is read once and numbers every detail saved below.
            Dim serie_info As CLS_SerieInfo = serie_bal.GetSerieFolio(SeriesDefault.RecibidasCancelacion, 0, False)

            If serie_info Is Nothing Then Throw New Exception($"No se encontró la serie {SeriesDefault.RecibidasCancelacion}.")

            'Registra el folio consumido
            Dim folio_consumido_bal As New CLS_FoliosConsumidos_BAL() With {.ConnectionString = ConnectionString}
            Dim folios_consumidos_info As CLS_FoliosConsumidos_Info = Nothing

            Dim foliocontrol_bal As New CLS_FoliosControlBAL() With {.ConnectionString = Me.ConnectionString}
            Dim foliocontrol_info As New CLS_FoliosControlInfo

            If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                foliocontrol_info = foliocontrol_bal.GetFoliosControl
                ' Same folio rule as AceptarCancelacion, with the consumption recorded as
                ' CANCELACION_RECHAZADA.
                If (foliocontrol_info Is Nothing) OrElse (foliocontrol_info.FolioConsumidos > foliocontrol_info.FoliosComprados) Then Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar.", SeriesDefault.RecibidasConsultasCancelacion))
                folios_consumidos_info = folio_consumido_bal.CreateNewObject(CompaniaInfo.Rfc, CompaniaInfo.RazonSocial, "CANCELACION", "CANCELACION_RECHAZADA")
            End If

            Dim PacCredentialsInfo As CFDLib.PacService.CLS_Credentials_Info
            Dim moHandler As New CFDLib.Bussines.FacturaHandler()
            Dim Result As List(Of CFDLib.Bussines.FacturaHandler.CfdiStatusInfo)

            Select Case MOD_General.gGeneralConfig.PSECFDIconsultas
                Case CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                    PacCredentialsInfo = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne)
                    Result = moHandler.InvoiceOneRechazaCancelacion(MOD_General.gGeneralConfig.CFDIEnProduccion, PacCredentialsInfo.Username, PacCredentialsInfo.Password, CompaniaInfo.Rfc, New String() {UUID}, m_CertificadoInfo.PfxFile, m_CertificadoInfo.PfxPassword)

                Case CLS_GeneralConfigInfo.ePSECFDI.Sw_Smarter
                    PacCredentialsInfo = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.Sw_Smarter)
                    ' The Sw_Smarter member receives the same item list as for acceptance, but
                    ' with the Reject action.
                    Result = moHandler.WsSmarterAceptarRechazarCancelacionReceptor(MOD_General.gGeneralConfig.CFDIEnProduccion, PacCredentialsInfo.Username, PacCredentialsInfo.Password, CompaniaInfo.Rfc, ConvertTypeWsSmarter(New String() {UUID}, WsSmarter.Dto.eAcceptReject.Reject), Convert.ToBase64String(m_CertificadoInfo.KeyFileBytes), Convert.ToBase64String(m_CertificadoInfo.CetificateFileBytes), m_CertificadoInfo.Password)

                Case Else
                    PacCredentialsInfo = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne)
                    Result = moHandler.InvoiceOneRechazaCancelacion(MOD_General.gGeneralConfig.CFDIEnProduccion, PacCredentialsInfo.Username, PacCredentialsInfo.Password, CompaniaInfo.Rfc, New String() {UUID}, m_CertificadoInfo.PfxFile, m_CertificadoInfo.PfxPassword)

            End Select

            If (folios_consumidos_info IsNot Nothing) AndAlso (folios_consumidos_info.Id > 0) Then
                folio_consumido_bal.UpdateObject(folios_consumidos_info.Id, PacCredentialsInfo.PacCode, UUID)
            End If

            ' The commit comes before the results are recorded, as in AceptarCancelacion.
            DataManager.CloseWithCommit()

            If Result IsNot Nothing Then
                Dim CRDAO As New DataLayer.CLS_ReceivedComprobanteDAO()
                Dim bkBase_bal As New cBook()
                Dim IsReceived_B As Boolean = bkBase_bal.ChkifBookExists("eFact_ReceivedCFD")

                For Each StatusCfdi As CFDLib.Bussines.FacturaHandler.CfdiStatusInfo In Result
                    ' Same normalization as in AceptarCancelacion. For statuses other than RECHAZO
                    ' and PLAZO_VENCIDO, only a new detail is appended, and Respuesta,
                    ' UsuarioRespondio and the status fields keep their stored values.
                    Dim EstatusCancelacion = RemoveSpecialCharacters(StatusCfdi.EstatusCancelacion.Trim.Replace(" ", "_")).ToUpper
                    Dim IsAutomaticSending2Zalrevik As Boolean = False
                    Dim CancelacionInfo As EntityObjects.CLS_FacturasCancelacion_Info = m_CancelacionBAL.GetCancelacionInfo(StatusCfdi.UUID)
                    ' "RECHAZO" only records the response and the user. Estatus, Zalrevik and the
                    ' local comprobante are left unchanged.
                    If EstatusCancelacion = "RECHAZO" Then
                        CancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.RechazoCancelacion
                        CancelacionInfo.MotivoCancelacion = Motivo
                        CancelacionInfo.UsuarioEstatus = PROC.[GLOBAL].gUsuario.Login
                        CancelacionInfo.UsuarioRespondio = PROC.[GLOBAL].gUsuario.Nombre
                        CancelacionInfo.Respuesta = "RECHAZADA"
                    ElseIf EstatusCancelacion = "PLAZO_VENCIDO" Then
                        ' When the provider answers PLAZO_VENCIDO, the request is recorded as
                        ' cancelled and pushed to Zalrevik and the received book, even though a
                        ' rejection was sent.
                        IsAutomaticSending2Zalrevik = True
                        CancelacionInfo.FechaCancelacion = StatusCfdi.Fecha
                        CancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                        CancelacionInfo.MotivoCancelacion = Motivo
                        CancelacionInfo.Estatus = "CANCELADO"
                    End If

                    'Salvar movimiento
                    Dim CancelacionConsultaDetailsInfo As New EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo
                    ' Details are numbered and timed by the same rule as in AceptarCancelacion.
                    With CancelacionConsultaDetailsInfo
                        .FechaConsulta_ = StatusCfdi.Fecha
                        .Usuario_ = PROC.[GLOBAL].gUsuario.Login
                        .UUID_ = CancelacionInfo.UUID
                        .FolioSerie_ = serie_info.Serie
                        .FolioNumber_ = serie_info.NextFolio
                        .PSECFDI_ = CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                    End With
                    If CancelacionInfo.Details Is Nothing Then CancelacionInfo.Details = New List(Of EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo)
                    CancelacionInfo.Details.Add(CancelacionConsultaDetailsInfo)

                    ' Saved before any Zalrevik or local cancellation step, as in
                    ' AceptarCancelacion.
                    m_FacturasCancelacionBAL.Save(CancelacionInfo)

                    If IsAutomaticSending2Zalrevik Then
                        'Actualizar estatus en Zalrevik (gMaestra)
                        If MOD_General.gGeneralConfig IsNot Nothing Then
                            If MOD_General.gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                Dim ComprobanteParam As New CLS_ComprobanteInfo With {.UUID = StatusCfdi.UUID, .AcuseCancelado = StatusCfdi.AcuseXml, .CancelledOnSAT = StatusCfdi.Fecha}
                                CancelarEnZalrevik(ComprobanteParam, MOD_General.gGeneralConfig.IdZalrevikProject, False)
                            End If
                        End If
                        If IsReceived_B Then
                            Dim ComprobanteInfo As CLS_ComprobanteInfo = CRDAO.GetComprobante(StatusCfdi.UUID)
                            If ComprobanteInfo IsNot Nothing Then
                                Dim tBAL As New CLS_TipoComprobanteBAL
                                Dim tInfo As CLS_TipoComprobanteInfo = tBAL.GetTipoComprobante(ComprobanteInfo.OperationType)
                                m_ComprobanteBAL.CancelaComprobante(ComprobanteInfo, CStr(tInfo.TipoOperacion = TipoOperacion.Pago), Nothing, False)
                            End If
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            If DataManager IsNot Nothing AndAlso DataManager.TransactionEbook.Connection IsNot Nothing Then
                Try
                    DataManager.CloseWithRollBack()
                Catch ex2 As Exception
                End Try
            End If
            Throw New Exception($"RechazarCancelacion: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Completa la información básica que se requiere para aceptar o rechazar una cancelación.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AutoCompletarInformacionComprobantes()
        ' Fills issuer, receptor, folio and totals on pending requests saved without issuer data,
        ' from Zalrevik first and from the eFact received book otherwise. gGeneralConfig must be
        ' loaded before calling.
        Try

            ' Loads the stored pending requests that have no issuer data yet.
            Dim ListadoSinEmisor = m_FacturasCancelacionBAL.GetCancelacionesPorResponderSinEmisor()
            ' Cleared on every call, before the list is examined.
            EnviarUUID = ""

            If ListadoSinEmisor IsNot Nothing AndAlso ListadoSinEmisor.Count > 0 Then
                Dim ReceivedCRDAO As New DataLayer.CLS_ReceivedComprobanteDAO
                Dim ConnS = MOD_Funciones.GetProjectConnectionString(MOD_General.gGeneralConfig.IdZalrevikProject)
                ' The gMaestra BAL is built once on the project connection and reused for every
                ' request.
                Dim Zalrevik_bal As New Business.CLS_gMaestraBAL() With {.ConnectionString = ConnS}

                Dim bkBase_bal As New cBook()

                ' This check runs before ConnectionString is switched to the Zalrevik project, so
                ' it looks in the local database; the next check looks in Zalrevik.
                Dim IsReceived_B As Boolean = bkBase_bal.ChkifBookExists("eFact_ReceivedCFD")

                bkBase_bal.ConnectionString = ConnS
                Dim IsOnZalrevik As Boolean = bkBase_bal.ChkifBookExists("gMaestra")

                ' Each request is completed from at most one source and saved once. A UUID found
                ' in neither source is left unchanged and is not saved.
                For Each c In ListadoSinEmisor
                    If IsOnZalrevik Then
                        'Completar datos desde Zalrevik
                        Dim gMaestraInfo As Entity.CLS_gMaestraInfo = Zalrevik_bal.GetEntityObjectsByUUID(c.UUID, ConnS)
                        ' A UUID missing from Zalrevik falls through to the eFact lookup.
                        If gMaestraInfo Is Nothing Then GoTo skip_if
                        'FacturasPendientesPorResponder
                        c.TipoComprobante = gMaestraInfo.TipoComprobante.ToString.Substring(0, 1).ToUpper()
                        c.FechaEmision = gMaestraInfo.FechaFacturacion
                        c.RFCEmisor = gMaestraInfo.RFCEmisor
                        c.RFCReceptor = gMaestraInfo.RFCReceptor
                        c.FolioNumber = gMaestraInfo.Folio
                        c.FolioSerie = gMaestraInfo.Serie
                        c.Total = gMaestraInfo.Total
                        c.EmisorRazonSocial = gMaestraInfo.RazonSocialEmisor
                        c.ReceptorRazonSocial = gMaestraInfo.RazonSocialReceptor
                        ' Records completed from Zalrevik have no eFact comprobante or operation,
                        ' so all four ids are stored as 0.
                        c.ComprobanteId = 0
                        c.ComprobanteBookId = 0
                        c.OperacionId = 0
                        c.OperacionBookId = 0
                        ' After saving, the loop goes to the next request without trying the eFact
                        ' lookup.
                        m_FacturasCancelacionBAL.Save(c)
                        Continue For
                    End If
skip_if:
                    ' Reached for every request when Zalrevik has no gMaestra book, and through
                    ' skip_if when the UUID is missing from gMaestra.
                    If IsReceived_B Then
                        'Completar datos desde eFact
                        Dim comprobante As CLS_ComprobanteInfo = ReceivedCRDAO.GetComprobante(c.UUID)
                        If comprobante IsNot Nothing Then
                            With c
                                ' Only the first letter of the CFD type name is stored, as on the
                                ' Zalrevik path. Here the type comes from GetCFDTypeByOperType and
                                ' is not upper-cased.
                                .TipoComprobante = CType(m_ComprobanteDAO.GetCFDTypeByOperType(comprobante.OperationType), TypeCFD).ToString.Substring(0, 1)
                                .FechaEmision = comprobante.InvoiceDate
                                .RFCEmisor = comprobante.EmisorRFC
                                .RFCReceptor = comprobante.ReceptorRfc
                                .FolioNumber = comprobante.FolioNumber
                                .FolioSerie = comprobante.FolioSeries
                                .Total = comprobante.Total
                                .ComprobanteId = comprobante.Id
                                .ComprobanteBookId = comprobante.ComprobanteBookId
                                .OperacionId = comprobante.OperationId
                                .OperacionBookId = comprobante.OperationBookId
                                .EmisorRazonSocial = comprobante.EmisorName
                                .ReceptorRazonSocial = comprobante.ReceptorName
                                m_FacturasCancelacionBAL.Save(c)
                            End With
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            Throw New Exception($"AutoCompletarInformacionComprobantes: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Cancela un comprobante en Zalrevik.
    ''' </summary>
    ''' <param name="UUID">UUID del documento a cancelar en Zalrevik.</param>
    ''' <remarks></remarks>
    Public Sub CancelarEnZalrevik(ByVal UUID As String, ByVal IdZalrevikProject As Integer, ByRef IsInZalrevik As Boolean, ByRef IsCancelledInZalrevik As Boolean)

        ' Cancels one UUID through the late-bound Interface2Zalrevik object and does nothing
        ' unless its runtime type is named CLS_Interface2Zalrevik. The ByRef flags are only ever
        ' set True, and an empty UUID leaves them as they were.
        Try

            If Interface2Zalrevik IsNot Nothing Then

                If Interface2Zalrevik.GetType.Name = "CLS_Interface2Zalrevik" Then
                    'Cargar proyecto, validar alertas
                    Dim Conns As String = MOD_Funciones.GetProjectConnectionString(IdZalrevikProject)
                    ' The alert is checked before the UUID, so a configured alert aborts the call
                    ' even for an empty UUID.
                    Dim Alert As String = MOD_Funciones.GetSatelliteAlert(Conns, "Zalrevik")
                    ' Any alert configured for the Zalrevik satellite aborts the cancellation,
                    ' with the alert text as the message.
                    If Alert IsNot Nothing Then
                        Throw New Exception(Alert)
                    End If

                    If Not String.IsNullOrEmpty(UUID) Then

                        Try
                            Dim Result As Hashtable
                            ' StartCancelacion receives the project connection string, Nothing,
                            ' "Clientes" and an IdProyecto of 0.
                            Dim IdProyecto As Integer = 0

                            Result = Interface2Zalrevik.StartCancelacion(UUID, Conns, Nothing, "Clientes", IdProyecto)

                            ' A non-empty Hashtable means failure, and its entry keyed by this
                            ' UUID becomes the exception message. Only a Nothing or empty result
                            ' sets both flags to True.
                            If Result IsNot Nothing AndAlso Result.Keys.Count > 0 Then
                                Throw New Exception(Result.Item(UUID))
                            Else
                                IsInZalrevik = True
                                IsCancelledInZalrevik = True
                            End If
                        Catch ex As Exception
                            Throw New Exception(ex.Message)
                        End Try
                    End If

                End If

            End If

        Catch ex As Exception
            Throw New Exception($"CancelarEnZalrevik: {ex.Message}")
        End Try

    End Sub

    ''' <summary>
    ''' Marks a UUID as cancelled in the gMaestra book of the given Zalrevik project and reports the
    ''' outcome in ComprobanteInfo's IsCancelledInZalrevik and IsInZalrevik. With ThrowException
    ''' False, every error is swallowed, satellite alerts included, and the flags keep whatever
    ''' values they had.
    ''' </summary>
    Public Shared Sub CancelarEnZalrevik(ByRef ComprobanteInfo As CLS_ComprobanteInfo, ByVal IdZalrevikProject As Integer, Optional ByVal ThrowException As Boolean = True)

        Try
            'Cargar proyecto, validar alertas
            Dim Conns As String = MOD_Funciones.GetProjectConnectionString(IdZalrevikProject)
            ' Any alert configured for the Zalrevik satellite aborts the call before gMaestra is
            ' read.
            Dim Alert As String = MOD_Funciones.GetSatelliteAlert(Conns, "Zalrevik")
            If Alert IsNot Nothing Then
                Throw New Exception(Alert)
            End If

            Dim Zalrevik_bal As New Business.CLS_gMaestraBAL() With {.ConnectionString = Conns}
            ' Looked up by UUID only. AcuseCancelado and CancelledOnSAT are the only other fields
            ' read from ComprobanteInfo.
            Dim gMaestraInfo As Entity.CLS_gMaestraInfo = Zalrevik_bal.GetEntityObjectsByUUID(ComprobanteInfo.UUID)

            ' A missing record, or one with an ID of 0 or less, sets both flags to False without
            ' saving anything.
            If gMaestraInfo IsNot Nothing AndAlso gMaestraInfo.ID > 0 Then
                'FacturasPendientesPorResponder
                gMaestraInfo.Cancelado = True
                gMaestraInfo.Informacion = "Cancelado"
                gMaestraInfo.AcuseCancelado = ComprobanteInfo.AcuseCancelado
                ' IsCancelledInZalrevik is True only when Save reports a positive result.
                ComprobanteInfo.IsCancelledInZalrevik = Zalrevik_bal.Save(gMaestraInfo, Nothing, Nothing) > 0

                ' FechaCambioEstatus is taken from CancelledOnSAT and written in a separate call
                ' after Save.
                gMaestraInfo.FechaCambioEstatus = ComprobanteInfo.CancelledOnSAT

                Zalrevik_bal.ActualizarFechaCambioEstatus(gMaestraInfo)

            Else
                ' This method never sets IsInZalrevik to True; it only clears it.
                ComprobanteInfo.IsInZalrevik = False
                ComprobanteInfo.IsCancelledInZalrevik = False
            End If


        Catch ex As Exception
            If ThrowException Then Throw New Exception($"CancelarEnZalrevik: {ex.Message}")
        End Try

    End Sub

    ''' <summary>
    ''' Ejecuta la contabilización de la cancelación y regresa el resultado de la ejecución.
    ''' </summary>
    ''' <param name="FolioSerie"></param>
    ''' <param name="FolioNumber"></param>
    ''' <returns>Cadena de valores devueltos por la función utilizada para contabilizar en el proceso que esté en uso. </returns>
    Public Function ContabilizarCancelacion(ByVal FolioSerie As String, ByVal FolioNumber As String) As String

        ' Posts the accounting reversal of a cancelled invoice through the configured process. It
        ' returns a description that includes the policy, or an empty string when nothing was
        ' posted.
        Dim ContabilizaResults As String = String.Empty

        Try

            'Buscar la operación por folio y series y microfilm
            Dim strMicrofilm As String = Nothing
            Dim strSerieINFO As CLS_SerieInfo = m_SerieBAL.GetSeriesBySerie(FolioSerie)
            ' GetOperacionByFolioNumber returns the operation's microfilm as text. A blank value
            ' or "0" means no operation was found, and nothing is posted.
            strMicrofilm = m_OperacionBAL.GetOperacionByFolioNumber(strSerieINFO, FolioNumber)

            If Not String.IsNullOrWhiteSpace(strMicrofilm) AndAlso strMicrofilm <> "0" Then
                Dim tBAL = New CLS_TipoComprobanteBAL
                Dim tINFO = tBAL.GetTipoComprobante(strSerieINFO.OperationType)

                ' idCxCProcesoDeContabilizacion selects the process. 0 is the standard
                ' CLS_ContabilizaBAL, for invoices and credit notes. 1 posts nothing. 2 uses the
                ' DorlaTix process, for invoices only. Any other value posts nothing.
                If MOD_General.gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                    Dim cH3 As New Procesos.CLS_ContabilizaBAL
                    'Ejecuta proceso estandar marca vens facturas
                    Dim LIBRO = strSerieINFO.BookId
                    ' FolioNumber must be numeric. CInt throws otherwise, and the error is
                    ' rethrown with the method prefix.
                    Dim FOLIO = CInt(FolioNumber)

                    Dim vInfo As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = Nothing
                    Dim Poliza = ""

                    'Obten datos de la factura para poder contabilizar.
                    vInfo = cH3.ObtenInfoFACTURA(strSerieINFO.Serie, FOLIO)
                    ' Ingreso types post an invoice reversal with mode C, and Egreso types post a
                    ' credit-note reversal. Other types leave the result empty.
                    If New CLS_TipoComprobanteBAL().GetTipoComprobante(strSerieINFO.OperationType).TipoCfd = TypeCFD.Ingreso Then
                        Poliza = cH3.ContabilizaFactura("C", vInfo)
                        ContabilizaResults = "CxC Contabilización Cancelación Factura: " & Poliza
                    End If

                    If New CLS_TipoComprobanteBAL().GetTipoComprobante(strSerieINFO.OperationType).TipoCfd = TypeCFD.Egreso Then
                        Poliza = cH3.ContabilizaNotaDeCredito("C", vInfo, Nothing, "")
                        ContabilizaResults = "CxC Contabilización Cancelación Nota: " & Poliza
                    End If


                ElseIf MOD_General.gGeneralConfig.idCxCProcesoDeContabilizacion = 1 Then
                Else
                    If MOD_General.gGeneralConfig.idCxCProcesoDeContabilizacion = 2 Then

                        Dim cH3 As New Procesos.DorlaTix.CLS_ContabilizaBAL
                        'Ejecuta proceso estandar marca vens facturas
                        Dim LIBRO = strSerieINFO.BookId
                        Dim FOLIO = CInt(FolioNumber)

                        Dim vInfo As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = Nothing
                        Dim Poliza = ""

                        'Obten datos de la factura para poder contabilizar.
                        vInfo = cH3.ObtenInfoFACTURA(strSerieINFO.Serie, FOLIO)

                        ' The DorlaTix process handles only Ingreso, so an Egreso cancellation
                        ' returns an empty string on this path.
                        If New CLS_TipoComprobanteBAL().GetTipoComprobante(strSerieINFO.OperationType).TipoCfd = TypeCFD.Ingreso Then
                            Poliza = cH3.ContabilizaFactura("C", vInfo)
                            ContabilizaResults = "CxC Contabilización Cancelación Factura: " & Poliza
                        End If

                    End If
                End If

            End If

            Return ContabilizaResults

        Catch ex As Exception
            Throw New Exception($"ContabilizarCancelacion: {ex.Message }")
        End Try

    End Function

    ''' <summary>
    ''' Envía al cliente el acuse de cancelación, sólo debe considerarse si el estatus de cancelacion es positivo.
    ''' </summary>
    ''' <param name="ComprobanteInfo">Objeto con la información del comprobante a procesar.</param>
    ''' <returns>Cadena con el resultado de la validación</returns>
    ''' <remarks></remarks>
    Public Function EnviarAcuse(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As String
        Try

            Dim enviado As Integer
            ' Returns Nothing for a missing comprobante or an Id of 0 or less.
            ' ConsultarRespuestasPendientesDeClientes then logs nothing for it.
            If ComprobanteInfo IsNot Nothing AndAlso ComprobanteInfo.Id > 0 Then

                'Valida que existe al menos un acuse de cancelación
                If If(IsDBNull(ComprobanteInfo.AcuseCancelado) = True, "", ComprobanteInfo.AcuseCancelado) <> "" Then

                    'Enviar CFD al cliente
                    enviado = InvoiceFunctions.SendByMailSelector(ComprobanteInfo)

                    ' SendByMailSelector is called late-bound on InvoiceFunctions, with the acuse
                    ' present. A positive result counts as sent; zero or a negative value counts
                    ' as finished with errors.
                    If enviado > 0 Then
                        Return "El acuse de cancelación se envió correctamente."
                    Else
                        Return "El proceso de envío del acuse de cancelación finalizó con errores."
                    End If
                Else
                    Return "No se encontró el acuse de cancelación."
                End If

            Else
                ' Nothing, rather than a message, signals that there was no comprobante to work
                ' with.
                Return Nothing
            End If

        Catch ex As Exception
            Throw New Exception($"EnviarAcuse: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Manda notificación de la consulta de cancelaciones al Administrador del sistema.
    ''' </summary>
    ''' <param name="Mensajes"></param>
    ''' <returns></returns>
    Public Function NotificarAdministrador(ByVal Mensajes As List(Of String)) As Boolean
        Try
            ' At least one log line is required. An empty list throws before any configuration is
            ' read.
            If Mensajes Is Nothing OrElse Mensajes.Count <= 0 Then Throw New Exception("No se ha recibido el resultado de la ejecución del proceso.")

            'Cargar configuración y plantilla
            Dim EstuderConfiguration = (New MINETRA.CoreFoundation.Estuder.DataLayer.CLS_CONFIG99).GetConfig()
            If EstuderConfiguration Is Nothing Then Throw New Exception("No se ha cargado correctamente la configuración del sistema. Verifique su configuración [F5].")
            ' Server, a positive port, login and password must all be set. The SSL flag is passed
            ' through as configured.
            If String.IsNullOrWhiteSpace(EstuderConfiguration.SmtpServer) OrElse EstuderConfiguration.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(EstuderConfiguration.SmtpLogin) OrElse String.IsNullOrWhiteSpace(EstuderConfiguration.SmtpPass) Then Throw New Exception("No se ha configurado correctamente el protocolo para el envío de correos (SMTP). Verifique su configuración [F5].")

            Dim Destinatarios As New List(Of String)
            ' AdministratorEmail holds addresses separated by semicolons. Empty parts are dropped
            ' and invalid addresses skipped silently, so three entries with one empty and one
            ' invalid give a single recipient.
            For Each Emails In EstuderConfiguration.AdministratorEmail.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                If Not String.IsNullOrWhiteSpace(Emails) AndAlso PROC.BusinessLayer.CLS_Email.IsValidEmailAddress(Emails) Then
                    Destinatarios.Add(Emails)
                End If
            Next
            If Destinatarios.Count <= 0 Then Throw New Exception("No se ha configurado correctamente el correo del Administrador del sistema. Verifique su configuración [F5].")

            ' Only the plain ConsultaCancelacionFacturas template is used here; its body is sent
            ' as stored.
            Dim MailPlantilla = (New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate).GetEmailTemplate(EmailTemplateNames.ConsultaCancelacionFacturas)
            If MailPlantilla Is Nothing Then Throw New Exception($"No se encontró la plantilla de correo: {EmailTemplateNames.ConsultaCancelacionFacturas}")

            'Consolidar mensaje
            Dim MessageBody As String = String.Empty
            ' Lines are joined with CRLF, and blank lines add no text. Once the body has text, a
            ' CRLF is still added for every later line, blank ones included. Example: "a", "" and
            ' "b" give "a", an empty line, then "b".
            For Each msg In Mensajes
                If Not String.IsNullOrWhiteSpace(MessageBody) Then MessageBody &= vbCrLf
                If Not String.IsNullOrWhiteSpace(msg) Then MessageBody &= msg
            Next

            Dim AttachmentFiles As New List(Of String)
            'Generar un archivo...
            If Not String.IsNullOrWhiteSpace(MessageBody) Then
                ' The file goes under eFactTMP in the process's current directory, which is
                ' created if missing. The file name is fixed, so every run overwrites the previous
                ' ResultadoCancelacion.txt.
                Dim TempPath As String = Path.Combine(Environment.CurrentDirectory, "eFactTMP")
                If Not Directory.Exists(TempPath) Then Directory.CreateDirectory(TempPath)
                TempPath = Path.Combine(TempPath, "ResultadoCancelacion.txt")
                ' The long date of the run is added as the first line of the attachment.
                MessageBody = $"{Date.Now.ToString("D")}{vbCrLf}{MessageBody}"
                File.WriteAllText(TempPath, MessageBody)

                AttachmentFiles.Add(TempPath)
            End If

            ' The template body is sent unchanged, and the log travels only as the attachment.
            PROC.BusinessLayer.CLS_Email.SendEmailMessage(EstuderConfiguration.SmtpServer, EstuderConfiguration.SmtpPort, EstuderConfiguration.SmtpLogin, EstuderConfiguration.SmtpPass, MailPlantilla.EmailSender, MailPlantilla.DisplayName, Destinatarios, MailPlantilla.Subject, MailPlantilla.Body, False, True, AttachmentFiles, EstuderConfiguration.SmtpSSL)

            Return True

        Catch ex As Exception
            Throw New Exception($"NotificarAdministrador: {ex.Message}")
        End Try

    End Function

    ''' <summary>
    ''' Mail templeate with personalized message and custom design
    ''' </summary>
    ''' <param name="Message"></param>
    ''' <returns></returns>
    Public Function NotificarErrorAdministrador(ByVal Message As String) As Boolean

        Try
            ' Sends Message to the administrators using the ConsultaCancelacionFacturas template's
            ' sender, display name and subject, with a generated HTML body instead of the template
            ' body. An empty message returns False without reading any configuration.
            If String.IsNullOrEmpty(Message) Then Return False
            'Cargar configuración y plantilla
            Dim EstuderConfiguration = (New MINETRA.CoreFoundation.Estuder.DataLayer.CLS_CONFIG99).GetConfig()
            If EstuderConfiguration Is Nothing Then Throw New Exception("No se ha cargado correctamente la configuración del sistema. Verifique su configuración [F5].")
            If String.IsNullOrWhiteSpace(EstuderConfiguration.SmtpServer) OrElse EstuderConfiguration.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(EstuderConfiguration.SmtpLogin) OrElse String.IsNullOrWhiteSpace(EstuderConfiguration.SmtpPass) Then Throw New Exception("No se ha configurado correctamente el protocolo para el envío de correos (SMTP). Verifique su configuración [F5].")

            Dim Destinatarios As New List(Of String)
            For Each Emails In EstuderConfiguration.AdministratorEmail.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                If Not String.IsNullOrWhiteSpace(Emails) AndAlso PROC.BusinessLayer.CLS_Email.IsValidEmailAddress(Emails) Then
                    Destinatarios.Add(Emails)
                End If
            Next
            ' Recipients are built exactly as in NotificarAdministrador.
            If Destinatarios.Count <= 0 Then Throw New Exception("No se ha configurado correctamente el correo del Administrador del sistema. Verifique su configuración [F5].")

            Dim MailPlantilla = (New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate).GetEmailTemplate(EmailTemplateNames.ConsultaCancelacionFacturas)
            If MailPlantilla Is Nothing Then Throw New Exception($"No se encontró la plantilla de correo: {EmailTemplateNames.ConsultaCancelacionFacturas}")

            'Consolidar mensaje
            Dim ErrorDescription As New StringBuilder

            ' The heading shows the run time in the full date and time pattern of the current
            ' culture.
            ErrorDescription.AppendFormat("<h3><b>Consulta: {0}</b></h3>", Date.Now.ToString("F"))
            ErrorDescription.AppendFormat("<p>Estimado Administrador,<br/>Ocurrio un error durante la consulta:<br/>{0}</p>", Message)

            If Not String.IsNullOrEmpty(ErrorDescription.ToString) Then
                PROC.BusinessLayer.CLS_Email.SendEmailMessage(EstuderConfiguration.SmtpServer, EstuderConfiguration.SmtpPort, EstuderConfiguration.SmtpLogin, EstuderConfiguration.SmtpPass, MailPlantilla.EmailSender, MailPlantilla.DisplayName, Destinatarios, MailPlantilla.Subject, ErrorDescription.ToString(), False, True, Nothing, EstuderConfiguration.SmtpSSL)
            Else
                Return False
            End If

            Return True

        Catch ex As Exception
            Throw New Exception($"NotificarAdministrador: {ex.Message}")
        End Try
    End Function

    Public Function NotificarResumenCancelacionAdministrador(ByVal dt As DataTable) As Boolean

        Try
            'Cargar configuración y plantilla
            Dim EstuderConfiguration = (New MINETRA.CoreFoundation.Estuder.DataLayer.CLS_CONFIG99).GetConfig()
            If EstuderConfiguration Is Nothing Then Throw New Exception("No se ha cargado correctamente la configuración del sistema. Verifique su configuración [F5].")
            If String.IsNullOrWhiteSpace(EstuderConfiguration.SmtpServer) OrElse EstuderConfiguration.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(EstuderConfiguration.SmtpLogin) OrElse String.IsNullOrWhiteSpace(EstuderConfiguration.SmtpPass) Then Throw New Exception("No se ha configurado correctamente el protocolo para el envío de correos (SMTP). Verifique su configuración [F5].")

            Dim Destinatarios As New List(Of String)
            For Each Emails In EstuderConfiguration.AdministratorEmail.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                If Not String.IsNullOrWhiteSpace(Emails) AndAlso PROC.BusinessLayer.CLS_Email.IsValidEmailAddress(Emails) Then
                    Destinatarios.Add(Emails)
                End If
            Next
            If Destinatarios.Count <= 0 Then Throw New Exception("No se ha configurado correctamente el correo del Administrador del sistema. Verifique su configuración [F5].")

            ' Uses the designed PlantillaDeConsultaDeCancelaciones template and fills its
            ' placeholders. The table comes from GetPlantilla(dt).
            Dim MailPlantilla = (New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate).GetEmailTemplate(EmailTemplateNames.PlantillaDeCorreoConDiseñoConsulta)
            If MailPlantilla Is Nothing Then Throw New Exception($"No se encontró la plantilla de correo: {EmailTemplateNames.PlantillaDeCorreoConDiseñoConsulta}")

            'Consolidar mensaje
            Dim Name As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            Dim MSJSolicitudesCancelacion As String = String.Empty
            Dim ReceiverCp As String = String.Empty
            Dim cliente

            cliente = "Administrador"

            ' The message depends on LastConsultedUUIDs from the last query run on this instance,
            ' not on dt. Any non-empty list reports new requests.
            If LastConsultedUUIDs IsNot Nothing AndAlso LastConsultedUUIDs.Count > 0 Then
                MSJSolicitudesCancelacion = "Se encontraron nuevas solicitudes de cancelación"
            Else
                MSJSolicitudesCancelacion = "No se encontraron nuevas solicitudes de cancelación."
            End If

            ' Replace is a plain, case-sensitive text replacement, so each placeholder must appear
            ' in the stored template exactly as VerifyMailTemplate writes it.
            MailPlantilla.Body = MailPlantilla.Body.Replace("@NombreEmpresa", Name.GetCompaniaInfo.RazonSocial)
            MailPlantilla.Body = MailPlantilla.Body.Replace("@FechaCompleta", FormatDateTime(Date.Now, DateFormat.LongDate))
            MailPlantilla.Body = MailPlantilla.Body.Replace("@AdmProv", cliente)
            MailPlantilla.Body = MailPlantilla.Body.Replace("@HoraCompleta", Date.Now.ToLongTimeString)
            MailPlantilla.Body = MailPlantilla.Body.Replace("@MSJSolicitudesCancelacion", MSJSolicitudesCancelacion)
            MailPlantilla.Body = MailPlantilla.Body.Replace("@Tabla", GetPlantilla(dt))

            ' False only when the stored body is empty, because the replacements then have nothing
            ' to fill.
            If Not String.IsNullOrEmpty(MailPlantilla.Body) Then
                PROC.BusinessLayer.CLS_Email.SendEmailMessage(EstuderConfiguration.SmtpServer, EstuderConfiguration.SmtpPort, EstuderConfiguration.SmtpLogin, EstuderConfiguration.SmtpPass, MailPlantilla.EmailSender, MailPlantilla.DisplayName, Destinatarios, MailPlantilla.Subject, MailPlantilla.Body, False, True, Nothing, EstuderConfiguration.SmtpSSL)
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Throw New Exception($"NotificarAdministrador: {ex.Message}")
        End Try

    End Function

    Public Function NotificarRespuestaAProveedor(ByVal CancelacionInfo As EntityObjects.CLS_FacturasCancelacion_Info, ByVal IsDecline As Boolean, ByVal Comments As String) As Boolean
        Try
            ' A Nothing record throws before any configuration is loaded.
            If CancelacionInfo Is Nothing Then Throw New Exception("No se ha recibido el resultado de la ejecución del proceso.")

            'Cargar configuración y plantilla
            Dim EstuderConfiguration = (New MINETRA.CoreFoundation.Estuder.DataLayer.CLS_CONFIG99).GetConfig()
            If EstuderConfiguration Is Nothing Then Throw New Exception("No se ha cargado correctamente la configuración del sistema. Verifique su configuración [F5].")
            If String.IsNullOrWhiteSpace(EstuderConfiguration.SmtpServer) OrElse EstuderConfiguration.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(EstuderConfiguration.SmtpLogin) OrElse String.IsNullOrWhiteSpace(EstuderConfiguration.SmtpPass) Then Throw New Exception("No se ha configurado correctamente el protocolo para el envío de correos (SMTP). Verifique su configuración [F5].")

            Dim Destinatarios As New List(Of String)
            ' Recipients are the emisor's addresses, split on semicolons and validated like the
            ' administrator list. If none is valid, the method throws.
            For Each Emails In CancelacionInfo.EmailEmisor.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                If Not String.IsNullOrWhiteSpace(Emails) AndAlso PROC.BusinessLayer.CLS_Email.IsValidEmailAddress(Emails) Then
                    Destinatarios.Add(Emails)
                End If
            Next
            If Destinatarios.Count <= 0 Then Throw New Exception("No se ha recibido el correo del proveedor.")

            ' IsDecline selects the rejection template; otherwise the acceptance one is used. Both
            ' use the same placeholders.
            Dim MailPlantilla = (New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate).GetEmailTemplate(If(IsDecline, EmailTemplateNames.RechazarCancelacionDeProveedor, EmailTemplateNames.AceptarCancelacionDeProveedor))
            If MailPlantilla Is Nothing Then Throw New Exception($"No se encontró la plantilla de correo: {If(IsDecline, EmailTemplateNames.RechazarCancelacionDeProveedor, EmailTemplateNames.AceptarCancelacionDeProveedor)}")

            'Consolidar mensaje
            MailPlantilla.Body = MailPlantilla.Body.Replace("@UUID", CancelacionInfo.UUID)
            MailPlantilla.Body = MailPlantilla.Body.Replace("@RFCEMISOR", CancelacionInfo.RFCEmisor)
            MailPlantilla.Body = MailPlantilla.Body.Replace("@RFCRECEPTOR", CancelacionInfo.RFCReceptor)
            MailPlantilla.Body = MailPlantilla.Body.Replace("@FECHAEMISION", CancelacionInfo.FechaEmision)
            MailPlantilla.Body = MailPlantilla.Body.Replace("@TOTAL", CancelacionInfo.Total.ToString("C"))
            ' FechaCancelacion must have a value. Calling .Value on an empty one throws, and no
            ' mail is sent.
            MailPlantilla.Body = MailPlantilla.Body.Replace("@FECHACANCELACION", CancelacionInfo.FechaCancelacion.Value)
            MailPlantilla.Body = MailPlantilla.Body.Replace("@COMENTARIOS", Comments)

            ' Only @RFCRECEPTOR is replaced in the subject, which matches the subjects
            ' VerifyMailTemplate creates.
            MailPlantilla.Subject = MailPlantilla.Subject.Replace("@RFCRECEPTOR", CancelacionInfo.RFCReceptor)

            PROC.BusinessLayer.CLS_Email.SendEmailMessage(EstuderConfiguration.SmtpServer, EstuderConfiguration.SmtpPort, EstuderConfiguration.SmtpLogin, EstuderConfiguration.SmtpPass, MailPlantilla.EmailSender, MailPlantilla.DisplayName, Destinatarios, MailPlantilla.Subject, MailPlantilla.Body, False, True, Nothing, EstuderConfiguration.SmtpSSL)

            Return True

        Catch ex As Exception
            Throw New Exception($"NotificarAdministrador: {ex.Message}")
        End Try
    End Function

    Public Function NotificarRespuestaAProveedorPlantilla(ByVal CancelacionInfo As EntityObjects.CLS_FacturasCancelacion_Info, ByVal IsDecline As Boolean, ByVal Comments As String) As Boolean
        Try

            ' Sends the designed acceptance or rejection mail to the emisor's addresses. The mail
            ' carries a one-row table from GetPlantillaCancelacion and the comments in the
            ' highlighted box.
            Dim Proveedor
            Proveedor = "Proveedor"
            If CancelacionInfo Is Nothing Then Throw New Exception("No se ha recibido el resultado de la ejecución del proceso.")

            'Cargar configuración y plantilla
            Dim EstuderConfiguration = (New MINETRA.CoreFoundation.Estuder.DataLayer.CLS_CONFIG99).GetConfig()
            If EstuderConfiguration Is Nothing Then Throw New Exception("No se ha cargado correctamente la configuración del sistema. Verifique su configuración [F5].")
            If String.IsNullOrWhiteSpace(EstuderConfiguration.SmtpServer) OrElse EstuderConfiguration.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(EstuderConfiguration.SmtpLogin) OrElse String.IsNullOrWhiteSpace(EstuderConfiguration.SmtpPass) Then Throw New Exception("No se ha configurado correctamente el protocolo para el envío de correos (SMTP). Verifique su configuración [F5].")

            Dim Destinatarios As New List(Of String)
            For Each Emails In CancelacionInfo.EmailEmisor.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                If Not String.IsNullOrWhiteSpace(Emails) AndAlso PROC.BusinessLayer.CLS_Email.IsValidEmailAddress(Emails) Then
                    Destinatarios.Add(Emails)
                End If
            Next
            If Destinatarios.Count <= 0 Then Throw New Exception("No se ha recibido el correo del proveedor.")

            ' IsDecline selects the designed rejection template; otherwise the designed acceptance
            ' one is used.
            Dim MailPlantilla = (New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate).GetEmailTemplate(If(IsDecline, EmailTemplateNames.PlantillaDeCorreoConDiseñoRechazo, EmailTemplateNames.PlantillaDeCorreoConDiseñoAceptacion))
            If MailPlantilla Is Nothing Then Throw New Exception($"No se encontró la plantilla de correo: {If(IsDecline, EmailTemplateNames.RechazarCancelacionDeProveedor, EmailTemplateNames.AceptarCancelacionDeProveedor)}")

            'Consolidar mensaje
            Dim Name As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL

            MailPlantilla.Body = MailPlantilla.Body.Replace("@NombreEmpresa", Name.GetCompaniaInfo.RazonSocial)
            MailPlantilla.Body = MailPlantilla.Body.Replace("@FechaCompleta", FormatDateTime(Date.Now, DateFormat.LongDate))
            MailPlantilla.Body = MailPlantilla.Body.Replace("@AdmProv", Proveedor)
            MailPlantilla.Body = MailPlantilla.Body.Replace("@HoraCompleta", Date.Now.ToLongTimeString)
            ' The table is built from the same record, so its dates and totals match the record
            ' being answered.
            MailPlantilla.Body = MailPlantilla.Body.Replace("@Tabla", GetPlantillaCancelacion(CancelacionInfo))
            MailPlantilla.Body = MailPlantilla.Body.Replace("@TextoComentario", Comments)

            PROC.BusinessLayer.CLS_Email.SendEmailMessage(EstuderConfiguration.SmtpServer, EstuderConfiguration.SmtpPort, EstuderConfiguration.SmtpLogin, EstuderConfiguration.SmtpPass, MailPlantilla.EmailSender, MailPlantilla.DisplayName, Destinatarios, MailPlantilla.Subject, MailPlantilla.Body, False, True, Nothing, EstuderConfiguration.SmtpSSL)

            Return True

        Catch ex As Exception
            Throw New Exception($"NotificarAdministrador: {ex.Message}")
        End Try
    End Function

#End Region

#Region " Shared Methods "

    ''' <summary>
    ''' Genera/actualiza la plantilla que se usa para notificar al Administrador los resultados de la consulta de cancelaciones.
    ''' </summary>
    Public Shared Sub VerifyMailTemplate()
        ' Creates each template named in EmailTemplateNames that is missing, with a fixed sender,
        ' display name, subject and body. Existing templates are never overwritten, even if they
        ' have been edited.
        Try
            Dim MailPlantillaBAL = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate
            Dim MailPlantilla = MailPlantillaBAL.GetEmailTemplate(EmailTemplateNames.ConsultaCancelacionFacturas)
            ' The plain ConsultaCancelacionFacturas body refers to the attachment that
            ' NotificarAdministrador adds.
            If MailPlantilla Is Nothing Then
                MailPlantilla = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                MailPlantilla.Name = EmailTemplateNames.ConsultaCancelacionFacturas
                MailPlantilla.EmailSender = "facturak@correo.example"
                MailPlantilla.DisplayName = "FACTURAK"
                MailPlantilla.Subject = "Consulta Cancelación Facturas"
                MailPlantilla.Body = "<P><FONT face=Arial>El proceso autómatico para consultar los comprobantes que están en proceso de cancelación se ha ejecutado. El resultado lo puede ver en el archivo adjunto.</FONT></P>"
                MailPlantillaBAL.Save(MailPlantilla)
            End If
            MailPlantilla = MailPlantillaBAL.GetEmailTemplate(EmailTemplateNames.SolicitudCancelacionFacturas)
            If MailPlantilla Is Nothing Then
                MailPlantilla = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                MailPlantilla.Name = EmailTemplateNames.SolicitudCancelacionFacturas
                MailPlantilla.EmailSender = "facturak@correo.example"
                MailPlantilla.DisplayName = "Cancelación de factura"
                MailPlantilla.Subject = "Solicitud de cancelación"
                MailPlantilla.Body = "<FONT face=Arial>  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Estimado cliente:</SPAN><?xml:namespace prefix = ""o"" ns = ""urn:schemas-microsoft-com:office:office"" /><o:p></o:p></P>  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Se le notifica que la factura que se&nbsp;incluye en este correo se encuentra en proceso de cancelación, por lo que se requiere su pronta respuesta.</SPAN></P>  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Favor de revisar su buzón tributario para proceder a tomar una acción sobre esta petición.</SPAN></FONT></P>"
                MailPlantillaBAL.Save(MailPlantilla)
            End If
            ' The placeholders in this body and subject are the ones NotificarRespuestaAProveedor
            ' replaces. A placeholder renamed on only one side stays as literal text in the sent
            ' mail.
            MailPlantilla = MailPlantillaBAL.GetEmailTemplate(EmailTemplateNames.AceptarCancelacionDeProveedor)
            If MailPlantilla Is Nothing Then
                MailPlantilla = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                MailPlantilla.Name = EmailTemplateNames.AceptarCancelacionDeProveedor
                MailPlantilla.EmailSender = "facturak@correo.example"
                MailPlantilla.DisplayName = "Cancelación Acepatada"
                MailPlantilla.Subject = "Aceptación de Cancelación de Factura [@RFCRECEPTOR]"
                MailPlantilla.Body = "<FONT face=Arial>  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Estimado proveedor:</SPAN><?xml:namespace prefix = ""o"" ns = ""urn:schemas-microsoft-com:office:office"" /><o:p></o:p></P>  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Se le notifica que ya fue ACEPTADA la cancelación de la factura que se incluye en este correo.</SPAN></P>"
                MailPlantilla.Body &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Folio Fiscal:    @UUID          </SPAN></P>"
                MailPlantilla.Body &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>RFC Emisor:      @RFCEMISOR     </SPAN></P>"
                MailPlantilla.Body &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>RFC Receptor:    @RFCRECEPTOR   </SPAN></P>"
                MailPlantilla.Body &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Fecha Emisión:   @FECHAEMISION  </SPAN></P>"
                MailPlantilla.Body &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Total:           @TOTAL         </SPAN></P>"
                MailPlantilla.Body &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Fecha Aceptación:@FECHACANCELACION    </SPAN></P>"
                MailPlantilla.Body &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Comentarios:     @COMENTARIOS    </SPAN></P>"

                MailPlantilla.Body &= "<BR><BR><P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Puede revisar su buzón tributario para confirmar esta información.</SPAN></FONT></P>"
                MailPlantillaBAL.Save(MailPlantilla)
            End If
            ' The rejection template has the same placeholders as the acceptance one; only the
            ' wording and the date label differ.
            MailPlantilla = MailPlantillaBAL.GetEmailTemplate(EmailTemplateNames.RechazarCancelacionDeProveedor)
            If MailPlantilla Is Nothing Then
                MailPlantilla = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                MailPlantilla.Name = EmailTemplateNames.RechazarCancelacionDeProveedor
                MailPlantilla.EmailSender = "facturak@correo.example"
                MailPlantilla.DisplayName = "Cancelación Rechazada"
                MailPlantilla.Subject = "Rechazo de Cancelación de Factura [@RFCRECEPTOR]"
                MailPlantilla.Body = "<FONT face=Arial>  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Estimado proveedor:</SPAN><?xml:namespace prefix = ""o"" ns = ""urn:schemas-microsoft-com:office:office"" /><o:p></o:p></P>  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Se le notifica que fue RECHAZADA la cancelación de la factura que se incluye en este correo.</SPAN></P> "
                MailPlantilla.Body &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Folio Fiscal:    @UUID          </SPAN></P>"
                MailPlantilla.Body &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>RFC Emisor:      @RFCEMISOR     </SPAN></P>"
                MailPlantilla.Body &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>RFC Receptor:    @RFCRECEPTOR   </SPAN></P>"
                MailPlantilla.Body &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Fecha Emisión:   @FECHAEMISION  </SPAN></P>"
                MailPlantilla.Body &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Total:           @TOTAL         </SPAN></P>"
                MailPlantilla.Body &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Fecha Rechazo:   @FECHACANCELACION    </SPAN></P>"
                MailPlantilla.Body &= "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Comentarios:     @COMENTARIOS    </SPAN></P>"

                MailPlantilla.Body &= "<BR><BR><P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Puede revisar su buzón tributario para confirmar esta información.</SPAN></FONT></P>"
                MailPlantillaBAL.Save(MailPlantilla)
            End If
            ' The designed templates use @NombreEmpresa, @FechaCompleta, @HoraCompleta, @AdmProv
            ' and @Tabla. Only this one has @MSJSolicitudesCancelacion, which
            ' NotificarResumenCancelacionAdministrador fills.
            MailPlantilla = MailPlantillaBAL.GetEmailTemplate(EmailTemplateNames.PlantillaDeCorreoConDiseñoConsulta)
            If MailPlantilla Is Nothing Then
                MailPlantilla = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                MailPlantilla.Name = EmailTemplateNames.PlantillaDeCorreoConDiseñoConsulta
                MailPlantilla.EmailSender = "facturak@correo.example"
                MailPlantilla.DisplayName = "FACTURAK"
                MailPlantilla.Subject = "Consulta Cancelación Facturas"
                MailPlantilla.Body = "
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
                MailPlantillaBAL.Save(MailPlantilla)
            End If
            ' The designed acceptance and rejection templates add @TextoComentario in the
            ' highlighted box, which NotificarRespuestaAProveedorPlantilla fills.
            MailPlantilla = MailPlantillaBAL.GetEmailTemplate(EmailTemplateNames.PlantillaDeCorreoConDiseñoAceptacion)
            If MailPlantilla Is Nothing Then
                MailPlantilla = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                MailPlantilla.Name = EmailTemplateNames.PlantillaDeCorreoConDiseñoAceptacion
                MailPlantilla.EmailSender = "facturak@correo.example"
                MailPlantilla.DisplayName = "FACTURAK"
                MailPlantilla.Subject = "Aceptacion Cancelación Facturas"
                MailPlantilla.Body = "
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
                MailPlantillaBAL.Save(MailPlantilla)
            End If
            MailPlantilla = MailPlantillaBAL.GetEmailTemplate(EmailTemplateNames.PlantillaDeCorreoConDiseñoRechazo)
            If MailPlantilla Is Nothing Then
                MailPlantilla = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                MailPlantilla.Name = EmailTemplateNames.PlantillaDeCorreoConDiseñoRechazo
                MailPlantilla.EmailSender = "facturak@correo.example"
                MailPlantilla.DisplayName = "FACTURAK"
                MailPlantilla.Subject = "Rechazo Cancelación Facturas"
                MailPlantilla.Body = "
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
                MailPlantillaBAL.Save(MailPlantilla)
            End If

        Catch ex As Exception
            Throw New Exception($"VerifyMailTemplate: {ex.Message}")
        End Try
    End Sub

    Public Shared Function VerifySeriesCancelacionEmitidas() As Boolean
        ' Makes sure the CANC and CONS series books exist for issued invoices. When a book is
        ' missing, it creates an inactive serie with folios 1 to 1000000; when the book exists, it
        ' only checks the book's fields. Nothing happens for a serie when no issued-invoice
        ' comprobante type is found. It returns Nothing.
        Try
            Dim strTipoComprobanteInfo As New CLS_TipoComprobanteInfo
            strTipoComprobanteInfo.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
            Dim strTipoComprobanteDao As New DataLayer.CLS_TipoComprobanteDAO
            ' FindBy runs with only CFDDirection set, and the first matching type becomes the
            ' serie's OperationType.
            Dim strTipoComprobanteInfoList As List(Of CLS_TipoComprobanteInfo) = strTipoComprobanteDao.FindBy(strTipoComprobanteInfo)

            'Cancelación
            If strTipoComprobanteInfoList IsNot Nothing AndAlso strTipoComprobanteInfoList.Count > 0 Then
                strTipoComprobanteInfo = strTipoComprobanteInfoList(0)

                Dim serieinfo As New CLS_SerieInfo
                serieinfo.Rfc = String.Empty
                serieinfo.Serie = "CANC"
                serieinfo.ApprovalNumber = 1234
                serieinfo.ApprovalYear = Now.Year
                serieinfo.FirstFolio = 1
                serieinfo.LastFolio = 1000000
                serieinfo.SerialKey = "ABCD"
                serieinfo.Active = False
                serieinfo.OperationType = strTipoComprobanteInfo.Id
                Dim folioinfo As New CLS_FoliosInfo
                folioinfo.ApprovalNumber = serieinfo.ApprovalNumber
                folioinfo.ApprovalYear = serieinfo.ApprovalYear
                folioinfo.FirstFolio = serieinfo.FirstFolio
                folioinfo.LastFolio = serieinfo.LastFolio
                folioinfo.SerialKey = "ABCD"
                serieinfo.Folios.Add(folioinfo)
                ' Book names follow the pattern eFact_S{serie}09, for example eFact_SCANC09 for
                ' CANC. The id lookup by that name decides between creating and checking.
                Dim strBookName As String = String.Format("eFact_S{0}09", serieinfo.Serie)
                Dim strBookId = (New cBook). _
                                 GetId(strBookName)
                ' An id of 0 or less means the book does not exist, and Save with True creates it.
                If strBookId <= 0 Then
                    'Crear Libro
                    Dim SerieBal As New CLS_SerieBAL
                    SerieBal.Save(serieinfo, True)
                Else
                    Dim OperacionDAO As New CLS_OperacionDAO
                    ' For an existing book only its fields are checked. The serie settings built
                    ' above are not written.
                    OperacionDAO.CheckFields(strBookName)
                End If

            End If

            ' The type lookup is repeated with the same filter, so the CONS serie gets the same
            ' OperationType as CANC.
            strTipoComprobanteInfo = New CLS_TipoComprobanteInfo
            strTipoComprobanteInfo.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
            strTipoComprobanteInfoList = strTipoComprobanteDao.FindBy(strTipoComprobanteInfo)

            'Consultas de Estatus de Cancelación
            If strTipoComprobanteInfoList IsNot Nothing AndAlso strTipoComprobanteInfoList.Count > 0 Then
                strTipoComprobanteInfo = strTipoComprobanteInfoList(0)
                Dim serieinfo As New CLS_SerieInfo
                serieinfo.Rfc = String.Empty
                serieinfo.Serie = "CONS"
                serieinfo.ApprovalNumber = 1234
                serieinfo.ApprovalYear = Now.Year
                serieinfo.FirstFolio = 1
                serieinfo.LastFolio = 1000000
                serieinfo.SerialKey = "ABCD"
                serieinfo.Active = False
                serieinfo.OperationType = strTipoComprobanteInfo.Id
                Dim folioinfo As New CLS_FoliosInfo
                folioinfo.ApprovalNumber = serieinfo.ApprovalNumber
                folioinfo.ApprovalYear = serieinfo.ApprovalYear
                folioinfo.FirstFolio = serieinfo.FirstFolio
                folioinfo.LastFolio = serieinfo.LastFolio
                folioinfo.SerialKey = "ABCD"
                serieinfo.Folios.Add(folioinfo)
                Dim strBookName As String = String.Format("eFact_S{0}09", _
                                                          serieinfo.Serie)
                Dim strBookId = (New cBook). _
                                 GetId(strBookName)
                If strBookId <= 0 Then
                    'Crear Libro
                    Dim SerieBal As New CLS_SerieBAL
                    SerieBal.Save(serieinfo, True)
                Else
                    Dim OperacionDAO As New CLS_OperacionDAO
                    OperacionDAO.CheckFields(strBookName)
                End If

            End If

        Catch ex As Exception
            Throw New Exception($"VerifySeriesCancelacionEmitidas: {ex.Message}")
        End Try

    End Function

    Public Shared Function VerifySeriesCancelacionRecibidas() As Boolean
        ' Same procedure as VerifySeriesCancelacionEmitidas for received invoices. It covers the
        ' CANCREC and CONSREC series, with books such as eFact_SCANCREC09, typed by the first
        ' FacturasRecibidas comprobante type.
        Try
            Dim strTipoComprobanteInfo As New CLS_TipoComprobanteInfo
            strTipoComprobanteInfo.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
            Dim strTipoComprobanteDao As New DataLayer.CLS_TipoComprobanteDAO
            Dim strTipoComprobanteInfoList As List(Of CLS_TipoComprobanteInfo) = strTipoComprobanteDao.FindBy(strTipoComprobanteInfo)

            'Cancelación
            If strTipoComprobanteInfoList IsNot Nothing AndAlso strTipoComprobanteInfoList.Count > 0 Then
                strTipoComprobanteInfo = strTipoComprobanteInfoList(0)

                Dim serieinfo As New CLS_SerieInfo
                serieinfo.Rfc = String.Empty
                serieinfo.Serie = "CANCREC"
                serieinfo.ApprovalNumber = 1234
                serieinfo.ApprovalYear = Now.Year
                serieinfo.FirstFolio = 1
                serieinfo.LastFolio = 1000000
                serieinfo.SerialKey = "ABCD"
                serieinfo.Active = False
                serieinfo.OperationType = strTipoComprobanteInfo.Id
                Dim folioinfo As New CLS_FoliosInfo
                folioinfo.ApprovalNumber = serieinfo.ApprovalNumber
                folioinfo.ApprovalYear = serieinfo.ApprovalYear
                folioinfo.FirstFolio = serieinfo.FirstFolio
                folioinfo.LastFolio = serieinfo.LastFolio
                folioinfo.SerialKey = "ABCD"
                serieinfo.Folios.Add(folioinfo)
                Dim strBookName As String = String.Format("eFact_S{0}09", serieinfo.Serie)
                Dim strBookId = (New cBook). _
                                 GetId(strBookName)
                If strBookId <= 0 Then
                    'Crear Libro
                    Dim SerieBal As New CLS_SerieBAL
                    SerieBal.Save(serieinfo, True)
                Else
                    Dim OperacionDAO As New CLS_OperacionDAO
                    OperacionDAO.CheckFields(strBookName)
                End If

            End If

            'Consultas de Estatus de Cancelación
            strTipoComprobanteInfo = New CLS_TipoComprobanteInfo
            strTipoComprobanteInfo.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
            ' The type lookup is repeated with the same filter, so CONSREC gets the same
            ' OperationType as CANCREC.
            strTipoComprobanteInfoList = strTipoComprobanteDao.FindBy(strTipoComprobanteInfo)

            If strTipoComprobanteInfoList IsNot Nothing AndAlso strTipoComprobanteInfoList.Count > 0 Then
                strTipoComprobanteInfo = strTipoComprobanteInfoList(0)
                Dim serieinfo As New CLS_SerieInfo
                serieinfo.Rfc = String.Empty
                serieinfo.Serie = "CONSREC"
                serieinfo.ApprovalNumber = 1234
                serieinfo.ApprovalYear = Now.Year
                serieinfo.FirstFolio = 1
                serieinfo.LastFolio = 1000000
                serieinfo.SerialKey = "ABCD"
                serieinfo.Active = False
                serieinfo.OperationType = strTipoComprobanteInfo.Id
                Dim folioinfo As New CLS_FoliosInfo
                folioinfo.ApprovalNumber = serieinfo.ApprovalNumber
                folioinfo.ApprovalYear = serieinfo.ApprovalYear
                folioinfo.FirstFolio = serieinfo.FirstFolio
                folioinfo.LastFolio = serieinfo.LastFolio
                folioinfo.SerialKey = "ABCD"
                serieinfo.Folios.Add(folioinfo)
                Dim strBookName As String = String.Format("eFact_S{0}09", serieinfo.Serie)
                Dim strBookId = (New cBook). _
                                 GetId(strBookName)
                If strBookId <= 0 Then
                    'Crear Libro
                    Dim SerieBal As New CLS_SerieBAL
                    SerieBal.Save(serieinfo, True)
                Else
                    Dim OperacionDAO As New CLS_OperacionDAO
                    OperacionDAO.CheckFields(strBookName)
                End If

            End If

        Catch ex As Exception
            Throw New Exception($"VerifySeriesCancelacionRecibidas: {ex.Message}")
        End Try

    End Function

    ''' <summary>
    ''' Builds one AcceptRejectItem per UUID, all with the same action, in input order. A Nothing
    ''' array throws in For Each, and the error is rethrown with the method name.
    ''' </summary>
    Public Function ConvertTypeWsSmarter(ByVal Uuids As String(), ByVal AccionCancelacion As WsSmarter.Dto.eAcceptReject) As List(Of WsSmarter.Dto.AcceptRejectItem)
        Try
            Dim Result As New List(Of WsSmarter.Dto.AcceptRejectItem)
            For Each u In Uuids
                Result.Add(New WsSmarter.Dto.AcceptRejectItem With {.uuid = u, .action = AccionCancelacion})
            Next
            Return Result

        Catch ex As Exception
            Throw New Exception($"ConvertTypeWsSmarter: {ex.Message}")
        End Try
    End Function
#End Region

End Class
End Namespace
