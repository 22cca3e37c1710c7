/*
 * WCF client and data contracts for IService. The four DataContract classes carry PAC codes,
 * credentials and per-client PAC settings. ServiceClient forwards each operation, in both its
 * blocking and Task-returning form, unchanged to the channel that ClientBase builds from the
 * binding and address given to the constructor.
 */
using System.Runtime.Serialization;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Threading.Tasks;

// WCF client of the maker's PacService (contract IService in 026 PacService/IService.cs); the binding
// and address come from the framework's CLS_SupportServiceModel, as Business.CLS_PacService passes them.
namespace CFDLib.PacService
{
    /// <summary>
    /// DataContractSerializer matches members by this namespace and the member names. If either
    /// differs from what the service sends, the properties stay null rather than raising an error.
    /// </summary>
    [DataContract(Namespace = "http://schemas.datacontract.org/2004/07/PacService")]
    public class CLS_Pac_Info
    {
        [DataMember] public string PacCode { get; set; }
    }

    [DataContract(Namespace = "http://schemas.datacontract.org/2004/07/PacService")]
    public class CLS_Credentials_Info
    {
        [DataMember] public string PacCode { get; set; }
        [DataMember] public string Username { get; set; }
        [DataMember] public string Password { get; set; }
    }

    /// <summary>
    /// Sent to both SaveClientPacConfig and GetLorvavexPacConfig. The same object shape serves as
    /// the saved record and as the lookup key.
    /// </summary>
    [DataContract(Namespace = "http://schemas.datacontract.org/2004/07/PacService")]
    public class CLS_ClientPacConfig_Info
    {
        [DataMember] public string PacCode { get; set; }
        [DataMember] public string Program { get; set; }
        [DataMember] public string Type { get; set; }
    }

    [DataContract(Namespace = "http://schemas.datacontract.org/2004/07/PacService")]
    public class CLS_LorvavexPacConfig_Info
    {
        [DataMember] public string PacCode { get; set; }
    }

    /// <summary>
    /// There is no parameterless constructor, so every instance needs an explicit Binding and
    /// EndpointAddress. ClientBase opens the Channel on first use, and disposing the client closes
    /// it.
    /// </summary>
    public class ServiceClient : ClientBase<IService>, IService
    {
        /// <summary>
        /// Binding and address go straight to ClientBase. Nothing is read from the application's
        /// configuration file here.
        /// </summary>
        public ServiceClient(Binding binding, EndpointAddress remoteAddress) : base(binding, remoteAddress) { }
        public CLS_Pac_Info GetPacInfo(string pac_code) { return Channel.GetPacInfo(pac_code); }
        public Task<CLS_Pac_Info> GetPacInfoAsync(string pac_code) { return Channel.GetPacInfoAsync(pac_code); }
        public CLS_Pac_Info[] GetPacsInfo() { return Channel.GetPacsInfo(); }
        public Task<CLS_Pac_Info[]> GetPacsInfoAsync() { return Channel.GetPacsInfoAsync(); }
        public CLS_Credentials_Info GetCredentials(string pac_code) { return Channel.GetCredentials(pac_code); }
        public Task<CLS_Credentials_Info> GetCredentialsAsync(string pac_code) { return Channel.GetCredentialsAsync(pac_code); }
        /// <summary>
        /// Returns the int the service answers with. This class adds no check or retry.
        /// </summary>
        public int SaveClientPacConfig(CLS_ClientPacConfig_Info config_info) { return Channel.SaveClientPacConfig(config_info); }
        public Task<int> SaveClientPacConfigAsync(CLS_ClientPacConfig_Info config_info) { return Channel.SaveClientPacConfigAsync(config_info); }
        /// <summary>
        /// The folio data travels as one string, and the answer is an int array.
        /// </summary>
        public int[] SaveFolios(string data) { return Channel.SaveFolios(data); }
        public Task<int[]> SaveFoliosAsync(string data) { return Channel.SaveFoliosAsync(data); }
        public CLS_LorvavexPacConfig_Info GetLorvavexPacConfig(CLS_ClientPacConfig_Info config_info) { return Channel.GetLorvavexPacConfig(config_info); }
        public Task<CLS_LorvavexPacConfig_Info> GetLorvavexPacConfigAsync(CLS_ClientPacConfig_Info config_info) { return Channel.GetLorvavexPacConfigAsync(config_info); }
    }
}
