/*
 * Declares a username and password pair as plain settable strings.
 */
namespace SATProcessCore.Infraestructure.WebServices.Consumer
{
    public interface ICredentialWS
    {
        string Username { get; set; }
        string Password { get; set; }
    }
}
