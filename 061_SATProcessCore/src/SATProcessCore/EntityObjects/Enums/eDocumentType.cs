/*
 * Document kinds numbered explicitly from 1 to 32 with no gaps and no 0 member, so
 * default(eDocumentType) matches no name. Members 1 to 14 carry the CD_ prefix, 15 to 28 are plain
 * names, and 29 to 32 return to CD_. The explicit numbers keep stored values fixed if members are
 * reordered.
 */
namespace SATProcessCore.EntityObjects.Enums
{
    public enum eDocumentType
    {
        CD_METADATOS = 1,
        CD_CFDI = 2,
        CD_VISORES = 3,
        CD_SITUACION_FISCAL = 4,
        CD_OPINION_DE_CUMPLIMIENTO = 5,
        CD_REPS = 6,
        CD_RETENCIONES = 7,
        CD_DECLARACION_ANUAL = 8,
        CD_DECLARACION_PROVISIONAL = 9,
        CD_DECLARACION_MENSUAL = 10,
        CD_DECLARACION_RIF = 11,
        CD_DEVOLUCIONES = 12,
        CD_CONTABILIDAD_ELECTRONICA = 13,
        CD_ACUSE_DE_CANCELACION = 14,
        // documents of the download center template fields (SATProcessWinForm's Ctrl_DownloadCenterTemplateFields)
        CFDIEmitidoPorPeriodo = 15,
        CFDIRecibidoPorPeriodo = 16,
        DiotPorPeriodo = 17,
        RelacionDeDocumentosAConciliarPorPeriodo = 18,
        DocumentosAConciliarNoOrigenCFDIPorPeriodo = 19,
        CuentasAcreedorasDeudorasValidadasPorPeriodo = 20,
        ReintegroPorConciliacion = 21,
        DevolucionPorConciliacion = 22,
        ListaDeDocumentosXEstatusDelDocumento = 23,
        AutorizacionesYAnticipos = 24,
        EdoCtaAntYAut = 25,
        AuxiliarAnticipoNoAutorizado = 26,
        AuxiliarGastoNoAutorizado = 27,
        SolicitudesCFDI = 28,
        // documents the download center form (SATProcessWinForm's xSPP120010) lays out with download parameters
        CD_CSDS = 29,
        CD_OPINION_CUMPLIMIENTO_32D = 30,
        CD_ACUSERECIBO = 31,
        CD_INVALID_CFDI = 32
    }
}
