' Prepares shared application state before the first form opens. The startup handler loads the
' system configuration into [GLOBAL] when it is missing or has an empty connection string. It then
' applies the stored culture and theme, and calls SetInitialParamters. Finally it picks the
' current user from the command line or a fixed default login. Any exception shows its message and
' cancels startup.
#Region "Imports"

Imports System.Data.SqlClient

Imports LORVAVEX

Imports LORVAVEX.PROCNASA

Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer

#End Region

Namespace My
Partial Friend Class MyApplication

    Public AppParams As String = ""

    Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup

        Try

            ' The Trim call means a connection string of only spaces also triggers a fresh read.
            If [GLOBAL].CONFIG Is Nothing OrElse [GLOBAL].CONFIG.SystemConnectionString.Trim = "" Then
                [GLOBAL].CONFIG = New PROCNASA.BusinessLayer.CLS_Config99("Lorvavex")
                With [GLOBAL].CONFIG
                    .Read()
                    ' The Read call must come first so these connection strings are filled before
                    ' they are copied.
                    .CONN_STRING_SIST = .EstuderConnectionString
                    .CONN_STRING_PASS = .PassConnectionString
                    .CONN_STRING_BOOK = .SystemConnectionString
                    .CLAVE_SISTEMA = "eFact"
                End With
                Dim cnxStr = [GLOBAL].CONFIG.SystemConnectionString
            End If

            Dim configuration As CLS_EstuderConfigurationInfo = New CLS_CONFIG99().GetConfig()

            If configuration IsNot Nothing Then

                If [GLOBAL].Customization Is Nothing Then
                    [GLOBAL].Customization = New CLS_Customization()
                End If

                ' Only non-empty values overwrite the customization, so any existing culture or
                ' theme stays when the stored one is blank.
                If Not String.IsNullOrEmpty(configuration.CultureFormat) Then
                    [GLOBAL].Customization.CultureFormat = configuration.CultureFormat
                End If

                If Not String.IsNullOrEmpty(configuration.Theme) Then
                    [GLOBAL].Customization.Theme = configuration.Theme
                End If

            End If

            SetInitialParamters()

            If [GLOBAL].gUsuario Is Nothing OrElse [GLOBAL].gUsuario.Login.Trim = "" Then
                If e.CommandLine.Count > 0 Then
                    ' With exactly one argument, the Count check fails, so the warning shows and
                    ' no user is set. Startup still continues.
                    If e.CommandLine.Count > 1 AndAlso PROCNASA.Classes.CLS_USUARIO.ExistUsuario_(e.CommandLine(0), e.CommandLine(1)) Then
                        [GLOBAL].gUsuario = PROCNASA.Classes.CLS_USUARIO.GetUsuaurioByLogin_(e.CommandLine(0))
                    Else
                        MessageBox.Show("No existe el usuario", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                Else
                    ' With no arguments at all, the fixed "LORVAVEX" login is loaded.
                    [GLOBAL].gUsuario = PROCNASA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("LORVAVEX")
                End If
            End If

        Catch exc As Exception
            ' When TargetSite is Nothing, the message begins with " : ".
            MessageBox.Show(If(exc.TargetSite IsNot Nothing, exc.TargetSite.Name, "") & " : " & exc.Message)
            ' Setting Cancel stops the application from starting.
            e.Cancel = True
        End Try
    End Sub

End Class

End Namespace
