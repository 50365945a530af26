/*
 * Produces the web service credentials by copying Username and Password from a
 * SATProcessWSCredentials instance into a CredentialWS. Any failure while reading them is logged
 * and replaced by AuthWSError, so callers see one error type for credential problems.
 */
namespace SATProcessCore.Infraestructure.WebServices.Consumer
{
    using global::SATProcessCore.Exceptions.Errors;
    using global::SATProcessCore.Shared.Errors;
    using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global.Authorization;
    using System;

    public class AuthWS : IAuthWS
    {
        public ICredentialWS login()
        {
            try
            {
                SATProcessWSCredentials credentials = new SATProcessWSCredentials();

                return new CredentialWS { Username = credentials.Username, Password = credentials.Password };
            }
            catch (Exception exception)
            {
                HandlerError.Message(exception, "Ocurrió un error con las credenciales de autenticacion en WS");
                throw new AuthWSError();
            }
          
        }
    }
}
