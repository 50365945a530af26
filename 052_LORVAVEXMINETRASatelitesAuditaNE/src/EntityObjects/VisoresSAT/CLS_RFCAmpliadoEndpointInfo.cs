/*
 * Maps a JSON payload with a receptor's CURP and name and lists of fiscal regimes and roles onto
 * three classes, with JsonProperty attributes binding each camel-case key to its member.
 */
using System;
using System.Collections.Generic;
using Newtonsoft.Json;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.VisoresSAT
{
    public class CLS_RFCAmpliadoEndpointInfo
    {
        [JsonProperty("curpReceptor")]
        public string CURPReceptor { get; set; }
        [JsonProperty("nombreReceptor")]
        public string NombreReceptor { get; set; }
        /// <summary>
        /// Regimenes and Roles are public fields that start as empty lists, so a payload without
        /// the key leaves an empty list rather than null, while an explicit JSON null still sets
        /// null.
        /// </summary>
        [JsonProperty("regimenes")]
        public List<CLS_Regimenes> Regimenes = new List<CLS_Regimenes>();
        [JsonProperty("roles")]
        public List<CLS_Roles> Roles = new List<CLS_Roles>();
    }

    public class CLS_Regimenes
    {
        [JsonProperty("claveRegimen")]
        public string ClaveRegimen { get; set; }
        /// <summary>
        /// The dates are nullable, so a missing or null date stays null instead of
        /// DateTime.MinValue.
        /// </summary>
        [JsonProperty("fechaFinalRegimen")]
        public DateTime? FechaFinalRegimen { get; set; }
        [JsonProperty("fechaInicioRegimen")]
        public DateTime? FechaInicioRegimen { get; set; }
        [JsonProperty("nombreRegimen")]
        public string NombreRegimen { get; set; }
    }

    public class CLS_Roles
    {
        [JsonProperty("claveRol")]
        public string ClaveRol { get; set; }
        [JsonProperty("descripcionRol")]
        public string DescripcionRol { get; set; }
        [JsonProperty("fechaFinalRol")]
        public DateTime? FechaFinalRol { get; set; }
        [JsonProperty("fechaInicioRol")]
        public DateTime? FechaInicioRol { get; set; }
        [JsonProperty("tipoRol")]
        public string TipoRol { get; set; }
    }
}
