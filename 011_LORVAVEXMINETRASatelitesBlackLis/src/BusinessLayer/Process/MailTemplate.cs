namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Process
{
    /// <summary>
    /// The notice mailed at the end of a list download: an HTML page with the #...# places that
    /// CLS_DownloadBL fills in.
    /// </summary>
    public static class MailTemplate
    {
        public static string GetHtmlBody()
        {
            return "<html><body>"
                + "<p>#msg#</p>"
                + "<table>"
                + "<tr><td>Cliente</td><td>#cliente#</td></tr>"
                + "<tr><td>Bitácora</td><td>#no_bitacora#</td></tr>"
                + "<tr><td>Usuario</td><td>#usuario#</td></tr>"
                + "<tr><td>Fin</td><td>#fecha_fin#</td></tr>"
                + "<tr><td>Artículo 69</td><td>#doc69#</td></tr>"
                + "<tr><td>Artículo 69-B</td><td>#doc69B#</td></tr>"
                + "<tr><td>Estatus</td><td>#Estatus#</td></tr>"
                + "</table>"
                + "</body></html>";
        }
    }
}
