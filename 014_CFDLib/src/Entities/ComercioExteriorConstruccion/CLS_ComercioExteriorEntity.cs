/*
 * CLS_ComercioExteriorEntity gathers a foreign-trade complement's header values, its four parties
 * (Emisor, Propietario, Receptor, Destinatario) and the Mercancias list into one object graph. All
 * members are plain pass-through properties with no constructor, so nested objects and the list
 * are null and the two decimals are zero until assigned.
 */
using System.Collections.Generic;

namespace CFDLib.Entities.ComercioExteriorConstruccion
{
    public class CLS_ComercioExteriorEntity
    {
        private string strVersion;
        private string strMotivoTraslado;
        private string strTipoOperacion;
        private string strClaveDePedimento;
        /// <summary>
        /// CertificadoOrigen and Subdivision are nullable ints, so an unset value (null) stays
        /// distinct from an explicit 0, which a plain int would hide.
        /// </summary>
        private int? intCertificadoOrigen;
        private string strNumCertificadoOrigen;
        private string strNumeroExportadorConfiable;
        private string strIncoterm;
        private int? intSubdivision;
        private string strObservaciones;
        private decimal decTipoCambioUSD;
        /// <summary>
        /// TotalUSD is stored as given; it is not summed from Mercancias or converted with
        /// TipoCambioUSD here, so callers must keep these values consistent.
        /// </summary>
        private decimal decTotalUSD;
        private CLS_Emisor clsEmisor;
        private CLS_Propietario clsPropietario;
        private CLS_Receptor clsReceptor;
        private CLS_Destinatario clsDestinatario;
        /// <summary>
        /// Null until assigned; callers must create the list before adding CLS_Mercancia items.
        /// </summary>
        private List<CLS_Mercancia> lstMercancias;
        public string Version { get => strVersion; set => strVersion = value; }
        public string MotivoTraslado { get => strMotivoTraslado; set => strMotivoTraslado = value; }
        public string TipoOperacion { get => strTipoOperacion; set => strTipoOperacion = value; }
        public string ClaveDePedimento { get => strClaveDePedimento; set => strClaveDePedimento = value; }
        public int? CertificadoOrigen { get => intCertificadoOrigen; set => intCertificadoOrigen = value; }
        public string NumCertificadoOrigen { get => strNumCertificadoOrigen; set => strNumCertificadoOrigen = value; }
        public string NumeroExportadorConfiable { get => strNumeroExportadorConfiable; set => strNumeroExportadorConfiable = value; }
        public string Incoterm { get => strIncoterm; set => strIncoterm = value; }
        public int? Subdivision { get => intSubdivision; set => intSubdivision = value; }
        public string Observaciones { get => strObservaciones; set => strObservaciones = value; }
        public decimal TipoCambioUSD { get => decTipoCambioUSD; set => decTipoCambioUSD = value; }
        public decimal TotalUSD { get => decTotalUSD; set => decTotalUSD = value; }
        public CLS_Emisor Emisor { get => clsEmisor; set => clsEmisor = value; }
        public CLS_Propietario Propietario { get => clsPropietario; set => clsPropietario = value; }
        public CLS_Receptor Receptor { get => clsReceptor; set => clsReceptor = value; }
        public CLS_Destinatario Destinatario { get => clsDestinatario; set => clsDestinatario = value; }
        public List<CLS_Mercancia> Mercancias { get => lstMercancias; set => lstMercancias = value; }
    }
}
