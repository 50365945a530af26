/*
 * Holds one received payment: its date, form, currency, amount and bank details as text, plus the
 * documents it settles and its tax groups. CLS_DoctoRelacionado and CLS_Impuestos fill the two
 * lists, and all three classes carry an OperacionId integer. Nothing is computed or validated;
 * each value is stored as set.
 */
using System.Collections.Generic;

namespace CFDLib.Entities.Complementos.RecepcionPagos
{
    public class CLS_Pago
    {
        private int _Id;
        public int Id { get => _Id; set => _Id = value; }

        /// <summary>
        /// Kept as a string, unlike the DateTime in CLS_InformacionAduanera, so the date text is
        /// not parsed or normalized here.
        /// </summary>
        private string _FechaPago; //FechaPago Obligatorio
        public string FechaPago { get => _FechaPago; set => _FechaPago = value; }

        private string _FormaDePagoP; //FormaDePagoP Obligatorio
        public string FormaDePagoP { get => _FormaDePagoP; set => _FormaDePagoP = value; }

        private string _MonedaP; //MonedaP //Obligatorio
        public string MonedaP { get => _MonedaP; set => _MonedaP = value; }

        private string _TipoCambioP; //TipoCambioP
        public string TipoCambioP { get => _TipoCambioP; set => _TipoCambioP = value; }

        /// <summary>
        /// This is text, not a decimal, and the class does not tie it to the ImpPagado values of
        /// the related documents.
        /// </summary>
        private string _Monto; //Monto //Obligatorio
        public string Monto { get => _Monto; set => _Monto = value; }

        private string _NumOperacion; //NumOperacion
        public string NumOperacion { get => _NumOperacion; set => _NumOperacion = value; }

        private string _RfcEmisorCtaOrd; //RfcEmisorCtaOrd
        public string RfcEmisorCtaOrd { get => _RfcEmisorCtaOrd; set => _RfcEmisorCtaOrd = value; }


        private string _NomBancoOrdExt; //NomBancoOrdExt
        public string NomBancoOrdExt { get => _NomBancoOrdExt; set => _NomBancoOrdExt = value; }

        private string _CtaOrdenante; //CtaOrdenante
        public string CtaOrdenante { get => _CtaOrdenante; set => _CtaOrdenante = value; }

        private string _RfcEmisorCtaBen; //RfcEmisorCtaBen
        public string RfcEmisorCtaBen { get => _RfcEmisorCtaBen; set => _RfcEmisorCtaBen = value; }

        private string _CtaBeneficiario; //CtaBeneficiario
        public string CtaBeneficiario { get => _CtaBeneficiario; set => _CtaBeneficiario = value; }

        /// <summary>
        /// TipoCadPago, CertPago, CadPago and SelloPago are stored as text, with no signing or
        /// encoding done in this class.
        /// </summary>
        private string _TipoCadPago; //TipoCadPago
        public string TipoCadPago { get => _TipoCadPago; set => _TipoCadPago = value; }

        private string _CertPago; //CertPago
        public string CertPago { get => _CertPago; set => _CertPago = value; }

        private string _CadPago; //CadPago
        public string CadPago { get => _CadPago; set => _CadPago = value; }

        private string _SelloPago; //SelloPago
        public string SelloPago { get => _SelloPago; set => _SelloPago = value; }

        /// <summary>
        /// Both lists are null on a new instance, so code that reads Documentos or Impuestos needs
        /// them assigned first.
        /// </summary>
        private List<CLS_DoctoRelacionado> _Documentos;
        public List<CLS_DoctoRelacionado> Documentos { get => _Documentos; set => _Documentos = value; }

        private List<CLS_Impuestos> _Impuestos; //Impuestos
        public List<CLS_Impuestos> Impuestos { get => _Impuestos; set => _Impuestos = value; }

        private int _OperacionId;
        public int OperacionId { get => _OperacionId; set => _OperacionId = value; }
    }
}
