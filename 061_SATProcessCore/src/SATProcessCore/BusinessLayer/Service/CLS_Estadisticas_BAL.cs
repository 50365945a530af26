using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Newtonsoft.Json;
using static LORVAVEX.EVRERA.GLOBAL;
using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global.Authorization;

namespace SATProcessCore.BusinessLayer.Service
{
    /// <summary>
    /// Usage statistics of the service sent to the statistical web service: one verification a
    /// send, keyed by the satellite's serial key. A verification that could not be sent is kept
    /// in a file (TEMP\SATProcessStatistics.json) and sent again by StatSendErrors, up to
    /// MaxRetries times.
    /// </summary>
    public class CLS_Estadisticas_BAL
    {
        public const int MaxRetries = 10;

        public string PendingFile { get; set; } = Path.Combine(Path.GetTempPath(), "SATProcessStatistics.json");

        private static string ProductName => string.IsNullOrWhiteSpace(SateliteProductName) ? Properties.Resources.ProgramName : SateliteProductName;

        private static CLS_StatisticalService Service()
        {
            var credentials = new StatisticalServiceCredentials();
            return new CLS_StatisticalService(credentials.Username, credentials.Password);
        }

        public DateTime GetLastProductVerification(string serialKey)
        {
            return Service().GetLastProductVerification(ProductName, serialKey);
        }

        public void SendStatistics(DateTime date, string serialKey)
        {
            var check = new CLS_StatisticalService.CLS_ProductCheck_Info
            {
                Hash = serialKey,
                Producto = ProductName,
                LicenciaMinetra = CONFIG?.LicenseSerial,
                LicenciaProducto = serialKey,
                FechaVerificacion = date,
                Referencia = Environment.MachineName,
                isNew = true
            };
            try
            {
                check.Id = Service().SubmitCheck(check);
            }
            catch
            {
                check.Reintentos++;
            }
            if (check.Id <= 0)
                SavePending(LoadPending().Concat(new[] { check }).ToList());
        }

        /// <summary>
        /// Sends again the verifications kept after a failed send; those still failing stay for
        /// the next call until they reach MaxRetries.
        /// </summary>
        public void StatSendErrors()
        {
            List<CLS_StatisticalService.CLS_ProductCheck_Info> pending = LoadPending();
            if (pending.Count == 0)
                return;
            pending = Service().SubmitCheck(pending);
            SavePending(pending.Where(x => x.Id <= 0 && x.Reintentos < MaxRetries).ToList());
        }

        private List<CLS_StatisticalService.CLS_ProductCheck_Info> LoadPending()
        {
            if (!File.Exists(PendingFile))
                return new List<CLS_StatisticalService.CLS_ProductCheck_Info>();
            return JsonConvert.DeserializeObject<List<CLS_StatisticalService.CLS_ProductCheck_Info>>(File.ReadAllText(PendingFile))
                ?? new List<CLS_StatisticalService.CLS_ProductCheck_Info>();
        }

        private void SavePending(List<CLS_StatisticalService.CLS_ProductCheck_Info> pending)
        {
            if (pending.Count == 0)
                File.Delete(PendingFile);
            else
                File.WriteAllText(PendingFile, JsonConvert.SerializeObject(pending));
        }
    }
}
