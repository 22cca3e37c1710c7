' Holds process-wide shared state as module globals: the interface mode, several configuration
' objects, a settings-based folder path and two connection strings that stay empty until other
' code assigns them.
Option Explicit On
Option Strict On

Public Module MOD_General
    Public Property InterfaseModule As CLS_ConfiguracionInfo.eInterfaseModule = CLS_ConfiguracionInfo.eInterfaseModule.DEFAULT
    Public gSystemConfig As New CLS_ConfiguracionInfo
    Public gGeneralConfig As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
    Public gInterfaseBetaConfig As EntityObjects.Interfaces.CLS_InterfaseBetaConfigInfo
    Public gZalrevikConfig As Satelites.Facturak.Entity.CLS_GeneralConfigInfo
    ''' <summary>
    ''' This is read from application settings when the module initializes, and ReadOnly stops later
    ''' reassignment.
    ''' </summary>
    Public ReadOnly gCatalogosSATWebFolder As String = My.Settings.CatalogosSATWebFolder
    Public gSinfConnectionString As String = ""
    Public gZalrevikConnectionString As String = ""
End Module
