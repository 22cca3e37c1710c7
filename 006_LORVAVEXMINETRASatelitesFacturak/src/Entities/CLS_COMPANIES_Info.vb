' Plain data holders for a list of company configurations, each pairing an RFC with a FacturakDb
' value, which CLS_COMPANIES_Info exposes through COMPANIES.
Namespace Entities
Public Class CLS_COMPANIES_Info

    ''' <summary>
    ''' Starts as Nothing, so COMPANIES returns Nothing until a list is assigned.
    ''' </summary>
    Private projectsConfigField As System.Collections.Generic.List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entities.CONFIGURATION)

    Public Property COMPANIES() As System.Collections.Generic.List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entities.CONFIGURATION)
        Get
            Return Me.projectsConfigField
        End Get
        Set(value As System.Collections.Generic.List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entities.CONFIGURATION))
            Me.projectsConfigField = value
        End Set
    End Property
End Class
Public Class CONFIGURATION
    ''' <summary>
    ''' Both fields start as empty strings, so RFC and FacturakDb read as Nothing only if set to it.
    ''' </summary>
    Private rFCField As String = String.Empty

    Private FacturakDbField As String = String.Empty

    Public Property RFC() As String
        Get
            Return Me.rFCField
        End Get
        Set(value As String)
            Me.rFCField = value
        End Set
    End Property

    Public Property FacturakDb() As String
        Get
            Return Me.FacturakDbField
        End Get
        Set(value As String)
            Me.FacturakDbField = value
        End Set
    End Property
End Class
Public Class ConfigMultiempresa_Info
End Class
End Namespace
