' Carries one CFDI cancellation record as plain properties. These cover the issuer's and
' receiver's RFC, e-mail and legal name, and the voucher's UUID, folio, type, issue date and
' total. They also cover the cancellation status, request and cancellation dates,
' acknowledgements, reason and response. The nested FieldNames constants give the string key for
' each top-level property, and FieldNames.Details does the same for the DetailsInfo rows held in
' the Details list. No property validates or derives anything, so each value is exactly what the
' caller assigned.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.CFDI.EntityObjects
Namespace EntityObjects

    Public Class CLS_FacturasCancelacion_Info

        ''' <summary>
        ''' Cancelacion is -1, so a new instance whose Tipo is never set holds 0, which reads as
        ''' RespuestaPendienteDeCliente rather than Cancelacion.
        ''' </summary>
        Public Enum eTipoCancelacion
            Cancelacion = -1
            RespuestaPendienteDeCliente = 0
            RespuestaPendienteAProveedor = 1
        End Enum

        Public Class FieldNames
            ''' <summary>
            ''' The record's Id is keyed by "NUM_DOC" rather than by its property name, which the
            ''' other keys here repeat.
            ''' </summary>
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
            Public Const UsuarioRespondio As String = "UsuarioRespondio"
            Public Const Respuesta As String = "Respuesta"

            ''' <summary>
            ''' Keys for the detail rows. Each ends in an underscore like the matching DetailsInfo
            ''' property, and the detail Id is keyed by "idDet".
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

        ''' <summary>
        ''' One entry of the Details list, shaped to the FieldNames.Details keys.
        ''' </summary>
        Public Class DetailsInfo
            Public Property Id As Integer
            Public Property FechaConsulta_ As DateTime
            Public Property Usuario_ As String
            Public Property FolioNumber_ As String
            Public Property FolioSerie_ As String
            Public Property UUID_ As String
            Public Property PSECFDI_ As Integer
        End Class

        Public Property Id As Integer
        Public Property Tipo As eTipoCancelacion
        Public Property RFCEmisor As String
        Public Property RFCReceptor As String
        Public Property EmailEmisor As String
        Public Property EmailReceptor As String

        Public Property UUID As String
        Public Property FolioSerie As String
        Public Property FolioNumber As String
        Public Property TipoComprobante As String
        Public Property FechaEmision As Date
        Public Property Total As Double

        ''' <summary>
        ''' This property and EsCancelable take their enum types from CLS_ComprobanteInfo, so their
        ''' allowed values are defined there rather than in this class.
        ''' </summary>
        Public Property EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion
        ''' <summary>
        ''' This is the only nullable date, so only it can hold Nothing when no date is known; the
        ''' other Date properties fall back to Date.MinValue (#1/1/0001#) when never set.
        ''' </summary>
        Public Property FechaCancelacion As Nullable(Of Date)
        Public Property FechaSolicitudcancelacion As Date
        Public Property FechaSolicitud As Date
        Public Property ComprobanteBookId As Integer
        Public Property ComprobanteId As Integer
        Public Property OperacionBookId As Integer
        Public Property OperacionId As Integer
        Public Property EmisorRazonSocial As String
        Public Property ReceptorRazonSocial As String

        Public Property MotivoCancelacion As String

        ''' <summary>
        ''' Not initialized, so Details is Nothing until a list is assigned; callers must check it
        ''' before adding rows or iterating.
        ''' </summary>
        Public Property Details As List(Of DetailsInfo)

        Public Property UsuarioEstatus As String

        Public Property Estatus As String
        Public Property AcuseCancelacionSolicitud As String
        Public Property AcuseCancelacionFinal As String

        Public Property EsCancelable As CLS_ComprobanteInfo.eEsCancelable

        Public Property MotivoSAT As String

        Public Property FolioSustitucion As String
        Public Property UsuarioRespondio As String
        Public Property Respuesta As String

    End Class
End Namespace
