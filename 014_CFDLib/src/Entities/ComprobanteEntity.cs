/*
 * Gathers the data of one comprobante in a mutable object: references to the Emisor, Receptor,
 * Conceptos list, Impuestos and the two complement objects, plus header values such as Serie,
 * Folio, certificate data, amounts, currency and the original-folio fields. Every property is a
 * plain get/set pair except Fecha, whose setter also rebuilds the read-only FechaFormatted string,
 * so the two stay in step only when the date is written through Fecha. The constructor seeds most
 * strings with the empty string and numbers with zero, but leaves the child objects, the list and
 * several fields at their defaults.
 */
using System;
using System.Collections.Generic;

namespace CFDLib.Entities
{
	public class ComprobanteEntity
	{
		private EmisorEntity m_emirorEntity;
		private ReceptorEntity m_Receptor;
		private List<ConceptoEntity> m_Conceptos;
		private ImpuestosEntity m_Impuestos;
		private ComplementoEntity m_Complemento;
        private ComplementoDetallistaEntity m_ComplementoDetallista;
        private string m_Version;
		private string m_Serie;
		private long m_Folio;
		private DateTime m_Fecha;
		private string m_FechaFormatted;
		private string m_Sello;
		private int m_NoAprobacion;
		private int m_AnoAprobacion;
		private string m_FormaDePago;
		private string m_NoCertificado;
		private string m_Certificado;
		private string m_CondicionesDePago;
		private double m_SubTotal;
		private double m_Descuento;
		private string m_MotivoDescuento; //texto libre
        private double m_TipoCambio;
        private string m_Moneda;
        private double m_Total;
		private string m_MetodoDePago;  //vacio,0001,cheque etc
		private Enumerations.enumTipoDeComprobante m_TipoDeComprobante;
		private string m_CadenaOriginal;
        private string m_NumeroControl;
        private string m_NumCtaPago;
        private string m_FolioFiscalOrig;
        private string m_SerieFolioFiscalOrig;
        private DateTime m_FechaFolioFiscalOrig;
        private double m_MontoFolioFiscalOrig;
        private string m_LugarExpedicion;
        private bool m_isCancelled;

		/// <summary>
		/// Not every field is seeded here: the entity references and Conceptos stay null,
		/// NumeroControl, CadenaOriginal and LugarExpedicion stay null rather than empty, Fecha and
		/// FechaFolioFiscalOrig stay at DateTime.MinValue, and TipoDeComprobante holds the enum's
		/// zero value, so readers must check these before use.
		/// </summary>
		public ComprobanteEntity()
		{
			m_Version = string.Empty;
			m_Serie = string.Empty;
			m_Folio = 0;
			m_FechaFormatted = string.Empty;
			m_Sello = string.Empty;
			m_NoAprobacion = 0;
			m_AnoAprobacion = 0;
			m_FormaDePago = string.Empty;
			m_NoCertificado = string.Empty;
			m_Certificado = string.Empty;
			m_CondicionesDePago = string.Empty;
			m_SubTotal = 0;
			m_Descuento = 0;
            m_MotivoDescuento = string.Empty;
            m_TipoCambio = 0;
            m_Moneda = string.Empty;
			m_Total = 0;
            m_MetodoDePago = string.Empty;
            m_NumCtaPago = string.Empty;
			m_MontoFolioFiscalOrig = 0;
			m_FolioFiscalOrig = string.Empty;
			m_SerieFolioFiscalOrig = string.Empty;
			m_isCancelled = false;
		}

		/// <summary>
		/// Objeto que represena al emisor del CFD
		/// </summary>
        public EmisorEntity Emisor
		{
			get { return m_emirorEntity; }
			set { m_emirorEntity = value; }
		}
		public ReceptorEntity Receptor
		{
			get { return m_Receptor; }
			set { m_Receptor = value; }
		}
		public List<ConceptoEntity> Conceptos
		{
			get { return m_Conceptos; }
			set { m_Conceptos = value; }
		}
		public ImpuestosEntity Impuestos
		{
			get { return m_Impuestos; }
			set { m_Impuestos = value; }
		}
		public ComplementoEntity Complemento
		{
			get { return m_Complemento; }
			set { m_Complemento = value; }
		}
        public ComplementoDetallistaEntity ComplementoDetallista
        {
            get { return m_ComplementoDetallista; }
            set { m_ComplementoDetallista = value; }
        }
        public string Version
		{
			get { return m_Version; }
			set { m_Version = value; }
		}
		public string Serie
		{
			get { return m_Serie; }
			set { m_Serie = value; }
		}
		public long Folio
		{
			get { return m_Folio; }
			set { m_Folio = value; }
		}
        public DateTime Fecha
		{
			get { return m_Fecha; }
			// Writing the date also writes FechaFormatted, which has no setter of its own; this is
			// the only place it changes after construction.
			set 
			{
				m_Fecha = value;
                // Formats as yyyy-MM-dd HH:mm:ss and turns the single space into 'T', giving a
                // value of the form yyyy-MM-ddTHH:mm:ss with no fractional seconds and no time
                // zone offset; the '/' replacement maps any slash in the formatted text to '-'.
                this.m_FechaFormatted = this.m_Fecha.ToString("yyyy-MM-dd HH:mm:ss").Replace(' ', 'T').Replace('/', '-');
			}
		}
		/// <summary>
		/// Reads as empty until Fecha is first assigned, even though Fecha itself reports
		/// DateTime.MinValue during that time.
		/// </summary>
		public string FechaFormatted
		{
			get { return m_FechaFormatted; }
		}
		public string Sello
		{
			get { return m_Sello; }
			set { m_Sello = value; }
		}
		public int NoAprobacion
		{
			get { return m_NoAprobacion; }
			set { m_NoAprobacion = value; }
		}
		public int AnoAprobacion
		{
			get { return m_AnoAprobacion; }
			set { m_AnoAprobacion = value; }
		}
		public string FormaDePago
		{
			get { return m_FormaDePago; }
			set { m_FormaDePago = value; }
		}
		public string NoCertificado
		{
			get { return m_NoCertificado; }
			set { m_NoCertificado = value; }
		}
		public string Certificado
		{
			get { return m_Certificado; }
			set { m_Certificado = value; }
		}
        /// <summary>
        /// Descripcion de condiciones de pago: efectivo, cheque, tarjeta ... etc.
        /// </summary>
		public string CondicionesDePago
		{
			get { return m_CondicionesDePago; }
			set { m_CondicionesDePago = value; }
		}
		/// <summary>
		/// SubTotal, Descuento, Total and TipoCambio are doubles, and nothing here relates them, so
		/// Total is not derived from SubTotal minus Descuento and must be set by the caller.
		/// </summary>
		public double SubTotal
		{
			get { return m_SubTotal; }
			set { m_SubTotal = value; }
		}
		public double Descuento
		{
			get { return m_Descuento; }
			set { m_Descuento = value; }
        }
        /// <summary>
        /// Texto que describe razon del descuento
        /// </summary>
        public string MotivoDescuento
        {
            get { return m_MotivoDescuento; }
            set { m_MotivoDescuento = value; }
        }
        /// <summary>
        /// Tipo de cambio de la moneda principal. Obligatorio solo si no se expresa en pesos mexicanos
        /// </summary>
        public double TipoCambio
        {
            get { return m_TipoCambio; }
            set { m_TipoCambio = value; }
        }
        /// <summary>
        /// Identifica la moneda principal empleada en todo el comprobante
        /// </summary>
        public string Moneda
        {
            get { return m_Moneda; }
            set { m_Moneda = value; }
        }
		public double Total
		{
			get { return m_Total; }
			set { m_Total = value; }
		}
		public string MetodoDePago
		{
			get { return m_MetodoDePago;}
			set{m_MetodoDePago = value;}
		}
		/// <summary>
		/// Not set by the constructor, so a new instance reports whichever member of
		/// enumTipoDeComprobante has the value zero.
		/// </summary>
		public Enumerations.enumTipoDeComprobante TipoDeComprobante
		{
            get { return m_TipoDeComprobante; }
            set { m_TipoDeComprobante = value; }
		}
		
		
		/// <summary>
		/// Stored as given; nothing here builds it from the other fields, so it reflects them only
		/// if the caller sets it after they are final.
		/// </summary>
		public string CadenaOriginal
		{
			
			get { return m_CadenaOriginal;}
			set{ m_CadenaOriginal = value;}
		}
        public string NumeroControl
        {
            get { return m_NumeroControl; }
            set { m_NumeroControl = value; }
        }
        public string NumCtaPago
        {
            get { return m_NumCtaPago; }
            set { m_NumCtaPago = value; }
        }
        public string FolioFiscalOrig
        {
            get { return m_FolioFiscalOrig; }
            set { m_FolioFiscalOrig = value; }
        }
        public string SerieFolioFiscalOrig
        {
            get { return m_SerieFolioFiscalOrig; }
            set { m_SerieFolioFiscalOrig = value; }
        }
        /// <summary>
        /// Left at DateTime.MinValue by the constructor, unlike the other original-folio fields,
        /// which start empty or zero.
        /// </summary>
        public DateTime FechaFolioFiscalOrig
        {
            get { return m_FechaFolioFiscalOrig; }
            set { m_FechaFolioFiscalOrig = value; }
        }
        public double MontoFolioFiscalOrig
        {
            get { return m_MontoFolioFiscalOrig; }
            set { m_MontoFolioFiscalOrig = value; }
        }
        public string LugarExpedicion
        {
            get { return m_LugarExpedicion; }
            set { m_LugarExpedicion = value; }
        }
        /// <summary>
        /// Starts false and is not changed by any other member of this class.
        /// </summary>
        public bool IsCancelled
        {
            get { return m_isCancelled; }
            set { m_isCancelled = value; }
        }
	}
}
