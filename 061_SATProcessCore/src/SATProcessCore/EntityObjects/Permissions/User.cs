/*
 * Plain user record holding a name, initials and a password.
 */
namespace SATProcessCore.EntityObjects.Permissions
{
    public class User
    {
        public string Name { get; set; }
        public string Initials { get; set; }
        public string Password { get; set; }
    }
}
