/*
 * Describes one local withholding by its name text, rate and amount, all held as plain settable
 * values.
 */
using CFDLib.Enumerations;
namespace CFDLib.Entities
{
	public class RetencionLocalEntity
	{
		private string mRetLocRet;
		private double mTasaRet;
		private double mImporte;
		public string ImpLocRetenido
		{
			get
			{
				return this.mRetLocRet;
			}
			set
			{
				this.mRetLocRet = value;
			}
		}
		public double TasadeRetencion
		{
			get
			{
				return this.mTasaRet;
			}
			set
			{
				this.mTasaRet = value;
			}
		}
		public double Importe
		{
			get
			{
				return this.mImporte;
			}
			set
			{
				this.mImporte = value;
			}
		}
		/// <summary>
		/// Starts with an empty name and a zero rate and amount. Nothing here checks that Importe
		/// agrees with the rate.
		/// </summary>
		public RetencionLocalEntity()
		{
			this.mRetLocRet = string.Empty;
			this.mTasaRet = 0.0;
			this.mImporte = 0.0;
		}
	}
}
