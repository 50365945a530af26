/*
 * Wraps a DividOUtilEntity and a RemanenteEntity as one IComplementoEntity whose Tipo always
 * reports DIVIDENDOS. The constructor sets only Version, to "1.0". Both nested parts stay null
 * until assigned, so code reading them sees null when a part is absent.
 */
using CFDLib.Entities.Comunes.Complemento;
using System;
using System.Security.Policy;
namespace CFDLib.Entities.Retenciones.Complemento
{
	public class DividendosEntity : IComplementoEntity
	{
		/// <summary>
		/// Only Version and Clave have keys here, and the nested DividOUtilEntity carries its own
		/// FieldNames.
		/// </summary>
		public class FieldNames
		{
			public const string Version = "Version";
			public const string Clave = "NoRetencin";
		}
		private string mVersion;
		private DividOUtilEntity mDividOUtil;
		private RemanenteEntity mRemanente;
		public RetencionesEntity.TipoComplementos Tipo
		{
			get
			{
				return RetencionesEntity.TipoComplementos.DIVIDENDOS;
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
		public DividOUtilEntity DividOUtil
		{
			get
			{
				return this.mDividOUtil;
			}
			set
			{
				this.mDividOUtil = value;
			}
		}
		public RemanenteEntity Remanente
		{
			get
			{
				return this.mRemanente;
			}
			set
			{
				this.mRemanente = value;
			}
		}
		public DividendosEntity()
		{
			this.mVersion = "1.0";
		}
	}
}
