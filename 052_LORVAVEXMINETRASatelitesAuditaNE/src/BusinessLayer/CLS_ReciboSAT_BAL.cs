using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The payroll receipts downloaded from the SAT (book gRecibosSAT), written from its callers: eFacturasCore's
    /// receipts business class with the SAT book's name and column names (CLS_RecbioSATFieldNames).
    /// </summary>
    public class CLS_ReciboSAT_BAL : Facturak.Business.CLS_ReciboBAL
    {
        public const string BookNameSAT = "gRecibosSAT";
        private readonly CLS_RecbioSATFieldNames m_FieldNames = new CLS_RecbioSATFieldNames();

        public override string BookName
        {
            get { return BookNameSAT; }
        }

        public override Facturak.Entity.CLS_ReciboInfo.FieldNames FieldName
        {
            get { return m_FieldNames; }
        }

        /// <summary>The receipts book's fields, each under the SAT column of the same receipt field.</summary>
        public override CLS_Template_Field_Collection GetTemplateFieldCollection()
        {
            var baseNames = new Facturak.Entity.CLS_ReciboInfo.FieldNames();
            var satNames = new Dictionary<string, string>();
            foreach (var property in typeof(Facturak.Entity.CLS_ReciboInfo.FieldNames).GetProperties())
                satNames[(string)property.GetValue(baseNames, null)] = (string)property.GetValue(m_FieldNames, null);
            CLS_Template_Field_Collection fields = base.GetTemplateFieldCollection();
            foreach (CLS_Template_Fields field in fields)
            {
                string satName;
                if (satNames.TryGetValue(field.FieldName, out satName))
                    field.FieldName = satName;
            }
            return fields;
        }

        /// <summary>Whether the employee of the payroll receipt with the payroll key is unionised, as the receipt stores it; "" when no receipt has the key.</summary>
        public string GetSindicalizado(string ClaveNomina)
        {
            string tableName = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(BookNameSAT);
            if (string.IsNullOrEmpty(tableName))
                return string.Empty;
            System.Data.DataTable dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT {0} FROM {1} WHERE NUM_DOC > 0 AND {2} = @ClaveNomina",
                m_FieldNames.Sindicalizado, tableName, m_FieldNames.ClaveNomina), new System.Collections.Hashtable { { "@ClaveNomina", ClaveNomina } },
                string.IsNullOrEmpty(ConnectionString) ? PROCNASA.GLOBAL.CONFIG.SystemConnectionString : ConnectionString, 90);
            return dt.Rows.Count > 0 ? System.Convert.ToString(dt.Rows[0][0]) : string.Empty;
        }

        public override CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            CLS_BookStructure structure = base.GetBookStructure(AssemblyName);
            structure.Book.Name = BookNameSAT;
            structure.Template.Description = BookNameSAT;
            return structure;
        }

        /// <summary>
        /// The report of the payroll receipts imported from the SAT ("NominasImportadasSAT", which the program's
        /// option opens by name): the live rows of the SAT receipts book. Created once, refreshed while the report
        /// lets the installer update it; returns its Id.
        /// </summary>
        public int GetOrCreateReportReporteNominasImportadasSAT()
        {
            return CLS_gMaestraSAT_BAL.GetOrCreateSQLReport("NominasImportadasSAT", "Nóminas importadas del SAT.", BookNameSAT, "SELECT * FROM {0} WHERE NUM_DOC > 0");
        }
    }
}
