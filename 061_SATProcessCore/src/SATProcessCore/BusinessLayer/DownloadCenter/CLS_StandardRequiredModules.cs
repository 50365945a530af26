/*
 * Makes sure the RequiredModules table holds a fixed set of pairs, each linking a document key to
 * a module name. CreateRequiredModulesDefault loads the table into a CLS_BookDataset, adds a row
 * to its in-memory HeaderTable for each missing pair, and writes all additions with one Update at
 * the end.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.BusinessLayer.DownloadCenter.Interfaces;
using System;

namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    public class CLS_StandardRequiredModules
    {
        /// <summary>
        /// Set only by the first constructor. The parameterless constructor leaves it null.
        /// </summary>
        public IRequiredModules RequiredModules;

        public CLS_StandardRequiredModules(IRequiredModules RequiredModules)
        {
            this.RequiredModules = RequiredModules;
        }

        public CLS_StandardRequiredModules()
        {
        }

        #region CreateRequiredModulesDefault
        public void CreateRequiredModulesDefault()
        {
            try
            {
                // The filter string goes to CLS_BookDataset as given. The pair checks below see
                // only the rows it loads plus the rows added during this call.
                CLS_BookDataset RequiredModulesData = new("RequiredModules", "num_doc > 0");


                // DataTable.Select returns the rows that match both conditions. A pair is added
                // only when none match, so a pair that was already loaded is not added again.
                if (RequiredModulesData.HeaderTable.Select("DocumentKey = 'CD_METADATOS' AND ModuleName = 'AuditaNET'").Length == 0)
                {
                    System.Data.DataRow RequiredModulesRow = RequiredModulesData.HeaderTable.NewRow();
                    RequiredModulesRow["DocumentKey"] = "CD_METADATOS";
                    RequiredModulesRow["ModuleName"] = "AuditaNET";
                    RequiredModulesData.HeaderTable.Rows.Add(RequiredModulesRow);
                }



                if (RequiredModulesData.HeaderTable.Select("DocumentKey = 'CD_CFDI' AND ModuleName = 'AuditaNET'").Length == 0)
                {
                    System.Data.DataRow RequiredModulesRow = RequiredModulesData.HeaderTable.NewRow();
                    RequiredModulesRow["DocumentKey"] = "CD_CFDI";
                    RequiredModulesRow["ModuleName"] = "AuditaNET";
                    RequiredModulesData.HeaderTable.Rows.Add(RequiredModulesRow);
                }



                if (RequiredModulesData.HeaderTable.Select("DocumentKey = 'CD_CFDI' AND ModuleName = 'CancelaNET'").Length == 0)
                {
                    System.Data.DataRow RequiredModulesRow = RequiredModulesData.HeaderTable.NewRow();
                    RequiredModulesRow["DocumentKey"] = "CD_CFDI";
                    RequiredModulesRow["ModuleName"] = "CancelaNET";
                    RequiredModulesData.HeaderTable.Rows.Add(RequiredModulesRow);
                }



                // No check is made that a document type exists for a key. These last two keys are
                // not among those created by CreateDocumentsDefault.
                if (RequiredModulesData.HeaderTable.Select("DocumentKey = 'CD_SITUACION_FISCAL' AND ModuleName = 'BuzonTributario'").Length == 0)
                {
                    System.Data.DataRow RequiredModulesRow = RequiredModulesData.HeaderTable.NewRow();
                    RequiredModulesRow["DocumentKey"] = "CD_SITUACION_FISCAL";
                    RequiredModulesRow["ModuleName"] = "BuzonTributario";
                    RequiredModulesData.HeaderTable.Rows.Add(RequiredModulesRow);
                }



                if (RequiredModulesData.HeaderTable.Select("DocumentKey = 'CD_OPINION_DE_CUMPLIMIENTO' AND ModuleName = 'BuzonTributario'").Length == 0)
                {
                    System.Data.DataRow RequiredModulesRow = RequiredModulesData.HeaderTable.NewRow();
                    RequiredModulesRow["DocumentKey"] = "CD_OPINION_DE_CUMPLIMIENTO";
                    RequiredModulesRow["ModuleName"] = "BuzonTributario";
                    RequiredModulesData.HeaderTable.Rows.Add(RequiredModulesRow);
                }



                // New rows exist only in HeaderTable until this single Update, and an exception
                // before it skips the write.
                RequiredModulesData.Update();
            }
            catch (Exception ex)
            {
                // Only the message survives the rewrap, prefixed with the method name.
                throw new Exception("CreateRequiredModulesDefault: " + ex.Message);
            }
        }
        #endregion
    }
}
