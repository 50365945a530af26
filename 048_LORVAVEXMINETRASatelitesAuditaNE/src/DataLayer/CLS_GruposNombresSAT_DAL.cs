/*
 * Specializes CLS_GruposNombresDAL with a fixed book name and a SAT field-name set.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
	public class CLS_GruposNombresSAT_DAL : CLS_GruposNombresDAL
	{
		public override string BookName
		{
			get
			{
				// A constant that does not use base.BookName.
				return "gGruposNombreSAT";
			}
		}

		public override CLS_GruposNombresInfo.FieldNames FieldName
		{
			get { return fields; }
		}

		/// <summary>
		/// Created once per DAL instance and returned by every FieldName read.
		/// </summary>
		CLS_GruposNombresSATFieldNames fields = new CLS_GruposNombresSATFieldNames(); 
	}
}
