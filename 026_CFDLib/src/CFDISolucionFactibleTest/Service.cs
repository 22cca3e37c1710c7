namespace CFDLib.CFDISolucionFactibleTest {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")]
    public delegate void cancelarBase64CompletedEventHandler(object sender, cancelarBase64CompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")]
    public delegate void cancelarCompletedEventHandler(object sender, cancelarCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")]
    public delegate void enviarSolicitudCancelacionCompletedEventHandler(object sender, enviarSolicitudCancelacionCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")]
    public delegate void timbrarBase64CompletedEventHandler(object sender, timbrarBase64CompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")]
    public delegate void timbrarCompletedEventHandler(object sender, timbrarCompletedEventArgs e);
}
