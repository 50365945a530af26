/*
 * Holds two download center enums in separate namespace blocks. DownloadMethodType starts at None
 * (0). eDocumentType starts at FACTURAS (0) and differs in names and numbers from the
 * eDocumentType in SATProcessCore.EntityObjects.Enums.
 */
namespace SATProcessCore.EntityObjects.Enums.DownloadCenter
{
    public enum DownloadMethodType
    {
        None,
        WebScraping,
        WebService
    }
}
namespace SATProcessCore.EntityObjects.Enums.DownloadCenter
{
    public enum eDocumentType
    {
        FACTURAS,
        METADATOS,
        REPS,
        RETENCIONES,
        DECLARACION_ANUAL,
        DECLARACION_PROVISIONAL,
        DECLARACION_MENSUAL,
        DECLARACION_RIF,
        DEVOLUCIONES,
        CONTABILIDAD_ELECTRONICA,
        INGRESOS,
        EGRESOS,
        PAGOS,
        SITUACION_FISCAL,
        OPINION_DE_CUMPLIMIENTO,
        ACUSE_DE_CANCELACION
    }
}
