''' <summary>
''' Start-up work of the interface monitor that My.MyApplication calls.
''' </summary>
Friend Module MOD_Inicio

    ''' <summary>
    ''' Loads the interface configuration (folders, printers, mail and interface type) that the
    ''' interface processors read from gSystemConfig.
    ''' </summary>
    Friend Sub SetInitialParamters()
        gSystemConfig = New CLS_ConfiguracionBAL().LoadConfiguracionInterfase()
    End Sub

End Module
