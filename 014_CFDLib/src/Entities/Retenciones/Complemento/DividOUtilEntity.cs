/*
 * Holds two string values, CveTipDivOUtil and TipoSocDistrDiv, and six decimal amounts, all as
 * plain settable properties. With no constructor, both strings start null and every amount starts
 * at zero, so a caller sets the strings before anything reads them.
 */
using System.Security.Policy;
namespace CFDLib.Entities.Retenciones.Complemento
{
	public class DividOUtilEntity
	{
		/// <summary>
		/// Every key here is at most fifteen characters. MontDivAcumNal and MontDivAcumExt fit
		/// whole, while a longer name such as MontRetExtDivExt is cut to "MontRetExtDivEx".
		/// </summary>
		public class FieldNames
		{
			public const string TipoDivOUtil = "MontISRAcredRet";
			public const string MontISRAcredRetMexico = "MontISRAcrRetEx";
			public const string MontISRAcredRetExtranjero = "ImporteExtranje";
			public const string MontRetExtDivExt = "MontRetExtDivEx";
			public const string TipoSocDistrDiv = "TipoSocDistrDiv";
			public const string MontISRAcredNal = "MontISRAcredNal";
			public const string MontDivAcumNal = "MontDivAcumNal";
			public const string MontDivAcumExt = "MontDivAcumExt";
		}
		/// <summary>
		/// CveTipDivOUtil and TipoSocDistrDiv are free strings. Nothing here checks them against a
		/// list of allowed values.
		/// </summary>
		private string mCveTipDivOUtil;
		private decimal mMontISRAcredRetMexico;
		private decimal mMontISRAcredRetExtranjero;
		private decimal mMontRetExtDivExt;
		private string mTipoSocDistrDiv;
		private decimal mMontISRAcredNal;
		private decimal mMontDivAcumNal;
		private decimal mMontDivAcumExt;
		public string CveTipDivOUtil
		{
			get
			{
				return this.mCveTipDivOUtil;
			}
			set
			{
				this.mCveTipDivOUtil = value;
			}
		}
		/// <summary>
		/// The amounts are decimals, so cents stay exact. They are never summed or compared with
		/// each other here.
		/// </summary>
		public decimal MontISRAcredRetMexico
		{
			get
			{
				return this.mMontISRAcredRetMexico;
			}
			set
			{
				this.mMontISRAcredRetMexico = value;
			}
		}
		public decimal MontISRAcredRetExtranjero
		{
			get
			{
				return this.mMontISRAcredRetExtranjero;
			}
			set
			{
				this.mMontISRAcredRetExtranjero = value;
			}
		}
		public decimal MontRetExtDivExt
		{
			get
			{
				return this.mMontRetExtDivExt;
			}
			set
			{
				this.mMontRetExtDivExt = value;
			}
		}
		public string TipoSocDistrDiv
		{
			get
			{
				return this.mTipoSocDistrDiv;
			}
			set
			{
				this.mTipoSocDistrDiv = value;
			}
		}
		public decimal MontISRAcredNal
		{
			get
			{
				return this.mMontISRAcredNal;
			}
			set
			{
				this.mMontISRAcredNal = value;
			}
		}
		public decimal MontDivAcumNal
		{
			get
			{
				return this.mMontDivAcumNal;
			}
			set
			{
				this.mMontDivAcumNal = value;
			}
		}
		public decimal MontDivAcumExt
		{
			get
			{
				return this.mMontDivAcumExt;
			}
			set
			{
				this.mMontDivAcumExt = value;
			}
		}
	}
}
