using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.IO;
using System.Text.RegularExpressions;

namespace SATDownloaderCore.Classes
{
    /// <summary>
    /// Records the cancellations that a download run found. The run names its metadata file in its
    /// output as "[METAFILE=name]" (relative to the execution path); the file has one invoice a
    /// line: UUID|RFCEmisor|NombreEmisor|RfcReceptor|NombreReceptor|FechaEmision|
    /// FechaCertificacion|Monto|Efecto|Estatus[|FechaCancelacion]. Only lines whose Estatus is
    /// "Cancelado" and whose issuer or receiver is the company count.
    /// </summary>
    public class CancelledVerification
    {
        private readonly SQLFunctions _sqlFunctions;
        private readonly string _companyRfc;
        private readonly string _executionPath;

        public CancelledVerification(Global global, SQLFunctions sqlFunctions, string companyRfc, string executionPath)
        {
            _sqlFunctions = sqlFunctions;
            _companyRfc = companyRfc;
            _executionPath = executionPath;
        }

        /// <summary>
        /// Marks the downloaded CFDIs (gMaestraSAT, by UUIDSAT) as cancelled at the SAT. Returns
        /// the rows changed.
        /// </summary>
        public int VerifyCancelledByUUID(string downloadResult)
        {
            int total = 0;
            foreach (var cancelled in GetCancelled(downloadResult))
            {
                var command = new SqlCommand("UPDATE gMaestraSAT SET CanceladoSAT = 1, FechaCancelacionSAT = @FechaCancelacion, FHA_CAMBIO = GETDATE() WHERE UUIDSAT = @UUID AND NUM_DOC > 0");
                command.Parameters.AddWithValue("@UUID", cancelled.Key);
                command.Parameters.AddWithValue("@FechaCancelacion", (object)cancelled.Value ?? DBNull.Value);
                total += Convert.ToInt32(_sqlFunctions.ExecuteNonQueryOnProject(command));
            }
            return total;
        }

        /// <summary>
        /// Marks the stored metadata (gMetadatosSAT, by UUID) as cancelled: Estatus "0" and the
        /// cancellation date. Returns the rows changed.
        /// </summary>
        public int VerifyCancelledMetadata(string downloadResult)
        {
            int total = 0;
            foreach (var cancelled in GetCancelled(downloadResult))
            {
                var command = new SqlCommand("UPDATE gMetadatosSAT SET Estatus = '0', FechaCancelacion = @FechaCancelacion WHERE UUID = @UUID AND NUM_DOC > 0");
                command.Parameters.AddWithValue("@UUID", cancelled.Key);
                command.Parameters.AddWithValue("@FechaCancelacion", (object)cancelled.Value ?? DBNull.Value);
                total += Convert.ToInt32(_sqlFunctions.ExecuteNonQueryOnProject(command));
            }
            return total;
        }

        /// <summary>
        /// UUID (upper case) and cancellation date of each cancelled invoice of the company. No
        /// marker, or a missing file, gives none.
        /// </summary>
        private Dictionary<string, DateTime?> GetCancelled(string downloadResult)
        {
            var result = new Dictionary<string, DateTime?>(StringComparer.OrdinalIgnoreCase);
            var match = Regex.Match(downloadResult ?? string.Empty, @"\[METAFILE=([^\]]*)");
            if (!match.Success || string.IsNullOrWhiteSpace(match.Groups[1].Value))
                return result;

            string metadataPath = Path.Combine(_executionPath, match.Groups[1].Value);
            if (!File.Exists(metadataPath))
                return result;

            foreach (string line in File.ReadAllLines(metadataPath))
            {
                string[] values = line.Split('|');
                if (values.Length < 10 || !values[9].Trim().Equals("Cancelado", StringComparison.OrdinalIgnoreCase))
                    continue;
                if (!string.IsNullOrWhiteSpace(_companyRfc) &&
                    !values[1].Trim().Equals(_companyRfc.Trim(), StringComparison.OrdinalIgnoreCase) &&
                    !values[3].Trim().Equals(_companyRfc.Trim(), StringComparison.OrdinalIgnoreCase))
                    continue;

                DateTime? cancelDate = null;
                if (values.Length > 10 && DateTime.TryParse(values[10], CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime date))
                    cancelDate = date;
                result[values[0].Trim().ToUpper()] = cancelDate;
            }
            return result;
        }
    }
}
