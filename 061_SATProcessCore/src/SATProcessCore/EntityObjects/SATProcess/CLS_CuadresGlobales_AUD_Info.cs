/*
 * Holds one global monthly reconciliation for a project. It records the year and month, the
 * percentages, the metadata and CFDI counts and totals, and the cancelled and current counts for
 * each source. Flags show whether the count, total, cancelled and current values match, and
 * whether the month is closed. FieldNames gives the column name for every property, with Id mapped
 * to NUM_DOC.
 */
namespace SATProcessCore.EntityObjects.SATProcess
{
    public class CLS_CuadresGlobales_AUD_Info
    {
        public int Id { get; set; }
        public int ProjectId { get; set; }
        public string Proyecto { get; set; }
        /// <summary>
        /// Anio and NumeroMes are doubles, so callers that need whole numbers must convert them;
        /// for example, 3.0 becomes 3 after a cast to int.
        /// </summary>
        public double Anio { get; set; }
        public double NumeroMes { get; set; }
        public string Mes { get; set; }
        public double Porcentaje { get; set; }
        public bool MetaDatosCompletos { get; set; }
        public double PorcentajeMetadatos { get; set; }
        public int Metadatos { get; set; }
        /// <summary>
        /// Metadatos and CFDI are integer counts, while TotalMetadatos and TotalCFDI are doubles,
        /// so only the Total fields can hold fractional amounts.
        /// </summary>
        public double TotalMetadatos { get; set; }
        public int CFDI { get; set; }
        public double TotalCFDI { get; set; }
        public int MetadatosCancelados { get; set; }
        public int CFDICancelados { get; set; }
        public int MetadatosVigentes { get; set; }
        public int CFDIVigentes { get; set; }
        /// <summary>
        /// The four Cuadra flags are stored separately, and nothing here derives them from the
        /// counts and totals above.
        /// </summary>
        public bool CuadraCantidad { get; set; }
        public bool CuadraTotal { get; set; }
        public bool CuadraCancelados { get; set; }
        public bool CuadraVigentes { get; set; }
        public bool Cerrado { get; set; }

        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string ProjectId = "ProjectId";
            public const string Proyecto = "Proyecto";
            public const string Anio = "Anio";
            public const string NumeroMes = "NumeroMes";
            public const string Mes = "Mes";
            public const string Porcentaje = "Porcentaje";
            public const string MetaDatosCompletos = "MetaDatosCompletos";
            public const string PorcentajeMetadatos = "PorcentajeMetadatos";
            public const string Metadatos = "Metadatos";
            public const string TotalMetadatos = "TotalMetadatos";
            public const string CFDI = "CFDI";
            public const string TotalCFDI = "TotalCFDI";
            public const string MetadatosCancelados = "MetadatosCancelados";
            public const string CFDICancelados = "CFDICancelados";
            public const string MetadatosVigentes = "MetadatosVigentes";
            public const string CFDIVigentes = "CFDIVigentes";
            public const string CuadraCantidad = "CuadraCantidad";
            public const string CuadraTotal = "CuadraTotal";
            public const string CuadraCancelados = "CuadraCancelados";
            public const string CuadraVigentes = "CuadraVigentes";
            public const string Cerrado = "Cerrado";
        }
    }
}
