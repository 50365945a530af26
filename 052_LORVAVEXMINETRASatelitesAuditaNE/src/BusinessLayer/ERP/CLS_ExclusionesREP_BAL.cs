using System.Collections;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP
{
    /// <summary>
    /// The rules that leave documents out of the payments' reconciliation (CLS_ExclusionesREP_Info), written from the
    /// installer (ChkAuditaNET), which creates the book and adds its later columns, and from the rules' window (xERP170010),
    /// which lists the rules of a book, saves and deletes them.
    /// </summary>
    public class CLS_ExclusionesREP_BAL
    {
        public const string BookName = "ExclusionesREP";

        private static readonly string[] Columns = { "BookName", "Condicional", "Campo", "Operador", "Valor", "SQL", "Seccion", "Estatus" };

        private static string Connection => PROCNASA.GLOBAL.CONFIG.SystemConnectionString;

        private static string Table()
        {
            return new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = Connection }.GetHeaderTableName(BookName);
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Exclusiones de la conciliación de complementos de pago", Columns);
        }

        /// <summary>The columns added after the book's first version: those the table lacks are added.</summary>
        public void AlterColumns()
        {
            CLS_SATBookBuilder.AddMissingColumns(BookName, Columns);
        }

        /// <summary>The rules of the book, as the window's grid reads them (Estatus as "Activado" or "Desactivado").</summary>
        public DataTable Select(string RulesBookName)
        {
            string table = Table();
            if (string.IsNullOrEmpty(table))
                return new DataTable();
            return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format(
                "SELECT NUM_DOC, BookName, Condicional, Campo, Operador, Valor, SQL, Seccion, CASE WHEN Estatus = '1' THEN 'Activado' ELSE 'Desactivado' END AS Estatus FROM {0} WHERE NUM_DOC > 0 AND BookName = @BookName",
                table), new Hashtable { { "@BookName", RulesBookName } }, Connection, 90);
        }

        /// <summary>A rule without id is added, one with id updated; returns its id.</summary>
        public int Save(CLS_ExclusionesREP_Info Info)
        {
            List<CLS_FieldValues> values = new List<CLS_FieldValues>
            {
                new CLS_FieldValues("BookName", Info.BookName, FieldType.varchar),
                new CLS_FieldValues("Condicional", Info.condicional, FieldType.varchar),
                new CLS_FieldValues("Campo", Info.campo, FieldType.varchar),
                new CLS_FieldValues("Operador", Info.operador, FieldType.varchar),
                new CLS_FieldValues("Valor", Info.valor, FieldType.varchar),
                new CLS_FieldValues("SQL", Info.sql, FieldType.varchar),
                new CLS_FieldValues("Seccion", Info.seccion, FieldType.varchar),
                new CLS_FieldValues("Estatus", Info.Estatus ? "1" : "0", FieldType.varchar),
            };
            if (Info.Id > 0)
            {
                CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, values, null, Info.Id, Connection);
                return Info.Id;
            }
            return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, values, null, Connection);
        }

        /// <summary>Soft delete, as the library's other books: the rule's NUM_DOC turns negative.</summary>
        public void Borrar(int Id)
        {
            string table = Table();
            if (!string.IsNullOrEmpty(table))
                PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}", table, Id), Connection);
        }
    }
}
