' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Trabajador: the
' workers (payroll receivers), documents of the default book eTrabajador, kept like the clients.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class Trabajador
        Public Const BookName As String = "eTrabajador"
        Public Property ConnectionString As String = ""

        ''' <summary>The documents of eTrabajador matching the filter's given values.</summary>
        Public Function FindBy(filter As CLS_ClientInfo, Optional transaction As Object = Nothing) As List(Of CLS_ClientInfo)
            Return EntityBook.FindBy(BookName, filter, ConnectionString)
        End Function
    End Class
End Namespace
