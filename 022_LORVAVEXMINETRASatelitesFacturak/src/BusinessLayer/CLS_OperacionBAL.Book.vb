Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

Namespace BusinessLayer
    Partial Public Class CLS_OperacionBAL
        ''' <summary>Whether the operations book (CLS_OperacionDAO.BookName) exists.</summary>
        Public Function CheckIfBookExists() As Boolean
            Return New CLS_Book With {.ConnectionString = ConnectionString}.ChkifBookExists(CLS_OperacionDAO.BookName)
        End Function

        ''' <summary>Creates the operations book (its template, book row and tables) when missing and puts its fields in place; returns the book's id, 0 when it already existed.</summary>
        Public Function CreateOperacionBook() As Integer
            If CheckIfBookExists() Then Return 0
            Dim result As Integer = MOD_Funciones.CreateBook(CLS_OperacionDAO.BookName, "Operaciones", True, False, 370, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            If result > 0 Then m_OperacionDAO.CheckFields(CLS_OperacionDAO.BookName)
            Return result
        End Function

        ''' <summary>Puts in the operations book's fields that it lacks (CLS_OperacionDAO.CheckFields).</summary>
        Public Function CheckFields() As Integer
            Return m_OperacionDAO.CheckFields(CLS_OperacionDAO.BookName)
        End Function
    End Class
End Namespace
