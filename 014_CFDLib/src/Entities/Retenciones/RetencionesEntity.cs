/*
 * Holds one withholding record as a set of plain parts: issuer, receiver, period, totals, a base
 * record and a list of complements, plus an id, a book id and a cadena original string. Nothing is
 * computed or checked here. Every property just stores and returns what a caller sets. No
 * constructor creates the parts, so each reference, including the complement list, starts null
 * until assigned.
 */
using CFDLib.Entities.Retenciones.Complemento;
using System.Collections.Generic;
using System.CodeDom.Compiler;

namespace CFDLib.Entities.Retenciones
{
	public class RetencionesEntity
	{
		/// <summary>
		/// Each complement reports one of these values through IComplementoEntity.Tipo, and
		/// SectorFinancieroEntity returns SECTOR_FINANCIERO.
		/// </summary>
		public enum TipoComplementos
		{
			ENAJENACION_DE_ACCIONES,
			DIVIDENDOS,
			INTERESES,
			ARRENDAMIENTO_EN_FIDEICOMISO,
			PAGOS_A_EXTRANJEROS,
			PREMIOS,
			FIDEICOMISO_NO_EMPRESARIAL,
			PLANES_DE_RETIRO,
			INTERESES_HIPOTECARIOS,
			OPERACIONES_CON_DERIVADOS,
			SECTOR_FINANCIERO
		}

		private int id;

		private int bookId;

		private string cadenaOriginal;

		private BaseRetencionEntity retenciones;

		private EmisorEntity emisor;

		private ReceptorEntity receptor;

		private PeriodoEntity periodo;

		private TotalesEntity totales;

		/// <summary>
		/// Complements of different types share this one list, so read Tipo on an item before
		/// casting it.
		/// </summary>
		private List<IComplementoEntity> complementos;

		public int Id
		{
			get
			{
				return this.id;
			}
			set
			{
				this.id = value;
			}
		}

		public int BookId
		{
			get
			{
				return this.bookId;
			}
			set
			{
				this.bookId = value;
			}
		}

		public string CadenaOriginal
		{
			get
			{
				return this.cadenaOriginal;
			}
			set
			{
				this.cadenaOriginal = value;
			}
		}

		public BaseRetencionEntity Retenciones
		{
			get
			{
				return this.retenciones;
			}
			set
			{
				this.retenciones = value;
			}
		}

		public EmisorEntity Emisor
		{
			get
			{
				return this.emisor;
			}
			set
			{
				this.emisor = value;
			}
		}

		public ReceptorEntity Receptor
		{
			get
			{
				return this.receptor;
			}
			set
			{
				this.receptor = value;
			}
		}

		public PeriodoEntity Periodo
		{
			get
			{
				return this.periodo;
			}
			set
			{
				this.periodo = value;
			}
		}

		public TotalesEntity Totales
		{
			get
			{
				return this.totales;
			}
			set
			{
				this.totales = value;
			}
		}

		public List<IComplementoEntity> Complementos
		{
			get
			{
				return this.complementos;
			}
			set
			{
				this.complementos = value;
			}
		}
	}
}
