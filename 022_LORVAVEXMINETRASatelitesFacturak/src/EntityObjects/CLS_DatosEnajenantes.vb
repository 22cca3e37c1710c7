' Holds the identity data of one party (names, RFC, CURP, co-ownership marker and share
' percentage) with the same shape as the acquirer class; DataBaseFieldName gives the source column
' behind each property, and the class has no logic of its own.
Namespace EntityObjects


  Public Class CLS_DatosEnajenantes

    Public Sub New()

    End Sub

    Public Class DataBaseFieldName
      ''' <summary>
      ''' ID is loaded from "Num_Doc"; each remaining key is spelled exactly like its property.
      ''' </summary>
      Public Const ID As String = "Num_Doc"
      Public Const CoproSocConyugalE As String = "CoproSocConyugalE"
      Public Const Nombre As String = "Nombre"
      Public Const ApellidoPaterno As String = "ApellidoPaterno"
      Public Const ApellidoMaterno As String = "ApellidoMaterno"
      Public Const RFC As String = "RFC"
      Public Const CURP As String = "CURP"
      ''' <summary>
      ''' Porcentaje is read into a Decimal, so a non-numeric column value cannot be stored, and no
      ''' limit on its range is applied here.
      ''' </summary>
      Public Const Porcentaje As String = "Porcentaje"
    End Class

#Region "Propiedades"

    ''' <summary>
    ''' Until assigned, ID and Porcentaje read as 0 and the string properties as Nothing, so an
    ''' unset record cannot be told apart by those values alone.
    ''' </summary>
    Private m_ID As Integer
    Public Property ID() As Integer
      Get
        Return m_ID
      End Get
      Set(ByVal value As Integer)
        m_ID = value
      End Set
    End Property

    Private m_CoproSocConyugalE As String
    Public Property CoproSocConyugalE() As String
      Get
        Return m_CoproSocConyugalE
      End Get
      Set(ByVal value As String)
        m_CoproSocConyugalE = value
      End Set
    End Property

    Private m_Nombre As String
    Public Property Nombre() As String
      Get
        Return m_Nombre
      End Get
      Set(ByVal value As String)
        m_Nombre = value
      End Set
    End Property

    Private m_ApellidoPaterno As String
    Public Property ApellidoPaterno() As String
      Get
        Return m_ApellidoPaterno
      End Get
      Set(ByVal value As String)
        m_ApellidoPaterno = value
      End Set
    End Property

    Private m_ApellidoMaterno As String
    Public Property ApellidoMaterno() As String
      Get
        Return m_ApellidoMaterno
      End Get
      Set(ByVal value As String)
        m_ApellidoMaterno = value
      End Set
    End Property

    Private m_CURP As String
    Public Property CURP() As String
      Get
        Return m_CURP
      End Get
      Set(ByVal value As String)
        m_CURP = value
      End Set
    End Property

    Private m_RFC As String
    Public Property RFC() As String
      Get
        Return m_RFC
      End Get
      Set(ByVal value As String)
        m_RFC = value
      End Set
    End Property

    Private m_Porcentaje As Decimal
    Public Property Porcentaje() As Decimal
      Get
        Return m_Porcentaje
      End Get
      Set(ByVal value As Decimal)
        m_Porcentaje = value
      End Set
    End Property

#End Region

  End Class
End Namespace
