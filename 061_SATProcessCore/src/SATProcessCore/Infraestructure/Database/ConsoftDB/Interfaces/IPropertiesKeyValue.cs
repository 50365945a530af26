/*
 * Exposes get-only members: a string Nombre, an object Valor and a FieldType Tipo, with FieldType
 * brought in by the static import.
 */
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;

namespace SATProcessCore.Infraestructure.Database.ConsoftDB.Interfaces
{
    public interface IPropertiesKeyValue
    {
        string Nombre { get; }
        object Valor { get; }
        FieldType Tipo { get; }
    }
}
