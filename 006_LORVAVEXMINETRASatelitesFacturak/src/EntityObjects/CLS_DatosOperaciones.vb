' Holds one operation record: the notarial instrument number and its date, the operation amount,
' the subtotal, the IVA and an integer ID. Properties only get and set their fields, and none of
' the amounts are computed or checked against each other here. DataBaseFieldName lists the column
' name for each value.
Namespace EntityObjects
    Public Class CLS_DatosOperaciones

#Region "CONSTRUCTOR"

        Public Sub New()
        End Sub

#End Region

#Region "DECLARACIONES"

        Private m_ID As Integer
        Private m_NumInstrumentoNotarial As Integer
        ''' <summary>
        ''' A DateTime that is never assigned holds DateTime.MinValue, which is what an unset date
        ''' reads as.
        ''' </summary>
        Private m_FechaInstNotarial As DateTime
        ''' <summary>
        ''' Nothing keeps MontoOperacion equal to Subtotal plus IVA. Each is stored independently as
        ''' the caller supplies it.
        ''' </summary>
        Private m_MontoOperacion As Decimal
        Private m_Subtotal As Decimal
        Private m_IVA As Decimal

#End Region

#Region "PROPIEDADES"

        Public Property ID() As Integer
            Get
                Return m_ID
            End Get
            Set(ByVal value As Integer)
                m_ID = value
            End Set
        End Property
        Public Property NumInstrumentoNotarial() As Integer
            Get
                Return m_NumInstrumentoNotarial
            End Get
            Set(ByVal value As Integer)
                m_NumInstrumentoNotarial = value
            End Set
        End Property

        Public Property FechaInstNotarial() As DateTime
            Get
                Return m_FechaInstNotarial
            End Get
            Set(ByVal value As DateTime)
                m_FechaInstNotarial = value
            End Set
        End Property

        Public Property MontoOperacion() As Decimal
            Get
                Return m_MontoOperacion
            End Get
            Set(ByVal value As Decimal)
                m_MontoOperacion = value
            End Set
        End Property

        Public Property Subtotal() As Decimal
            Get
                Return m_Subtotal
            End Get
            Set(ByVal value As Decimal)
                m_Subtotal = value
            End Set
        End Property
        Public Property IVA() As Decimal
            Get
                Return m_IVA
            End Get
            Set(ByVal value As Decimal)
                m_IVA = value
            End Set
        End Property

        ''' <summary>
        ''' As in the other records, ID maps to "Num_Doc"; every other column shares its property's
        ''' name.
        ''' </summary>
        Public Class DataBaseFieldName
            Public Const ID As String = "Num_Doc"
            Public Const NumInstrumentoNotarial As String = "NumInstrumentoNotarial"
            Public Const FechaInstNotarial As String = "FechaInstNotarial"
            Public Const MontoOperacion As String = "MontoOperacion"
            Public Const Subtotal As String = "Subtotal"
            Public Const IVA As String = "IVA"
        End Class
#End Region

    End Class
End Namespace
