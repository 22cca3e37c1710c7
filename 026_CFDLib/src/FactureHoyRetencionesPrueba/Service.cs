namespace CFDLib.FactureHoyRetencionesPrueba {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")]
    public delegate void EmitirTimbrarRetencionesCompletedEventHandler(object sender, EmitirTimbrarRetencionesCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")]
    public delegate void verificaExistenteCompletedEventHandler(object sender, verificaExistenteCompletedEventArgs e);
}
