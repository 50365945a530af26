/*
 * Adapts the Facturak related-CFDI business class for AuditaNET. The constructor gives the base
 * class a new CLS_gCFDIRelacionadoDAL, and the overrides supply the book name gCFDIRelacionadoSAT,
 * this class's field-name set and a module name read from the ProgramName resource.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
    using LORVAVEX.MINETRA.Satelites.Facturak.Business;
    using LORVAVEX.MINETRA.Satelites.Facturak.Data;
    using LORVAVEX.MINETRA.Satelites.Facturak.Entity;

    public class CLS_gCFDIRelacionadoSATBAL : CLS_gCFDIRelacionadoBAL
    {
        /// <summary>
        /// One instance per business object, returned by the FieldName override.
        /// </summary>
        private CLS_gCFDIRelacionadoFieldsName fieldNames = new CLS_gCFDIRelacionadoFieldsName();

        public CLS_gCFDIRelacionadoSATBAL()
        {
            base._gCFDIRelacionadoDAL = new CLS_gCFDIRelacionadoDAL();
        }

        public override string BookName
        {
            get
            {
                return "gCFDIRelacionadoSAT";
            }
        }

        public override CLS_gCFDIRelacionadoInfo.FieldNames FieldName
        {
            get
            {
                return this.fieldNames;
            }
        }

        public override string Modulo
        {
            get
            {
                return Properties.Resources.ProgramName;
            }
        }
    }
}
