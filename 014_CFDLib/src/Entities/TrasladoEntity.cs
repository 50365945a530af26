/*
 * Holds one transferred tax as an enumImpuestoTraslado kind, a rate and an amount, all stored as
 * plain values.
 */
using CFDLib.Enumerations;
using System.CodeDom.Compiler;

namespace CFDLib.Entities
{
	public class TrasladoEntity
	{
		private enumImpuestoTraslado impuesto;

		private double tasa;

		private double importe;

		public enumImpuestoTraslado Impuesto
		{
			get
			{
				return this.impuesto;
			}
			set
			{
				this.impuesto = value;
			}
		}

		public double Tasa
		{
			get
			{
				return this.tasa;
			}
			set
			{
				this.tasa = value;
			}
		}

		public double Importe
		{
			get
			{
				return this.importe;
			}
			set
			{
				this.importe = value;
			}
		}

		/// <summary>
		/// Zeroes the rate and amount, which double already defaults to. Impuesto stays at the
		/// enum's default value.
		/// </summary>
		public TrasladoEntity()
		{
			this.importe = 0.0;
			this.tasa = 0.0;
		}
	}
}
