' Stands in for the maker's framework form LORVAVEX.MINETRA.WinForms.WaitForm1: the same "please wait" form as CoreFoundation.WaitForm1.
Namespace LORVAVEX.MINETRA.WinForms
    Public Class WaitForm1
        Inherits CoreFoundation.WaitForm1
    End Class
End Namespace
