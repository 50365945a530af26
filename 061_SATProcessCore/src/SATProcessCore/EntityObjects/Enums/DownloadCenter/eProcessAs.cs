/*
 * Processing mode, with explicit values from NINGUNO (0) to HISTORICO (5).
 */
namespace SATProcessCore.EntityObjects.Enums.DownloadCenter
{
    public enum eProcessAs
    {
        NINGUNO = 0,
        ORDINARIA = 1,
        REPASO_ESPECIAL = 2,
        REPASO_SEMANAL = 3,
        REPASO_MENSUAL = 4,
        HISTORICO = 5
    }
}
