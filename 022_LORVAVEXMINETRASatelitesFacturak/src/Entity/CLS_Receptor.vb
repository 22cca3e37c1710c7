' Holds the Receptor party's CURP, NumRegIdTrib and a CLS_DomicilioReceptor address. The
' constructor empties both strings and creates the address, so chains like Domicilio.CodigoPostal
' work on a new instance. Fields gives the two string keys a "Receptor" prefix, the same prefix
' CLS_DomicilioReceptor uses, and FieldNames returns them through overridable getters.
Namespace Entity
#Region "CLS_Receptor"
Public Class CLS_Receptor

#Region "Properties"

    Private _Curp As String
    Private _NumRegIdTrib As String
    ''' <summary>
    ''' Domicilio has no key here; its parts are keyed by CLS_DomicilioReceptor.Fields.
    ''' </summary>
    Private _Domicilio As CLS_DomicilioReceptor

    Public Property Curp() As String

        Get
            Return _Curp
        End Get

        Set(value As String)
            _Curp = value
        End Set

    End Property

    Public Property NumRegIdTrib() As String
        Get
            Return _NumRegIdTrib
        End Get
        Set(value As String)
            _NumRegIdTrib = value
        End Set
    End Property

    Public Property Domicilio() As CLS_DomicilioReceptor
        Get
            Return _Domicilio
        End Get

        Set(ByVal value As CLS_DomicilioReceptor)
            ' Accepts Nothing, after which reads of Domicilio's members would throw.
            _Domicilio = value
        End Set
    End Property

#End Region

#Region "Nested Class"
    Public Class Fields
        Public Const Curp As String = "ReceptorCurp"
        Public Const NumRegIdTrib As String = "ReceptorNumRegIdTrib"
        Public Sub New()
        End Sub
    End Class


    Public Class FieldNames
        Public Overridable ReadOnly Property Curp() As String
            Get
                Return Fields.Curp
            End Get
        End Property

        Public Overridable ReadOnly Property NumRegIdTrib() As String
            Get
                Return Fields.NumRegIdTrib
            End Get
        End Property
        Public Sub New()
        End Sub
    End Class
#End Region

    Public Sub New()
        _Curp = String.Empty
        _NumRegIdTrib = String.Empty
        Me._Domicilio = New CLS_DomicilioReceptor
    End Sub

End Class
#End Region
End Namespace
