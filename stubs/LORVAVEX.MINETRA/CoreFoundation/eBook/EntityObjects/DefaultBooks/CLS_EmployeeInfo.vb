' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_EmployeeInfo (an
' employee of the default book eEmployee).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
    Public Class CLS_EmployeeInfo
        Public Property Id As Integer
        Public Property NumEmpleado As String = ""
        Public Property RFC As String = ""
        Public Property Curp As String = ""
        Public Property Nombre As String = ""
        Public Property NumSeguridadSocial As String = ""
        Public Property Email As String = ""
    End Class
End Namespace
