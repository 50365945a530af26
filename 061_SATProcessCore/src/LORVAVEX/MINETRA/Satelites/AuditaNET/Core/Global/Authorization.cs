/*
 * Groups fixed credential pairs for web services as nested classes, each exposing a Password and a
 * Username. EnvioSolicitudWsCredentials has get-only properties, and SATProcessWSCredentials
 * exposes public fields. StatisticalServiceCredentials has private setters, and
 * ProductsServiceCredential decrypts both of its values with CLS_Encryption.AES256_Decrypt
 * whenever an instance is created. The outer class is internal, so the nested classes are
 * reachable only within this assembly.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global
{
    using LORVAVEX.EVRERA.BusinessLayer;
    using static LORVAVEX.EVRERA.GLOBAL;
    using System.Data.SqlClient;

    [System.Reflection.Obfuscation(Feature = "apply to member * when method or constructor: virtualization", Exclude = false)]
    internal class Authorization
    {
        #region - Constructors -

        public Authorization() { }

        #endregion - Constructors -

        #region - Methods -

        #region - Web Service -

        public class EnvioSolicitudWsCredentials
        {
            #region - Constructors -

            public EnvioSolicitudWsCredentials() { }

            #endregion - Constructors -

            #region - Properties -

            public string Password { get; } = "<ENVIO_SOLICITUD_WS_PASSWORD>";
            public string Username { get; } = "<ENVIO_SOLICITUD_WS_USERNAME>";

            #endregion - Properties -
        }

        public class SATProcessWSCredentials
        {
            #region - Constructors -

            public SATProcessWSCredentials() { }

            #endregion - Constructors -

            #region - Attributes -

            /// <summary>
            /// Plain public fields, so any holder of an instance can overwrite them.
            /// </summary>
            public string Password = "<SATPROCESS_WS_PASSWORD>";
            public string Username = "SATProcessService@mail.example";

            #endregion - Attributes -
        }

        public class StatisticalServiceCredentials
        {
            #region - Properties -

            public string Password { get; private set; } = "<STATISTICAL_SERVICE_PASSWORD>";
            public string Username { get; private set; } = "StatisticalService@mail.example";

            #endregion - Properties -
        }

        public class ProductsServiceCredential
        {
            #region - Properties -

            /// <summary>
            /// Property initializers run in the constructor, so decryption happens for every new
            /// instance, and any exception AES256_Decrypt throws propagates out of the constructor.
            /// </summary>
            public string Password { get; private set; } = CLS_Encryption.AES256_Decrypt("<ENCRYPTED_PRODUCTS_SERVICE_PASSWORD>");
            public string Username { get; private set; } = CLS_Encryption.AES256_Decrypt("<ENCRYPTED_PRODUCTS_SERVICE_USERNAME>");

            #endregion - Properties -
        }

        #endregion - Web Service -

        #endregion - Methods -
    }
}
