namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer
{
    /// <summary>Program code under which the installer registers books, menus and ribbon, and the old list tables it empties.</summary>
    public static class clsMinetraNames
    {
        public const string eBook = "eBook";
        public const string OldTable = "ListaNegra";
        public const string TableValidaciones = "ValidacionesLN";
    }

    /// <summary>Names shared by the verifications: the RFC column of the RFC lists and the action logged for article 69.</summary>
    public static class CLS_EntityObject_Globals
    {
        public const string PKRfcs = "RFC";
        public const string bArticulo69 = "Articulo69";
    }

    /// <summary>The downloaded list files in the download folder and the processes whose temporary tables hold them.</summary>
    public static class CLS_DownloadVersionState
    {
        public const string IdProcess = "Articulo69";
        public const string IdProcess_69_B = "Articulo69B";
        public const string FilemanagerScheduling = "Articulo69.xml";
        public const string Articulo69BFileManager = "Articulo69B.xml";
    }

    /// <summary>The program that subsets and buttons start, and the background step that hands back a result.</summary>
    public static class GLOBALS
    {
        public static readonly string m_DefaultExeFilePath = System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "BlackListsNET.exe");
        public const string BACKGROUND_POS_RETURNFUNC = "RETURNFUNC";
    }
}
