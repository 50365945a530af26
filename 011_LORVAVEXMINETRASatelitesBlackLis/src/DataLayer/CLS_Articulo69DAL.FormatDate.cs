using System.Text;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer
{
    public partial class CLS_Articulo69DAL
    {
        /// <summary>
        /// Body of dbo.uFormatDate(@dtDate_p, @vcFormat_p): the date as CONVERT writes it in the style
        /// the callers name (103 dd/mm/yyyy, 112 yyyymmdd), else ODBC yyyy-mm-dd.
        /// </summary>
        private StringBuilder GetFormatDateFunctionBody()
        {
            StringBuilder body = new StringBuilder();
            body.AppendLine("BEGIN");
            body.AppendLine("  RETURN CASE @vcFormat_p");
            body.AppendLine("    WHEN '103' THEN CONVERT(VARCHAR(10), @dtDate_p, 103)");
            body.AppendLine("    WHEN '112' THEN CONVERT(VARCHAR(8), @dtDate_p, 112)");
            body.AppendLine("    ELSE CONVERT(VARCHAR(10), @dtDate_p, 120) END");
            body.AppendLine("END");
            return body;
        }
    }
}
