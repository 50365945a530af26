using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper
{
    /// <summary>
    /// A file of the Paper import's log (CLS_BitacoraPaper_DAL); Id is its NUM_DOC, Detalles its lines.
    /// </summary>
    public class CLS_BitacoraPaper_Info
    {
        /// <summary>The names of the log book's fields.</summary>
        public class FielNames
        {
        }

        public int Id { get; set; }
        public string FileName { get; set; }
        public DateTime FechaImportacion { get; set; }
        public string UsuarioPaper { get; set; }
        public bool Procesado { get; set; }
        public string ErrorImportacion { get; set; }
        public List<CLS_BitacoraPaperDet_Info> Detalles { get; set; } = new List<CLS_BitacoraPaperDet_Info>();
    }
}
