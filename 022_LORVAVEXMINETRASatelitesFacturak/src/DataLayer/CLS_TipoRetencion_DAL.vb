' Holds the book name for withholding types and a connection string taken from the global
' configuration.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Namespace DataLayer

    Public Class CLS_TipoRetencion_DAL
        Public Const BookName As String = "eTipoRetencion"
        ''' <summary>
        ''' Declared without a type, so it holds an Object.
        ''' </summary>
        Public Property ConnectionString

        Sub New()
            Me.ConnectionString = If([GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString), [GLOBAL].CONFIG.SystemConnectionString, "")
        End Sub

    End Class
End Namespace
