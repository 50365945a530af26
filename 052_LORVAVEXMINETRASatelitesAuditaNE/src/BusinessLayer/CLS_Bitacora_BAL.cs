using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The SAT import log (book gBitacoraSAT), written from its callers: the installer creates and checks its book and
    /// subset, the imports save an entry per CFDI. Its book is eFacturasCore's import log with the SAT columns.
    /// </summary>
    public class CLS_Bitacora_BAL
    {
        private readonly CLS_BitacoraSAT_DAL dq = new CLS_BitacoraSAT_DAL();

        public string ConnectionString
        {
            get { return dq.ConnectionString; }
            set { dq.ConnectionString = value; }
        }

        /// <summary>eFacturasCore's import log book, under the SAT book's name and columns.</summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            CLS_BookStructure structure = new Facturak.Business.CLS_BitacoraBAL().GetBookStructure(AssemblyName);
            structure.Book.Name = CLS_BitacoraSAT_DAL.m_BookNameSAT;
            structure.Folder = CLS_BitacoraSAT_DAL.m_BookNameSAT;
            structure.Template.Description = CLS_BitacoraSAT_DAL.m_BookNameSAT;
            foreach (CLS_Template_Fields field in structure.Template.Fields)
                field.FieldName += "SAT";
            return structure;
        }

        /// <summary>Brings the log's book up to its template, the way the installer checks each book.</summary>
        public void AltergBitacora()
        {
            bool created = false;
            new CLS_Book().VerifyBookStruct(GetBookStructure(typeof(CLS_Bitacora_BAL).Assembly.GetName().Name), ref created);
        }

        /// <summary>
        /// The subset over the log's book, found by its code (book name and index) or created read-only when missing;
        /// null when the book is not registered.
        /// </summary>
        public CLS_SubsetInfo GetOrCreateBitacoraSubset(int Index)
        {
            string code = string.Format("{0} {1}", CLS_BitacoraSAT_DAL.m_BookNameSAT, Index);
            var subsetBAL = new CLS_SubSet();
            CLS_SubsetInfo entity = subsetBAL.GetSubSetConfiguration(code);
            if (entity != null)
                return entity;
            int bookId = new CLS_Book().GetId(CLS_BitacoraSAT_DAL.m_BookNameSAT);
            if (bookId <= 0)
                return null;
            entity = new CLS_SubsetInfo
            {
                Code = code, Title = "Bitácora de importación SAT", AllowEdit = false, AllowNew = false,
                DisplayExcelButton = true, DisplayPreviewButton = true, SourceId = bookId,
                SourceType = CLS_SubsetInfo.eSubSetSourceType.Bitacora
            };
            entity.Id = subsetBAL.Save(entity);
            return entity;
        }

        /// <summary>Stores the log entry: updated when it has an Id, else inserted. Returns its Id.</summary>
        public int Save(Facturak.Entity.CLS_BitacoraInfo BitacoraInfo)
        {
            if (BitacoraInfo.Id > 0)
            {
                dq.Update(BitacoraInfo);
                return BitacoraInfo.Id;
            }
            return dq.Insert(BitacoraInfo);
        }

        /// <summary>The log entry of the Id (the data class of the SAT log reads it); null when none.</summary>
        public Facturak.Entity.CLS_BitacoraInfo GetEntityObjects(int Id)
        {
            return dq.GetEntityObjects(Id);
        }

        /// <summary>
        /// One entry of the SAT log from the windows' events (an XML downloaded, a report published...), by the signed-in
        /// user, now, in the log of the signed-in project's book.
        /// </summary>
        public static int pushBitacoraSAT(string Evento, string FileName, string FullFileName, int IdgMaestra, string Message, string Origen, string XML)
        {
            return new CLS_Bitacora_BAL().Save(new Facturak.Entity.CLS_BitacoraInfo()
            {
                FechaDeEvento = System.DateTime.Now,
                Evento = Evento,
                Usuario = LORVAVEX.EVRERA.GLOBAL.gUsuario == null ? "Desconocido" : LORVAVEX.EVRERA.GLOBAL.gUsuario.Login,
                FileName = FileName,
                FullFileName = FullFileName,
                IdgMaestra = IdgMaestra,
                Message = Message,
                Origen = Origen,
                XML = XML
            });
        }
    }
}
