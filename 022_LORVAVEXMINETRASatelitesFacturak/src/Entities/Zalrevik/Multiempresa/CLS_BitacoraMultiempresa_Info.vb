' Models a multi-company import log: a header with run and finish times, a start and end date, the
' RFC, and counts of items searched, failed and imported, plus a list of per-item detail records.
' FieldName gives the header's stored field names, and its nested Details class gives the names
' for detailsInfo, whose properties match those constants one for one.
Imports System

Namespace Entities.Zalrevik.Multiempresa
    Public Class CLS_BitacoraMultiempresa_Info

        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const FechaEjecucion As String = "FechaEjecucion"
            Public Const FechaTerminacion As String = "FechaTerminacion"
            Public Const FechaInicio As String = "FechaInicio"
            Public Const FechaFin As String = "FechaFin"
            Public Const RFC As String = "RFC"
            Public Const NumBuscados As String = "NumBuscados"
            Public Const NumError As String = "NumError"
            Public Const NumImportados As String = "NumImportados"

            ''' <summary>
            ''' Stored field names for detailsInfo, one per property; Id maps to NUM_DOC as it does
            ''' in the header.
            ''' </summary>
            Public Class Details
                Public Const Id As String = "NUM_DOC"
                Public Const UUID As String = "UUID"
                Public Const FechaCreacion As String = "FechaCreacion"
                Public Const RealizadoPor As String = "RealizadoPor"
                Public Const Archivo As String = "Archivo"
                Public Const RFCEmpresa As String = "RFCEmpresa"
                Public Const Status As String = "Status"
                Public Const Mensaje As String = "Mensaje"
            End Class
        End Class

        Public Property Id As Integer
        Public Property FechaEjecucion As DateTime
        Public Property FechaTerminacion As DateTime
        Public Property FechaInicio As DateTime
        Public Property FechaFin As DateTime
        Public Property RFC As String
        ''' <summary>
        ''' The three counters are Integer, so each starts at 0 on a new instance.
        ''' </summary>
        Public Property NumBuscados As Integer
        Public Property NumError As Integer
        Public Property NumImportados As Integer

        ''' <summary>
        ''' Each detail row records one item: its UUID, creation time, who performed it, the file,
        ''' the company RFC, a status and a message.
        ''' </summary>
        Public Class detailsInfo
            Public Property Id As Integer
            Public Property UUID As String
            Public Property FechaCreacion As DateTime
            Public Property RealizadoPor As String
            Public Property Archivo As String
            Public Property RFCEmpresa As String
            Public Property Status As String
            Public Property Mensaje As String
        End Class

        ''' <summary>
        ''' This public field has no initializer, so it is Nothing on a new instance; assign a List
        ''' before adding or enumerating details.
        ''' </summary>
        Public details As List(Of detailsInfo)

    End Class
End Namespace
