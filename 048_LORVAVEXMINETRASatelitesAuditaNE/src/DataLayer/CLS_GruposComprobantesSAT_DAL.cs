/*
 * Specializes CLS_GruposComprobantesDAL by overriding its book name and its field-name set with
 * SAT variants.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
  public class CLS_GruposComprobantesSAT_DAL : CLS_GruposComprobantesDAL
  {
    public override string BookName
    {
      // Built from the base value rather than fixed, so a base name of X becomes X_SAT.
      get { return string.Format("{0}_SAT", base.BookName); }
    }

		public override CLS_GruposComprobantesInfo.FieldNames FieldName
		{
			get { return m_field; }
		}

		/// <summary>
		/// Created once per DAL instance, so every FieldName read returns this same object.
		/// </summary>
		CLS_GruposComprobantesSATFieldNames m_field = new CLS_GruposComprobantesSATFieldNames();
  }
}
