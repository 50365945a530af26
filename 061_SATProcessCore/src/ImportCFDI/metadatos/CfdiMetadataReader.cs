using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;

namespace ImportCFDI
{
    /// <summary>
    /// Readers of the SAT metadata files (callers name them metadatos.CfdiMetadataReader).
    /// </summary>
    public static class metadatos
    {
        /// <summary>
        /// Reads the metadata text files of the SAT mass download: a header line and one invoice a
        /// line, fields separated by '~' (Uuid~RfcEmisor~NombreEmisor~RfcReceptor~NombreReceptor~
        /// RfcPac~FechaEmision~FechaCertificacionSat~Monto~EfectoComprobante~Estatus~FechaCancelacion).
        /// Columns are found by the header's names; a file without a recognised header is read in that
        /// order. Lines with fewer fields than the header are skipped.
        /// </summary>
        public class CfdiMetadataReader
        {
            private static readonly string[] DefaultHeader =
            {
                "Uuid", "RfcEmisor", "NombreEmisor", "RfcReceptor", "NombreReceptor", "RfcPac", "FechaEmision",
                "FechaCertificacionSat", "Monto", "EfectoComprobante", "Estatus", "FechaCancelacion"
            };

            public class MetadataInfo
            {
                public string Uuid { get; set; }
                public string RfcEmisor { get; set; }
                public string NombreEmisor { get; set; }
                public string RfcReceptor { get; set; }
                public string NombreReceptor { get; set; }
                public string RfcPac { get; set; }
                public DateTime FechaEmision { get; set; }
                public DateTime FechaCertificacionSat { get; set; }
                public decimal Monto { get; set; }
                public string EfectoComprobante { get; set; }
                public string Estatus { get; set; }
                public DateTime? FechaCancelacion { get; set; }
            }

            public List<MetadataInfo> ReadMetadata(FileInfo file)
            {
                List<MetadataInfo> result = new List<MetadataInfo>();
                string[] lines = File.ReadAllLines(file.FullName).Where(l => !string.IsNullOrWhiteSpace(l)).ToArray();
                if (lines.Length == 0)
                    return result;

                string[] header = lines[0].Split('~').Select(h => h.Trim()).ToArray();
                bool hasHeader = header.Any(h => h.Equals("Uuid", StringComparison.OrdinalIgnoreCase));
                if (!hasHeader)
                    header = DefaultHeader;
                Dictionary<string, int> index = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);
                for (int i = 0; i < header.Length; i++)
                    index[header[i]] = i;

                foreach (string line in lines.Skip(hasHeader ? 1 : 0))
                {
                    string[] values = line.Split('~');
                    if (values.Length < header.Length - 1)
                        continue;
                    Func<string, string> get = name => index.TryGetValue(name, out int i) && i < values.Length ? values[i].Trim() : string.Empty;
                    result.Add(new MetadataInfo
                    {
                        Uuid = get("Uuid"),
                        RfcEmisor = get("RfcEmisor"),
                        NombreEmisor = get("NombreEmisor"),
                        RfcReceptor = get("RfcReceptor"),
                        NombreReceptor = get("NombreReceptor"),
                        RfcPac = get("RfcPac"),
                        FechaEmision = ToDate(get("FechaEmision")) ?? DateTime.MinValue,
                        FechaCertificacionSat = ToDate(get("FechaCertificacionSat")) ?? DateTime.MinValue,
                        Monto = decimal.TryParse(get("Monto"), NumberStyles.Any, CultureInfo.InvariantCulture, out decimal monto) ? monto : 0m,
                        EfectoComprobante = get("EfectoComprobante"),
                        Estatus = get("Estatus"),
                        FechaCancelacion = ToDate(get("FechaCancelacion"))
                    });
                }
                return result;
            }

            private static DateTime? ToDate(string value)
            {
                if (DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime date))
                    return date;
                return null;
            }
        }
    }
}
