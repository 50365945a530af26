/*
 * Sets up and runs an import of SAT CFDI XML files for one process session, and holds the shared
 * state for that import: completion flags, auto-import switches, book datasets, directory paths,
 * counters and the current UUID and error text. The numbered constructor reads the process status
 * and either starts a bulk import or hands the whole job to the v2 importer's web import.
 * WaitToReady polls a downloaded file until it can be opened or ten seconds pass. GetUUIDsAsString
 * and AddDTToProcess build a quoted UUID list and an emptied book table for the data layer.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using ConnectorSATCore;
using System.IO;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using static LORVAVEX.EVRERA.GLOBAL;


namespace AuditaNET.Classes
{

    partial class CLS_ImportarCFDISAT
    {
        /// <summary>
        /// Process id taken from the constructor; the parameterless constructor leaves it at 0.
        /// </summary>
        private int SesionId;

        private Boolean TerminoDescargas;
        private Boolean TerminoBusqueda;
        private Boolean TerminoImportacion;
        private Boolean XMLImportado;


        private Boolean AutoImmportClient;
        private Boolean AutoImmportSupplier;
        private Boolean AutoImmportTrabajador;

        private Boolean AutoImmportProduct;
        private Boolean AutoImportSupplierProduct;
        private Boolean AutoImportTrabajadorProduct;

        public string ConnectionString { get; set; }

        CLS_BookDataset ClientsDataset;
        CLS_BookDataset SuppliersDataset;
        CLS_BookDataset TrabajadorDataset;

        CLS_BookDataset ProductDataset;
        CLS_BookDataset SupplierProductDataset;
        CLS_BookDataset TrabajadorProductDataset;

        int ContFilesProcessed;


        CLS_MAESTRA gMaestraDAl = new CLS_MAESTRA();
        CLS_GeneralConfig_BAL ConfGeneralBAL = new CLS_GeneralConfig_BAL();
        CLS_GeneralConfig_Info ConfGeneralInfo = new CLS_GeneralConfig_Info();

        string FacturasEmitidasDir = string.Empty;
        string FacturasRecibidasDir = string.Empty;
        string RetencionesEmitidasDir = string.Empty;
        string RetencionesRecibidasDir = string.Empty;

        DataTable dt = new DataTable();

        string XmlEnProceso = string.Empty ;
        string UUIDActivo = string.Empty;
        string UUIDFile = string.Empty;
        string ErrorMssg = String.Empty ;
        string Comments = String.Empty;

        int MaxFilesByBulk = 300;
        int MaxFilesForProcess = 1000;

		string MssgProcessNew = "ProcesoImportacionNuevo";

        ///Mensajes de error
        string OmiteNominas = "Comprobante no permitido";

        CLS_UtilImport UtilImport;

        Timer ReadyTimer = new Timer();
        Boolean ExpiredTime;

        int DataSetCounter;

        public CLS_ImportarCFDISAT(int ProcessId, int T)
        {
            // The Tick handler must be wired before any WaitToReady call, or ExpiredTime is never
            // set by the timer.
            ReadyTimer.Tick += new EventHandler(ReadyTimer_Tick);

            // Nothing has set the property yet at this point, so it always takes the system
            // connection string before the status query below.
            if (string.IsNullOrEmpty(ConnectionString))
                ConnectionString = CONFIG.SystemConnectionString;

            SesionId = ProcessId;

            // Only the first status row's Overwrite value is read. When it is false, T of 0 maps
            // to type 0 and any other T, such as 2, maps to 1. When it is true, the v2 importer
            // receives the raw T instead.
            if (!Convert.ToBoolean(CargarStatusProcesos().Rows[0]["Overwrite"]))
                ImportXMLSAT_Bulk((CLS_SATProcess.CFDIType)(T==0?0:1));                
            else
                new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_ImportarCFDISATv2(ConnectionString).ImportWeb(ProcessId, T);
            
        }

        /// <summary>
        /// Leaves the timer's Tick unwired and SesionId at 0.
        /// </summary>
        public CLS_ImportarCFDISAT()
        {
           

        }


        

        

        private string WaitToReady(string FileName)
        {

            ExpiredTime = false;

            
            ReadyTimer.Interval = 10000; //10 seg
            ReadyTimer.Start();
            DateTime Limite = DateTime.Now.AddMilliseconds(ReadyTimer.Interval);
            Boolean ThereIs = true;

            while (ThereIs)
            {
                try
                {
                    // The wall-clock deadline ends the wait on its own, even if the timer's Tick
                    // never runs during this loop.
                    if (ExpiredTime || DateTime.Now >= Limite)
                    {
                        return "Por error del SAT, el archivo no se descargó.";
                    }

                    // A missing file returns the same SAT error at once instead of waiting out the
                    // deadline.
                    if (!File.Exists(FileName))
                    {
                        return "Por error del SAT, el archivo no se descargó.";
                    }

                    // A successful open means the file is readable; any exception is swallowed by
                    // the catch below and the loop retries.
                    FileStream FS = File.OpenRead(FileName);
                    ThereIs = false;
                    FS.Close();
                }
                catch
                {

                }

            }

            ReadyTimer.Stop();
            return string.Empty;
        }

        private void ReadyTimer_Tick(object sender, EventArgs e)
        {
            
            ExpiredTime = true;

            // Stopping the timer here keeps it from firing again after the first expiry.
            ReadyTimer.Stop();

        }

        private string GetUUIDsAsString(List<string> ls)
        {
            string UUIDs = string.Empty;
            if (ls.Count == 0)
            {
                return string.Empty;
            }
            else
            {
                foreach (string s in ls)
                {
                    // A null UUID formats as an empty value. For example, the UUIDs "a" and "b'c"
                    // build ",'a','b''c'", with each quote doubled for SQL.
                    UUIDs = string.Format("{0},'{1}'", UUIDs, s == null ? s : s.Replace("'", "''"));
                }

                // Drops the leading comma, so the result is "'a','b''c'".
                return UUIDs.Substring(1, UUIDs.Length - 1);
            }
        }

        private CLS_SATProcess_DAL.SATBooks AddDTToProcess(DataTable dt, string BookName)
        {

            CLS_SATProcess_DAL.SATBooks SB;

            SB = default(CLS_SATProcess_DAL.SATBooks);

            SB.DataContent = dt;

            // The rows are cleared on the table held in DataContent, so the book keeps its columns
            // but starts with no data.
            SB.DataContent.Rows.Clear();

            SB.BookName = BookName;

            return SB;
        }

     
    }
}
