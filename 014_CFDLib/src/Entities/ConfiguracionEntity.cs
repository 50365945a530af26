/*
 * Holds program-wide settings as a plain mutable object. It covers the SellarComprobante flag, the
 * decimal count for CFD amounts, an integrator id, Konesh and PAC credentials, proxy settings,
 * HideExchangeRate and SendToMinetra. Each property reads and writes its backing field directly,
 * with no validation or side effects. The constructor gives every string setting a value and fixes
 * every flag and the decimal count, so a new instance has no null members until a setter assigns
 * null.
 */
namespace CFDLib.Entities
{
    public class ConfiguracionEntity
    {
        public ConfiguracionEntity()
        { 
            // The field declarations also give this flag, the decimal count and sendToMinetra
            // these same values. The constructor body runs after the field initializers, so if the
            // two ever differ, the values assigned here are the ones that take effect.
            this.sellarComprobante = true;
            // Two decimals by default. The setter accepts any short, including zero or a negative
            // number, because nothing here checks the range.
            this.cantidadDecimalesEnCFD = 2;
            // Every string setting starts as string.Empty rather than null, so callers can test
            // its length without a null check.
            this.idIntegrator = string.Empty;
            this.konesh_token = string.Empty;
            this.konesh_cuenta = string.Empty;
            this.konesh_usuario = string.Empty;
            this.konesh_password = string.Empty;
            this.hideExchangeRate = false;
            this.usuarioPAC = string.Empty;
            this.passwordPAC = string.Empty;
            // Proxy use is off by default. The server, port, user and password are independent
            // fields, and nothing in this class requires them to be filled when IsProxy is true.
            this.IsProxy = false;
            this.ProxyServer = string.Empty;
            // The port is kept as text; this class never parses it into a number.
            this.ProxyPort = string.Empty;
            this.ProxyUser = string.Empty;
            this.ProxyPassword = string.Empty;
            this.sendToMinetra = true;

        }

        #region Propiedades
        public bool SellarComprobante
        {
            get { return this.sellarComprobante; }
            set { this.sellarComprobante = value; }
        }

        public short CantidadDecimalesEnCFD
        {
            get { return this.cantidadDecimalesEnCFD; }
            set { this.cantidadDecimalesEnCFD = value; }
        }

        public string IdIntegrator
        {
            get { return this.idIntegrator; }
            set { this.idIntegrator = value; }
        }

        public bool HideExchangeRate
        {
            get { return this.hideExchangeRate; }
            set { this.hideExchangeRate = value; }
        }

        public string Konesh_token
        {
            get { return this.konesh_token; }
            set { this.konesh_token = value; }
        }

        public string Konesh_cuenta
        {
            get { return this.konesh_cuenta; }
            set { this.konesh_cuenta = value; }
        }

        public string Konesh_usuario
        {
            get { return this.konesh_usuario; }
            set { this.konesh_usuario = value; }
        }

        public string Konesh_password
        {
            get { return this.konesh_password; }
            set { this.konesh_password = value; }
        }

        public string UsuarioPAC
        {
            get { return this.usuarioPAC; }
            set { this.usuarioPAC = value; }
        }

        public string PasswordPAC
        {
            get { return this.passwordPAC; }
            set { this.passwordPAC = value; }
        }

        public bool IsProxy
        {
            get
            {
                return this.isProxy;
            }
            set
            {
                this.isProxy=value;
            }
        }

        public string ProxyServer
        {
            get
            {
                return this.proxyServer;
            }
            set
            {
                this.proxyServer=value;
            }
        }

        public string ProxyPort
        {
            get
            {
                return this.proxyPort;
            }
            set
            {
                this.proxyPort=value;
            }
        }

        public string ProxyUser
        {
            get
            {
                return this.proxyUser;
            }
            set
            {
                this.proxyUser=value;
            }
        }

        public string ProxyPassword
        {
            get
            {
                return this.proxyPassword;
            }
            set
            {
                this.proxyPassword=value;
            }
        }

        /// <summary>
        /// Defaults to true. SellarComprobante is the only other flag here that starts true;
        /// HideExchangeRate and IsProxy start false.
        /// </summary>
        public bool SendToMinetra
        {
            get
            {
                return this.sendToMinetra;
            }
            set
            {
                this.sendToMinetra = value;
            }
        }
        #endregion

        #region Campos privados
        private bool sellarComprobante = true;
        private short cantidadDecimalesEnCFD = 2;
        private string idIntegrator;
        private bool hideExchangeRate;
        private string konesh_token;
        private string konesh_cuenta;
        private string konesh_usuario;
        private string konesh_password;
        private string usuarioPAC;
        private string passwordPAC;
        private bool isProxy;
        private string proxyServer;
        private string proxyPort;
        private string proxyUser;
        private string proxyPassword;
        private bool sendToMinetra = true;
        #endregion

    }
}
