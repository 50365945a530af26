/*
 * Points the inherited group-names data access at a fixed SAT book and a SAT-specific field-name
 * set; everything else comes from the base class.
 */
using System.Data.SqlClient;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
	public class CLS_GruposNombresSAT_DAL : LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.CLS_GruposNombresDAL
    {
        /// <summary>
        /// A literal, not derived from the base book name.
        /// </summary>
        public override string BookName => "gGruposNombreSAT"; 

        private EntityObjects.CLS_GruposNombresSATFieldNames fields = new EntityObjects.CLS_GruposNombresSATFieldNames();

		public override LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_GruposNombresInfo.FieldNames FieldName
		{
			get
			{
				return fields;
			}
		}
	}
}
