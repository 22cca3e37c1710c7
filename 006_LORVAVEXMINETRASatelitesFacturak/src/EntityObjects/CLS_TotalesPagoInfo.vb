' Holds the totals of one payment operation, tied to an operation and a book through OperacionId
' and BookId. Retention totals are kept separately for IVA, ISR and IEPS. Transfer totals are
' split into base amounts for the IVA16, IVA8, IVA0 and exempt groups, and tax amounts for the
' IVA16, IVA8 and IVA0 groups, with MontoTotalPagos as the overall amount. The class calculates
' nothing: no impuesto is derived from its base and nothing is summed into MontoTotalPagos, so
' whoever fills the object must keep those figures consistent. Every amount is a Decimal, so the
' sums and rounding that callers do stay exact in base ten.
Namespace EntityObjects
    Public Class CLS_TotalesPagoInfo

#Region "Attributes"

        Private _Id As Integer
        ''' <summary>
        ''' OperacionId and BookId are plain integers with no link enforced here. A value of 0 is
        ''' indistinguishable from an unassigned one.
        ''' </summary>
        Private _OperacionId As Integer
        Private _BookId As Integer
        ''' <summary>
        ''' Decimal fields start at 0, so a tax with no retentions reads as zero rather than as
        ''' missing.
        ''' </summary>
        Private _TotalRetencionesIVA As Decimal
        Private _TotalRetencionesISR As Decimal
        Private _TotalRetencionesIEPS As Decimal
        Private _TotalTrasladosBaseIVA16 As Decimal
        Private _TotalTrasladosBaseIVA8 As Decimal
        Private _TotalTrasladosBaseIVA0 As Decimal
        ''' <summary>
        ''' The exempt group stores only a base. There is no matching TotalTrasladosImpuesto field
        ''' for it.
        ''' </summary>
        Private _TotalTrasladosBaseIVAExento As Decimal
        ''' <summary>
        ''' Impuesto fields are not computed from their matching base fields. For example, a
        ''' TotalTrasladosBaseIVA16 of 100.00 leaves TotalTrasladosImpuestoIVA16 at 0 until a caller
        ''' sets it.
        ''' </summary>
        Private _TotalTrasladosImpuestoIVA16 As Decimal
        Private _TotalTrasladosImpuestoIVA8 As Decimal
        Private _TotalTrasladosImpuestoIVA0 As Decimal
        ''' <summary>
        ''' Stored on its own; changing any retention or transfer total does not update this amount.
        ''' </summary>
        Private _MontoTotalPagos As Decimal

#End Region

#Region "Properties"

        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal Value As Integer)
                _Id = Value
            End Set
        End Property

        Public Property OperacionId() As Integer
            Get
                Return _OperacionId
            End Get
            Set(ByVal Value As Integer)
                _OperacionId = Value
            End Set
        End Property

        Public Property BookId() As Integer
            Get
                Return _BookId
            End Get
            Set(ByVal Value As Integer)
                _BookId = Value
            End Set
        End Property

        Public Property TotalRetencionesIVA() As Decimal
            Get
                Return _TotalRetencionesIVA
            End Get
            Set(ByVal Value As Decimal)
                _TotalRetencionesIVA = Value
            End Set
        End Property

        Public Property TotalRetencionesISR() As Decimal
            Get
                Return _TotalRetencionesISR
            End Get
            Set(ByVal Value As Decimal)
                _TotalRetencionesISR = Value
            End Set
        End Property

        Public Property TotalRetencionesIEPS() As Decimal
            Get
                Return _TotalRetencionesIEPS
            End Get
            Set(ByVal Value As Decimal)
                _TotalRetencionesIEPS = Value
            End Set
        End Property

        Public Property TotalTrasladosBaseIVA16() As Decimal
            Get
                Return _TotalTrasladosBaseIVA16
            End Get
            Set(ByVal Value As Decimal)
                _TotalTrasladosBaseIVA16 = Value
            End Set
        End Property

        Public Property TotalTrasladosBaseIVA8() As Decimal
            Get
                Return _TotalTrasladosBaseIVA8
            End Get
            Set(ByVal Value As Decimal)
                _TotalTrasladosBaseIVA8 = Value
            End Set
        End Property

        Public Property TotalTrasladosBaseIVA0() As Decimal
            Get
                Return _TotalTrasladosBaseIVA0
            End Get
            Set(ByVal Value As Decimal)
                _TotalTrasladosBaseIVA0 = Value
            End Set
        End Property

        Public Property TotalTrasladosBaseIVAExento() As Decimal
            Get
                Return _TotalTrasladosBaseIVAExento
            End Get
            Set(ByVal Value As Decimal)
                _TotalTrasladosBaseIVAExento = Value
            End Set
        End Property

        Public Property TotalTrasladosImpuestoIVA16() As Decimal
            Get
                Return _TotalTrasladosImpuestoIVA16
            End Get
            Set(ByVal Value As Decimal)
                _TotalTrasladosImpuestoIVA16 = Value
            End Set
        End Property

        Public Property TotalTrasladosImpuestoIVA8() As Decimal
            Get
                Return _TotalTrasladosImpuestoIVA8
            End Get
            Set(ByVal Value As Decimal)
                _TotalTrasladosImpuestoIVA8 = Value
            End Set
        End Property

        Public Property TotalTrasladosImpuestoIVA0() As Decimal
            Get
                Return _TotalTrasladosImpuestoIVA0
            End Get
            Set(ByVal Value As Decimal)
                _TotalTrasladosImpuestoIVA0 = Value
            End Set
        End Property

        Public Property MontoTotalPagos() As Decimal
            Get
                Return _MontoTotalPagos
            End Get
            Set(ByVal Value As Decimal)
                _MontoTotalPagos = Value
            End Set
        End Property

#End Region

#Region "FieldsNames"

        Class FieldNames

            ''' <summary>
            ''' Id is stored under the NUM_DOC column, and every other constant repeats its property
            ''' name.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const OperacionId As String = "OperacionId"
            Public Const BookId As String = "BookId"
            Public Const TotalRetencionesIVA As String = "TotalRetencionesIVA"
            Public Const TotalRetencionesISR As String = "TotalRetencionesISR"
            Public Const TotalRetencionesIEPS As String = "TotalRetencionesIEPS"
            Public Const TotalTrasladosBaseIVA16 As String = "TotalTrasladosBaseIVA16"
            Public Const TotalTrasladosBaseIVA8 As String = "TotalTrasladosBaseIVA8"
            Public Const TotalTrasladosBaseIVA0 As String = "TotalTrasladosBaseIVA0"
            Public Const TotalTrasladosBaseIVAExento As String = "TotalTrasladosBaseIVAExento"
            Public Const TotalTrasladosImpuestoIVA16 As String = "TotalTrasladosImpuestoIVA16"
            Public Const TotalTrasladosImpuestoIVA8 As String = "TotalTrasladosImpuestoIVA8"
            Public Const TotalTrasladosImpuestoIVA0 As String = "TotalTrasladosImpuestoIVA0"
            Public Const MontoTotalPagos As String = "MontoTotalPagos"

        End Class

#End Region

    End Class
End Namespace
