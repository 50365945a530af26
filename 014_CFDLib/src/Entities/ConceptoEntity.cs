/*
 * Describes one line item (quantity, unit, identifier, description, unit value and amount) plus
 * optional lists of customs and property-account records and a ComplementoConcepto, all as plain
 * properties.
 */
using System.Collections.Generic;

namespace CFDLib.Entities
{
	public class ConceptoEntity
	{
		private double m_Cantidad;
		private string m_Unidad;
		private string m_NoIdentificacion;
		private string m_Descripcion;
		private double m_ValorUnitario;
        private double m_Importe;
        private List<InformacionAduaneraEntity> _informacionAduanera;
        private List<CuentaPredialEntity> _cuentaPredial;
        private Cfd33.ComplementoConcepto _complementoConcepto;

        /// <summary>
        /// Seeds the numbers with zero and the strings with empty text, but leaves
        /// InformacionAduanera, CuentaPredial, ComplementoConcepto and RegistroAduana null, so
        /// callers must create the lists before adding to them.
        /// </summary>
        public ConceptoEntity()
		{
			m_Cantidad = 0;
			m_Unidad = string.Empty;
			m_NoIdentificacion = string.Empty;
			m_Descripcion = string.Empty;
			m_ValorUnitario = 0;
        	m_Importe = 0;
		}

        public double Cantidad
		{
			get { return m_Cantidad; }
			set { m_Cantidad = value;	}
		}
		public string Unidad
		{
			get { return m_Unidad; }
			set { m_Unidad = value; }
		}
		public string NoIdentificacion
		{
			get { return m_NoIdentificacion; }
			set { m_NoIdentificacion = value; }
		}

		public string Descripcion
		{
			get { return m_Descripcion; }
			set { m_Descripcion = value; }
		}
		public double ValorUnitario
		{
			get { return m_ValorUnitario; }
			set { m_ValorUnitario = value; }
		}
		/// <summary>
		/// Importe is stored, not computed: with Cantidad 2 and ValorUnitario 10 it still reads 0
		/// until it is set, so any relation to Cantidad times ValorUnitario is up to the caller.
		/// </summary>
		public double Importe
		{
			get { return m_Importe; }
			set { m_Importe = value; }
        }
        public List<InformacionAduaneraEntity> InformacionAduanera
        {
            get { return this._informacionAduanera; }
            set { this._informacionAduanera = value; }
        }
        public List<CuentaPredialEntity> CuentaPredial
        {
            get { return this._cuentaPredial; }
            set { this._cuentaPredial = value; }
        }
        public Cfd33.ComplementoConcepto ComplementoConcepto
        {
            get { return this._complementoConcepto; }
            set { this._complementoConcepto = value; }
        }
        /// <summary>The customs record of an item sold on behalf of a third party.</summary>
        public InformacionAduaneraEntity RegistroAduana { get; set; }
    }
}
