''' <summary>
''' Holds a postal address as strings whose setters never store an empty value. Once a property is
''' assigned, an empty input becomes "." for text parts, "0" for numeric parts and "MEXICO" for the
''' country, so each assigned field reads back non-empty.
''' </summary>
Public Class CLS_DomicilioInfo

#Region " Class Member Declarations "
	Private m_calle As String
	Private m_noExterior As String
	Private m_noInterior As String
	Private m_colonia As String
	Private m_localidad As String
	Private m_referencia As String
	Private m_municipio As String
	Private m_estado As String
	Private m_pais As String
	Private m_codigoPostal As String
#End Region

#Region " Constructors "
	'-------------------------------------------------------------------------------
	Public Sub New()
		' The constructor writes the fields directly and bypasses the setters. A new instance
		' therefore reads back empty strings, not the placeholders, until each property is
		' assigned.
		m_calle = ""
		m_noExterior = ""
		m_noInterior = ""
		m_colonia = ""
		m_localidad = ""
		m_referencia = ""
		m_municipio = ""
		m_estado = ""
		m_pais = ""
		m_codigoPostal = ""
	End Sub
#End Region

#Region " Class Property Declarations "
	Public Property Calle() As String
		Get
			Return m_calle
		End Get
		Set(ByVal Value As String)
			' In VB, Nothing = String.Empty is True, so assigning Nothing also stores ".".
			' Whitespace such as " " is not empty and is kept as given. Example: Calle = "" reads
			' back ".".
			Value = CStr(IIf(Value = String.Empty, ".", Value))
			m_calle = Value
		End Set
	End Property

    Public Property noExterior() As String
        Get
            Return m_noExterior
        End Get
        Set(ByVal Value As String)
            ' Numeric address parts fall back to "0" instead: noExterior = "" reads back "0". The
            ' value stays a String, so text such as "12-B" passes through unchanged.
            Value = CStr(IIf(Value = String.Empty, "0", Value))
            m_noExterior = Value
        End Set
    End Property

    Public Property noInterior() As String
        Get
            Return m_noInterior
        End Get
        Set(ByVal Value As String)
            Value = CStr(IIf(Value = String.Empty, "0", Value))
            m_noInterior = Value
        End Set
    End Property

    Public Property Colonia() As String
		Get
			Return m_colonia
		End Get
		Set(ByVal Value As String)
			Value = CStr(IIf(Value = String.Empty, ".", Value))
			m_colonia = Value
		End Set
	End Property

    Public Property Localidad() As String
        Get
            Return m_localidad
        End Get
        Set(ByVal Value As String)
            Value = CStr(IIf(Value = String.Empty, ".", Value))
            m_localidad = Value
        End Set
    End Property

    Public Property Referencia() As String
        Get
            Return m_referencia
        End Get
        Set(ByVal Value As String)
            Value = CStr(IIf(Value = String.Empty, ".", Value))
            m_referencia = Value
        End Set
    End Property

    Public Property Municipio() As String
        Get
            Return m_municipio
        End Get
        Set(ByVal Value As String)
            Value = CStr(IIf(Value = String.Empty, ".", Value))
            m_municipio = Value
        End Set
    End Property

    Public Property Estado() As String
        Get
            Return m_estado
        End Get
        Set(ByVal Value As String)
            Value = CStr(IIf(Value = String.Empty, ".", Value))
            m_estado = Value
        End Set
    End Property

    Public Property Pais() As String
        Get
            Return m_pais
        End Get
        Set(ByVal Value As String)
            ' Only the country falls back to a word: Pais = "" stores "MEXICO", and any non-empty
            ' name is kept exactly as given.
            Value = CStr(IIf(Value = String.Empty, "MEXICO", Value))
            m_pais = Value
        End Set
    End Property

    Public Property CodigoPostal() As String
        Get
            Return m_codigoPostal
        End Get
        Set(ByVal Value As String)
            ' An empty postal code becomes the single character "0", not a padded code.
            Value = CStr(IIf(Value = String.Empty, "0", Value))
            m_codigoPostal = Value
        End Set
    End Property
#End Region

End Class
