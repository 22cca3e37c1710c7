Imports System.Configuration

Namespace My

    ' The lib's settings (its service addresses) come from the running program's .config: under Mono the settings
    ' provider reads the entry program's file only (a host such as a test runner has another) and, once a web service
    ' client has loaded System.Web, the web configuration; so the program's own file is read here, as CFDLib's addresses are.
    Partial Friend NotInheritable Class MySettings

        Private Sub MySettings_SettingsLoaded(sender As Object, e As SettingsLoadedEventArgs) Handles MyBase.SettingsLoaded
            Dim file = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile
            If Not IO.File.Exists(file) Then Return
            Dim config = ConfigurationManager.OpenMappedExeConfiguration(New ExeConfigurationFileMap With {.ExeConfigFilename = file}, ConfigurationUserLevel.None)
            Dim section = TryCast(config.GetSection("applicationSettings/" & GetType(MySettings).FullName), ClientSettingsSection)
            If section Is Nothing Then Return
            For Each setting As SettingElement In section.Settings
                If PropertyValues(setting.Name) IsNot Nothing Then PropertyValues(setting.Name).PropertyValue = setting.Value.ValueXml.InnerText
            Next
        End Sub
    End Class
End Namespace
