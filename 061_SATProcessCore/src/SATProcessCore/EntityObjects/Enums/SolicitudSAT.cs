/*
 * Groups the enums for SAT requests: the invoice direction and the request status. Status values
 * are explicit integers, so a stored or transmitted number stays tied to the same member even if
 * the members are reordered.
 */
namespace SATProcessCore.EntityObjects.Enums
{
    public class SolicitudSAT
    {
        /// <summary>
        /// Uses the same 0 and 1 numbering as Emited and Received in the search enum.
        /// </summary>
        public enum InvoiceType
        {
            Emited = 0,
            Received = 1
        }

        public enum Status
        {
            Nueva = 0,
            Aceptada = 1,
            EnProceso = 2,
            Terminada = 3,
            Error = 4,
            Rechazada = 5,
            Vencida = 6,
            Descargando = 7,
            Extrayendo = 8,
            Importando = 9,
            EsperaDescarga = 10,
            Importada = 11,
            DescargaFallida = 12,
            ExtraccionFallida = 13,
            ImportacionFallida = 14,
            Recuperacion = 15,
            Recuperando = 16,
            EsperaRecuperacion = 17,
            RecuperacionFallida = 18,
            Recuperada = 19,
            Descargada = 20,
            NoRespondida = 21,
            Detenido = 22,
            NoLogrado = 23,
            PorDividir = 24,
            Desconocido = 25,
            EnColaDescarga = 26,
            PorDescargar = 27,
            Extraido = 28,
            Finalizado = 29,
            PorExtraer = 30,
            PorImportar = 31,
            DetenidoPorEntorno = 32,
            DetenidoPorSAT = 33,
            ExtraccionDetenidaPorEntorno = 34,
            /// <summary>
            /// The numbering skips 35, so casting 35 to Status gives a value with no named member.
            /// </summary>
            PaqueteIcompleto = 36,
            ImportacionDetenidaPorEntorno = 37,
            aFinalizar = 38,
            Reintento = 39,
            NoEncontrada = 40,
            ErrorInterno = 41,
            Dividida = 42,
            Expirada = 43,
            DivisionMaximaAlcanzada = 44,
            Descartada = 45
        }

    }
}
