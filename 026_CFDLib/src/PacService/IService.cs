namespace CFDLib.PacService {
    /// <summary>
    /// Generado por la clase svcutil.exe.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="PacService.IService")]
    public interface IService {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IService/GetPacInfo", ReplyAction="http://tempuri.org/IService/GetPacInfoResponse")]
        CLS_Pac_Info GetPacInfo(string pac_code);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IService/GetPacInfo", ReplyAction="http://tempuri.org/IService/GetPacInfoResponse")]
        System.Threading.Tasks.Task<CLS_Pac_Info> GetPacInfoAsync(string pac_code);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IService/GetPacsInfo", ReplyAction="http://tempuri.org/IService/GetPacsInfoResponse")]
        CLS_Pac_Info[] GetPacsInfo();

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IService/GetPacsInfo", ReplyAction="http://tempuri.org/IService/GetPacsInfoResponse")]
        System.Threading.Tasks.Task<CLS_Pac_Info[]> GetPacsInfoAsync();

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IService/GetCredentials", ReplyAction="http://tempuri.org/IService/GetCredentialsResponse")]
        CLS_Credentials_Info GetCredentials(string pac_code);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IService/GetCredentials", ReplyAction="http://tempuri.org/IService/GetCredentialsResponse")]
        System.Threading.Tasks.Task<CLS_Credentials_Info> GetCredentialsAsync(string pac_code);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IService/SaveClientPacConfig", ReplyAction="http://tempuri.org/IService/SaveClientPacConfigResponse")]
        int SaveClientPacConfig(CLS_ClientPacConfig_Info config_info);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IService/SaveClientPacConfig", ReplyAction="http://tempuri.org/IService/SaveClientPacConfigResponse")]
        System.Threading.Tasks.Task<int> SaveClientPacConfigAsync(CLS_ClientPacConfig_Info config_info);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IService/SaveFolios", ReplyAction="http://tempuri.org/IService/SaveFoliosResponse")]
        int[] SaveFolios(string data);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IService/SaveFolios", ReplyAction="http://tempuri.org/IService/SaveFoliosResponse")]
        System.Threading.Tasks.Task<int[]> SaveFoliosAsync(string data);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IService/GetLorvavexPacConfig", ReplyAction="http://tempuri.org/IService/GetLorvavexPacConfigResponse")]
        CLS_LorvavexPacConfig_Info GetLorvavexPacConfig(CLS_ClientPacConfig_Info config_info);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IService/GetLorvavexPacConfig", ReplyAction="http://tempuri.org/IService/GetLorvavexPacConfigResponse")]
        System.Threading.Tasks.Task<CLS_LorvavexPacConfig_Info> GetLorvavexPacConfigAsync(CLS_ClientPacConfig_Info config_info);
    }
}
