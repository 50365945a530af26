/*
 * Holds a contract text and separate Ganancia and Perdida amounts as one IComplementoEntity whose
 * Tipo always reports ENAJENACION_DE_ACCIONES. The constructor sets Version to "1.0".
 * ContratoIntermediacion stays null and both amounts stay at zero until set.
 */
using CFDLib.Entities.Comunes.Complemento;
using System;
using System.Security.Policy;
namespace CFDLib.Entities.Retenciones.Complemento
{
	public class EnajenacionDeAccionesEntity : IComplementoEntity
	{
		public class FieldNames
		{
			public const string Version = "Version";
			/// <summary>
			/// Keys are capped at fifteen characters, so ContratoIntermediacion is stored under
			/// "ContratoInterme", like the cut keys of the other complements.
			/// </summary>
			public const string ContratoIntermediacion = "ContratoInterme";
			public const string Ganancia = "Ganancia";
			public const string Perdida = "Perdida";
			public const string Clave = "NoRetencin";
		}
		private string mVersion;
		private string mContratoIntermediacion;
		private decimal mGanancia;
		private decimal mPerdida;
		public RetencionesEntity.TipoComplementos Tipo
		{
			get
			{
				return RetencionesEntity.TipoComplementos.ENAJENACION_DE_ACCIONES;
			}
		}
		public string Version
		{
			get
			{
				return this.mVersion;
			}
			set
			{
				this.mVersion = value;
			}
		}
		public string ContratoIntermediacion
		{
			get
			{
				return this.mContratoIntermediacion;
			}
			set
			{
				this.mContratoIntermediacion = value;
			}
		}
		/// <summary>
		/// Ganancia and Perdida are independent fields. Nothing here stops both from being non-zero
		/// at the same time.
		/// </summary>
		public decimal Ganancia
		{
			get
			{
				return this.mGanancia;
			}
			set
			{
				this.mGanancia = value;
			}
		}
		public decimal Perdida
		{
			get
			{
				return this.mPerdida;
			}
			set
			{
				this.mPerdida = value;
			}
		}
		public EnajenacionDeAccionesEntity()
		{
			this.mVersion = "1.0";
		}
	}
}
