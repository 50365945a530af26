using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper
{
    /// <summary>
    /// Paper's settings, one row of its book, as its windows read and write them: the folders of the SAP and B2B files, the
    /// error margins of the payments and documents, and the days, hour and interval of the scheduled task; Id is its NUM_DOC.
    /// </summary>
    public class CLS_ConfPaper_Info
    {
        public int Id { get; set; }
        public string DirectorioSAP { get; set; }
        public string DirectorioProcesados { get; set; }
        public string DirectorioErrores { get; set; }
        public string DirectorioB2B { get; set; }
        public string DirectorioProcesadosB2B { get; set; }
        public string DirectorioErroresB2B { get; set; }
        public decimal MargenError { get; set; }
        public decimal MargenErrorDocto { get; set; }
        public bool TodoslosDias { get; set; }
        public bool Lunes { get; set; }
        public bool Martes { get; set; }
        public bool Miercoles { get; set; }
        public bool Jueves { get; set; }
        public bool Viernes { get; set; }
        public bool Sabado { get; set; }
        public bool Domingo { get; set; }
        public DateTime HoraProgramada { get; set; }
        public int IntervalTask { get; set; }
    }
}
