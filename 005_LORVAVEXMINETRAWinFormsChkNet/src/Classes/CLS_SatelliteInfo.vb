' Plain data holder grouping three settable strings: a satellite name, version and URL.
Namespace Classes
Public Class CLS_SatelliteInfo
    Public Property Satellite As String
    Public Property Version As String
    Public Property URL As String
End Class
End Namespace
