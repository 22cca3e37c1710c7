' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_EmployeeBAL: the
' employees of the default book eEmployee.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class CLS_EmployeeBAL
        Public Const BookName As String = "eEmployee"
        Public Property ConnectionString As String = ""

        ''' <summary>The employee of this number, Nothing when there is none (or the number is empty).</summary>
        Public Function GetEmployeeByNumEmpleado(numEmpleado As String) As CLS_EmployeeInfo
            If String.IsNullOrWhiteSpace(numEmpleado) Then Return Nothing
            Return EntityBook.FindBy(BookName, New CLS_EmployeeInfo With {.NumEmpleado = numEmpleado.Trim()}, ConnectionString).FirstOrDefault()
        End Function

        ''' <summary>The book (one field per employee property) for the assembly to create.</summary>
        Public Function GetEmployeeBookStructure(assemblyName As String) As CLS_BookStructure
            Return EntityBook.BookStructure(BookName, "Empleados", assemblyName, GetType(CLS_EmployeeInfo), EntityBook.FieldsOf(GetType(CLS_EmployeeInfo)))
        End Function

        ''' <summary>The employees' default integrator (eIntegradorEmpleados), made when missing.</summary>
        Public Function GetOrCreateDefaultIntegrador() As CLS_IntegradorConfigInfo
            Return DefaultIntegrador.GetOrCreate("eIntegradorEmpleados", "Empleados", BookName, ConnectionString)
        End Function
    End Class
End Namespace
