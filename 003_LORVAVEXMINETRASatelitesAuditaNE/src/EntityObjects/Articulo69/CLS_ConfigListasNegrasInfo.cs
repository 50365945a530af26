/*
 * Holds configuration as plain string properties: seventeen named after list kinds, two catalog
 * URLs, three folder paths and one email setting. Unlike the other entities it has no FielNames
 * keys, and every property is null until set.
 */
using LORVAVEX.MINETRA.Satelites.Facturak.Entity;
using LORVAVEX.MINETRA.Tools;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69
{
    public class CLS_ConfigListasNegrasInfo
    {
        public string Listado69 { get; set; }
        public string Listado69B { get; set; }
        public string Cancelados { get; set; }
        public string CondonadosMultas { get; set; }
        public string CondonadosConcursoMercantil { get; set; }
        public string CondonadosRecargos { get; set; }
        public string CondonadosDecreto { get; set; }
        public string RetornoInversiones { get; set; }
        public string Exigibles { get; set; }
        public string Firmes { get; set; }
        public string NoLocalizados { get; set; }
        public string Sentencias { get; set; }
        public string Eliminados { get; set; }
        public string Definitivos { get; set; }
        public string Desvirtuados { get; set; }
        public string Presuntos { get; set; }
        public string SentenciasFavorables { get; set; }
        /// <summary>
        /// The URLs and the paths below are stored as given; this class does no parsing or checking
        /// of them.
        /// </summary>
        public string URLCatalogo69 { get; set; }
        public string URLCatalogo69B { get; set; }

        public string HistorialPath { get; set; }
        public string DescargasPath { get; set; }
        public string TemporalPath { get; set; }

        public string EmailArticulo69 { get; set; }
    }
}
