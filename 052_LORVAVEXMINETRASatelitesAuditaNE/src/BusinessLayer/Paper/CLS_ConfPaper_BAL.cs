using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper
{
    /// <summary>
    /// Paper's settings (one row of the book ConfPaper, the columns of CLS_ConfPaper_Info), written from the installer
    /// (ChkAuditaNET), which creates the book and its row, and from Paper's windows (xANP100010, 14, 15, 17), which read and
    /// save them.
    /// </summary>
    public class CLS_ConfPaper_BAL
    {
        public const string BookName = "ConfPaper";

        private static readonly string[] Texts = { "DirectorioSAP", "DirectorioProcesados", "DirectorioErrores", "DirectorioB2B", "DirectorioProcesadosB2B", "DirectorioErroresB2B" };
        private static readonly string[] Days = { "TodoslosDias", "Lunes", "Martes", "Miercoles", "Jueves", "Viernes", "Sabado", "Domingo" };

        private static string Connection => PROCNASA.GLOBAL.CONFIG.SystemConnectionString;

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            List<string> fields = new List<string>(Texts) { "MargenError:NUMERO", "MargenErrorDocto:NUMERO", "HoraProgramada:FECHA", "IntervalTask:NUMERO" };
            foreach (string day in Days)
                fields.Add(day + ":SINO");
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Configuración de Paper", fields.ToArray());
        }

        /// <summary>The settings' row, added empty while the book has none.</summary>
        public void FillDefaultDAtabase()
        {
            if (GetGeneralConfigInfo() == null)
                Save(new CLS_ConfPaper_Info { HoraProgramada = DateTime.Today });
        }

        /// <summary>The settings; null while the book or its row is missing.</summary>
        public CLS_ConfPaper_Info GetGeneralConfigInfo()
        {
            string table = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = Connection }.GetHeaderTableName(BookName);
            if (string.IsNullOrEmpty(table))
                return null;
            DataTable dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 ORDER BY NUM_DOC", table), Connection);
            if (dt.Rows.Count == 0)
                return null;
            DataRow row = dt.Rows[0];
            Func<string, string> text = c => row[c] == DBNull.Value ? string.Empty : Convert.ToString(row[c]);
            Func<string, bool> yes = c => row[c] != DBNull.Value && (text(c) == "1" || text(c).Equals("true", StringComparison.OrdinalIgnoreCase));
            Func<string, decimal> number = c => row[c] == DBNull.Value ? 0 : Convert.ToDecimal(row[c], CultureInfo.InvariantCulture);
            return new CLS_ConfPaper_Info
            {
                Id = Convert.ToInt32(row["NUM_DOC"]),
                DirectorioSAP = text("DirectorioSAP"), DirectorioProcesados = text("DirectorioProcesados"), DirectorioErrores = text("DirectorioErrores"),
                DirectorioB2B = text("DirectorioB2B"), DirectorioProcesadosB2B = text("DirectorioProcesadosB2B"), DirectorioErroresB2B = text("DirectorioErroresB2B"),
                MargenError = number("MargenError"), MargenErrorDocto = number("MargenErrorDocto"),
                TodoslosDias = yes("TodoslosDias"), Lunes = yes("Lunes"), Martes = yes("Martes"), Miercoles = yes("Miercoles"), Jueves = yes("Jueves"),
                Viernes = yes("Viernes"), Sabado = yes("Sabado"), Domingo = yes("Domingo"),
                HoraProgramada = row["HoraProgramada"] == DBNull.Value ? DateTime.MinValue : Convert.ToDateTime(row["HoraProgramada"]),
                IntervalTask = (int)number("IntervalTask")
            };
        }

        /// <summary>Settings without id are added, with id updated; returns the id.</summary>
        public int Save(CLS_ConfPaper_Info Info)
        {
            bool[] days = { Info.TodoslosDias, Info.Lunes, Info.Martes, Info.Miercoles, Info.Jueves, Info.Viernes, Info.Sabado, Info.Domingo };
            string[] texts = { Info.DirectorioSAP, Info.DirectorioProcesados, Info.DirectorioErrores, Info.DirectorioB2B, Info.DirectorioProcesadosB2B, Info.DirectorioErroresB2B };
            List<CLS_FieldValues> values = new List<CLS_FieldValues>();
            for (int i = 0; i < Texts.Length; i++)
                values.Add(new CLS_FieldValues(Texts[i], texts[i] ?? string.Empty, FieldType.varchar));
            for (int i = 0; i < Days.Length; i++)
                values.Add(new CLS_FieldValues(Days[i], days[i] ? "1" : "0", FieldType.bit));
            values.Add(new CLS_FieldValues("MargenError", Info.MargenError.ToString(CultureInfo.InvariantCulture), FieldType.Number));
            values.Add(new CLS_FieldValues("MargenErrorDocto", Info.MargenErrorDocto.ToString(CultureInfo.InvariantCulture), FieldType.Number));
            values.Add(new CLS_FieldValues("HoraProgramada", Info.HoraProgramada.ToString("yyyy-MM-dd HH:mm:ss"), FieldType.Date));
            values.Add(new CLS_FieldValues("IntervalTask", Info.IntervalTask.ToString(), FieldType.Number));
            if (Info.Id > 0)
            {
                CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, values, null, Info.Id, Connection);
                return Info.Id;
            }
            return Info.Id = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, values, null, Connection);
        }
    }
}
