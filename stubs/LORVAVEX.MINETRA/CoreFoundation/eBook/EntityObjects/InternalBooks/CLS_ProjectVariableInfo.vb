' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProjectVariableInfo:
' one program variable (program, section, name) with its date or number value.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_ProjectVariableInfo
        Public Property Id As Integer
        Public Property ProgramName As String = ""
        Public Property SectionName As String = ""
        Public Property VariableName As String = ""
        Public Property ValueType As String = ""
        Public Property FechaValue As Date
        Public Property NumeroValue As Decimal
    End Class
End Namespace
