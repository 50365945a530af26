/*
 * Combines customer identity and averages with a record Id.
 */
namespace SATProcessCore.EntityObjects.Customers
{
    public interface ICustomerWithAverage : ICustomer, IAverage
    {
        int Id { get; set; }
    }
}
