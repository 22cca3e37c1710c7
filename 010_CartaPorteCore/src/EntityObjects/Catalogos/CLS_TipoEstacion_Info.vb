' Holds one station-type catalog entry: Id, key, description, a transport key and a validity
' window. It has the same layout as the packaging-type entry plus ClaveTransporte, which is stored
' under "CLAVE_TRANSPORTE". FieldName pairs each property with its upper-case column, with Id
' mapped to "NUM_DOC". Values are only stored and returned, and no Clone is offered.
Namespace EntityObjects.Catalogos
Public Class CLS_TipoEstacion_Info

    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const Clave As String = "CLAVE"
        Public Const Descripcion As String = "DESCRIPCION"
        ''' <summary>
        ''' The transport key is kept as a plain string; nothing in this class checks it against
        ''' other data.
        ''' </summary>
        Public Const ClaveTransporte As String = "CLAVE_TRANSPORTE"
        Public Const InicioVigencia As String = "INICIO_VIGENCIA"
        Public Const FinVigencia As String = "FIN_VIGENCIA"
    End Class

#Region " Properties "
    Private _Id As Int32
    Private _Clave As String
    Private _Descripcion As String
    Private _ClaveTransporte As String
    ''' <summary>
    ''' Unassigned dates hold DateTime.MinValue, since DateTime is a value type. Nothing here
    ''' enforces that the start of validity precedes its end.
    ''' </summary>
    Private _InicioVigencia As DateTime
    Private _FinVigencia As DateTime
#End Region

    Public Property Id() As Int32
        Get
            Return _Id
        End Get
        Set(ByVal value As Int32)
            _Id = value
        End Set
    End Property

    Public Property Clave() As String
        Get
            Return _Clave
        End Get
        Set(ByVal value As String)
            _Clave = value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property

    Public Property ClaveTransporte() As String
        Get
            Return _ClaveTransporte
        End Get
        Set(ByVal value As String)
            _ClaveTransporte = value
        End Set
    End Property

    Public Property InicioVigencia() As DateTime
        Get
            Return _InicioVigencia
        End Get
        Set(ByVal value As DateTime)
            _InicioVigencia = value
        End Set
    End Property

    Public Property FinVigencia() As DateTime
        Get
            Return _FinVigencia
        End Get
        Set(ByVal value As DateTime)
            _FinVigencia = value
        End Set
    End Property
End Class
End Namespace
