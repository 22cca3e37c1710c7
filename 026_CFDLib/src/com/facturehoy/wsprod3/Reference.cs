namespace CFDLib.com.facturehoy.wsprod3 {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")]
    public delegate void CodigoConfirmacionCompletedEventHandler(object sender, CodigoConfirmacionCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")]
    public delegate void EmitirTimbrarCompletedEventHandler(object sender, EmitirTimbrarCompletedEventArgs e);
}
