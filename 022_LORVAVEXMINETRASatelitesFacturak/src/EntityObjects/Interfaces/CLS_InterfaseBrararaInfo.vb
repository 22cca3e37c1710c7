' Holds a record with IdEmpresa, a database path, a default series, the last folio and a mode,
' plus in FieldName the keys these are stored under.
Imports System.Xml.Serialization

Namespace EntityObjects.Interfaces
Public Class CLS_InterfaseBrararaInfo

    ''' <summary>
    ''' None is 0 and is the initial value of BrararaMode.
    ''' </summary>
    Public Enum eBrararaMode
        None
        Brarara1
        Brarara2
    End Enum

    Public Property Id As Long = 0
    Public Property IdEmpresa As Integer = 0
    Public Property DatabasePath As String = ""
    Public Property DefaultSerie As String = ""
    Public Property LastFolio As Long = 0
    Public Property BrararaMode As eBrararaMode = eBrararaMode.None
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const IdEmpresa As String = "IdEmpresa"
        Public Const DatabasePath As String = "DatabasePath"
        ''' <summary>
        ''' The key is spelled DefaulSerie without the t; keep that text, since it differs from the
        ''' property name.
        ''' </summary>
        Public Const DefaultSerie As String = "DefaulSerie"
        Public Const LastFolio As String = "LastFolio"
        Public Const BrararaMode As String = "BrararaMode"
    End Class

End Class

End Namespace
