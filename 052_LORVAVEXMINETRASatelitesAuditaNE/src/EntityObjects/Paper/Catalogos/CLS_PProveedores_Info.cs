using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos
{
    /// <summary>
    /// A row of the Paper suppliers catalogue (CLS_PProveedores_DAL); Id is its NUM_DOC.
    /// </summary>
    public class CLS_PProveedores_Info
    {
        /// <summary>The kind of a supplier's RFC (its TipoRFC), as the catalogues' import window xANP100018 classifies it.</summary>
        public enum TiposRFCP
        {
            TresCaracteres,
            CuatroCaracteres
        }

        public int Id { get; set; }
        public string Vendor { get; set; }
        public string Country { get; set; }
        public string Name { get; set; }
        public string Name2 { get; set; }
        public string City { get; set; }
        public string PostalCode { get; set; }
        public string Street { get; set; }
        public string TaxNumber1 { get; set; }
        public string TaxNumber2 { get; set; }
        public string Telephone1 { get; set; }
        public string VATRegNo { get; set; }
        public string Email { get; set; }
        public string TipoRFC { get; set; }
    }
}
