/*
 * Three data access classes for local tax books. Each derives from the class of the same name in
 * another library and differs from it only in the BookName constant it declares.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook;
using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
using LORVAVEX.EVRERA.CORE.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.Complementos;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.ImpLocal
{
    public class CLS_ImpuestosLocalesDAL : Guardata.Core.DataLayer.Complementos.CLS_ImpuestosLocalesDAL
    {
        /// <summary>
        /// The new modifier hides the base constant rather than overriding it. Code that reads
        /// BookName through this class gets this value, while code inside the base class still sees
        /// its own.
        /// </summary>
        new public const string BookName = "ImpuestoLocalesSAT";

        public CLS_ImpuestosLocalesDAL() : base() { }
    }

    public class CLS_RetencionesLocalesDAL : Guardata.Core.DataLayer.Complementos.CLS_RetencionesLocalesDAL
    {
        new public const string BookName = "ImpuestosRetencionesLocalesSAT";
        public CLS_RetencionesLocalesDAL() : base() { }
    }

    public class CLS_TrasladosLocalesDAL : Guardata.Core.DataLayer.Complementos.CLS_TrasladosLocalesDAL
    {
        new public const string BookName = "ImpuestosTrasladosLocalesSAT";

        public CLS_TrasladosLocalesDAL() : base() { }
    }
}
