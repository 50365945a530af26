namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core
{
    /// <summary>
    /// The text helpers of the EVRERA library (Funciones) as the library's files call them: on the
    /// string itself.
    /// </summary>
    public static class CLS_StringExtensions
    {
        public static string StringLimit(this string text, int maxLength) => LORVAVEX.EVRERA.Funciones.StringLimit(text, maxLength);

        public static string sqlEscape(this string text) => LORVAVEX.EVRERA.Funciones.sqlEscape(text);

        public static bool IsBase64String(this string text) => LORVAVEX.EVRERA.Funciones.IsBase64String(text);
    }
}
