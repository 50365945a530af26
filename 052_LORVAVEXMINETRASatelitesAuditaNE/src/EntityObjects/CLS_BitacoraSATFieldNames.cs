namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// Column names of the SAT import log (book gBitacoraSAT): each one the base column with the SAT suffix, as the SAT
    /// loader writes them; the key stays NUM_DOC.
    /// </summary>
    public class CLS_BitacoraSATFieldNames : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_BitacoraInfo.FieldNames
    {
        public override string Id { get { return "NUM_DOC"; } }
        public override string FechaImportacion { get { return "FechaImportacionSAT"; } }
        public override string FileName { get { return "FileNameSAT"; } }
        public override string FullFileName { get { return "FullFileNameSAT"; } }
        public override string XML { get { return "XMLSAT"; } }
        public override string Message { get { return "MessageSAT"; } }
        public override string IdgMaestra { get { return "IdgMaestraSAT"; } }
        public override string Origen { get { return "OrigenSAT"; } }
        public override string Usuario { get { return "gUsuarioSAT"; } }
        public override string Evento { get { return "EventoSAT"; } }
        public override string FechaDeEvento { get { return "FechaDeEventoSAT"; } }
        public override string SolicitudId { get { return "SolicitudIdSAT"; } }
    }
}
