using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The CFDI headers and lines downloaded from the SAT (book gComprobanteSATENC), written from its callers:
    /// Guardata's comprobante business class working through CLS_gComprobanteSAT_DAL, whose book and field names are
    /// the SAT book's.
    /// </summary>
    public class CLS_gComproanteSAT_BAL : Guardata.Core.BusinessLayer.CLS_gComprobanteBAL
    {
        protected override Facturak.Data.CLS_gComprobanteDAL CreateDAL()
        {
            var dal = new CLS_gComprobanteSAT_DAL();
            if (!string.IsNullOrEmpty(ConnectionString))
                dal.ConnectionString = ConnectionString;
            return dal;
        }

        public void AltergComprobanteENC()
        {
            ((CLS_gComprobanteSAT_DAL)CreateDAL()).AltergComprobanteENC();
        }

        /// <summary>
        /// Saves the header built from the SAT's metadata: the header of the same UUID is updated, else a new one is
        /// stored. Returns the header's number.
        /// </summary>
        public int SaveMetadata(Facturak.Entity.CLS_gComprobanteInfo gComprobanteInfo)
        {
            var dal = (CLS_gComprobanteSAT_DAL)CreateDAL();
            int id = dal.GetIDByUUID(gComprobanteInfo.UUID);
            if (id <= 0)
                return dal.InsertMetadata(gComprobanteInfo);
            gComprobanteInfo.Id = id;
            dal.UpdateMetadata(gComprobanteInfo);
            return id;
        }

        public bool CreateIdgMaestraIndex()
        {
            return CreateDAL().CreateIdgMaestraIndex();
        }

        public bool CreateIndexComprobanteCFDIRelacionado()
        {
            return CreateDAL().CreateIndexComprobanteCFDIRelacionado();
        }

        /// <summary>Brings the book's header and line fields up to its template, the way the installer checks each book.</summary>
        public void VerifyDetailFields()
        {
            bool created = false;
            new CLS_Book().VerifyBookStruct(GetBookStructure(typeof(CLS_gComproanteSAT_BAL).Assembly.GetName().Name), ref created);
        }
    }
}
