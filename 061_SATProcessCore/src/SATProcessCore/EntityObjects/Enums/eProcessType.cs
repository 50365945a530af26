namespace SATProcessCore.EntityObjects.Enums
{
    /// <summary>
    /// Values are implicit ordinals, so append new kinds at the end.
    /// </summary>
    public enum eProcessType
    {
        Descarga_Diaria, //  Download of the current day.
        Repaso_Semanal, //   Search and download for documents not found in the daily downloads.
        Repaso_Mensual, //   Search and download for documents not found in the daily downloads.
        Verificacion_Cancelados,
        Cuadres_Globales,
        Cierres_Mensuales,
        Analisis_Historico, //   Download of documents in a date range.
        Repaso_diario,  //   Search  of documents in ConsoftBack database, which don't exist in the current invenory.new documents
        Cuadre_diario,   //  Search and download of documents in SAT's database, which don't exist in the current invenory.
        Parametros_descarga_WS
    }
}
