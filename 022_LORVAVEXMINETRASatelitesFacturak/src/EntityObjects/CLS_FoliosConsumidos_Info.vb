' Holds one flat record as auto-properties: a timestamp, user and license details, the satellite
' and operation involved, several identifying strings and an integer status. Nothing in the class
' links or checks these values, so keeping them consistent is up to the code that fills the
' object.
Namespace EntityObjects
    Public Class CLS_FoliosConsumidos_Info
        Public Property Id As Integer
        Public Property FechaConsumo As Date
        Public Property NombreUsuario As String
        Public Property License As String
        ''' <summary>
        ''' ProjectId is a Double, unlike the Integer Id, so an integer source value widens into it
        ''' implicitly.
        ''' </summary>
        Public Property ProjectId As Double
        Public Property SatelliteName As String
        Public Property SatelliteVersion As String
        Public Property OperationType As String
        Public Property OperationInfo As String
        Public Property PacCode As String
        Public Property RFC As String
        Public Property RazonSocial As String
        Public Property UUID As String
        Public Property GUID As String
        ''' <summary>
        ''' Defaults to 0 until set; the class itself gives no meaning to its values.
        ''' </summary>
        Public Property ProcessStatus As Integer

        Public Class FieldName
            ''' <summary>
            ''' Each constant equals its property's name except Id, which pairs with "NUM_DOC".
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const FechaConsumo As String = "FechaConsumo"
            Public Const NombreUsuario As String = "NombreUsuario"
            Public Const License As String = "License"
            Public Const ProjectId As String = "ProjectId"
            Public Const SatelliteName As String = "SatelliteName"
            Public Const SatelliteVersion As String = "SatelliteVersion"
            Public Const OperationType As String = "OperationType"
            Public Const OperationInfo As String = "OperationInfo"
            Public Const PacCode As String = "PacCode"
            Public Const RFC As String = "RFC"
            Public Const RazonSocial As String = "RazonSocial"
            Public Const UUID As String = "UUID"
            Public Const GUID As String = "GUID"
            Public Const ProcessStatus As String = "ProcessStatus"
        End Class
    End Class
End Namespace
