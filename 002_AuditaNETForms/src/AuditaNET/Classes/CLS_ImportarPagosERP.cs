/*
 * Imports ERP payments. It writes a start entry to the event log and loads the company info, then
 * either walks each company row that has an RFC or runs once with the current company's RFC,
 * calling the payment comparison each time. A wait form shows progress while it runs. Exceptions
 * are written to the event log rather than rethrown, and in multi-company mode the project code
 * saved at the start is passed back to VerifySelectProject afterwards.
 */
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP;
using LORVAVEX.EVRERA.BusinessLayer;

using System;
using System.Data;
using System.Diagnostics;
using System.Windows.Forms;

namespace AuditaNET.Classes
{
    class CLS_ImportarPagosERP : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        SplashScreenManager splash;

        CLS_PagosERP_BAL PagosERPBAL;

        #region referencias
        CLS_PagosERP LoadPagosERP;

        CLS_CompaniaBAL CompanyBAL;

        CLS_CompaniaInfo CompanyInfo;
        #endregion

        /// <summary>
        /// Set this before calling loadimport: true walks the rows of dtEmpresas, false makes a
        /// single comparison using CompanyInfo.Rfc.
        /// </summary>
        public bool Multiempresa = false;

        public bool IsAutomatic = false;

        /// <summary>
        /// Creates the wait-form manager on the first call only and shows the form only when it is
        /// not already visible, so later calls just update the caption and description.
        /// </summary>
        private void MessageToSplash(string _caption, string

    _description)
        {
            if (splash == null)
            {
                splash = new SplashScreenManager(
                this, typeof(LORVAVEX.MINETRA.WinForms.WaitForm1),
                false, false);
            }
            if (!splash.IsSplashFormVisible)
                splash.ShowWaitForm();
            splash.SetWaitFormCaption(_caption);
            splash.SetWaitFormDescription(_description);
        }

        /// <summary>
        /// Does nothing if no message was ever shown; otherwise it closes a visible wait form and
        /// disposes the manager.
        /// </summary>
        private void CloseSplash()
        {
            if (splash != null)
            {
                if (splash.IsSplashFormVisible)
                    splash.CloseWaitForm();
                splash.Dispose();
            }
        }

        public void loadimport()
        {
            CLS_EventLog.WriteToEventLog("Proceso de imporcion iniciado", "AuditaNEt", EventLogEntryType.Information, "Application");

            CompanyBAL = new CLS_CompaniaBAL();
            CompanyInfo = CompanyBAL.GetCompaniaInfo();

            LoadPagosERP = new CLS_PagosERP()
            {
                EsMultiempresa = Multiempresa
            };

            // Saved before the loop because each company row switches the project through
            // VerifySelectProject.
            string ProyectOld = CONFIG.ProjectCode;

            try
            {
                MessageToSplash("Por favor espere...", "");

                if (Multiempresa)
                {
                    foreach (DataRow dr in LoadPagosERP.dtEmpresas.Rows)
                    {

                        // Rows whose RFC is DBNull or empty are skipped, so no project switch or
                        // comparison happens for them.
                        if (dr["RFC"] != DBNull.Value && !String.IsNullOrEmpty(dr["RFC"].ToString()))
                        {
                            MessageToSplash("Exportando Pagos", string.Format(" De Empresa {0}", dr["RFC"].ToString()));

                            LoadPagosERP.VerifySelectProject(dr["Proyecto"].ToString());

                            PagosERPBAL = new CLS_PagosERP_BAL();

                            PagosERPBAL.compareERPPaymentTableWithExternalERPTable(dr["RFC"].ToString());
                        }
                    }
                }
                else
                {
                    MessageToSplash("Exportando Pagos", "");

                    PagosERPBAL = new CLS_PagosERP_BAL();

                    PagosERPBAL.compareERPPaymentTableWithExternalERPTable(CompanyInfo.Rfc);
                }

                // Called in both the try and catch paths because the finally block only puts back
                // the project code.
                CloseSplash();
            }
            catch (Exception _e)
            {
                CLS_EventLog.WriteToEventLog(string.Format("Error de importacion {0}", _e.Message), "AuditaNEt", EventLogEntryType.Error, "Application");

                CloseSplash();
            }
            finally
            {
                // Only the multi-company path switches projects, so only that path passes the
                // saved code back.
                if (Multiempresa)
                {
                    LoadPagosERP.VerifySelectProject(ProyectOld);
                }
            }
        }
    }
}
