/*
 * Error for database connection failures: its name is "ConnectionError", its code is 100 unless
 * one is given, and a default Spanish message is used when none is passed.
 */
namespace SATProcessCore.Exceptions.Errors
{
    public class ConnectionError : CustomError
    {
        public ConnectionError(string message = null, int code = 100) : base(string.IsNullOrEmpty(message) ? "Existe un problema al intentar conectar con la Base de Datos, intente más tarde" : message, code, "ConnectionError")
        {
        }
    }
}
