' Holds the data for one invoice cancellation request: sender and receiver identity, the voucher
' being cancelled, request and cancellation dates, status values and receipts, plus a list of
' detail rows. It has no methods, so any loading, checking or saving is done by callers.
' FieldNames supplies the column or key string for each property, and its nested Details class
' does the same for DetailsInfo rows. A caller reading a record is expected to match each property
' to its FieldNames constant by hand.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Namespace EntityObjects
    Public Class CLS_FacturasCancelacion_Info

#Region "Properties"
        ''' <summary>
        ''' Cancelacion is -1, so the two pending-response states are the only non-negative values;
        ''' because 0 is the enum default, a new instance reports Tipo = RespuestaPendienteDeCliente
        ''' until it is set.
        ''' </summary>
        Public Enum eTipoCancelacion
            Cancelacion = -1
            RespuestaPendienteDeCliente = 0
            RespuestaPendienteAProveedor = 1
        End Enum

        ''' <summary>
        ''' Stored and read under the key "NUM_DOC" (see FieldNames.Id), the one property whose key
        ''' differs from its own name.
        ''' </summary>
        Public Property Id As Integer

        Public Property Tipo As eTipoCancelacion

        Public Property RFCEmisor As String

        Public Property RFCReceptor As String

        Public Property EmailEmisor As String

        Public Property EmailReceptor As String

        Public Property UUID As String
        ''' <summary>
        ''' Folio Serie del comprobante que quiere solicitar a cancelar
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>Cuando se carga, la Serie debe venir precodificado con su prefijo, viene del archivo XML</remarks>
        Public Property FolioSerie As String
        ''' <summary>
        ''' Folio Número del comprobante que quiere solicitar a cancelar
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FolioNumber As String

        Public Property TipoComprobante As String

        ''' <summary>
        ''' Date is a value type, so this and the other dates are never Nothing; an unset date reads
        ''' as Date.MinValue.
        ''' </summary>
        Public Property FechaEmision As Date

        Public Property Total As Double

        ''' <summary>
        ''' Uses the enum from the core CLS_ComprobanteInfo, so its values match those kept on the
        ''' voucher record itself.
        ''' </summary>
        Public Property EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion

        Public Property FechaCancelacion As Date

        ''' <summary>
        ''' Separate from FechaSolicitud; its key constant is spelled FechaSolicitudCancelacion,
        ''' which VB treats as the same identifier, but the string value is what gets matched.
        ''' </summary>
        Public Property FechaSolicitudcancelacion As Date

        Public Property FechaSolicitud As Date

        ''' <summary>
        ''' Identidad del Libro de Facturación que se solicitará su cancelación
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks> 
        Public Property ComprobanteBookId As Integer

        ''' <summary>
        ''' Identidad del comprobante que se solicitará su cancelación cancelación
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ComprobanteId As Integer

        ''' <summary>
        ''' Paired the same way as ComprobanteBookId and ComprobanteId, a book identity plus an
        ''' identity within it.
        ''' </summary>
        Public Property OperacionBookId As Integer

        Public Property OperacionId As Integer

        Public Property EmisorRazonSocial As String

        Public Property ReceptorRazonSocial As String

        Public Property MotivoCancelacion As String

        ''' <summary>
        ''' Not created by the class, so it is Nothing until a caller assigns a list and must be
        ''' checked before iterating.
        ''' </summary>
        Public Property Details As List(Of DetailsInfo)

        Public Property UsuarioEstatus As String

        Public Property Estatus As String

        Public Property AcuseCancelacionSolicitud As String

        Public Property AcuseCancelacionFinal As String

        ''' <summary>
        ''' Also uses the enum from CLS_ComprobanteInfo.
        ''' </summary>
        Public Property EsCancelable As CLS_ComprobanteInfo.eEsCancelable

        Public Property MotivoSAT As String

        Public Property FolioSustitucion As String

#End Region

#Region "Fields"
        ''' <summary>
        ''' Each constant must be updated by hand when a property is renamed; nothing links the two.
        ''' </summary>
        Public Class FieldNames
            Public Const Id As String = "NUM_DOC"
            Public Const Tipo As String = "Tipo"
            Public Const RFCEmisor As String = "RFCEmisor"
            Public Const RFCReceptor As String = "RFCReceptor"
            Public Const EmailEmisor As String = "EmailEmisor"
            Public Const EmailReceptor As String = "EmailReceptor"
            Public Const UUID As String = "UUID"
            Public Const FolioSerie As String = "FolioSerie"
            Public Const FolioNumber As String = "FolioNumber"
            Public Const TipoComprobante As String = "TipoComprobante"
            Public Const FechaEmision As String = "FechaEmision"
            Public Const Total As String = "Total"
            Public Const EstatusCancelacion As String = "EstatusCancelacion"
            Public Const FechaCancelacion As String = "FechaCancelacion"
            Public Const FechaSolicitud As String = "FechaSolicitud"
            Public Const FechaSolicitudCancelacion As String = "FechaSolicitudCancelacion"
            Public Const ComprobanteBookId As String = "ComprobanteBookId"
            Public Const ComprobanteId As String = "ComprobanteId"
            Public Const OperacionBookId As String = "OperacionBookId"
            Public Const OperacionId As String = "OperacionId"
            Public Const EmisorRazonSocial As String = "EmisorRazonSocial"
            Public Const ReceptorRazonSocial As String = "ReceptorRazonSocial"
            Public Const MotivoCancelacion As String = "MotivoCancelacion"
            Public Const Estatus As String = "Estatus"
            Public Const UsuarioEstatus As String = "UsuarioEstatus"
            Public Const AcuseCancelacionSolicitud As String = "AcuseCancelacionSolicitud"
            Public Const AcuseCancelacionFinal As String = "AcuseCancelacionFinal"
            Public Const EsCancelable As String = "EsCancelable"
            Public Const MotivoSAT As String = "MotivoSAT"
            Public Const FolioSustitucion As String = "FolioSustitucion"

            ''' <summary>
            ''' Keys for DetailsInfo, keeping the trailing underscore of each property name, except
            ''' Id, which maps to "idDet".
            ''' </summary>
            Public Class Details
                Public Const Id As String = "idDet"
                Public Const FechaConsulta_ As String = "FechaConsulta_"
                Public Const Usuario_ As String = "Usuario_"
                Public Const FolioNumber_ As String = "FolioNumber_"
                Public Const FolioSerie_ As String = "FolioSerie_"
                Public Const UUID_ As String = "UUID_"
                Public Const PSECFDI_ As String = "PSECFDI_"
            End Class
        End Class
#End Region

#Region "Innerclass"
        ''' <summary>
        ''' One entry of the Details list; its property names match the FieldNames.Details
        ''' constants.
        ''' </summary>
        Public Class DetailsInfo

            Public Property Id As Integer

            Public Property FechaConsulta_ As Date

            Public Property Usuario_ As String
            ''' <summary>
            ''' Folio Número del comprobante que se solicitó a cancelar
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property FolioNumber_ As String

            ''' <summary>
            ''' Folio Serie del comprobante que se solicitó a cancelar
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks>Está precodificado con su prefijo, viene del archivo XML</remarks>
            Public Property FolioSerie_ As String

            Public Property UUID_ As String

            Public Property PSECFDI_ As Integer
        End Class
#End Region

#Region "Methods"
#End Region

    End Class

End Namespace 'LORVAVEX.MINETRA.Satelites.Facturak
