using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using AuditaNET.Forms;
using AuditaNET.Forms.Articulo69;
using AuditaNET.Forms.CuadresGlobales;
using AuditaNET.Forms.FenreVik;
using AuditaNET.Forms.SATProcess;
using AuditaNET.Forms.SATWSProcess;
using AuditaNET.Forms.Utilerias;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.WinForms.eBOOK;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms.Common;
using static LORVAVEX.EVRERA.GLOBAL;

namespace AuditaNET.Classes
{
    /// <summary>
    /// The methods that PerformOption calls and that the first commit does not hold, written from their
    /// options, the windows that stand for them without a caller, and the Core classes that do their work.
    /// </summary>
    public partial class CLS_MenuOptions : BaseMenuOptions
    {
        /// <summary>VERFACTURA uuid satellite: the invoices of a payment, of Guardata's (0) or AuditaNET's (1) data.</summary>
        private void VerFacturas(string UUID, int Satellite)
        {
            var frm = new xANC500010();
            frm.UUID = UUID;
            frm.CurrentSatellite = (xANC500010.SatelliteType)Satellite;
            performForm(frm);
        }

        /// <summary>ANCO: the downloads of the SAT web service's requests.</summary>
        private void performDecargaSATWS(List<string> ParameterList)
        {
            performForm(new xANC360010());
        }

        /// <summary>ANCP: the share of the SAT's documents downloaded, per company and month.</summary>
        private void performResumenSATWS(List<string> ParameterList)
        {
            performForm(new xANR200010());
        }

        /// <summary>ANCR article [RFC]: the taxpayer's history under article 69 ("0") or 69-B ("1").</summary>
        private void performArticulo69And69BHistorial(List<string> ParameterList)
        {
            var frm = new xANR180010();
            frm.CurrentArticle = ParameterList[0] == "1" ? xANR180010.ArticleType.Articulo69B : xANR180010.ArticleType.Articulo69;
            if (ParameterList.Count > 1)
            {
                frm.RFC = ParameterList[1];
            }
            performForm(frm);
        }

        /// <summary>ANCS: import of the SAT's metadata.</summary>
        private void performImportaMetadata()
        {
            performForm(new xANC390010());
        }

        /// <summary>
        /// ANCT [start end issued received days [last day only]]: the analysis through the SAT's metadata, as the
        /// web-service one (ANRG) takes it; with parameters it starts by itself.
        /// </summary>
        private void performAnalysisMetadata(List<string> m_ParameterList)
        {
            xANC400010 frm = new xANC400010();
            if (m_ParameterList != null && m_ParameterList.Count > 0)
            {
                if (m_ParameterList.Count < 5)
                {
                    MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();
                CLS_SATProcess.CurrentSettings.InitialDate = Convert.ToDateTime(m_ParameterList[0]);
                CLS_SATProcess.CurrentSettings.FinalDate = Convert.ToDateTime(m_ParameterList[1]);
                CLS_SATProcess.CurrentSettings.SaveInvoice = m_ParameterList[2] == "1";
                CLS_SATProcess.CurrentSettings.SaveReceived = m_ParameterList[3] == "1";
                if (Convert.ToInt32(m_ParameterList[4]) > 0)
                {
                    CLS_SATProcess.CurrentSettings.FinalDate = DateTime.Today.AddDays(-1);
                    CLS_SATProcess.CurrentSettings.InitialDate = DateTime.Today.AddDays(Convert.ToInt32(m_ParameterList[4]) * -1);
                }
                if (m_ParameterList.Count >= 6 && m_ParameterList[5] == "1")
                {
                    CLS_SATProcess.CurrentSettings.FinalDate = CLS_SATProcess.CurrentSettings.InitialDate;
                }
                frm.IsAuto = true;
                CLS_SATProcess.IsAutoImport = true;
            }
            performForm(frm);
        }

        /// <summary>ANCX: the dashboard of the company against the SAT for a year, over the voucher types the user may see.</summary>
        private void performDashBoardEmpresaVsSATAnual()
        {
            string strTipos = string.Empty;
            CLS_PERMISOS objPerm = new CLS_PermissionBAL().GetUserPermissionsOverAuditaNet();
            if (objPerm != null)
            {
                // Clientes, Proveedores, Recibos de Nómina, in this order, as Guardata's dashboard lists them.
                string[] tipos = { "Clientes", "Proveedores", "Recibos de Nómina" };
                strTipos = string.Join(",", tipos.Where((t, i) => objPerm[i + 2]));
            }
            if (string.IsNullOrEmpty(strTipos))
            {
                MessageBox.Show("No tiene permisos para ver algún tipo de comprobante.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            var Prompt_input = new DevExpress.XtraEditors.XtraInputBoxArgs();
            Prompt_input.Caption = "Parámetros";
            Prompt_input.Prompt = "Seleccione el año a mostrar";
            var Date_E = new DevExpress.XtraEditors.DateEdit();
            Date_E.Properties.Mask.EditMask = "yyyy";
            Prompt_input.Editor = Date_E;
            object resultPrompt = DevExpress.XtraEditors.XtraInputBox.Show(Prompt_input);
            if (resultPrompt != null)
            {
                ArrayList lstparam = new ArrayList();
                lstparam.Add(Convert.ToDateTime(resultPrompt).Year.ToString());
                lstparam.Add(strTipos);
                lstparam.Add(gUsuario.Iniciales);
                new LORVAVEX.MINETRA.WinForms.eBOOK.CLS_DashboardReal().PerformDashboard(new CLS_DashboardBAL().GetId("eDash_EmpresaVsSATAnual"), lstparam);
            }
        }

        /// <summary>ANDA request: downloads the packages of one SAT web-service request.</summary>
        private void performDecargaIndividualSATWS(List<string> ParameterList)
        {
            var Descarga = new SATProcessCore.BusinessLayer.Service.CLS_DescargaCFDI_BAL();
            Descarga.LogIdentifier = CONFIG.ProjectCode;
            Descarga.StartProcess(Convert.ToInt32(ParameterList[0]));
        }

        /// <summary>ANDB request: extracts and imports the downloaded packages of one SAT web-service request.</summary>
        private void performImportacionIndividualSATWS(List<string> ParameterList)
        {
            var Importacion = new SATProcessCore.BusinessLayer.Service.CLS_ImportacionCFDI_BAL();
            Importacion.LogIdentifier = CONFIG.ProjectCode;
            Importacion.StartProcess(Convert.ToInt32(ParameterList[0]));
        }

        /// <summary>
        /// The daily files of the SAT processes' log (BITACORA\yyyyMMdd.log) older than the days the general
        /// configuration keeps (DiasAntiguedad).
        /// </summary>
        private static List<string> GetOldBitacoraFiles(int DiasAntiguedad)
        {
            string Limite = DateTime.Today.AddDays(-DiasAntiguedad).ToString("yyyyMMdd");
            if (!Directory.Exists(SATProcessCore.BusinessLayer.CLS_Bitacora_BAL.BitacoraPath))
            {
                return new List<string>();
            }
            return Directory.GetFiles(SATProcessCore.BusinessLayer.CLS_Bitacora_BAL.BitacoraPath, "*.log")
                .Where(f => string.CompareOrdinal(Path.GetFileNameWithoutExtension(f), Limite) < 0).ToList();
        }

        /// <summary>ANDE: tells how many days of the log are older than the configuration keeps, and cleans them on request.</summary>
        private void performBitacoraCleaningAlert()
        {
            var config = new CLS_GeneralConfig_BAL().GetGeneralConfigInfo();
            List<string> viejos = GetOldBitacoraFiles(config.DiasAntiguedad);
            if (viejos.Count == 0)
            {
                MessageBox.Show("La bitácora no tiene registros anteriores a " + config.DiasAntiguedad + " días.", "Bitácora", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            else if (MessageBox.Show(string.Format("La bitácora tiene {0} días con registros anteriores a {1} días. ¿Desea eliminarlos?", viejos.Count, config.DiasAntiguedad), "Bitácora", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                viejos.ForEach(File.Delete);
            }
        }

        /// <summary>ANDF (unattended): deletes the log's days older than the configuration keeps, when it says to clean it.</summary>
        private void performCleanBitacora()
        {
            var config = new CLS_GeneralConfig_BAL().GetGeneralConfigInfo();
            if (config.LimpiarBitacora)
            {
                GetOldBitacoraFiles(config.DiasAntiguedad).ForEach(File.Delete);
            }
        }

        /// <summary>ANDG: a call to the request service of the installation answers.</summary>
        private void TestWSLorvavex()
        {
            try
            {
                var service = new CLS_RequestService(CONFIG.EstuderConnectionString);
                service.GetRequestSAT(service.CreateXML_Call("Solicitud", new Dictionary<string, string>(), Convert.ToInt32(CONFIG.ProjectCode)));
                MessageBox.Show("El servicio respondió correctamente.", "Servicio", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            catch (Exception ex)
            {
                MessageBox.Show("El servicio no respondió: " + ex.Message, "Servicio", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>ANDH: the SAT's download service authenticates the company's e.firma.</summary>
        private void TestWSSAT()
        {
            try
            {
                string token = CLS_SATWSProcess.GetToken(CLS_SATWSProcess.GetOrCreatePFX(), CLS_SATWSProcess.PasswordPfx);
                if (string.IsNullOrEmpty(token))
                {
                    throw new Exception("sin token");
                }
                MessageBox.Show("El servicio del SAT respondió correctamente.", "Servicio SAT", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            catch (Exception ex)
            {
                MessageBox.Show("El servicio del SAT no respondió: " + ex.Message, "Servicio SAT", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>ANDM: the report of the log of exclusions.</summary>
        private void performSubsetBitacoraExclusiones()
        {
            new CLS_Report().PerformReport(new CLS_Reports_BAL().getOrCreateReportBitacoraExclusiones(), new ArrayList());
        }

        /// <summary>ANDN: the report of the log of changes.</summary>
        private void performSubsetBitacoraModificaciones()
        {
            new CLS_Report().PerformReport(new CLS_Reports_BAL().getOrCreateReportBitacoraModificaciones(), new ArrayList());
        }

        /// <summary>ANDR: the utility of the SQL indexes of the SAT's books.</summary>
        private void performUtileriaIndices(List<string> ParameterList)
        {
            performForm(new xANU200010());
        }

        /// <summary>ANDS: the subset of the suppliers.</summary>
        private void performSubsetProveedores()
        {
            PerformDefaultSubset(new CLS_AdditionalComponentsBAL.eSupplier().GetOrCreateDefaultSubset());
        }

        /// <summary>ANDV: the subset of the clients (the contacts of the company).</summary>
        private void performSubsetContactos()
        {
            PerformDefaultSubset(new CLS_AdditionalComponentsBAL.eClient().GetOrCreateDefaultSubset());
        }

        private static void PerformDefaultSubset(CLS_SubsetInfo v_SubsetInfo)
        {
            if (v_SubsetInfo.Processes == null)
            {
                v_SubsetInfo.Processes = new CLS_SubSet().GetSubsetProcessList(v_SubsetInfo.Id);
            }
            new CLS_Subset().PerformSubSet(v_SubsetInfo.Id, new Hashtable(), true);
        }

        /// <summary>ANEA multiempresa: the export of FenreVik's cancelled documents, in the company mode given (1: multi-company).</summary>
        private void PerforImport_FenreVik(int MultiEmpresa)
        {
            performForm(new xANC530010 { MultiEmpresa = MultiEmpresa });
        }

        /// <summary>ANEB: the automatic sending of requests to the SAT portal.</summary>
        private void PerformSolicitudesAutomaticas()
        {
            performForm(new xANC570010());
        }

        /// <summary>ANEI: the automatic sending of requests to the SAT's web service.</summary>
        private void PerformSolicitudesAutomaticasWS()
        {
            performForm(new xANC640010());
        }

        /// <summary>ANEE: the self-stamped vouchers; their window is not in the repository.</summary>
        private void PerformComprobantesAutoTimbrados()
        {
            MessageBox.Show("Esta opción no se ejecuta desde esta versión.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>ANFC: the multi-company monitor of the requests, for the web service too.</summary>
        private void performMonitorSATMultiempresaWS(List<string> ParameterList)
        {
            performMonitorSATMultiempresa(ParameterList);
        }
    }
}
