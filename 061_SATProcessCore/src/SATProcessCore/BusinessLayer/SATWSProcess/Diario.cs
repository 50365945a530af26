/*
 * Holds one day's emitted and received counts for an RFC pair, as reported by SAT and as stored in
 * the database.
 */
using System;

namespace SATProcessCore.BusinessLayer.SATWSProcess
{
    public class Diario
    {
        public Diario(DateTime Fecha)
        {
            this.Fecha = Fecha;
            CantidadEmitidosSAT = 0;
            CantidadRecibidoSAT = 0;
            CantidadEmitidosBD = 0;
            CantidadRecibidosBD = 0;
            RfcReceptor = "";
            RfcEmisor = "";
        }

        public DateTime Fecha { get; set; }
        public int CantidadEmitidosSAT { get; set; }
        public int CantidadRecibidoSAT { get; set; }
        public int CantidadEmitidosBD { get; set; }
        public int CantidadRecibidosBD { get; set; }
        /// <summary>
        /// The constructor does not set Diferencia, so it starts at 0.
        /// </summary>
        public int Diferencia { get; set; }
        public string RfcReceptor { get; set; }
        public string RfcEmisor { get; set; }

        /// <summary>
        /// Selects emitted, received, both or neither.
        /// </summary>
        public enum TiposComprobante
        {
            Ninguno = 0,
            Emitidos = 1,
            Recibidos = 2,
            Ambos = 3
        }
    }
}
