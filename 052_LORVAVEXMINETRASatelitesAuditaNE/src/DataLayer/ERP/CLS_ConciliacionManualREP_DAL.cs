using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP
{
    /// <summary>
    /// The book of the payments reconciled by hand, written from the payments' reconciliation (CLS_PagoConciliado_DAL), which
    /// looks a forced payment up, deletes it and logs it again as deleted.
    /// </summary>
    public class CLS_ConciliacionManualREP_DAL
    {
        public const string BookName = "ConciliacionManualREP";

        public string ConnectionString { get; set; } = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString;

        private string HeaderTableName()
        {
            return new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
        }

        /// <summary>The last row of the payment (document number and UUID) with the action; null when none.</summary>
        public CLS_ConciliacionManualREP_Info GetEntityObjectByNoDocumentoPago(string NoDocumentoPago, string UUID, string Accion)
        {
            string table = HeaderTableName();
            if (string.IsNullOrEmpty(table))
                return null;
            Hashtable parameters = new Hashtable { { "@NoDocumentoPago", NoDocumentoPago }, { "@UUID", UUID }, { "@Accion", Accion } };
            DataTable dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format(
                "SELECT * FROM {0} WHERE NUM_DOC > 0 AND NoDocumentoPago = @NoDocumentoPago AND UUID = @UUID AND Accion = @Accion ORDER BY NUM_DOC DESC", table),
                parameters, ConnectionString, 90);
            if (dt.Rows.Count == 0)
                return null;
            DataRow row = dt.Rows[0];
            return new CLS_ConciliacionManualREP_Info
            {
                Id = Convert.ToInt32(row["NUM_DOC"]), NoDocumentoPago = Convert.ToString(row["NoDocumentoPago"]), UUID = Convert.ToString(row["UUID"]),
                Descripcion = Convert.ToString(row["Descripcion"]), MensajeAnterior = Convert.ToString(row["MensajeAnterior"]),
                ErrorAnterior = Convert.ToString(row["ErrorAnterior"]), Accion = Convert.ToString(row["Accion"])
            };
        }

        /// <summary>Every action taken on the payment (document number and UUID), newest first.</summary>
        public DataTable GetHistorial(string NoDocumentoPago, string UUID)
        {
            string table = HeaderTableName();
            if (string.IsNullOrEmpty(table))
                return new DataTable();
            Hashtable parameters = new Hashtable { { "@NoDocumentoPago", NoDocumentoPago }, { "@UUID", UUID } };
            return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format(
                "SELECT NoDocumentoPago, UUID, Accion, Descripcion, MensajeAnterior, ErrorAnterior, FHA_ALTA, USUARIO FROM {0} WHERE NoDocumentoPago = @NoDocumentoPago AND UUID = @UUID ORDER BY FHA_ALTA DESC", table),
                parameters, ConnectionString, 90);
        }

        public int Insert(CLS_ConciliacionManualREP_Info Info)
        {
            List<CLS_FieldValues> columns = new List<CLS_FieldValues>
            {
                new CLS_FieldValues("NoDocumentoPago", Info.NoDocumentoPago, FieldType.varchar),
                new CLS_FieldValues("UUID", Info.UUID, FieldType.varchar),
                new CLS_FieldValues("Descripcion", Info.Descripcion, FieldType.varchar),
                new CLS_FieldValues("MensajeAnterior", Info.MensajeAnterior, FieldType.varchar),
                new CLS_FieldValues("ErrorAnterior", Info.ErrorAnterior, FieldType.varchar),
                new CLS_FieldValues("Accion", Info.Accion, FieldType.varchar),
            };
            return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, columns, null, ConnectionString);
        }

        /// <summary>Soft delete, as the other books of the library: the row's NUM_DOC turns negative.</summary>
        public int Delete(int Id)
        {
            string table = HeaderTableName();
            if (string.IsNullOrEmpty(table))
                return 0;
            return PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(string.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}", table, Id), ConnectionString);
        }
    }
}
