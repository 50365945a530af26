/*
 * Holds the shared state and helpers of a partial importer for SAT CFDI XML files: flags for
 * download, search and import progress, per-book datasets for automatic import of clients,
 * suppliers, workers and products, batch limits and progress counters. The process constructor
 * resolves the connection string, stores the session id, then reads the first row returned by
 * CargarStatusProcesos and starts either the bulk or the overwrite import depending on its
 * Overwrite column. The helpers wait for a downloaded file to become readable, join UUIDs into a
 * quoted list and wrap an emptied table as a named book.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using Syscfdi_40;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Windows.Forms;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    partial class CLS_ImportarCFDISAT
    {
        #region Property's

        private int SesionId;
        private bool TerminoDescargas;
        private bool TerminoBusqueda;
        private bool TerminoImportacion;
        private bool XMLImportado;
        private bool AutoImmportClient;
        private bool AutoImmportSupplier;
        private bool AutoImmportTrabajador;
        private bool AutoImmportProduct;
        private bool AutoImportSupplierProduct;
        private bool AutoImportTrabajadorProduct;
        private CoreFoundation.eBook.BusinessLayer.CLS_BookDataset ClientsDataset;
        private CoreFoundation.eBook.BusinessLayer.CLS_BookDataset SuppliersDataset;
        private CoreFoundation.eBook.BusinessLayer.CLS_BookDataset TrabajadorDataset;
        private CoreFoundation.eBook.BusinessLayer.CLS_BookDataset ProductDataset;
        private CoreFoundation.eBook.BusinessLayer.CLS_BookDataset SupplierProductDataset;
        private CoreFoundation.eBook.BusinessLayer.CLS_BookDataset TrabajadorProductDataset;
        private int ContFilesProcessed;
        private CLS_UtilImport UtilImport;
        private bool ExpiredTime;
        private int DataSetCounter;
        private CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA gMaestraDAl = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
        private CLS_GeneralConfig_BAL ConfGeneralBAL = new CLS_GeneralConfig_BAL();
        private CLS_GeneralConfig_Info ConfGeneralInfo = new CLS_GeneralConfig_Info();
        private string FacturasEmitidasDir = string.Empty;
        private string FacturasRecibidasDir = string.Empty;
        private string RetencionesEmitidasDir = string.Empty;
        private string RetencionesRecibidasDir = string.Empty;
        private DataTable dt = new DataTable();
        private string XmlEnProceso = string.Empty;
        private string UUIDActivo = string.Empty;
        private string UUIDFile = string.Empty;
        private string ErrorMssg = string.Empty;
        private string Comments = string.Empty;
        private int MaxFilesByBulk = 300;
        private int MaxFilesForProcess = 1000;
        private string MssgProcessNew = "ProcesoImportacionNuevo";
        #endregion
        #region Property's
        public string ConnectionString { get; set; }
        public string ExecutionPath { get; set; } = Environment.CurrentDirectory;
        #endregion
        #region Loading progress controll
        private double ProgressAmount;
        private double ProgressCounter;
        private double ProgressCounterBack;
        #endregion
        /// <summary>
        /// This is the Windows Forms timer, whose Tick is raised through the message loop, so
        /// WaitToReady also keeps its own clock deadline.
        /// </summary>
        Timer ReadyTimer = new Timer();
        #region constructors

        public CLS_ImportarCFDISAT(int ProcessId, int T)
        {
            ReadyTimer.Tick += ReadyTimer_Tick;
            // No property has been set yet inside the constructor, so the global system connection
            // string is used here.
            if (string.IsNullOrEmpty(this.ConnectionString))
            {
                this.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            }
            SesionId = ProcessId;
            // Rows[0] assumes the status table has at least one row. T equal to 0 selects CFDI
            // type 0, and any other value selects type 1.
            if (Convert.ToBoolean(this.CargarStatusProcesos().Rows[0]["Overwrite"]) == false)
                ImportXMLSAT_Bulk((CLS_SATProcess.CFDIType)(T == 0 ? 0 : 1));
            else
                ImportXMLSAT_Overwrite((CLS_SATProcess.CFDIType)(T == 0 ? 0 : 1));
        }

        #endregion

        /// <summary>
        /// This constructor runs no import, leaves ConnectionString unset and does not attach the
        /// timer's Tick handler.
        /// </summary>
        public CLS_ImportarCFDISAT()
        {

        }

        #region utils
        private string WaitToReady(string FileName)
        {
            ExpiredTime = false;
            // With a 10000 ms interval, the deadline falls ten seconds after the wait begins.
            ReadyTimer.Interval = 10000;
            ReadyTimer.Start();
            DateTime deadline = DateTime.Now.AddMilliseconds(ReadyTimer.Interval);
            bool goOn = true;
            // Any exception from opening the file is swallowed and the loop retries at once, so a
            // file that stays locked keeps this loop spinning until the ten seconds have passed.
            while (goOn)
            {
                try
                {
                    // Either the timer's Tick or the clock deadline can end the wait, whichever is
                    // noticed first.
                    if (ExpiredTime || DateTime.Now >= deadline)
                        return "Por error del SAT, el archivo no se descargó.";
                    if (!File.Exists(FileName))
                        return "Por error del SAT, el archivo no se descargó.";
                    // The stream is opened and closed only to test that the file can be read.
                    // Success ends the loop and returns an empty string.
                    FileStream s = File.OpenRead(FileName);
                    goOn = false;
                    s.Close();
                }
                catch { }
            }
            ReadyTimer.Stop();
            return string.Empty;
        }

        private void ReadyTimer_Tick(object sender, EventArgs e)
        {
            // Stopping the timer here makes it fire only once for each wait.
            ExpiredTime = true;
            ReadyTimer.Stop();
        }

        /// <summary>
        /// For a list holding a and b, ret grows to ",'a'" and then ",'a','b'", and dropping the
        /// leading comma gives "'a','b'". An empty list returns an empty string.
        /// </summary>
        private string GetUUIDsAsString(List<string> ls)
        {
            string ret = string.Empty;
            if (ls.Count == 0)
                return string.Empty;
            foreach (string s in ls)
            {
                ret = string.Format("{0},'{1}'", ret, s);
            }
            return ret.Substring(1, ret.Length - 1);
        }

        private CLS_SATProcess_DAL.SATBooks AddDTToProcess(DataTable dt, string BookName)
        {
            CLS_SATProcess_DAL.SATBooks ret = new CLS_SATProcess_DAL.SATBooks();

            ret.DataContent = dt;
            // DataContent refers to the same DataTable the caller passed, so clearing rows here
            // empties the caller's table too and keeps only its columns.
            ret.DataContent.Rows.Clear();
            ret.BookName = BookName;
            return ret;
        }
        #endregion
    }
}
