' Holds one record of seven plain properties, plus two parallel sets of column names:
' DataBaseFieldName as constants and FieldNames as overridable instance properties returning the
' same literals. Accessors only store and return values, so no validation happens here.
Namespace Entity
Public Class CLS_gTrasladosInfo

#Region " Attributes "

    Private m_Id As Int32
    ''' <summary>
    ''' IdComprobante is a plain Int32 defaulting to 0; nothing here checks that it refers to an
    ''' existing record.
    ''' </summary>
    Private m_IdComprobante As Int32
    Private m_Clave_Impuesto As String
    Private m_impuesto As String
    Private m_TipoFactor As String
    ''' <summary>
    ''' tasa and importe are Decimal, unlike the Double amounts in the other entity classes, so
    ''' moving values between them converts types and can round.
    ''' </summary>
    Private m_tasa As Decimal
    Private m_importe As Decimal

#End Region

#Region "Properties"
    Public Property Id() As Int32
        Get
            Return m_Id
        End Get
        Set(ByVal Value As Int32)
            m_Id = Value
        End Set
    End Property


    Public Property IdComprobante() As Int32
        Get
            Return m_IdComprobante
        End Get
        Set(ByVal Value As Int32)
            m_IdComprobante = Value
        End Set
    End Property


    Public Property Clave_Impuesto() As String
        Get
            Return m_Clave_Impuesto
        End Get
        Set(ByVal Value As String)
            m_Clave_Impuesto = Value
        End Set
    End Property


    Public Property impuesto() As String
        Get
            Return m_impuesto
        End Get
        Set(ByVal Value As String)
            m_impuesto = Value
        End Set
    End Property


    Public Property TipoFactor() As String
        Get
            Return m_TipoFactor
        End Get
        Set(ByVal Value As String)
            m_TipoFactor = Value
        End Set
    End Property


    Public Property tasa() As Decimal
        Get
            Return m_tasa
        End Get
        Set(ByVal Value As Decimal)
            m_tasa = Value
        End Set
    End Property


    Public Property importe() As Decimal
        Get
            Return m_importe
        End Get
        Set(ByVal Value As Decimal)
            m_importe = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Id maps to NUM_DOC, and TipoFactor maps to a column name containing a space, so neither can
    ''' be derived from its property name; use these literals.
    ''' </summary>
    Class DataBaseFieldName
        Public Const Id As String = "NUM_DOC"
        Public Const IdComprobante As String = "IdComprobante"
        Public Const Clave_Impuesto As String = "Clave_Impuesto"
        Public Const impuesto As String = "impuesto"
        Public Const TipoFactor As String = "Tipo Factor"
        Public Const tasa As String = "tasa"
        Public Const importe As String = "importe"
    End Class

#Region "Class FieldNames"
    ''' <summary>
    ''' Returns the same literals as DataBaseFieldName, including the spaced Tipo Factor name, so a
    ''' renamed column must change in both places; a subclass may override any name.
    ''' </summary>
    Class FieldNames

        Public Overridable ReadOnly Property Id() As String
            Get
                Return "NUM_DOC"
            End Get
        End Property
        Public Overridable ReadOnly Property IdComprobante() As String
            Get
                Return "IdComprobante"
            End Get
        End Property
        Public Overridable ReadOnly Property Clave_Impuesto() As String
            Get
                Return "Clave_Impuesto"
            End Get
        End Property
        Public Overridable ReadOnly Property impuesto() As String
            Get
                Return "impuesto"
            End Get
        End Property
        ''' <summary>
        ''' The literal differs from the property name by a space, and it must stay equal to
        ''' DataBaseFieldName.TipoFactor.
        ''' </summary>
        Public Overridable ReadOnly Property TipoFactor() As String
            Get
                Return "Tipo Factor"
            End Get
        End Property
        Public Overridable ReadOnly Property tasa() As String
            Get
                Return "tasa"
            End Get
        End Property
        Public Overridable ReadOnly Property importe() As String
            Get
                Return "importe"
            End Get
        End Property

    End Class
#End Region
End Class
End Namespace
