using SATProcessCore.EntityObjects.Enums;

namespace SATProcessCore.EntityObjects
{
    /// <summary>
    /// Info object for table: Codigo_de_Errores 
    /// </summary>
    public class CLS_Codigo_De_ErroresInfo
    {
        /// <summary>
        /// Gets or sets column value Id found in table Codigo_de_Errores
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// Gets or sets column value Codigo found in table Codigo_de_Errores
        /// </summary>
        public double Codigo { get; set; }

        /// <summary>
        /// Gets or sets column value Mensaje found in table Codigo_de_Errores
        /// </summary>
        public string Mensaje { get; set; }

        /// <summary>
        /// Gets or sets column value Recomendacion found in table Codigo_de_Errores
        /// </summary>
        public string Recomendacion { get; set; }

        /// <summary>
        /// Gets or sets column value Tipo found in table Codigo_de_Errores
        /// </summary>
        public string Tipo { get; set; }

        /// <summary>
        /// Column names found in table Codigo_de_Errores
        /// </summary>
        public class FieldNames
        {
            /// <summary>
            /// Gets the name of the column Id found in table Codigo_de_Errores
            /// </summary>
            public const string Id = "NUM_DOC";
            /// <summary>
            /// Gets the name of the column Codigo found in table Codigo_de_Errores
            /// </summary>
            public const string Codigo = "Codigo";
            /// <summary>
            /// Gets the name of the column Mensaje found in table Codigo_de_Errores
            /// </summary>
            public const string Mensaje = "Mensaje";
            /// <summary>
            /// Gets the name of the column Recomendacion found in table Codigo_de_Errores
            /// </summary>
            public const string Recomendacion = "Recomendacion";
            /// <summary>
            /// Gets the name of the column Tipo found in table Codigo_de_Errores
            /// </summary>
            public const string Tipo = "Tipo";
        }
    }

}
