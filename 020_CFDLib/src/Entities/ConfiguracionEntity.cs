/*
 * Holds the settings used when stamping and sending a comprobante: whether to seal, how many
 * decimals to write, integrator and service credentials, and proxy details. Each property simply
 * reads or writes its backing field with no validation, so null, negative or empty values are kept
 * exactly as given. The constructor sets every string field to an empty string and gives each flag
 * and count a default, so a new instance returns no null strings until a caller assigns one.
 */
using System;
using CFDLib.Entities;

namespace CFDLib.Entities
{
    /// <summary>
    /// Because of this attribute, every private field below, including the credential strings, is
    /// part of the object's serialized state.
    /// </summary>
    [Serializable]
    public class ConfiguracionEntity
    {
        private bool m_SellarComprobante;
        /// <summary>
        /// Stored as a short with no bounds check, so zero or a negative count is accepted here as
        /// is.
        /// </summary>
        private short m_CantidadDecimalesEnCFD;
        private string m_IdIntegrator;
        private bool m_HideExchangeRate;
        private string m_Konesh_token;
        private string m_Konesh_cuenta;
        private string m_Konesh_usuario;
        private string m_Konesh_password;
        private string _UsuarioPAC;
        private string _PasswordPAC;
        private bool _IsProxy;
        private string _ProxyServer;
        /// <summary>
        /// The port is kept as text, and this class neither parses nor range-checks it.
        /// </summary>
        private string _ProxyPort;
        private string _ProxyUser;
        private string _ProxyPassword;

        private bool _SendToMinetra;

        public bool SellarComprobante
        {
            set { m_SellarComprobante = value; }
            get { return m_SellarComprobante; }
        }
        public short CantidadDecimalesEnCFD
        {
            set { m_CantidadDecimalesEnCFD = value; }
            get { return m_CantidadDecimalesEnCFD; }
        }
        /// <summary>
        /// This default comes from the property initializer rather than the constructor. The
        /// initializer runs before the constructor body, so the value is 2 even though the
        /// constructor never sets it.
        /// </summary>
        public short CantidadDecimalesPorMoneda { get; set; } = 2;

        public string IdIntegrator
        {
            set { m_IdIntegrator = value; }
            get { return m_IdIntegrator; }
        }

        public bool HideExchangeRate
        {
            set { m_HideExchangeRate = value; }
            get { return m_HideExchangeRate; }
        }

        public string Konesh_token
        {
            set { m_Konesh_token = value; }
            get { return m_Konesh_token; }
        }

        public string Konesh_cuenta
        {
            set { m_Konesh_cuenta = value; }
            get { return m_Konesh_cuenta; }
        }

        public string Konesh_usuario
        {
            set { m_Konesh_usuario = value; }
            get { return m_Konesh_usuario; }
        }

        public string Konesh_password
        {
            set { m_Konesh_password = value; }
            get { return m_Konesh_password; }
        }

        public string UsuarioPAC
        {
            get { return _UsuarioPAC; }
            set { _UsuarioPAC = value; }
        }

        public string PasswordPAC
        {
            get { return _PasswordPAC; }
            set { _PasswordPAC = value; }
        }

        public bool IsProxy
        {
            get { return _IsProxy; }
            set { _IsProxy = value; }
        }

        public string ProxyServer
        {
            get { return _ProxyServer; }
            set { _ProxyServer = value; }
        }

        public string ProxyPort
        {
            get { return _ProxyPort; }
            set { _ProxyPort = value; }
        }

        public string ProxyUser
        {
            get { return _ProxyUser; }
            set { _ProxyUser = value; }
        }

        public string ProxyPassword
        {
            get { return _ProxyPassword; }
            set { _ProxyPassword = value; }
        }

        /// <summary>
        /// Propiedad que expone si se va enviar a minetra el comprobante generado 
        /// </summary>
        public bool SendToMinetra
        {
            get { return _SendToMinetra; }
            set { _SendToMinetra = value; }
        }

        public ConfiguracionEntity()
        {
            // Sealing is on by default, so a caller must set SellarComprobante to false to skip
            // it.
            m_SellarComprobante = true;
            m_CantidadDecimalesEnCFD = 2;
            m_IdIntegrator = string.Empty;
            m_Konesh_token = string.Empty;
            m_Konesh_cuenta = string.Empty;
            m_Konesh_usuario = string.Empty;
            m_Konesh_password = string.Empty;
            m_HideExchangeRate = false;
            _UsuarioPAC = string.Empty;
            _PasswordPAC = string.Empty;
            _IsProxy = false;
            _ProxyServer = string.Empty;
            _ProxyPort = string.Empty;
            _ProxyUser = string.Empty;
            _ProxyPassword = string.Empty;
            // Sending also defaults to true, so callers opt out rather than in.
            _SendToMinetra = true;
        }
    }
}
