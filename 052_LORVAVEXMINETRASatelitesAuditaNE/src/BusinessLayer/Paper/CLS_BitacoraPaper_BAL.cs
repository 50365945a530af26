using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper
{
    /// <summary>
    /// The log of Paper's imported files (book BitacoraPaper, over CLS_BitacoraPaper_DAL), written from Paper's import
    /// windows (AuditaNET's xANP100010, the SAP payments files, and xANP100014, the B2B XML files), which ask whether a
    /// file was already processed and log each file read, with its lines.
    /// </summary>
    public class CLS_BitacoraPaper_BAL
    {
        private readonly CLS_BitacoraPaper_DAL m_BitacoraPaperDAL = new CLS_BitacoraPaper_DAL();

        /// <summary>Non-zero when the file has a processed entry; 0 when it has none.</summary>
        public int ValidarArchivo(string FileName)
        {
            return m_BitacoraPaperDAL.ValidarArchivo(FileName);
        }

        /// <summary>An entry without id is added, one with id updated (with its lines); returns what the book answers.</summary>
        public int Save(CLS_BitacoraPaper_Info EntityObject)
        {
            return EntityObject.Id > 0 ? m_BitacoraPaperDAL.Update(EntityObject) : m_BitacoraPaperDAL.Insert(EntityObject);
        }
    }
}
