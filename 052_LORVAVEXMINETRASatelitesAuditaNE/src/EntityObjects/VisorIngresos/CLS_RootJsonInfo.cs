/*
 * Maps a JSON income report for Newtonsoft.Json. A root message holds a list of issuers; each
 * issuer has a cut-off date and fiscal years; each year holds periods with CFDI counts and summed
 * amounts. Deserialising walks this tree by the JsonProperty key names.
 */
using System;
using System.Collections.Generic;

using Newtonsoft.Json;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.VisorIngresos
{
    public class CLS_RootJsonInfo
    {
        [JsonProperty("Message")]
        public string Message { get; set; }
        [JsonProperty("ingresos")]
        public List<CLS_IngresoInfo> ingresos = new List<CLS_IngresoInfo>();
    }
    public class CLS_IngresoInfo
    {
        [JsonProperty("rfcEmisor")]
        public string rfcEmisor { get; set; }
        /// <summary>
        /// If "fechaCorte" is missing, the value stays DateTime.MinValue.
        /// </summary>
        [JsonProperty("fechaCorte")]
        public DateTime fechaCorte { get; set; }
        [JsonProperty("setEjercicio")]
        public List<CLS_EjercicioEinfo> setEjercicio = new List<CLS_EjercicioEinfo>();
    }
    public class CLS_EjercicioEinfo
    {
        /// <summary>
        /// The year arrives as a string, so numeric comparisons need parsing first.
        /// </summary>
        [JsonProperty("ejercicio")]
        public string ejercicio { get; set; }
        [JsonProperty("setPeriodo")]
        public List<CLS_PeriodoEInfo> setPeriodo = new List<CLS_PeriodoEInfo>();
    }
    /// <summary>
    /// The counts are int and the sums are double, taken as sent. Nothing in these classes checks
    /// that cfdiTotal equals cfdiVigentes plus cfdiCancelados, or that sumRetTotal equals the three
    /// retention sums.
    /// </summary>
    public class CLS_PeriodoEInfo
    {
        [JsonProperty("numPeriodo")]
        public int numPeriodo { get; set; }
        [JsonProperty("namePeriodo")]
        public string namePeriodo { get; set; }
        [JsonProperty("periodo")]
        public string periodo { get; set; }
        [JsonProperty("cfdiVigentes")]
        public int cfdiVigentes { get; set; }
        [JsonProperty("cfdiCancelados")]
        public int cfdiCancelados { get; set; }
        [JsonProperty("cfdiTotal")]
        public int cfdiTotal { get; set; }
        [JsonProperty("sumSubTotal")]
        public double sumSubTotal { get; set; }
        [JsonProperty("sumDescuento")]
        public double sumDescuento { get; set; }
        [JsonProperty("sumTotal")]
        public double sumTotal { get; set; }
        [JsonProperty("sumRetISR")]
        public double sumRetISR { get; set; }
        [JsonProperty("sumRetIVA")]
        public double sumRetIVA { get; set; }
        [JsonProperty("sumRetIEPS")]
        public double sumRetIEPS { get; set; }
        [JsonProperty("sumTrasIVA")]
        public double sumTrasIVA { get; set; }
        [JsonProperty("sumTrasIEPS")]
        public double sumTrasIEPS { get; set; }
        [JsonProperty("sumRetTotal")]
        public double sumRetTotal { get; set; }
        [JsonProperty("sumTrasTotal")]
        public double sumTrasTotal { get; set; }
    }
}
