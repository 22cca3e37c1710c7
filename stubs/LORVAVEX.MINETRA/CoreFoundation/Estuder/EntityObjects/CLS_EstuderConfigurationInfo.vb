' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
    Public Class CLS_EstuderConfigurationInfo
        Public Enum backupsFrecuency
            All
            Daly
            Everytime
            None
            OnceDaily
        End Enum
        Public Property SmtpLogin As String = ""
        Public Property SmtpServer As String = ""
        Public Property SmtpPort As Integer
        Public Property SmtpPass As String = ""
        Public Property SmtpSSL As Boolean
        Public Property AdministratorEmail As String = ""
        Public Property ClientName As String = ""
        Public Property ProxyServer As String = ""
        Public Property ProxyLogin As String = ""
        Public Property ProxyPass As String = ""
        Public Property IsProxy As Boolean
        Public Property ProxyPort As Integer
        Public Property BackupNotification As Boolean
        Public Property CultureFormat As String = ""
        Public Property Theme As String = ""
        Public Property ProxyDomain As String = ""
        Public Property BackupFrecuency As backupsFrecuency
        Public Property OptionTypeId As Integer
        ''' <summary>The project (CONFIG.ProjectCode) whose Estuder database the configuration was read from.</summary>
        Public Property ProjectCode As String
    End Class
End Namespace
