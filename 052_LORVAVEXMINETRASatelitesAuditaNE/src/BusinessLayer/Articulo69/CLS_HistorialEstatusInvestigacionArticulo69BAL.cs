using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69
{
    /// <summary>
    /// The log of the changes of investigation status of the article 69 lists, written from the installer (ChkAuditaNET),
    /// which creates its book from GetBookStructure, and from the article 69 window (xANP200111), which saves one entry
    /// for each RFC whose status it changes (the fields of CLS_HistorialEstatusInvestigacionArticulo69Info) and shows the
    /// entries of the marked RFCs (the columns its result control reads).
    /// </summary>
    public class CLS_HistorialEstatusInvestigacionArticulo69BAL
    {
        public const string BookName = "HistorialEstatusInvestigacionArticulo69";

        public string ConnectionString { get; set; } = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString;

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Historial de estatus de investigación del artículo 69", "RFC", "Estatus", "Tipo", "Comentarios", "FechaModificacionEstatus:FECHA", "Origen");
        }

        /// <summary>Adds the entry; 0 while the book is not installed.</summary>
        public int Save(CLS_HistorialEstatusInvestigacionArticulo69Info Info)
        {
            if (string.IsNullOrEmpty(new CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName)))
                return 0;
            List<CLS_FieldValues> values = new List<CLS_FieldValues>
            {
                new CLS_FieldValues("RFC", Info.RFC ?? string.Empty, ModEnums.FieldType._STRING),
                new CLS_FieldValues("Estatus", Info.Estatus ?? string.Empty, ModEnums.FieldType._STRING),
                new CLS_FieldValues("Tipo", Info.Tipo ?? string.Empty, ModEnums.FieldType._STRING),
                new CLS_FieldValues("Comentarios", Info.Comentarios ?? string.Empty, ModEnums.FieldType._STRING),
                new CLS_FieldValues("FechaModificacionEstatus", Info.FechaModificacionEstatus.ToString(), ModEnums.FieldType._DATE),
                new CLS_FieldValues("Origen", Info.Origen ?? string.Empty, ModEnums.FieldType._STRING)
            };
            Info.Id = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, values, null, ConnectionString);
            return Info.Id;
        }

        /// <summary>
        /// The entries of the RFCs, newest first (RFC, UltimoUsuario, ESTATUS, TIPO, Comentarios, FechaModificacionEstatus).
        /// RFCs is the window's list of quoted RFCs ('A','B'); each one is passed as a parameter.
        /// </summary>
        public DataTable GetHistorialEmpresas(string RFCs)
        {
            string table = new CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
            if (string.IsNullOrEmpty(table))
                return new DataTable();
            Hashtable parameters = new Hashtable();
            List<string> names = new List<string>();
            foreach (string rfc in RFCs.Split(new[] { "','" }, StringSplitOptions.None))
            {
                string name = "@RFC" + names.Count;
                names.Add(name);
                parameters.Add(name, rfc.Trim('\'').Replace("''", "'"));
            }
            return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format(
                "SELECT RFC, USUARIO AS UltimoUsuario, Estatus AS ESTATUS, Tipo AS TIPO, Comentarios, FechaModificacionEstatus FROM {0} WHERE NUM_DOC > 0 AND RFC IN ({1}) ORDER BY FHA_ALTA DESC",
                table, string.Join(",", names)), parameters, ConnectionString, 30);
        }
    }
}
