' Holds one notary record: CURP, notary office number, federal entity, assignment and an integer
' ID. The properties do not validate anything. DataBaseFieldName supplies the matching column
' names.
Namespace EntityObjects
    Public Class CLS_DatosNotario

#Region "CONSTRUCTOR"

        Public Sub New()
        End Sub

#End Region

#Region "DECLARACIONES"

        Private m_ID As Integer
        Private m_Curp As String
        ''' <summary>
        ''' Kept as Integer, so a notary number written with leading zeros loses them once stored
        ''' here.
        ''' </summary>
        Private m_NumNotaria As Integer
        Private m_EntidadFederativa As String
        Private m_Adscripcion As String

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

        Public Property Curp() As String
            Get
                Return m_Curp
            End Get
            Set(ByVal value As String)
                m_Curp = value
            End Set
        End Property

        Public Property NumNotaria() As Integer
            Get
                Return m_NumNotaria
            End Get
            Set(ByVal value As Integer)
                m_NumNotaria = value
            End Set
        End Property

        Public Property EntidadFederativa() As String
            Get
                Return m_EntidadFederativa
            End Get
            Set(ByVal value As String)
                m_EntidadFederativa = value
            End Set
        End Property

        Public Property Adscripcion() As String
            Get
                Return m_Adscripcion
            End Get
            Set(ByVal value As String)
                m_Adscripcion = value
            End Set
        End Property

        ''' <summary>
        ''' Curp maps to the uppercase column "CURP", and ID maps to "Num_Doc"; the other columns
        ''' keep the property names.
        ''' </summary>
        Public Class DataBaseFieldName
            Public Const ID As String = "Num_Doc"
            Public Const Curp As String = "CURP"
            Public Const NumNotaria As String = "NumNotaria"
            Public Const EntidadFederativa As String = "EntidadFederativa"
            Public Const Adscripcion As String = "Adscripcion"
        End Class
#End Region

    End Class
End Namespace
