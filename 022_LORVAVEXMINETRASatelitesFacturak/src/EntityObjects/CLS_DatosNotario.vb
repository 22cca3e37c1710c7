' Holds the notary's data for a document (CURP, notary number, federal entity and Adscripcion) as
' a plain property bag, with DataBaseFieldName naming the column behind each property.
Namespace EntityObjects

  Public Class CLS_DatosNotario

    Public Sub New()

    End Sub

    Public Class DataBaseFieldName
      ''' <summary>
      ''' ID maps to "Num_Doc" and Curp to "CURP", so these two differ from their property names in
      ''' spelling or case; the other keys match exactly.
      ''' </summary>
      Public Const ID As String = "Num_Doc"
      Public Const Curp As String = "CURP"
      Public Const NumNotaria As String = "NumNotaria"
      Public Const EntidadFederativa As String = "EntidadFederativa"
      Public Const Adscripcion As String = "Adscripcion"
    End Class

#Region "Propiedades"

    Private m_ID As Integer
    Public Property ID() As Integer
      Get
        Return m_ID
      End Get
      Set(ByVal value As Integer)
        m_ID = value
      End Set
    End Property

    Private m_Curp As String
    Public Property Curp() As String
      Get
        Return m_Curp
      End Get
      Set(ByVal value As String)
        m_Curp = value
      End Set
    End Property

    ''' <summary>
    ''' NumNotaria is an Integer, so the notary number must be numeric; a value containing letters
    ''' cannot be held here.
    ''' </summary>
    Private m_NumNotaria As Integer
    Public Property NumNotaria() As Integer
      Get
        Return m_NumNotaria
      End Get
      Set(ByVal value As Integer)
        m_NumNotaria = value
      End Set
    End Property

    Private m_EntidadFederativa As String
    Public Property EntidadFederativa() As String
      Get
        Return m_EntidadFederativa
      End Get
      Set(ByVal value As String)
        m_EntidadFederativa = value
      End Set
    End Property

    Private m_Adscripcion As String
    Public Property Adscripcion() As String
      Get
        Return m_Adscripcion
      End Get
      Set(ByVal value As String)
        m_Adscripcion = value
      End Set
    End Property

#End Region

  End Class
End Namespace
