/*
 * Historic process steps in order from WaitingFor (0) to Stopped (7), with Spanish labels in
 * Description attributes.
 */
using System.ComponentModel;

namespace SATProcessCore.EntityObjects.Enums.Historics
{
    public enum eHistoricStep
    {
        [Description("Esperando")]
        WaitingFor,
        [Description("Descargando metadatos")]
        DownloadingMetadata,
        [Description("Cálculo de diferencias")]
        CalculatingDifferences,
        [Description("Buscando incidencias")]
        SearchingIncidents,
        [Description("Descargando incidencias")]
        DownloadingIncidents,
        [Description("Procesado")]
        Processed,
        [Description("Listo")]
        Done,
        [Description("Detenido")]
        Stopped
    }
}
