using System.Drawing;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Funciones
{
    /// <summary>The report buttons' icons (blank placeholders: the images are not in the repository).</summary>
    public static class Iconos
    {
        public static Bitmap SistemaResumen() { return new Bitmap(16, 16); }
        public static Bitmap EntesSinTercero() { return new Bitmap(16, 16); }
        public static Bitmap SinDigitalizar() { return new Bitmap(16, 16); }
    }

    /// <summary>The report buttons, by the name their icon is saved under.</summary>
    public static class eReportes
    {
        public const string R_Sistema_Resumen = "R_Sistema_Resumen";
        public const string R_Sistema_Detallado = "R_Sistema_Detallado";
        public const string Pagos = "Pagos";
        public const string Entes_Sin_Tercero = "Entes_Sin_Tercero";
        public const string Reporte_Consulta = "Reporte_Consulta";
        public const string Sin_Digitalizar = "Sin_Digitalizar";
    }
}
