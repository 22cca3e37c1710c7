/*
 * Wraps calls to a remote WCF service for PAC data, client PAC configuration and folio uploads.
 * Every public method follows one pattern: it builds a new binding and endpoint through
 * CLS_SupportServiceModel using contract_name, creates a fresh ServiceClient, copies the username
 * and password from Credentials onto it, makes exactly one service call and closes the client in a
 * finally block. No client is kept between calls, so the only state shared across calls is
 * Credentials. Any failure is rethrown as a plain Exception whose message is prefixed with the
 * method name. SaveFolioInfo also gzip-compresses and Base64-encodes its payload and lengthens the
 * binding timeouts before the client is built.
 */
using CFDLib.PacService;
using LORVAVEX.PROCNASA.BusinessLayer;
using System;
using System.ServiceModel;

namespace CFDLib.Business
{
    public class CLS_PacService
    {
        /// <summary>
        /// Each method passes this to CLS_SupportServiceModel, and the resulting WSHttpBinding_ and
        /// EndpointAddress_ configure every client this class creates.
        /// </summary>
        private const string contract_name = "PacService.IService";

        /// <summary>
        /// The private setter keeps the instance from being replaced, but Username and Password
        /// stay writable, and a change affects later calls because each call reads them again.
        /// </summary>
        public CLS_PacService.ClientCredentials Credentials { get; private set; } = new CLS_PacService.ClientCredentials();

        /// <summary>
        /// The values are stored as given, replacing the empty-string defaults; they are sent only
        /// when a method runs.
        /// </summary>
        public CLS_PacService(string Username, string Password)
        {
            Credentials.Username = Username;
            Credentials.Password = Password;
        }

        /// <summary>
        /// Returns whatever the service returns for pac_code, which may be null; a failed call
        /// never returns null but throws.
        /// </summary>
        public CLS_Pac_Info GetPacInfo(string pac_code)
        {
            try
            {
                CFDLib.PacService.CLS_Pac_Info ret = null;
                CLS_SupportServiceModel ssm = new CLS_SupportServiceModel(contract_name);
                PacService.ServiceClient service = new PacService.ServiceClient(ssm.WSHttpBinding_, ssm.EndpointAddress_);

                try
                {
                    service.ClientCredentials.UserName.UserName = Credentials.Username;
                    service.ClientCredentials.UserName.Password = Credentials.Password;
                    ret = service.GetPacInfo(pac_code);
                }
                finally
                {
                    // Close is called only on an Opened channel, so a faulted client does not
                    // throw from the finally block and hide the call's own exception.
                    if (service.State == CommunicationState.Opened) service.Close();
                }
                return ret;
            }
            catch (Exception e)
            {
                // The original exception is kept as InnerException, so a service message "x"
                // surfaces as "GetPacInfo: x"; callers can no longer catch the specific WCF
                // exception type directly.
                throw new Exception("GetPacInfo: " + e.Message, e);
            }
        }

        /// <summary>
        /// Same pattern as GetPacInfo but with no argument, returning the array the service sends
        /// back.
        /// </summary>
        public CLS_Pac_Info[] GetPacsInfo()
        {
            try
            {
                CFDLib.PacService.CLS_Pac_Info[] ret = null;
                CLS_SupportServiceModel ssm = new CLS_SupportServiceModel(contract_name);
                PacService.ServiceClient service = new PacService.ServiceClient(ssm.WSHttpBinding_, ssm.EndpointAddress_);

                try
                {
                    service.ClientCredentials.UserName.UserName = Credentials.Username;
                    service.ClientCredentials.UserName.Password = Credentials.Password;
                    ret = service.GetPacsInfo();
                }
                finally
                {
                    if (service.State == CommunicationState.Opened) service.Close();
                }
                return ret;
            }
            catch (Exception e)
            {
                throw new Exception("GetPacsInfo: " + e.Message, e);
            }
        }

        /// <summary>
        /// Fetches the credential record the service holds for pac_code, following the same open,
        /// call and close steps.
        /// </summary>
        public CLS_Credentials_Info GetCredentials(string pac_code)
        {
            try
            {
                CFDLib.PacService.CLS_Credentials_Info ret = null;
                CLS_SupportServiceModel ssm = new CLS_SupportServiceModel(contract_name);
                PacService.ServiceClient service = new PacService.ServiceClient(ssm.WSHttpBinding_, ssm.EndpointAddress_);

                try
                {
                    service.ClientCredentials.UserName.UserName = Credentials.Username;
                    service.ClientCredentials.UserName.Password = Credentials.Password;
                    ret = service.GetCredentials(pac_code);
                }
                finally
                {
                    if (service.State == CommunicationState.Opened) service.Close();
                }
                return ret;
            }
            catch (Exception e)
            {
                throw new Exception("GetCredentials: " + e.Message, e);
            }
        }

        /// <summary>
        /// Sends the configuration object as given and returns the service's integer result; the 0
        /// default is never returned on failure because a failure throws.
        /// </summary>
        public int SaveClientPacConfig(CLS_ClientPacConfig_Info pac_config_info)
        {
            try
            {
                int ret = 0;
                CLS_SupportServiceModel ssm = new CLS_SupportServiceModel(contract_name);
                PacService.ServiceClient service = new PacService.ServiceClient(ssm.WSHttpBinding_, ssm.EndpointAddress_);

                try
                {
                    service.ClientCredentials.UserName.UserName = Credentials.Username;
                    service.ClientCredentials.UserName.Password = Credentials.Password;
                    ret = service.SaveClientPacConfig(pac_config_info);
                }
                finally
                {
                    if (service.State == CommunicationState.Opened) service.Close();
                }
                return ret;
            }
            catch (Exception e)
            {
                throw new Exception("SaveClientPacConfig: " + e.Message, e);
            }
        }

        /// <summary>
        /// Sends data to the service's SaveFolios operation as Base64 text rather than as the raw
        /// string.
        /// </summary>
        public int[] SaveFolioInfo(string data)
        {
            try
            {
                // The string is gzip-compressed first and the bytes are then Base64-encoded, so
                // the service receives text it must decode and decompress in that order.
                byte[] compressed_data = CLS_GZip.CompressString(data);
                string data64 = Convert.ToBase64String(compressed_data);
                int[] ret = new int[0];
                CLS_SupportServiceModel ssm = new CLS_SupportServiceModel(contract_name);
                // Timeouts are set on the binding before the client is built because the client
                // takes the binding at construction; they allow 30 minutes to send, 10 to close
                // and 1 to open, and affect only this call's new binding.
                ssm.WSHttpBinding_.SendTimeout = TimeSpan.Parse("00:30:00");
                ssm.WSHttpBinding_.CloseTimeout = TimeSpan.Parse("00:10:00");
                ssm.WSHttpBinding_.OpenTimeout = TimeSpan.Parse("00:01:00");
                PacService.ServiceClient service = new PacService.ServiceClient(ssm.WSHttpBinding_, ssm.EndpointAddress_);

                try
                {
                    service.ClientCredentials.UserName.UserName = Credentials.Username;
                    service.ClientCredentials.UserName.Password = Credentials.Password;
                    ret = service.SaveFolios(data64);
                }
                finally
                {
                    if (service.State == CommunicationState.Opened) service.Close();
                }
                return ret;
            }
            catch (Exception e)
            {
                throw new Exception("SaveFolioInfo: " + e.Message, e);
            }
        }

        /// <summary>
        /// Passes the client PAC configuration and returns the matching configuration object from
        /// the service, or null if the service returns none.
        /// </summary>
        public CLS_LorvavexPacConfig_Info GetLorvavexPacConfig(CLS_ClientPacConfig_Info pac_config_info)
        {
            try
            {
                CFDLib.PacService.CLS_LorvavexPacConfig_Info ret = null;
                CLS_SupportServiceModel ssm = new CLS_SupportServiceModel(contract_name);
                PacService.ServiceClient service = new PacService.ServiceClient(ssm.WSHttpBinding_, ssm.EndpointAddress_);

                try
                {
                    service.ClientCredentials.UserName.UserName = Credentials.Username;
                    service.ClientCredentials.UserName.Password = Credentials.Password;
                    ret = service.GetLorvavexPacConfig(pac_config_info);
                }
                finally
                {
                    if (service.State == CommunicationState.Opened) service.Close();
                }
                return ret;
            }
            catch (Exception e)
            {
                throw new Exception("GetLorvavexPacConfig: " + e.Message, e);
            }
        }

        /// <summary>
        /// Holds the username and password that each call copies onto the WCF client's own
        /// ClientCredentials; both start as empty strings.
        /// </summary>
        public class ClientCredentials
        {
            public string Username { get; set; } = "";
            public string Password { get; set; } = "";
        }

        /// <summary>
        /// The struct holds only string constants, so it serves as a named group of values rather
        /// than as data to instantiate.
        /// </summary>
        public struct OperationInfo
        {
            public const string EstatusCfdi = "ESTATUS_CFDI";
            public const string CancelacionesPendientes = "CANCELACIONES_PENDIENTES";
            public const string CancelacionAceptada = "CANCELACION_ACEPTADA";
            public const string CancelacionRechazada = "CANCELACION_RECHAZADA";
        }

        /// <summary>
        /// String constants for operation kinds, grouped under one name for callers.
        /// </summary>
        public struct OperationType
        {
            public const string Timbrado = "TIMBRADO";
            public const string Cancelacion = "CANCELACION";
            public const string Consulta = "CONSULTA";
        }

        /// <summary>
        /// String constants for PAC codes, grouped under one name for callers.
        /// </summary>
        public struct PacCode
        {
            public const string InvoiceOne = "INVOICE_ONE";
            public const string Edicom = "EDICOM";
            public const string ComercioDigital = "COMERCIO_DIGITAL";
            public const string Ecodex = "ECODEX";
            public const string FacturaInteligente = "FACTURA_INTELIGENTE";
            public const string FactureHoy = "FACTURE_HOY";
            public const string Konesh = "KONESH";
            public const string SolucionFactible = "SOLUCION_FACTIBLE";
        }
    }
}
