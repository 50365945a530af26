using System.Collections.Generic;
using System.Data;
using System.Linq;
using SATProcessCore.BusinessLayer.Books;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects.Customers;
using SATProcessCore.Infraestructure.Repositories;

namespace SATProcessCore.DataLayer.Customers
{
    /// <summary>
    /// Customers (one per project) and their invoice volume averages, in the
    /// customersInvoicesVolumen book of the central database.
    /// </summary>
    public class CLS_Customer_DAL : ICustomerDAL
    {
        private readonly CustomerRepository repository;

        public CLS_Customer_DAL(string connectionString = "")
        {
            repository = new CustomerRepository(CLS_BookStructure_Customer.BookName, connectionString);
        }

        private static ICustomerWithAverage ToCustomer(DataRow row)
        {
            return CLS_BookTable.ToObject<CLS_Customer_Info>(row);
        }

        private static List<ICustomerWithAverage> ToCustomers(DataRowCollection rows)
        {
            return rows == null ? new List<ICustomerWithAverage>() : rows.Cast<DataRow>().Select(ToCustomer).ToList();
        }

        public void create(ICustomer customer)
        {
            repository.create(new CustomerInfo { ProjectId = customer.ProjectId, Rfc = customer.Rfc, Nombre = customer.Nombre });
        }

        public List<ICustomerWithAverage> find()
        {
            return ToCustomers(repository.find());
        }

        public List<ICustomerWithAverage> findAll()
        {
            return ToCustomers(repository.findAll());
        }

        public ICustomerWithAverage findByRfc(string rfc)
        {
            return ToCustomer(repository.findByRfc(rfc));
        }

        public ICustomerWithAverage findByProject(int projectId)
        {
            return ToCustomer(repository.findByProject(projectId));
        }

        public int total()
        {
            return repository.count();
        }

        public ICustomerWithAverage findById(int id)
        {
            return ToCustomer(repository.findById(id));
        }

        public bool customerExists(string rfc)
        {
            return repository.findByRfc(rfc) != null;
        }

        public void update(int id, IAverage data)
        {
            repository.update(id, new Average
            {
                TipoPromedio = data.TipoPromedio,
                PromedioConfiguradoEmitido = data.PromedioConfiguradoEmitido,
                PromedioConfiguradoRecibido = data.PromedioConfiguradoRecibido,
                PromedioCalculadoEmitido = data.PromedioCalculadoEmitido,
                PromedioCalculadoRecibido = data.PromedioCalculadoRecibido
            });
        }

        public void delete(int id)
        {
            repository.delete(id);
        }
    }
}
