' Declares the public class CLS_MicrosBAL, which has no members.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

Public Class CLS_MicrosBAL

End Class
