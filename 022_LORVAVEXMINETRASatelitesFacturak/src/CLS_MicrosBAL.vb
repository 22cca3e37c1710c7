' Declares a class whose only member is an empty parameterless constructor, so it holds no state.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.SpreadsheetGear

Public Class CLS_MicrosBAL

    Sub New()

    End Sub

End Class
