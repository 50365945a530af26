/*
 * Periodicities whose underlying values are character codes. For example,
 * (char)ePeriodicidad.MENSUAL gives 'M' and (char)SINPERIODO gives 'N', so each value converts to
 * and from a single letter. Description attributes hold the Spanish labels.
 */
using System.ComponentModel;

namespace SATProcessCore.EntityObjects.Enums.DownloadCenter
{
    public enum ePeriodicidad
    {
        [Description("Mensual")]
        MENSUAL = 'M',
        [Description("Trimestral")]
        TRIMESTRAL = 'T',
        [Description("Cuatrimestral")]
        CUATRIMESTRAL = 'Q',
        [Description("Semestral (A)")]
        SEMESTRALA = 'S',
        [Description("Semestral (B)")]
        SEMESTRALB = 'L',
        [Description("Ajuste")]
        AJUSTE = 'J',
        [Description("Del ejercicio")]
        DELEJERCICIO = 'Y',
        [Description("Sin periodo")]
        SINPERIODO = 'N'
    }
}
