' CHK_NET's My.Settings (the part lacks its Settings.settings): the web-service addresses, pointed at this machine.
Namespace My
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' Synchronized marks the instance so that access to its properties is locked. Default is
        ''' created once and shared by the whole application.
        ''' </summary>
        Public Shared ReadOnly Property [Default] As MySettings = CType(Synchronized(New MySettings()), MySettings)

        ''' <summary>
        ''' Application-scoped, so the value is read-only at run time and comes from the application
        ''' configuration file. When the file has no entry, the DefaultSettingValue on the attribute
        ''' is used.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("http://127.0.0.1/LicenseService/Service.asmx")>
        Public ReadOnly Property CHK_NETWinForms_LicenseService_Service As String
            Get
                ' The indexer looks the value up by the property's name, so this string must match
                ' the property name exactly; a mismatch throws when the value is read.
                Return CStr(Me("CHK_NETWinForms_LicenseService_Service"))
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("http://127.0.0.1/ProductsService/Service.asmx")>
        Public ReadOnly Property CHK_NETWinForms_v5_1_ProductsService_Service As String
            Get
                Return CStr(Me("CHK_NETWinForms_v5_1_ProductsService_Service"))
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("http://127.0.0.1/ZalrevikService/Service.svc")>
        Public ReadOnly Property CHK_NETWinForms_ZalrevikService_Service As String
            Get
                Return CStr(Me("CHK_NETWinForms_ZalrevikService_Service"))
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("http://127.0.0.1/WS/CentralService/Service.asmx")>
        Public ReadOnly Property CHK_NETWinForms_CentralService_Service As String
            Get
                Return CStr(Me("CHK_NETWinForms_CentralService_Service"))
            End Get
        End Property

        ''' <summary>
        ''' A bare host name rather than an address with a path, unlike the service settings above.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("127.0.0.1")>
        Public ReadOnly Property CHK_NETWinForms_InternetCheckHost As String
            Get
                Return CStr(Me("CHK_NETWinForms_InternetCheckHost"))
            End Get
        End Property
    End Class
End Namespace
