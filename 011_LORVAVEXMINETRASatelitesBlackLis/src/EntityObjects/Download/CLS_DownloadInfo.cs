namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Download
{
    /// <summary>What a list download logs (BitacoraControl_LN Articulo and TipoAccion).</summary>
    public class CLS_DownloadInfo
    {
        /// <summary>The lists a download covers; the article values follow CLS_Enums_Info.ArticleType.</summary>
        public enum ArticuloLN { Ambos = 2 }

        /// <summary>The action logged.</summary>
        public enum TipoEventosLN { Descargar = 0 }
    }
}
