namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper
{
    /// <summary>
    /// A line of a file of the Paper import's log (the detail of CLS_BitacoraPaper_Info): the document it names, the
    /// CFDI and SAP registers it matched and whether it was imported.
    /// </summary>
    public class CLS_BitacoraPaperDet_Info
    {
        /// <summary>The names of the log book's detail fields.</summary>
        public class FielNames
        {
        }

        public int Id { get; set; }
        public int Linea { get; set; }
        public string Origen { get; set; }
        public string CfdiUUID { get; set; }
        public bool Importado { get; set; }
        public string ErrorPaper { get; set; }
        public string CFDINumRegistroSAP { get; set; }
        public string PaymentNumRegistroSAP { get; set; }
    }
}
