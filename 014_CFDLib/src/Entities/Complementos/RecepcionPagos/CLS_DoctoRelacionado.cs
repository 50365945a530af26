/*
 * Describes one document that a received payment settles, held as an entry in CLS_Pago.Documentos.
 * Apart from the two integer keys, every value is a string, so currencies, exchange rates,
 * instalment numbers and amounts stay in whatever text form the caller supplies, and nothing here
 * parses or checks them.
 */
namespace CFDLib.Entities.Complementos.RecepcionPagos
{
    public class CLS_DoctoRelacionado
    {
        /// <summary>
        /// Being an int, it reads 0 until assigned; the same holds for OperacionId.
        /// </summary>
        private int _Id;
        public int Id { get => _Id; set => _Id = value; }

        private string _IdDocumento; //IdDocumento
        public string IdDocumento { get => _IdDocumento; set => _IdDocumento = value; }

        private string _Serie; //Serie
        public string Serie { get => _Serie; set => _Serie = value; }

        private string _Folio; //Folio
        public string Folio { get => _Folio; set => _Folio = value; }

        private string _MonedaDR; //MonedaDR
        public string MonedaDR { get => _MonedaDR; set => _MonedaDR = value; }

        private string _TipoCambioDR;//TipoCambioDR
        public string TipoCambioDR { get => _TipoCambioDR; set => _TipoCambioDR = value; }

        private string _MetodoDePagoDR;//MetodoDePagoDR
        public string MetodoDePagoDR { get => _MetodoDePagoDR; set => _MetodoDePagoDR = value; }

        private string _NumParcialidad; //NumParcialidad
        public string NumParcialidad { get => _NumParcialidad; set => _NumParcialidad = value; }

        /// <summary>
        /// The class keeps no link between the previous balance, the amount paid and the remaining
        /// balance; for example, 1000.00, 400.00 and 600.00 are just three separate strings here.
        /// </summary>
        private string _ImpSaldoAnt;//ImpSaldoAnt
        public string ImpSaldoAnt { get => _ImpSaldoAnt; set => _ImpSaldoAnt = value; }

        private string _ImpPagado;//ImpPagado
        public string ImpPagado { get => _ImpPagado; set => _ImpPagado = value; }

        private string _ImpSaldoInsoluto;//ImpSaldoInsoluto
        public string ImpSaldoInsoluto { get => _ImpSaldoInsoluto; set => _ImpSaldoInsoluto = value; }

        private int _OperacionId;
        public int OperacionId { get => _OperacionId; set => _OperacionId = value; }
    }
}
