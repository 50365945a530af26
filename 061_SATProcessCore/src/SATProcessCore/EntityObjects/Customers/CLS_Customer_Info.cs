/*
 * Customer record with optional issued and received averages; FieldNames gives the stored column
 * name for each property, so mapping code reads and writes the columns through these constants.
 */
using System;

namespace SATProcessCore.EntityObjects.Customers
{
    public class CLS_Customer_Info : ICustomerWithAverage
    {
        public class FieldNames
        {
            /// <summary>
            /// Id is stored under NUM_DOC rather than under its own name, like the ID of the other
            /// records here.
            /// </summary>
            public const string Id = "NUM_DOC";
            public const string ProjectId = "ProjectId";
            public const string Rfc = "Rfc";
            public const string Nombre = "Nombre";
            public const string PromedioConfiguradoEmitido = "PromedioConfiguradoEmitido";
            public const string PromedioConfiguradoRecibido = "PromedioConfiguradoRecibido";
            public const string PromedioCalculadoEmitido = "PromedioCalculadoEmitido";
            public const string PromedioCalculadoRecibido = "PromedioCalculadoRecibido";
            public const string TipoPromedio = "TipoPromedio";
        }

        public int Id { get; set; }
        public Int32 ProjectId { get; set; }
        public String Rfc { get; set; }
        public String Nombre { get; set; }
        /// <summary>
        /// The four averages and TipoPromedio are nullable; unlike Average, TipoPromedio has no
        /// default here, so it stays null until set.
        /// </summary>
        public Double? PromedioConfiguradoEmitido { get; set; }
        public Double? PromedioConfiguradoRecibido { get; set; }
        public Double? PromedioCalculadoEmitido { get; set; }
        public Double? PromedioCalculadoRecibido { get; set; }
        public Int32? TipoPromedio { get; set; }
    }
}
