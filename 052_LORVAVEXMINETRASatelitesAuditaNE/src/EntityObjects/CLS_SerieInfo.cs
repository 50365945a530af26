/*
 * Describes one voucher series for an RFC. It holds the approval number and year, the first, last
 * and next folio, an active flag and related settings. DataBaseFieldName lists the column names as
 * constants.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_SerieInfo
    {
        /// <summary>
        /// IsRetencion is a public field rather than a property and starts false. None of the
        /// constants in DataBaseFieldName name a column for it.
        /// </summary>
        public bool IsRetencion = false;
        public int Id { get; set; }
        public string RFC { get; set; } 
        public int OperationType { get; set; } 
        public string Serie { get; set; }
        public int ApprovalNumber { get; set; } 
        public int ApprovalYear { get; set; }
        /// <summary>
        /// The three folio values are 64-bit long, while ApprovalNumber, ApprovalYear and BookId
        /// are int. Code that copies folios into int variables can overflow once a folio passes
        /// Int32.MaxValue.
        /// </summary>
        public long FirstFolio { get; set; }
        public long LastFolio { get; set; }
        public long NextFolio { get; set; }
        public bool Active { get; set; }
        public string SerialKey { get; set; }
        public string XmlFolios { get; set; }
        public int BookId { get; set; }    
        public string TimbraFactura { get; set; }
        public bool OmitirFactura { get; set; }
        public class DataBaseFieldName
        {
            private const string m_ID               = "NUM_DOC";
            private const string m_RFC              = "RFC";
            private const string m_OperationType    = "OperationType";
            private const string m_Serie            = "Serie";
            private const string m_ApprovalNumber   = "ApprovalNumber";
            private const string m_ApprovalYear     = "ApprovalYear";
            private const string m_FirstFolio       = "FirstFolio" ;
            private const string m_LastFolio        = "LastFolio";
            private const string m_NextFolio        = "NextFolio";
            private const string m_FOLIOS           = "FOLIOS";
            private const string m_Active           = "Active";
            private const string m_SerialKey        = "SerialKey";
            private const string m_XmlFolios        = "XmlFolios";
            private const string m_BookId           = "BookId";
            private const string m_TimbraFactura    = "TimbraFactura";
            private const string m_OmitirFactura    = "OmitirFactura";
        }
    }
}
