using System;
using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global.Authorization;
using LORVAVEX.EVRERA.BusinessLayer;
using SATProcessCore.ProductsService;

namespace SATProcessCore.BusinessLayer.Service
{
    public class CLS_ProductsProcessService
    {
        public class ClientCredentials
        {
            public string Username { get; set; }
            public string Password { get; set; }

            public ClientCredentials() { }
        }

        public ClientCredentials Credentials { get; set; } = new ClientCredentials();

        public CLS_ProductsProcessService(string username, string password)
        {
            this.Credentials.Username = username;
            this.Credentials.Password = password;
        }

        public CLS_ProductsProcessService() { }

        /// <summary>
        /// Obtiene un listado con todos los productos
        /// </summary>
        /// <param name="license"></param>
        /// <param name="projectId"></param>
        /// <returns></returns>
        public CLS_ProductoInfo[] GetProductos(string license, int projectId)
        {
            try
            {
                // The SOAP header uses the Credentials property when a user name was given to the
                // constructor; otherwise it falls back to the values from ProductsServiceCredential.
                var _Credential = new ProductsServiceCredential();

                using (var _Service = new ProductsService.Service())
                {
                    // The user name and password are encrypted with CLS_Encryption before they go
                    // into the SOAP header.
                    _Service.AuthSoapHdValue = new AuthSoapHd
                    {
                        UserName = CLS_Encryption.Encrypt(this.Credentials.Username ?? _Credential.Username),
                        Password = CLS_Encryption.Encrypt(this.Credentials.Username != null ? this.Credentials.Password : _Credential.Password)
                    };

                    return _Service.GetProductos(license, projectId);
                }
            }
            catch (Exception ex)
            {
                // Any failure is rethrown with the method name as a prefix; only the original
                // message is kept.
                throw new Exception($"GetProductos: {ex.Message}");
            }
        }
    }
}
