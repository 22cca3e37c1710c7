namespace CFDLib.CFDISolucionFactibleCancelarRetencionTest {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")]
    public delegate void cancelarAsincronoCompletedEventHandler(object sender, cancelarAsincronoCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")]
    public delegate void cancelarCompletedEventHandler(object sender, cancelarCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")]
    public delegate void cancelarSectorPrimarioCompletedEventHandler(object sender, cancelarSectorPrimarioCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")]
    public delegate void enviarSolicitudCancelacionAsincronoCompletedEventHandler(object sender, enviarSolicitudCancelacionAsincronoCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")]
    public delegate void enviarSolicitudCancelacionCompletedEventHandler(object sender, enviarSolicitudCancelacionCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")]
    public delegate void getStatusCancelacionAsincronaCompletedEventHandler(object sender, getStatusCancelacionAsincronaCompletedEventArgs e);
}
