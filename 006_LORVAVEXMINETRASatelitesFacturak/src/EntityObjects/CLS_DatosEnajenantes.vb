' Holds one transferor record with the same shape as the acquirer record: names, CURP, RFC, a
' co-ownership field, a decimal percentage and an integer ID. Each property is a plain
' pass-through to its private field, with nothing checked or trimmed. DataBaseFieldName maps each
' property to its column name.
Namespace EntityObjects
    Public Class CLS_DatosEnajenantes

#Region "CONSTRUCTOR"

        Public Sub New()
        End Sub

#End Region

#Region "DECLARACIONES"

        ''' <summary>
        ''' Until assigned, the strings are Nothing and ID and Porcentaje are 0; a caller that reads
        ''' an unset name gets Nothing, not an empty string.
        ''' </summary>
        Private m_ID As Integer
        Private m_CoproSocConyugalE As String
        Private m_Nombre As String
        Private m_ApellidoPaterno As String
        Private m_ApellidoMaterno As String
        Private m_CURP As String
        Private m_RFC As String
        Private m_Porcentaje As Decimal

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
        Public Property CoproSocConyugalE() As String
            Get
                Return m_CoproSocConyugalE
            End Get
            Set(ByVal value As String)
                m_CoproSocConyugalE = value
            End Set
        End Property

        Public Property Nombre() As String
            Get
                Return m_Nombre
            End Get
            Set(ByVal value As String)
                m_Nombre = value
            End Set
        End Property

        Public Property ApellidoPaterno() As String
            Get
                Return m_ApellidoPaterno
            End Get
            Set(ByVal value As String)
                m_ApellidoPaterno = value
            End Set
        End Property

        Public Property ApellidoMaterno() As String
            Get
                Return m_ApellidoMaterno
            End Get
            Set(ByVal value As String)
                m_ApellidoMaterno = value
            End Set
        End Property
        Public Property CURP() As String
            Get
                Return m_CURP
            End Get
            Set(ByVal value As String)
                m_CURP = value
            End Set
        End Property

        Public Property RFC() As String
            Get
                Return m_RFC
            End Get
            Set(ByVal value As String)
                m_RFC = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as given; negative values or values above any expected maximum are not rejected
        ''' here.
        ''' </summary>
        Public Property Porcentaje() As Decimal
            Get
                Return m_Porcentaje
            End Get
            Set(ByVal value As Decimal)
                m_Porcentaje = value
            End Set
        End Property

        ''' <summary>
        ''' ID maps to "Num_Doc", the same ID column name used by the acquirer, notary and operation
        ''' records. The other columns carry the property's own name.
        ''' </summary>
        Public Class DataBaseFieldName
            Public Const ID As String = "Num_Doc"
            Public Const CoproSocConyugalE As String = "CoproSocConyugalE"
            Public Const Nombre As String = "Nombre"
            Public Const ApellidoPaterno As String = "ApellidoPaterno"
            Public Const ApellidoMaterno As String = "ApellidoMaterno"
            Public Const RFC As String = "RFC"
            Public Const CURP As String = "CURP"
            Public Const Porcentaje As String = "Porcentaje"

        End Class
#End Region

    End Class
End Namespace
