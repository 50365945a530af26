/*
 * Pairs a withheld tax kind with its amount as a double. Importe starts at zero and Impuesto at
 * the enum's zero value.
 */
using CFDLib.Enumerations;
namespace CFDLib.Entities
{
	public class RetencionEntity
	{
		private enumImpuestoRetencion mImpuesto;
		private double mImporte;
		public enumImpuestoRetencion Impuesto
		{
			get
			{
				return this.mImpuesto;
			}
			set
			{
				this.mImpuesto = value;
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
		public RetencionEntity()
		{
			this.mImporte = 0.0;
		}
	}
}
