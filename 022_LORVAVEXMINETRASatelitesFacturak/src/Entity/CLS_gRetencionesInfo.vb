' Holds one retention tax line with a key, the IdComprobante it is linked to by number, a tax
' code, a tax name and an amount; the properties only store what they are given. The nested
' DataBaseFieldName constants and overridable FieldNames properties return identical column names,
' with Id stored as NUM_DOC.
Imports System
Imports System.ComponentModel

Namespace Entity

Public Class CLS_gRetencionesInfo


	Private m_Id As Integer
	Private m_IdComprobante As Integer
	Private m_Clave_Impuesto As String
	Private m_impuesto As String
	''' <summary>
	''' importe is a Decimal, so base-ten amounts such as 0.10 are held exactly, unlike the Double
	''' amounts in the grouped-comprobante entity.
	''' </summary>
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
		Public Const importe As String = "importe"
	End Class
	''' <summary>
	''' Instance properties allow a subclass to override a column name, while the constants in
	''' DataBaseFieldName stay unchanged.
	''' </summary>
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
		Public Overridable ReadOnly Property importe() As String
			Get
				Return "importe"
			End Get
		End Property
	End Class


End Class
End Namespace
