''' <summary>
''' Start-up work of the interface monitor that My.MyApplication calls.
''' </summary>
Friend Module MOD_Inicio

    ''' <summary>
    ''' Loads the interface configuration (folders, printers, mail and interface type) and the
    ''' general Facturak configuration that the interface processors read.
    ''' </summary>
    Friend Sub SetInitialParamters()
        gSystemConfig = New CLS_ConfiguracionBAL().LoadConfiguracionInterfase()
        gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
    End Sub

End Module
