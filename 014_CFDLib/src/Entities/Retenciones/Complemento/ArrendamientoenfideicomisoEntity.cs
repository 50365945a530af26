/*
 * Holds a set of decimal amounts and a free-text description of other concepts as one
 * IComplementoEntity whose Tipo always reports ARRENDAMIENTO_EN_FIDEICOMISO. The constructor sets
 * Version to "1.0". The amounts start at zero and the description at null until a caller assigns
 * them.
 */
using CFDLib.Entities.Comunes.Complemento;
using System;
using System.Security.Policy;
namespace CFDLib.Entities.Retenciones.Complemento
{
	public class ArrendamientoenfideicomisoEntity : IComplementoEntity
	{
		/// <summary>
		/// Every key here is at most fifteen characters. Longer property names are cut, as
		/// MontResFiscDistFibras becomes "MontResFiscDist". Clave has no matching property in this
		/// class.
		/// </summary>
		public class FieldNames
		{
			public const string Version = "Version";
			public const string PagProvEfecPorFiduc = "PagProvEfecPorF";
			public const string RendimFideicom = "RendimFideicom";
			public const string DeduccCorresp = "DeduccCorresp";
			public const string MontTotRet = "MontTotRet";
			public const string MontResFiscDistFibras = "MontResFiscDist";
			public const string MontOtrosConceptDistr = "MontOtrosConcep";
			public const string DescrMontOtrosConceptDistr = "DescrMontOtrosC";
			public const string Clave = "NoRetencin";
		}
		private string mVersion;
		private decimal mPagProvEfecPorFiduc;
		private decimal mRendimFideicom;
		private decimal mDeduccCorresp;
		private decimal mMontTotRet;
		private decimal mMontResFiscDistFibras;
		private decimal mMontOtrosConceptDistr;
		private string mDescrMontOtrosConceptDistr;
		/// <summary>
		/// Tipo is read-only and fixed for the class, so callers cannot change the complement kind
		/// of an instance.
		/// </summary>
		public RetencionesEntity.TipoComplementos Tipo
		{
			get
			{
				return RetencionesEntity.TipoComplementos.ARRENDAMIENTO_EN_FIDEICOMISO;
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
		public decimal PagProvEfecPorFiduc
		{
			get
			{
				return this.mPagProvEfecPorFiduc;
			}
			set
			{
				this.mPagProvEfecPorFiduc = value;
			}
		}
		public decimal RendimFideicom
		{
			get
			{
				return this.mRendimFideicom;
			}
			set
			{
				this.mRendimFideicom = value;
			}
		}
		public decimal DeduccCorresp
		{
			get
			{
				return this.mDeduccCorresp;
			}
			set
			{
				this.mDeduccCorresp = value;
			}
		}
		/// <summary>
		/// MontTotRet is stored exactly as given. Nothing here derives it from the other amounts or
		/// checks it against them.
		/// </summary>
		public decimal MontTotRet
		{
			get
			{
				return this.mMontTotRet;
			}
			set
			{
				this.mMontTotRet = value;
			}
		}
		public decimal MontResFiscDistFibras
		{
			get
			{
				return this.mMontResFiscDistFibras;
			}
			set
			{
				this.mMontResFiscDistFibras = value;
			}
		}
		public decimal MontOtrosConceptDistr
		{
			get
			{
				return this.mMontOtrosConceptDistr;
			}
			set
			{
				this.mMontOtrosConceptDistr = value;
			}
		}
		public string DescrMontOtrosConceptDistr
		{
			get
			{
				return this.mDescrMontOtrosConceptDistr;
			}
			set
			{
				this.mDescrMontOtrosConceptDistr = value;
			}
		}
		public ArrendamientoenfideicomisoEntity()
		{
			this.mVersion = "1.0";
		}
	}
}
