using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The days whose SAT downloads are blocked (the columns of CLS_BloqueoDescargas_Info.FieldNames), written from the
    /// installer (ChkAuditaNET), which creates its book from GetBookStructure, and from the downloads (CLS_DownloadCFDIs,
    /// xANC510020, xANC510110), which count each day's downloads in its row and block the day at the SAT's limit.
    /// </summary>
    public class CLS_BloqueoDescargas_BAL
    {
        public const string BookName = "BloqueoDescargas";

        private readonly string ConnectionString;

        /// <summary>An empty connection string (as the callers pass) takes the system database's.</summary>
        public CLS_BloqueoDescargas_BAL(string ConnectionString)
        {
            this.ConnectionString = string.IsNullOrEmpty(ConnectionString) ? PROCNASA.GLOBAL.CONFIG?.SystemConnectionString : ConnectionString;
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Bloqueo de descargas", "Dia:FECHA", "Bloqueado:SINO", "Mensaje", "TotalDescargados:NUMERO");
        }

        private CLS_BloqueoDescargas_Info Get(string Where, Hashtable Parameters)
        {
            string table = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
            if (string.IsNullOrEmpty(table))
                return null;
            DataTable dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(
                string.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 AND {1} ORDER BY NUM_DOC DESC", table, Where), Parameters, ConnectionString, 90);
            if (dt.Rows.Count == 0)
                return null;
            DataRow row = dt.Rows[0];
            return new CLS_BloqueoDescargas_Info
            {
                ID = Convert.ToInt32(row[CLS_BloqueoDescargas_Info.FieldNames.ID]),
                Dia = Convert.ToDateTime(row[CLS_BloqueoDescargas_Info.FieldNames.Dia]),
                Bloqueado = row[CLS_BloqueoDescargas_Info.FieldNames.Bloqueado] != DBNull.Value && Convert.ToBoolean(row[CLS_BloqueoDescargas_Info.FieldNames.Bloqueado]),
                Mensaje = Convert.ToString(row[CLS_BloqueoDescargas_Info.FieldNames.Mensaje]),
                TotalDescargados = row[CLS_BloqueoDescargas_Info.FieldNames.TotalDescargados] == DBNull.Value ? 0 : Convert.ToInt32(row[CLS_BloqueoDescargas_Info.FieldNames.TotalDescargados])
            };
        }

        public CLS_BloqueoDescargas_Info GetEntityObject(int Id)
        {
            return Get("NUM_DOC = @Id", new Hashtable { { "@Id", Id } });
        }

        /// <summary>The row of the day; null while the day has none.</summary>
        public CLS_BloqueoDescargas_Info GetEntityObjectByDay(DateTime Day)
        {
            return Get("Dia >= @Dia AND Dia < @Siguiente", new Hashtable { { "@Dia", Day.Date }, { "@Siguiente", Day.Date.AddDays(1) } });
        }

        /// <summary>A day without id is added, one with id updated; returns its id.</summary>
        public int Save(CLS_BloqueoDescargas_Info Info)
        {
            List<CLS_FieldValues> values = new List<CLS_FieldValues>
            {
                new CLS_FieldValues(CLS_BloqueoDescargas_Info.FieldNames.Dia, Info.Dia.ToString("yyyy-MM-dd"), FieldType.Date),
                new CLS_FieldValues(CLS_BloqueoDescargas_Info.FieldNames.Bloqueado, Info.Bloqueado ? "1" : "0", FieldType.bit),
                new CLS_FieldValues(CLS_BloqueoDescargas_Info.FieldNames.Mensaje, Info.Mensaje ?? string.Empty, FieldType.varchar),
                new CLS_FieldValues(CLS_BloqueoDescargas_Info.FieldNames.TotalDescargados, Info.TotalDescargados.ToString(), FieldType.Number),
            };
            if (Info.ID > 0)
            {
                CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, values, null, Info.ID, ConnectionString);
                return Info.ID;
            }
            return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, values, null, ConnectionString);
        }
    }
}
