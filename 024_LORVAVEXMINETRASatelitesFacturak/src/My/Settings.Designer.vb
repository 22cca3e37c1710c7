Option Strict On
Option Explicit On

Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8080/Service.asmx")>
        Public ReadOnly Property Facturak_mx_com_minetra_www_Service() As String
            Get
                Return CType(Me("Facturak_mx_com_minetra_www_Service"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.LORVAVEX.MINETRA.Satelites.Facturak.My.MySettings
            Get
                Return Global.LORVAVEX.MINETRA.Satelites.Facturak.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
