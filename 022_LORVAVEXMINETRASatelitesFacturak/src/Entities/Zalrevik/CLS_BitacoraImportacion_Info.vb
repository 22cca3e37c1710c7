' Describes one import log entry: run and finish times, a start and end date, a creation time, the
' file, the company RFC, a status and a message. FieldName gives the stored field name for each
' property, with Id stored as NUM_DOC.
Namespace Entities.Zalrevik
    Public Class CLS_BitacoraImportacion_Info

        ''' <summary>
        ''' Each constant here equals its property's name except Id, which maps to NUM_DOC.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const FechaEjecucion As String = "FechaEjecucion"
            Public Const FechaTerminacion As String = "FechaTerminacion"
            Public Const FechaInicio As String = "FechaInicio"
            Public Const FechaFin As String = "FechaFin"
            Public Const FechaCreacion As String = "FechaCreacion"
            Public Const Archivo As String = "Archivo"
            Public Const RFCEmpresa As String = "RFCEmpresa"
            Public Const Status As String = "Status"
            Public Const Mensaje As String = "Mensaje"

        End Class

        Public Property Id As Integer
        ''' <summary>
        ''' Date is a value type, so every date property reads as Date.MinValue until it is set.
        ''' </summary>
        Public Property FechaEjecucion As Date
        Public Property FechaTerminacion As Date
        Public Property FechaInicio As Date
        Public Property FechaFin As Date
        Public Property FechaCreacion As Date
        Public Property Archivo As String
        Public Property RFCEmpresa As String
        Public Property Status As String
        Public Property Mensaje As String

    End Class

End Namespace
