/*
 * Core customer identity: owning project, RFC and name.
 */
namespace SATProcessCore.EntityObjects.Customers
{
    public interface ICustomer
    {
        int ProjectId { get; set; }
        string Rfc { get; set; }
        string Nombre { get; set; }
    }
}
