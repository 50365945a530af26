/*
 * Holds one regime record read from JSON and derives display strings from it. The first character
 * of IngresoEgreso selects the invoice direction and its last character selects the CFDI type. The
 * short and long properties decode those two characters, and the three Quering strings combine
 * them with Ejercicio, Valor, Id and RegimenIDC.
 */
using System.Linq;
using Newtonsoft.Json;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.VisoresSAT
{
    public class CLS_ObtieneRegimenesEndpointInfo
    {
        [JsonProperty("activo")]
        public bool Activo { get; set; }

        [JsonProperty("ejercicio")]
        public int Ejercicio { get; set; }
        [JsonProperty("fasePrecarga")]
        public string FasePrecarga { get; set; }

        [JsonProperty("id")]
        public string Id { get; set; }

        /// <summary>
        /// Factura Direccion + CFDITipo
        /// </summary>
        [JsonProperty("ingresoEgreso")]
        public string IngresoEgreso { get; set; }
        
        [JsonProperty("valor")]
        public string Valor { get; set; }

        /// <summary>
        /// RegimenIDC has no JsonProperty attribute, so Newtonsoft binds it by its property name,
        /// and it stays null when no value is set.
        /// </summary>
        public string RegimenIDC { get; set; }

        /// <summary>
        /// First() throws InvalidOperationException on an empty IngresoEgreso, and ToCharArray
        /// throws NullReferenceException on null; Last() and the long forms below behave the same.
        /// </summary>
        public char FacturaDireccionShort { get => IngresoEgreso.ToCharArray().First(); }

        public char CFDITipoShort { get => IngresoEgreso.ToCharArray().Last(); }

        public string FacturaDireccionLong
        {
            get
            {
                char[] vs = IngresoEgreso.ToCharArray();
                // A one-character code is both ends, so "E" yields Emitidas here and Egreso in
                // CFDITipoLong; any other letter yields null.
                if (vs.First() == 'E')
                {
                    return "Emitidas";
                }
                else if (vs.First() == 'R')
                {
                    return "Recibidas";
                }
                else
                {
                    return null;
                }
            }
        }

        public string CFDITipoLong
        {
            get
            {
                char[] vs = IngresoEgreso.ToCharArray();
                if (vs.Last() == 'I')
                {
                    return "Ingreso";
                }
                else if (vs.Last() == 'E')
                {
                    return "Egreso";
                }
                else if (vs.Last() == 'P')
                {
                    return "Pago";
                }
                else
                {
                    return null;
                }
            }
        }

        /// <summary>
        /// Null long forms print as empty text; for example, Ejercicio 1, IngresoEgreso "RP", Valor
        /// "v", Id "7" and RegimenIDC "r" give "1 | Recibidas | Pago | v (7) | r".
        /// </summary>
        public string QueringDescription => string.Format("{0} | {1} | {2} | {3} ({4}) | {5}", Ejercicio, FacturaDireccionLong, CFDITipoLong, Valor, Id, RegimenIDC);

        public string QueringDescriptionShort => string.Format("{0} | {1} | {2} | {3} | {4}", Ejercicio, FacturaDireccionShort, CFDITipoShort, Id, RegimenIDC);

        /// <summary>
        /// Unlike the other two, this drops Id and the spaces around the separators.
        /// </summary>
        public string QueringDescriptionForVariable => string.Format("{0}|{1}|{2}|{3}|{4}", Ejercicio, FacturaDireccionLong, CFDITipoLong, Valor, RegimenIDC);
    }
}
