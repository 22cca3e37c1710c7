' Holds the Propietario party's NumRegIdTrib and ResidenciaFiscal as strings, both empty after
' construction. Fields and FieldNames give keys prefixed "Propietario", so they stay apart from
' the NumRegIdTrib keys of CLS_Destinatario and CLS_Receptor.
Namespace Entity
#Region "CLS_Propietario"
Public Class CLS_Propietario

#Region "properties"
    Private _NumRegIdTrib As String
    Private _ResidenciaFiscal As String

    Public Property NumRegIdTrib() As String
        Get
            Return _NumRegIdTrib
        End Get
        Set(value As String)
            _NumRegIdTrib = value
        End Set
    End Property

    Public Property ResidenciaFiscal() As String
        Get
            Return _ResidenciaFiscal
        End Get
        Set(value As String)
            _ResidenciaFiscal = value
        End Set
    End Property
#End Region

#Region "Nested Class"
    Public Class Fields
        ''' <summary>
        ''' The constant name also carries the prefix (PropietarioNumRegIdTrib), while the property
        ''' is plain NumRegIdTrib; ResidenciaFiscal keeps the unprefixed name for both.
        ''' </summary>
        Public Const PropietarioNumRegIdTrib As String = "PropietarioNumRegIdTrib"
        Public Const ResidenciaFiscal As String = "PropietarioResidenciaFiscal"
        Public Sub New()
        End Sub
    End Class


    Public Class FieldNames
        Public Overridable ReadOnly Property PropietarioNumRegIdTrib() As String
            Get
                Return Fields.PropietarioNumRegIdTrib
            End Get
        End Property

        Public Overridable ReadOnly Property ResidenciaFiscal() As String
            Get
                Return Fields.ResidenciaFiscal
            End Get
        End Property
        Public Sub New()
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Both strings start empty, never Nothing.
    ''' </summary>
    Public Sub New()
        _NumRegIdTrib = String.Empty
        _ResidenciaFiscal = String.Empty
    End Sub
End Class
#End Region
End Namespace
