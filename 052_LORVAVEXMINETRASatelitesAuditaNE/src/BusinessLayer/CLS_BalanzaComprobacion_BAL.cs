using System.Collections;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The trial balance of the electronic accounting sent to the SAT, written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_BalanzaComprobacion_BAL
    {
        public const string BookName = "BalanzaComprobacion";

        private static string Connection
        {
            get { return PROCNASA.GLOBAL.CONFIG.SystemConnectionString; }
        }

        /// <summary>Removes the accounts of the year and month (AuditaNET replaces them with the ones of a newer file).</summary>
        public void Delete(int Anio, string Mes)
        {
            string table = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = Connection }.GetHeaderTableName(BookName);
            Hashtable parameters = new Hashtable { { "@Anio", Anio }, { "@Mes", int.Parse(Mes) } };
            PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("DELETE FROM {0} WHERE NUM_DOC > 0 AND Anio = @Anio AND Mes = @Mes", table), parameters, Connection, 90);
        }

        /// <summary>Adds one row a account of the file, with its year, month and RFC; returns how many.</summary>
        public int Save(EntityObjects.CLS_BalanzaComprobacion_v1_3.Balanza Info)
        {
            if (Info == null || Info.Ctas == null)
                return 0;
            foreach (var cta in Info.Ctas)
            {
                List<CLS_FieldValues> values = new List<CLS_FieldValues>();
                values.Add(new CLS_FieldValues("RFC", Info.RFC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                values.Add(new CLS_FieldValues("Anio", Info.Anio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number));
                values.Add(new CLS_FieldValues("Mes", int.Parse(Info.Mes), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number));
                values.Add(new CLS_FieldValues("TipoEnvio", Info.TipoEnvio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                values.Add(new CLS_FieldValues("NumCta", cta.NumCta, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                values.Add(new CLS_FieldValues("SaldoIni", cta.SaldoIni, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number));
                values.Add(new CLS_FieldValues("Debe", cta.Debe, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number));
                values.Add(new CLS_FieldValues("Haber", cta.Haber, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number));
                values.Add(new CLS_FieldValues("SaldoFin", cta.SaldoFin, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number));
                CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, values, null, Connection);
            }
            return Info.Ctas.Count;
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Balanza de comprobación de la contabilidad electrónica", "RFC", "Anio:NUMERO", "Mes:NUMERO", "TipoEnvio", "NumCta", "SaldoIni:NUMERO", "Debe:NUMERO", "Haber:NUMERO", "SaldoFin:NUMERO");
        }

        /// <summary>The report "BalanzaComprobacion": balanza de comprobación del año y mes.</summary>
        public int GetOrCreateReportBalanzaComprobacion()
        {
            return CLS_SATBookBuilder.GetOrCreateReport("BalanzaComprobacion", "balanza de comprobación del año y mes",
                "SELECT RFC, Anio, Mes, TipoEnvio, NumCta, SaldoIni, Debe, Haber, SaldoFin FROM BalanzaComprobacion WHERE NUM_DOC > 0 AND Anio = @ANIO AND Mes = @MES ORDER BY NumCta",
                new List<CLS_ReportQuestionInfo> { CLS_SATBookBuilder.Question("@ANIO", "Año: ", "NUMERO"), CLS_SATBookBuilder.Question("@MES", "Mes: ", "NUMERO") });
        }
    }
}
