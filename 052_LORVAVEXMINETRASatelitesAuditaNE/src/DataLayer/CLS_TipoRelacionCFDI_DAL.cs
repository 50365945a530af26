/*
 * Binds the Guardata CLS_TipoRelacionCFDI_DAL base class to the "TipoRelacionCFDISAT" book and
 * supplies a local CLS_TipoRelacionCFDI_Info instance as its field-name set. The optional
 * connection string is passed straight to the base constructor.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    internal class CLS_TipoRelacionCFDI_DAL : LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.CLS_TipoRelacionCFDI_DAL
    {
        public CLS_TipoRelacionCFDI_DAL(string ConnectionString = "") : base(ConnectionString) { }

        private CLS_TipoRelacionCFDI_Info _FieldNames = new CLS_TipoRelacionCFDI_Info();

        public override string BookName { get { return "TipoRelacionCFDISAT"; } }

        public override LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_TipoRelacionCFDI_Info.FieldNames FieldName { get { return _FieldNames; } }
    }
}
