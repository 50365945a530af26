/*
 * Minimal customer record with a project, an RFC and a name, but no stored key.
 */
using System;

namespace SATProcessCore.EntityObjects.Customers
{
    public class CustomerInfo : ICustomer
    {
        public Int32 ProjectId { get; set; }
        public String Rfc { get; set; }
        public String Nombre { get; set; }
    }
}
