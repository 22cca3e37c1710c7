' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration: the
' client's configuration (mail, proxy, backups) kept as one row of table CLIENT_CONFIG in the Estuder database.
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
    Public Class CLS_ClientConfiguration
        Public Property ConnectionString As String = ""

        Private Shared ReadOnly Props As String() = {"ClientName", "AdministratorEmail", "SmtpServer", "SmtpPort", "SmtpLogin", "SmtpPass", "SmtpSSL", "IsProxy", "ProxyServer", "ProxyPort", "ProxyLogin", "ProxyPass", "ProxyDomain", "BackupNotification", "BackupFrecuency", "CultureFormat", "Theme", "OptionTypeId"}

        Private Function Cs() As String
            If ConnectionString <> "" Then Return ConnectionString
            Dim c = LORVAVEX.PROCNASA.GLOBAL.CONFIG
            Return If(c Is Nothing, "", c.EstuderConnectionString)
        End Function

        Friend Shared Sub Ensure(connectionString As String)
            If Not TableExists("CLIENT_CONFIG", connectionString) Then
                Exec("create table CLIENT_CONFIG (" & String.Join(", ", Props.Select(Function(p) p & " nvarchar(400) null")) & ")", connectionString)
            End If
        End Sub

        Public Function GetConfig() As CLS_EstuderConfigurationInfo
            Ensure(Cs())
            Dim t = Table("select * from CLIENT_CONFIG", Cs())
            If t.Rows.Count = 0 Then Return Nothing
            Dim info As New CLS_EstuderConfigurationInfo With {.ProjectCode = LORVAVEX.PROCNASA.GLOBAL.CONFIG?.ProjectCode}
            For Each p In Props
                Dim v = t.Rows(0)(p)
                If IsDBNull(v) Then Continue For
                Dim pi = GetType(CLS_EstuderConfigurationInfo).GetProperty(p)
                pi.SetValue(info, If(pi.PropertyType.IsEnum, [Enum].Parse(pi.PropertyType, CStr(v)), Convert.ChangeType(v, pi.PropertyType)))
            Next
            Return info
        End Function

        Public Function Save(info As CLS_EstuderConfigurationInfo) As Boolean
            Ensure(Cs())
            Exec("delete from CLIENT_CONFIG", Cs())
            Exec("insert into CLIENT_CONFIG (" & String.Join(", ", Props) & ") values (" & String.Join(", ", Props.Select(Function(p, i) "@p" & i)) & ")", Cs(),
                 Props.Select(Function(p) CObj(Convert.ToString(GetType(CLS_EstuderConfigurationInfo).GetProperty(p).GetValue(info)))).ToArray())
            Return True
        End Function

        ''' <summary>The menu option the program opens with (OptionTypeId); 0 when none is set.</summary>
        Public Function GetOptionType() As Integer
            Return If(GetConfig()?.OptionTypeId, 0)
        End Function

        ''' <summary>Clears the option the program opens with.</summary>
        Public Sub UpdateOptionTypeId()
            Ensure(Cs())
            Exec("update CLIENT_CONFIG set OptionTypeId = null", Cs())
        End Sub

        ''' <summary>Makes the image file the program's background: its path is kept in the client's configuration (BackgroundImage).</summary>
        Public Sub InstallBackgroundImage(imageFile As String)
            Ensure(Cs())
            If Not Columns("CLIENT_CONFIG", Cs()).Contains("BackgroundImage") Then Exec("alter table CLIENT_CONFIG add BackgroundImage nvarchar(400) null", Cs())
            Dim path = If(IO.Path.IsPathRooted(imageFile), imageFile, IO.Path.Combine(Application.StartupPath, imageFile))
            If CInt(Scalar("select count(*) from CLIENT_CONFIG", Cs())) = 0 Then Save(New CLS_EstuderConfigurationInfo)
            Exec("update CLIENT_CONFIG set BackgroundImage = @p0", Cs(), path)
        End Sub
    End Class
End Namespace
