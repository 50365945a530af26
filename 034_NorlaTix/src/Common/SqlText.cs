/*
 * Doubles single quotes so text can sit inside SQL string literals.
 */
namespace NorlaTix.Common
{
    internal static class SqlText
    {
        internal static string Escape(string value)
        {
            return value?.Replace("'", "''");
        }
    }
}
