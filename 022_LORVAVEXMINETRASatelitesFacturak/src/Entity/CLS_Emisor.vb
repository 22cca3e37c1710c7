' Holds the Emisor party's CURP and its address, which the constructor creates empty so
' Domicilio.Calle can be read on a new instance. Only Curp has a key ("EmisorCurp"); the address's
' keys are in CLS_DomicilioEmisor.
Namespace Entity
#Region "CLS_Emisor"
Public Class CLS_Emisor

#Region "Properties"

    Private _Curp As String
    Private _Domicilio As CLS_DomicilioEmisor

    Public Property Curp() As String
        Get
            Return _Curp
        End Get
        Set(ByVal value As String)
            _Curp = value
        End Set
    End Property

    Public Property Domicilio() As CLS_DomicilioEmisor
        Get
            Return _Domicilio
        End Get
        Set(ByVal value As CLS_DomicilioEmisor)
            ' Setting Nothing here discards the constructor's address object.
            _Domicilio = value
        End Set
    End Property
#End Region

#Region "Clases Anidadas"

    Public Class Fields
        Public Const Curp As String = "EmisorCurp"
        Public Sub New()
        End Sub
    End Class


    Public Class FieldNames
        Public Overridable ReadOnly Property Curp() As String
            Get
                Return Fields.Curp
            End Get
        End Property
        Public Sub New()
        End Sub
    End Class
#End Region

    Public Sub New()
        _Curp = String.Empty
        _Domicilio = New CLS_DomicilioEmisor
    End Sub
End Class
#End Region
End Namespace
