' Pairs the ePaises-Retencion eBook name with a connection string captured once at construction;
' the class itself does no data access.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports SpreadsheetGear
Imports SpreadsheetGear.Deployment

Namespace DataLayer
Public Class CLS_Pais_DAL

#Region "Declaraciones"
    Public Const BookName As String = "ePaises-Retencion"
    Public Property ConnectionString

#End Region

#Region "Constructores"
    Public Sub New()
        ' A missing configuration, or a null or empty system connection string, leaves the
        ' property as an empty string rather than Nothing.
        ConnectionString = If([GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString), [GLOBAL].CONFIG.SystemConnectionString, "")
    End Sub

#End Region
End Class
End Namespace
