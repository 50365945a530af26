/*
 * Holds one local transferred tax as a free-text name, a rate and an amount. Nothing links the
 * amount to the rate.
 */
using System.CodeDom.Compiler;

namespace CFDLib.Entities
{
	public class TrasladoLocalEntity
	{
		private string impLocTrasladado;

		private double tasadeTraslado;

		private double importe;

		public string ImpLocTrasladado
		{
			get
			{
				return this.impLocTrasladado;
			}
			set
			{
				this.impLocTrasladado = value;
			}
		}

		public double TasadeTraslado
		{
			get
			{
				return this.tasadeTraslado;
			}
			set
			{
				this.tasadeTraslado = value;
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
		/// Starts the name as empty rather than null, so callers can read it as text before it is
		/// set.
		/// </summary>
		public TrasladoLocalEntity()
		{
			this.impLocTrasladado = string.Empty;
			this.tasadeTraslado = 0.0;
			this.importe = 0.0;
		}
	}
}
