namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// Column names of the names of the groups of SAT CFDIs: each one the base name with the SAT suffix, as in the other SAT books; Id keeps NUM_DOC, the key column of every book.
    /// </summary>
    public class CLS_GruposNombresSATFieldNames : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GruposNombresInfo.FieldNames
    {
        public override string Id { get { return "NUM_DOC"; } }
        public override string Nombre { get { return "NombreSAT"; } }
        public override string Descripcion { get { return "DescripcionSAT"; } }
        public override string MesGrupo { get { return "MesGrupoSAT"; } }
        public override string AnioGrupo { get { return "AnioGrupoSAT"; } }
    }
}
