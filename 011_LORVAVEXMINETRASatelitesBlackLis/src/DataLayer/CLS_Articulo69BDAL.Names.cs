namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer
{
    /// <summary>The stored procedure that CLS_Articulo69BDAL creates for the concentrate by division, and its parameters.</summary>
    public static class LoadConcentradoA69B
    {
        public const string ProcedureName = "LoadConcentradoA69B";
        public const string TotalFacturas = "@TotalFacturas";
        public const string Modulo = "@Modulo";
        public const string Origin = "@Origen";
        public const string Division = "@Division";
        public const string DivisionOrigen = "@DivisionOrigen";
        public const string Global = "@Empresa";
        public const string Detalles = "@Detalles";
    }

    /// <summary>The suppliers' book, which the 69-B checks join as PRO.</summary>
    public static class ArticuloCO
    {
        public const string TableName = "CONPROVEEDOR";
    }

    /// <summary>The clients' book, which the 69-B checks join as CLI.</summary>
    public static class ArticuloCOCBVDAT
    {
        public const string TableName = "CONCLIENT";
    }

    /// <summary>The addresses' book of the suppliers and clients.</summary>
    public static class DireccionCO
    {
        public const string TableName = "DIRECCIONCO";
    }

    /// <summary>The parameters' book of the 69-B checks.</summary>
    public static class param
    {
        public const string TableName = "PARAM";
        /// <summary>What the grid procedures load (CLS_Enums_Info.LoadType).</summary>
        public const string ID_TMPVERIFICA = "@ID_TMPVERIFICA";
        /// <summary>The user of RFCArticulo69B, as the procedure declares it.</summary>
        public const string User = "@Usuario";
    }

    /// <summary>The origin parameter (suppliers or clients) of the grid procedures.</summary>
    public static class Origin
    {
        public const string ColumnName = "@Origen";
    }

    /// <summary>The procedure that loads the individual-list grid of the 69-B check (not in the repository).</summary>
    public static class LoadGridIndividualA69
    {
        public const string ProcedureName = "LoadGridIndividualA69";
    }

    /// <summary>The procedure that loads the general-list grid of the 69-B check (not in the repository).</summary>
    public static class LoadGridGeneralA69
    {
        public const string ProcedureName = "LoadGridGeneralA69";
    }
}
