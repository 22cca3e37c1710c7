' Carries the data of one foreign-payments record: a version string, the EsBenefEfectDelCobro
' indicator, and two nested sub-records, CLS_NoBeneficiario and CLS_Beneficiario. Each sub-record
' has its own payment concept and description. The constructor creates both sub-records, so
' callers can fill either one without creating it first. Every property only stores and returns
' its value, and nothing here checks which sub-record matches the indicator or validates any
' field.
Namespace EntityObjects.Complementos
Public Class CLS_PagosExtranjerosInfo

#Region "Nested Types"
    Public Class Fields

        ''' <summary>
        ''' ID maps to "NUM_DOC" as in the other entity classes. The Version and
        ''' EsBenefEfectDelCobro keys equal their property names.
        ''' </summary>
        Public Const ID As String = "NUM_DOC"
        Public Const Version As String = "Version"
        Public Const EsBenefEfectDelCobro As String = "EsBenefEfectDelCobro"
    End Class

    Public Class CLS_NoBeneficiario
        Public Class Fields
            Public Const PaisDeResidParaEfecFisc As String = "PaisDeResidParaEfecFisc"
            ''' <summary>
            ''' The two sub-records' key sets end in 1 and 2 ("ConceptoPago1" here, "ConceptoPago2"
            ''' in CLS_Beneficiario). This keeps the same property name mapped to a distinct key in
            ''' each sub-record.
            ''' </summary>
            Public Const ConceptoPago As String = "ConceptoPago1"
            Public Const DescripcionConcepto As String = "DescripcionConcepto1"

        End Class

        Private _paisDeResidParaEfecFisc As String = String.Empty
        Public Property PaisDeResidParaEfecFisc() As String
            Get
                Return Me._paisDeResidParaEfecFisc
            End Get
            Set(ByVal value As String)
                Me._paisDeResidParaEfecFisc = value
            End Set
        End Property

        Private _conceptoPago As String = String.Empty
        Public Property ConceptoPago() As String
            Get
                Return Me._conceptoPago
            End Get
            Set(ByVal value As String)
                Me._conceptoPago = value
            End Set
        End Property

        Private _descripcionConcepto As String = String.Empty
        Public Property DescripcionConcepto() As String
            Get
                Return Me._descripcionConcepto
            End Get
            Set(ByVal value As String)
                Me._descripcionConcepto = value
            End Set
        End Property

        ''' <summary>
        ''' Sets all three strings to String.Empty again, as the declarations do. A new instance
        ''' therefore returns "" rather than Nothing from these properties until a caller assigns
        ''' them.
        ''' </summary>
        Public Sub New()
            Me._paisDeResidParaEfecFisc = String.Empty
            Me._conceptoPago = String.Empty
            Me._descripcionConcepto = String.Empty

        End Sub

    End Class

    Public Class CLS_Beneficiario
        'EsBenefEfectDelCobro Beneficiario
        Public Class Fields
            Public Const Rfc As String = "rfc"
            Public Const Curp As String = "curp"
            Public Const NomDenRazSocB As String = "NomDenRazSocB"
            Public Const ConceptoPago As String = "ConceptoPago2"
            Public Const DescripcionConcepto As String = "DescripcionConcepto2"
        End Class

        Private _rfc As String = String.Empty
        Public Property Rfc() As String
            Get
                Return Me._rfc
            End Get
            Set(ByVal value As String)
                Me._rfc = value
            End Set
        End Property

        Private _curp As String = String.Empty
        Public Property Curp() As String
            Get
                Return Me._curp
            End Get
            Set(ByVal value As String)
                Me._curp = value
            End Set
        End Property

        Private _nomDenRazSocB As String = String.Empty
        Public Property NomDenRazSocB() As String
            Get
                Return Me._nomDenRazSocB
            End Get
            Set(ByVal value As String)
                Me._nomDenRazSocB = value
            End Set
        End Property

        Private _conceptoPago As String = String.Empty
        Public Property ConceptoPago() As String
            Get
                Return Me._conceptoPago
            End Get
            Set(ByVal value As String)
                Me._conceptoPago = value
            End Set
        End Property

        Private _descripcionConcepto As String = String.Empty
        Public Property DescripcionConcepto() As String
            Get
                Return Me._descripcionConcepto
            End Get
            Set(ByVal value As String)
                Me._descripcionConcepto = value
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as CLS_NoBeneficiario: every string starts as String.Empty, so none of the
        ''' five properties reads as Nothing on a new object.
        ''' </summary>
        Public Sub New()
            Me._rfc = String.Empty
            Me._curp = String.Empty
            Me._nomDenRazSocB = String.Empty
            Me._conceptoPago = String.Empty
            Me._descripcionConcepto = String.Empty
        End Sub

    End Class
#End Region

#Region "Constructors"

    ''' <summary>
    ''' Creates both sub-records up front, so NoBeneficiario and Beneficiario are non-null on a new
    ''' object. It also sets Version to "1.0", the same default as its declaration.
    ''' </summary>
    Public Sub New()
        Me._ID = 0
        Me._version = "1.0"
        Me._EsBenefEfectDelCobro = String.Empty

        Me._noBeneficiario = New CLS_NoBeneficiario
        Me._Beneficiario = New CLS_Beneficiario
    End Sub

#End Region

#Region "Properties"
    Private _ID As Integer = 0
    Public Property Id() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            Me._ID = value
        End Set
    End Property

    Private _version As String = "1.0"
    Public Property Version() As String
        Get
            Return Me._version
        End Get
        Set(ByVal value As String)
            Me._version = value
        End Set
    End Property

    Private _EsBenefEfectDelCobro As String = String.Empty
    Public Property EsBenefEfectDelCobro() As String
        Get
            Return Me._EsBenefEfectDelCobro
        End Get
        Set(ByVal value As String)
            Me._EsBenefEfectDelCobro = value
        End Set
    End Property

    'No beneficiario
    Private _noBeneficiario As CLS_NoBeneficiario
    ''' <summary>
    ''' Returns the same instance each time, so setting a sub-property through it changes this
    ''' record directly.
    ''' </summary>
    Public Property NoBeneficiario() As CLS_NoBeneficiario
        Get
            Return Me._noBeneficiario
        End Get
        Set(ByVal value As CLS_NoBeneficiario)
            Me._noBeneficiario = value
        End Set
    End Property

    'Beneficiario
    Private _Beneficiario As CLS_Beneficiario
    ''' <summary>
    ''' The property is typed Object although the backing field is CLS_Beneficiario. The setter
    ''' converts the value on assignment, so only a CLS_Beneficiario or Nothing can be stored, and
    ''' any other type fails at run time. Readers get an Object back and must cast it before reading
    ''' Rfc, Curp or the other members.
    ''' </summary>
    Public Property Beneficiario As Object
        Get
            Return Me._Beneficiario
        End Get
        Set(ByVal value As Object)
            Me._Beneficiario = value
        End Set
    End Property

#End Region

End Class
End Namespace
