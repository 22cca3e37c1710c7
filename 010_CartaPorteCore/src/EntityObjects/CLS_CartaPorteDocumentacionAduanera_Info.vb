' Holds a customs documentation group made of an integer Id and a list of detail rows, each row
' with document type, pedimento number, customs document identifier and importer RFC. Nested
' FieldName classes give the field name for each property. Clone makes a memberwise copy, then
' swaps in a new list of per-row copies, so editing a row in the copy leaves the source's rows
' alone.
Namespace EntityObjects
Public Class CLS_CartaPorteDocumentacionAduanera_Info
    Implements ICloneable

	Public Property Id As Integer

	Public Class FieldName
		Public Const Id As String = "NUM_DOC"

		Public Class Details
			Public Const Id As String = "idDet"

			Public Const TipoDocumento As String = "TipoDocumento"
			Public Const NumPedimento As String = "NumPedimento"
			Public Const IdentDocAduanero As String = "IdentDocAduanero"
			Public Const RFCImpo As String = "RFCImpo"

		End Class
	End Class

	Public Property DocumentacionAduaneras As List(Of CLS_DocumentacionAduanera_Info)

	Public Class CLS_DocumentacionAduanera_Info
		Implements ICloneable

		Public Property Id As Integer
		Public Property TipoDocumento As String
		Public Property NumPedimento As String
		Public Property IdentDocAduanero As String
		Public Property RFCImpo As String

		Public Function Clone() As Object Implements ICloneable.Clone
			Return Me.MemberwiseClone
		End Function

	End Class

	Public Function Clone() As Object Implements ICloneable.Clone
		Dim detalle As CLS_CartaPorteDocumentacionAduanera_Info = CType(Me.MemberwiseClone(), CLS_CartaPorteDocumentacionAduanera_Info)

		' When the list is Nothing, the copy also keeps Nothing instead of failing.
		If detalle.DocumentacionAduaneras IsNot Nothing Then
			' Each row's Clone returns Object, so Cast turns the items back into rows. For
			' example, a two-row list becomes a new list holding two new row copies.
			detalle.DocumentacionAduaneras = detalle.DocumentacionAduaneras.Select(Function(x) x.Clone()).Cast(Of CLS_DocumentacionAduanera_Info)().ToList()
		End If

		Return detalle
	End Function

End Class
End Namespace
