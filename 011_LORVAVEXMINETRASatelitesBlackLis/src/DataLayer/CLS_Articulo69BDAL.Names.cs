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
    }
}
