/*
 * Holds a set of perception lines plus separate gravado and exento totals. The constructor starts
 * both totals at zero and the list empty, not null. Nothing here sums the totals from
 * PersepcionEntity, so callers keep them consistent.
 */
using CFDLib.Enumerations;
using System.Collections.Generic;
namespace CFDLib.Entities
{
	public class PercepcionesEntity
	{
		private decimal mTotalGrav;
		private decimal mTotalExen;
		private List<PercepcionEntity> mPercepcion;
		public decimal TotalGravado
		{
			get
			{
				return this.mTotalGrav;
			}
			set
			{
				this.mTotalGrav = value;
			}
		}
		public decimal TotalExento
		{
			get
			{
				return this.mTotalExen;
			}
			set
			{
				this.mTotalExen = value;
			}
		}
		public List<PercepcionEntity> PersepcionEntity
		{
			get
			{
				return this.mPercepcion;
			}
			set
			{
				this.mPercepcion = value;
			}
		}
		public PercepcionesEntity()
		{
			this.mTotalGrav = 0m;
			this.mTotalExen = 0m;
			this.mPercepcion = new List<PercepcionEntity>();
		}
	}
}
