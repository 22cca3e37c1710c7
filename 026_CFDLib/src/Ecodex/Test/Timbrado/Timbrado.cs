namespace CFDLib.Ecodex.Test.Timbrado {
    using System.ServiceModel;
    
    
    /// <summary>
    /// Generado por la clase svcutil.exe.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://Ecodex.WS.Model/2011/CFDI", ConfigurationName="Ecodex.Test.Timbrado.Timbrado")]
    public interface Timbrado {

        // CODEGEN: El contrato no procede del mensaje TimbraXMLRequest que había nombre de wrapper (TimbraXML) ni le falta espacio de nombres.
        [System.ServiceModel.OperationContractAttribute(Action="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXML", ReplyAction="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLResponse")]
        [System.ServiceModel.FaultContractAttribute(typeof(CFDLib.Ecodex.Test.Timbrado.FallaValidacion), Action="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLFallaValidacionFault", Name="FallaValidacion")]
        [System.ServiceModel.FaultContractAttribute(typeof(CFDLib.Ecodex.Test.Timbrado.FallaSesion), Action="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLFallaSesionFault", Name="FallaSesion")]
        [System.ServiceModel.FaultContractAttribute(typeof(CFDLib.Ecodex.Test.Timbrado.FallaServicio), Action="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLFallaServicioFault", Name="FallaServicio")]
        CFDLib.Ecodex.Test.Timbrado.RespuestaTimbraXML TimbraXML(CFDLib.Ecodex.Test.Timbrado.SolicitudTimbraXML request);

        // CODEGEN: El contrato no procede del mensaje CancelaTimbradoRequest que había nombre de wrapper (CancelaTimbrado) ni le falta espacio de nombres.
        [System.ServiceModel.OperationContractAttribute(Action="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbrado", ReplyAction="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoResponse")]
        [System.ServiceModel.FaultContractAttribute(typeof(CFDLib.Ecodex.Test.Timbrado.FallaSesion), Action="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoFallaSesionFault", Name="FallaSesion")]
        [System.ServiceModel.FaultContractAttribute(typeof(CFDLib.Ecodex.Test.Timbrado.FallaValidacion), Action="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoFallaValidacionFault", Name="FallaValidacion")]
        [System.ServiceModel.FaultContractAttribute(typeof(CFDLib.Ecodex.Test.Timbrado.FallaServicio), Action="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoFallaServicioFault", Name="FallaServicio")]
        CFDLib.Ecodex.Test.Timbrado.RespuestaCancelaTimbrado CancelaTimbrado(CFDLib.Ecodex.Test.Timbrado.SolicitudCancelaTimbrado request);

        // CODEGEN: El contrato no procede del mensaje ObtenerTimbradoRequest que había nombre de wrapper (ObtenerTimbrado) ni le falta espacio de nombres.
        [System.ServiceModel.OperationContractAttribute(Action="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbrado", ReplyAction="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoResponse")]
        [System.ServiceModel.FaultContractAttribute(typeof(CFDLib.Ecodex.Test.Timbrado.FallaServicio), Action="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoFallaServicioFault", Name="FallaServicio")]
        [System.ServiceModel.FaultContractAttribute(typeof(CFDLib.Ecodex.Test.Timbrado.FallaSesion), Action="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoFallaSesionFault", Name="FallaSesion")]
        [System.ServiceModel.FaultContractAttribute(typeof(CFDLib.Ecodex.Test.Timbrado.FallaValidacion), Action="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoFallaValidacionFault", Name="FallaValidacion")]
        CFDLib.Ecodex.Test.Timbrado.RespuestaObtenerTimbrado ObtenerTimbrado(CFDLib.Ecodex.Test.Timbrado.SolicitudObtenerTimbrado request);

        // CODEGEN: El contrato no procede del mensaje ObtenerHoraServidorRequest que había nombre de wrapper (ObtenerHoraServidor) ni le falta espacio de nombres.
        [System.ServiceModel.OperationContractAttribute(Action="ObtenerHoraServidor", ReplyAction="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerHoraServidorResponse")]
        [System.ServiceModel.FaultContractAttribute(typeof(CFDLib.Ecodex.Test.Timbrado.FallaServicio), Action="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerHoraServidorFallaServicioFault", Name="FallaServicio")]
        CFDLib.Ecodex.Test.Timbrado.RespuestaHoraSistema ObtenerHoraServidor(CFDLib.Ecodex.Test.Timbrado.SolicitudHora request);
    }
}
