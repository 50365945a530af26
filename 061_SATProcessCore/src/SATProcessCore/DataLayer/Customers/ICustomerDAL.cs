/*
 * Customer data-access contract: create, several finders, count, existence check by RFC, update
 * and delete.
 */
using SATProcessCore.EntityObjects.Customers;
using System.Collections.Generic;

namespace SATProcessCore.DataLayer.Customers
{
    public interface ICustomerDAL
    {
        void create(ICustomer customer);

        List<ICustomerWithAverage> find();

        List<ICustomerWithAverage> findAll();

        ICustomerWithAverage findByRfc(string rfc);

        ICustomerWithAverage findByProject(int projectId);

        int total();

        ICustomerWithAverage findById(int id);

        bool customerExists(string rfc);

        /// <summary>
        /// Takes only IAverage, so this update changes the average values and not ProjectId, Rfc or
        /// Nombre.
        /// </summary>
        void update(int id, IAverage data);

        void delete(int id);

    }
}
