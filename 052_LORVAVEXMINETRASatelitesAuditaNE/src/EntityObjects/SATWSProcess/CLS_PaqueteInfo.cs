/*
 * Wraps a single package identifier together with its column name.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
    public class CLS_PaqueteInfo
    {
        public string IdPaquete { get; set; }
        public class FieldNames
        {
            public const string IdPaquete = "IdPaquete";
        }
    }
}
