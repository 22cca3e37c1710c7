' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL:
' loads the invoicing module's general settings.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
    Public Class CLS_GeneralConfigBAL
        Public Property ConnectionString As String = ""

        Public Overridable Function LoadGeneralConfiguracion() As CLS_GeneralConfigInfo
            Return New CLS_GeneralConfigDAL With {.ConnectionString = ConnectionString}.GetGeneralConfiguracion()
        End Function
    End Class
End Namespace
