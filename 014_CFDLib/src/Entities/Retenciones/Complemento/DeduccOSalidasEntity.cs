/*
 * Groups three decimal amounts, MontTotEgresPeriodo, PartPropDelFideicom and PropDelMontTot, with
 * a nested IntegracEgresosEntity. There is no constructor, so the decimals start at zero and
 * IntegracEgresos is null until a caller assigns it.
 */
using System.Security.Policy;
namespace CFDLib.Entities.Retenciones.Complemento
{
	public class DeduccOSalidasEntity
	{
		public class FieldNames
		{
			/// <summary>
			/// Keys are capped at fifteen characters, so MontTotEgresPeriodo is stored under
			/// "MontTotEgresPer".
			/// </summary>
			public const string MontTotEgresPeriodo = "MontTotEgresPer";
			public const string PartPropDelFideicom = "PartPropDelFide";
			public const string PropDelMontTot = "PropDelMontTot";
		}
		private decimal mMontTotEgresPeriodo;
		private decimal mPartPropDelFideicom;
		private decimal mPropDelMontTot;
		private IntegracEgresosEntity mIntegracEgresos;
		public decimal MontTotEgresPeriodo
		{
			get
			{
				return this.mMontTotEgresPeriodo;
			}
			set
			{
				this.mMontTotEgresPeriodo = value;
			}
		}
		public decimal PartPropDelFideicom
		{
			get
			{
				return this.mPartPropDelFideicom;
			}
			set
			{
				this.mPartPropDelFideicom = value;
			}
		}
		/// <summary>
		/// PropDelMontTot is held as a plain decimal. Nothing here computes it from the other two
		/// amounts.
		/// </summary>
		public decimal PropDelMontTot
		{
			get
			{
				return this.mPropDelMontTot;
			}
			set
			{
				this.mPropDelMontTot = value;
			}
		}
		public IntegracEgresosEntity IntegracEgresos
		{
			get
			{
				return this.mIntegracEgresos;
			}
			set
			{
				this.mIntegracEgresos = value;
			}
		}
	}
}
