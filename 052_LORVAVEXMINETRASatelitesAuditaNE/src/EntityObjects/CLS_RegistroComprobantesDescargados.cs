/*
 * Records the download state of vouchers for one calendar day (year, month, day and type): whether
 * it was downloaded, how many there were, and the date and series-folio of the last one. FielNames
 * maps the stored properties to column names.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_RegistroComprobantesDescargados
    {
        public int Id { get; set; }
        public int Año { get; set; } 
        public int Mes { get; set; } 
        public int Dia { get; set; } 
        public bool Descargado { get; set; }
        public int TotalComprobantes { get; set; }
        public DateTime FechaUltimoComprobante { get; set; }
        public string SerieFolio { get; set; }
        /// <summary>
        /// Returns an empty string when FechaUltimoComprobante still holds DateTime.MinValue, the
        /// default for an unset DateTime. Otherwise it returns ToString(), whose format follows the
        /// current culture.
        /// </summary>
        public string LastComprobante {
            get { return ((FechaUltimoComprobante != DateTime.MinValue)
                            ? FechaUltimoComprobante.ToString()
                            : ""); }
        }
        public string TipoComprobante { get; set; }

        /// <summary>
        /// LastComprobante has no column constant because it is computed from
        /// FechaUltimoComprobante (LASTDATE) rather than stored.
        /// </summary>
        public class FielNames
        {
            public const string Id = "NUM_DOC";
            public const string Año = "ANIO";
            public const string Mes = "MES";
            public const string Dia = "DIA";
            public const string Descargado = "DOWNLOADED";
            public const string TotalComprobantes = "TOTAL";
            public const string FechaUltimoComprobante = "LASTDATE";
            public const string SerieFolio = "SERIEFOLIO";
            public const string TipoComprobante = "TipoComprobante";
        }
    }
}
