' Holds one transferred tax line with a key, the linked IdComprobante, a tax code and name, a
' factor type, a rate and an amount, each a plain stored value. The nested classes return the
' column names, and Id maps to NUM_DOC. Column names match the property names except for
' TipoFactor.
Imports System
Imports System.ComponentModel

Namespace Entity

Public Class CLS_gTrasladosInfo


	Private m_Id As Integer
	Private m_IdComprobante As Integer
	Private m_Clave_Impuesto As String
	Private m_impuesto As String
	''' <summary>
	''' TipoFactor is free text; no check limits it to known factor types.
	''' </summary>
	Private m_TipoFactor As String
    ''' <summary>
    ''' tasa and importe are separate Decimals; importe is not computed from tasa here, so a caller
    ''' that sets a rate must set the amount as well.
    ''' </summary>
    Private m_tasa As Decimal
	Private m_importe As Decimal

	Public Property Id() As Integer
		Get
			Return Me.m_Id
		End Get
		Set(ByVal value As Integer)
			Me.m_Id = value
		End Set
	End Property
	Public Property IdComprobante() As Integer
		Get
			Return Me.m_IdComprobante
		End Get
		Set(ByVal value As Integer)
			Me.m_IdComprobante = value
		End Set
	End Property
	Public Property Clave_Impuesto() As String
		Get
			Return Me.m_Clave_Impuesto
		End Get
		Set(ByVal value As String)
			Me.m_Clave_Impuesto = value
		End Set
	End Property
	Public Property impuesto() As String
		Get
			Return Me.m_impuesto
		End Get
		Set(ByVal value As String)
			Me.m_impuesto = value
		End Set
    End Property
    Public Property TipoFactor() As String
        Get
            Return Me.m_TipoFactor
        End Get
        Set(ByVal value As String)
            Me.m_TipoFactor = value
        End Set
    End Property
    Public Property tasa() As Decimal
		Get
			Return Me.m_tasa
		End Get
		Set(ByVal value As Decimal)
			Me.m_tasa = value
		End Set
	End Property
	Public Property importe() As Decimal
		Get
			Return Me.m_importe
		End Get
		Set(ByVal value As Decimal)
			Me.m_importe = value
		End Set
	End Property

	Public Class DataBaseFieldName
		Public Const Id As String = "NUM_DOC"
		Public Const IdComprobante As String = "IdComprobante"
		Public Const Clave_Impuesto As String = "Clave_Impuesto"
		Public Const impuesto As String = "impuesto"
        ''' <summary>
        ''' The column name contains a space, so SQL text built from it must delimit the identifier;
        ''' a bare Tipo Factor would parse as two tokens.
        ''' </summary>
        Public Const TipoFactor As String = "Tipo Factor"
        Public Const tasa As String = "tasa"
		Public Const importe As String = "importe"
	End Class
	Public Class FieldNames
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
        ''' Must return the same string as DataBaseFieldName.TipoFactor, space included, or the two
        ''' naming routes would point at different columns.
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


End Class
End Namespace
