/*
 * Holds the name, value and field type of one reflected property, as produced by
 * Helpers.GetProperties. The value may be null, and DefaultCrudConsoft skips such entries before
 * writing.
 */
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using SATProcessCore.Infraestructure.Database.ConsoftDB.Interfaces;
using System.Security;

namespace SATProcessCore.Infraestructure.Database.ConsoftDB.ValueObjects
{
    public class PropertiesKeyValue : IPropertiesKeyValue
    {
        public string Nombre { get; }
        public object Valor { get; }
        public FieldType Tipo { get; }

        public PropertiesKeyValue(string nombre, object valor, FieldType tipo)
        {
            Nombre = nombre;
            Valor = valor;
            Tipo = tipo;
        }
    }
}
