' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
    Public Class CLS_TabEstInfo
        Public Enum eStatus
            Initialized
            Okey
        End Enum
        Public Property Description As String = ""
        Public Property Field1 As String = ""
        Public Property Header1 As String = ""
        Public Property TableName As String = ""
        Public Property Field2 As String = ""
        Public Property Header2 As String = ""
        Public Property Code As String = ""
        Public Property Id As Integer
        Public Property Field3 As String = ""
        Public Property Header3 As String = ""
        Public Property Field4 As String = ""
        Public Property Header4 As String = ""
        Public Property Field5 As String = ""
        Public Property Header5 As String = ""
        Public Property Field6 As String = ""
        Public Property Header6 As String = ""
        Public Property FilterId As Integer
        Public Property Status As eStatus
        Public Property Calle As String = ""
        Public Property Ciudad As String = ""
        Public Property Clave As String = ""
        Public Property CodigoPostal As String = ""
        Public Property Colonia As String = ""
        Public Property Estado As String = ""
        Public Property NombreSucursal As String = ""
        Public Property NumeroExterior As String = ""
        Public Property NumeroInterior As String = ""
        Public Property Pais As String = ""
        Public Property RFC As String = ""
    End Class
End Namespace
