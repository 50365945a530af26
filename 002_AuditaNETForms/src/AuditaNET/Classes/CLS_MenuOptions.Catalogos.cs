/*
 * Dispatches menu actions for the AuditaNET desktop client. Most methods open a WinForms dialog,
 * run a stored Crystal report, launch a subset or OLAP cube from the eBook framework, or start
 * Guardata.exe as a child process. Several entry points take string parameters from a List<string>
 * or a plain string and turn them into form settings: "1" or "0" flags, day counts, or an
 * AUTOSTART marker. Subset actions follow one pattern: get or create a subset record, refresh its
 * process list when the condition holds, then call PerformSubSet with its Id and an empty
 * Hashtable. Report actions look up a report by name through CLS_ReportBAL and pass its Id to
 * CLS_Report, either on screen or exported to a PDF file.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Windows.Forms;
using AuditaNET.Forms.Certificados;
using AuditaNET.Forms.Paper;
using AuditaNET.Forms.Dalnolio;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.MINETRA.WinForms.eBook.Forms;
using LORVAVEX.MINETRA.WinForms.eBOOK;
using LORVAVEX.EVRERA.Classes;
using static LORVAVEX.EVRERA.GLOBAL;

namespace AuditaNET.Classes
{
    public partial class CLS_MenuOptions : BaseMenuOptions
    {
        /// <summary>
        /// Opens the company-info book as a single document. The document shown is ActualFolio - 1,
        /// so with ActualFolio 8 the dialog opens document 7. The CLS_BookInfo created first is
        /// replaced by the GetBook result before use. The using block disposes the modal dialog
        /// once it closes.
        /// </summary>
        private void PerformCompanyConfig()
        {
            CLS_BookInfo v_BookInfo = new CLS_BookInfo();
            CLS_Book v_Book = new CLS_Book();

            v_BookInfo = v_Book.GetBook("eFact_CompanyInfo");
            using (xEBC110014 v_Form = new xEBC110014())
            {
                v_Form.OnlyOneDocument = true;
                v_Form.BookId = v_BookInfo.Id;
                v_Form.DocumentNumber = v_BookInfo.ActualFolio - 1;
                v_Form.ShowDialog();
            }
        }

        private void PerformConfigFIEL()
        {
            xANCE100010 v_Form = new xANCE100010();
            v_Form.ShowDialog();
        }

        /// <summary>
        /// Reads positional string parameters and checks FIEL/CSD expiry with the mail sender.
        /// Flags are parsed as integers and then as booleans, so any nonzero number means true. A
        /// null list enables both checks with a 30-day warning. ["1"] checks only FIEL.
        /// ["1","0","15"] checks FIEL, skips CSD and warns 15 days ahead. An empty list sets
        /// neither flag. Non-numeric text throws FormatException, and values beyond the Int16 range
        /// throw OverflowException.
        /// </summary>
        private void PerformCorreoSellosFiel(List<string> m_ParameterList)
        {
            CLS_FielTemporal_BAL v_AL = new CLS_FielTemporal_BAL();
            if (m_ParameterList == null)
            {
                v_AL.IsFiel = true;
                v_AL.IsCSD = true;
            }
            else
            {
                if (m_ParameterList.Count == 1)
                {
                    v_AL.IsFiel = Convert.ToBoolean(Convert.ToInt16(m_ParameterList[0].ToString()));
                    v_AL.IsCSD = false;
                }
                else if (m_ParameterList.Count > 1)
                {
                    v_AL.IsFiel = Convert.ToBoolean(Convert.ToInt16(m_ParameterList[0].ToString()));
                    v_AL.IsCSD = Convert.ToBoolean(Convert.ToInt16(m_ParameterList[1].ToString()));
                }
            }
            // The day count is read only when a third parameter exists; otherwise the default is
            // 30, including when the list is null.
            if (m_ParameterList != null && m_ParameterList.Count > 2)
            {
                v_AL.DiasAvisos = Convert.ToInt16(m_ParameterList[2].ToString());
            }
            else
            {
                v_AL.DiasAvisos = 30;
            }
            v_AL.CheckAndSendMail();
        }

        /// <summary>
        /// The first parameter becomes the query type, so an empty non-null list throws on the
        /// index. AUTOSTART is matched as a substring of any element, including the first, so an
        /// entry like "XAUTOSTART" also turns on automatic start. A null list only shows the
        /// missing-parameters message.
        /// </summary>
        public void performEstatusProyectos(List<string> m_ParameterList)
        {
            if (m_ParameterList != null)
            {
                xANC750010 v_Form = new xANC750010();
                v_Form.tipoconsulta = m_ParameterList[0].ToString();

                // FindAll(...).Count > 0 is true when at least one element contains the marker.
                if ((m_ParameterList.FindAll(X => X.Contains("AUTOSTART")).Count > 0))
                    v_Form.isAuto = true;

                performForm(v_Form);
            }
            else
            {
                MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        private void performGeneralConfig()
        {
            performForm(new xANC130010());
        }

        /// <summary>
        /// Opens the log subset created for argument 1. The process list is loaded from the store
        /// only when the subset has none yet. The subset is then run by Id with an empty parameter
        /// table.
        /// </summary>
        private void performBitacora()
        {
            CLS_SubsetInfo v_SubsetInfo = (new CLS_Bitacora_BAL()).GetOrCreateBitacoraSubset(1);
            CLS_SubSet v_SubSetBAL = new CLS_SubSet();
            if (v_SubsetInfo.Processes == null)
            {
                v_SubsetInfo.Processes = v_SubSetBAL.GetSubsetProcessList(v_SubsetInfo.Id);
            }

            new CLS_Subset().PerformSubSet(v_SubsetInfo.Id, new Hashtable(), true);
        }

        /// <summary>
        /// Same flow as performBitacora, but through CLS_BitacoraBAL with argument 0.
        /// </summary>
        private void performBitacoraCompany()
        {
            CLS_SubsetInfo v_SubsetInfo = new CLS_BitacoraBAL()
                .GetOrCreateBitacoraSubset(0);
            CLS_SubSet v_SubSetBAL = new CLS_SubSet();
            if (v_SubsetInfo.Processes == null)
            {
                v_SubsetInfo.Processes = v_SubSetBAL.GetSubsetProcessList(v_SubsetInfo.Id);
            }

            new CLS_Subset().PerformSubSet(v_SubsetInfo.Id, new Hashtable(), true);
        }

        private void performChartForm()
        {
            performForm(new xANR100011());
        }

        /// <summary>
        /// The first parameter picks the satellite: "1" selects AuditaNET and "0" selects Guardata.
        /// Any other value leaves the form's default. An empty non-null list throws on the index
        /// before the form opens.
        /// </summary>
        private void performResumenAnualPagos(List<string> m_ParameterList)
        {
            if (m_ParameterList != null)
            {
                xANR140010 v_Form = new xANR140010();
                if (m_ParameterList[0].ToString() == "1")
                    v_Form.CurrentSatellite = xANR140010.SatelliteType.AuditaNET;

                if (m_ParameterList[0].ToString() == "0")
                    v_Form.CurrentSatellite = xANR140010.SatelliteType.Guardata;

                performForm(v_Form);
            }
            else
            {
                MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Same parameter handling as performResumenAnualPagos, applied to the xANR140011 form.
        /// </summary>
        private void performResumenAnualPagos2(List<string> m_ParameterList)
        {
            if (m_ParameterList != null)
            {
                xANR140011 v_Form = new xANR140011();

                if (m_ParameterList[0].ToString() == "1")
                    v_Form.CurrentSatellite = xANR140011.SatelliteType.AuditaNET;

                if (m_ParameterList[0].ToString() == "0")
                    v_Form.CurrentSatellite = xANR140011.SatelliteType.Guardata;

                performForm(v_Form);
            }
            else
            {
                MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Runs Guardata.exe from the application folder with the current user's login and
        /// password, the mode token GAB and an optional branch. The window is hidden, and the call
        /// blocks the UI thread until the child exits. The working directory is the process's
        /// current directory, not the startup folder. With branch "Norte" the arguments are
        /// "&lt;login&gt;" "&lt;password&gt;" GAB "Norte".
        /// </summary>
        private void performImportXML(string Sucursal = null)
        {
            Process v_Process = new Process();
            v_Process.StartInfo.FileName = Path.Combine(Application.StartupPath, "Guardata.exe");
            // Login and password are quoted so that spaces, quotes or trailing backslashes in them
            // reach the child as single arguments.
            v_Process.StartInfo.Arguments = QuoteArgument(gUsuario.Login) + " " + QuoteArgument(gUsuario.Password) + " GAB ";
            if (!string.IsNullOrEmpty(Sucursal))
            {
                v_Process.StartInfo.Arguments = v_Process.StartInfo.Arguments + QuoteArgument(Sucursal);
            }
            v_Process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            v_Process.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
            v_Process.Start();
            v_Process.WaitForExit();
            v_Process.Dispose();
        }

        /// <summary>
        /// Identical to performImportXML except for the mode token GAV.
        /// </summary>
        private void performImportTXT(string Sucursal = null)
        {
            Process v_Process = new Process();
            v_Process.StartInfo.FileName = Path.Combine(Application.StartupPath, "Guardata.exe");
            v_Process.StartInfo.Arguments = QuoteArgument(gUsuario.Login) + " " + QuoteArgument(gUsuario.Password) + " GAV ";
            if (!string.IsNullOrEmpty(Sucursal))
            {
                v_Process.StartInfo.Arguments = v_Process.StartInfo.Arguments + QuoteArgument(Sucursal);
            }
            v_Process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            v_Process.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
            v_Process.Start();
            v_Process.WaitForExit();
            v_Process.Dispose();
        }

        /// <summary>
        /// Quotes one argument under the Windows command-line parsing rules, where backslashes are
        /// literal unless they come before a quote. Null or empty input yields "" so the argument
        /// slot is kept.
        /// </summary>
        private static string QuoteArgument(string value)
        {
            if (string.IsNullOrEmpty(value))
                return "\"\"";

            StringBuilder v_Builder = new StringBuilder("\"");
            int v_Backslashes = 0;
            foreach (char v_Char in value)
            {
                // Backslashes are counted, not written, until the next character shows whether
                // they come before a quote.
                if (v_Char == '\\')
                {
                    v_Backslashes++;
                    continue;
                }
                // Before an embedded quote, each pending backslash is doubled and one more escapes
                // the quote. a\"b becomes "a\\\"b".
                if (v_Char == '"')
                    v_Builder.Append('\\', v_Backslashes * 2 + 1).Append('"');
                else
                    v_Builder.Append('\\', v_Backslashes).Append(v_Char);
                // The counter resets after every non-backslash character, so only a run of
                // backslashes directly before a quote or the end is doubled.
                v_Backslashes = 0;
            }
            // Trailing backslashes are doubled so the closing quote is not escaped. C:\dir\
            // becomes "C:\dir\\".
            v_Builder.Append('\\', v_Backslashes * 2).Append('"');
            return v_Builder.ToString();
        }

        /// <summary>
        /// Looks up the integration configuration named eIntegradorProveedores. A positive Id opens
        /// the company-tracking dialog bound to it. Otherwise an exception is thrown. Every
        /// failure, including the lookup itself, is rethrown with a "CLS_ MenuOption:" prefix, and
        /// only the original message is kept.
        /// </summary>
        private void performSuppliers()
        {
            CLS_IntegradorConfigBAL integradorConfigBAL = new CLS_IntegradorConfigBAL();
            try
            {
                int idConfigIntegrador = integradorConfigBAL.GetId("eIntegradorProveedores");
                // The else belongs to this if, because the using statement is its whole body.
                if (idConfigIntegrador > 0)
                    using (xEBC860010 v_Form = new xEBC860010())
                    {
                        v_Form.CtrL_SeguimientoEmpresas1.idConfigIntegrador = idConfigIntegrador;
                        v_Form.ShowDialog();
                    }
                else
                    throw new Exception("No se ha encontrado el book.");
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("CLS_ MenuOption: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Same as performSuppliers but for the eIntegradorClientes configuration. Both share the
        /// xEBC860010 dialog.
        /// </summary>
        private void performClients()
        {
            CLS_IntegradorConfigBAL integradorConfigBAL = new CLS_IntegradorConfigBAL();
            try
            {
                int idConfigIntegrador = integradorConfigBAL.GetId("eIntegradorClientes");
                if (idConfigIntegrador > 0)
                    using (xEBC860010 v_Form = new xEBC860010())
                    {
                        v_Form.CtrL_SeguimientoEmpresas1.idConfigIntegrador = idConfigIntegrador;
                        v_Form.ShowDialog();
                    }
                else
                    throw new Exception("No se ha encontrado el book.");
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("CLS_ MenuOption: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Gets or creates the default product subset and runs it by Id with an empty parameter
        /// table. The process list is reloaded only when Processes is already non-null.
        /// </summary>
        private void performProducts()
        {
            CLS_SubsetInfo v_SubsetInfo = new CLS_AdditionalComponentsBAL.eProduct()
                .GetOrCreateDefaultSubset();
            CLS_SubSet v_SubSetBAL = new CLS_SubSet();
            if (v_SubsetInfo.Processes != null)
            {
                v_SubsetInfo.Processes = v_SubSetBAL.GetSubsetProcessList(v_SubsetInfo.Id);
            }

            new CLS_Subset().PerformSubSet(v_SubsetInfo.Id, new Hashtable(), true);
        }

        /// <summary>
        /// Same flow as performProducts for the supplier-product subset.
        /// </summary>
        private void performSupplierProducts()
        {
            CLS_SubsetInfo v_SubsetInfo = new CLS_AdditionalComponentsBAL.eProductSupplier()
                .GetOrCreateDefaultSubset();
            CLS_SubSet v_SubSetBAL = new CLS_SubSet();
            if (v_SubsetInfo.Processes != null)
            {
                v_SubsetInfo.Processes = v_SubSetBAL.GetSubsetProcessList(v_SubsetInfo.Id);
            }

            new CLS_Subset().PerformSubSet(v_SubsetInfo.Id, new Hashtable(), true);
        }

        /// <summary>
        /// Same flow as performProducts for the worker-product subset.
        /// </summary>
        private void performTrabajadorProducts()
        {
            CLS_SubsetInfo v_SubsetInfo = new CLS_AdditionalComponentsBAL.eProductTrabajador()
                .GetOrCreateDefaultSubset();
            CLS_SubSet v_SubSetBAL = new CLS_SubSet();
            if (v_SubsetInfo.Processes != null)
            {
                v_SubsetInfo.Processes = v_SubSetBAL.GetSubsetProcessList(v_SubsetInfo.Id);
            }

            new CLS_Subset().PerformSubSet(v_SubsetInfo.Id, new Hashtable(), true);
        }

        /// <summary>
        /// Same flow as performProducts for the worker subset.
        /// </summary>
        private void performTrabajador()
        {
            CLS_SubsetInfo v_SubsetInfo = new CLS_AdditionalComponentsBAL.eTrabajador()
                .GetOrCreateDefaultSubset();
            CLS_SubSet v_SubSetBAL = new CLS_SubSet();
            if (v_SubsetInfo.Processes != null)
            {
                v_SubsetInfo.Processes = v_SubSetBAL.GetSubsetProcessList(v_SubsetInfo.Id);
            }

            new CLS_Subset().PerformSubSet(v_SubsetInfo.Id, new Hashtable(), true);
        }

        /// <summary>
        /// Searches the OLAP cubes for the name ResumenAnualClientSupplier and opens the first
        /// match with a positive Id. Nothing happens when the search returns null or an empty list.
        /// </summary>
        private void performCube()
        {
            LORVAVEX.MINETRA.WinForms.eBook.CLS_OLAPCube olapCubeBAL = new LORVAVEX.MINETRA.WinForms.eBook.CLS_OLAPCube();
            CLS_OLAPCubeInfo olapCubeInfo = new CLS_OLAPCubeInfo();
            olapCubeInfo.Name = "ResumenAnualClientSupplier";
            List<CLS_OLAPCubeInfo> olapCubeInfoList = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_OLAPCube().FindBy(olapCubeInfo);
            if (olapCubeInfoList != null && olapCubeInfoList.Count > 0)
            {
                // If no returned item has a positive Id, olapCubeInfo stays the search template
                // and its Id is passed on unchanged.
                foreach (CLS_OLAPCubeInfo item in olapCubeInfoList)
                {
                    if (item.Id > 0)
                    {
                        olapCubeInfo = item;
                        break;
                    }
                }
                olapCubeBAL.OlapCubeId = olapCubeInfo.Id;
                olapCubeBAL.PerformOlapCube();
            }
        }

        /// <summary>
        /// Same lookup and launch as performCube, for the cube named ResumenAnualProductos.
        /// </summary>
        private void performProductsCube()
        {
            LORVAVEX.MINETRA.WinForms.eBook.CLS_OLAPCube olapCubeBAL = new LORVAVEX.MINETRA.WinForms.eBook.CLS_OLAPCube();
            CLS_OLAPCubeInfo olapCubeInfo = new CLS_OLAPCubeInfo();
            olapCubeInfo.Name = "ResumenAnualProductos";
            List<CLS_OLAPCubeInfo> olapCubeInfoList = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_OLAPCube().FindBy(olapCubeInfo);
            if (olapCubeInfoList != null && olapCubeInfoList.Count > 0)
            {
                foreach (CLS_OLAPCubeInfo item in olapCubeInfoList)
                {
                    if (item.Id > 0)
                    {
                        olapCubeInfo = item;
                        break;
                    }
                }
                olapCubeBAL.OlapCubeId = olapCubeInfo.Id;
                olapCubeBAL.PerformOlapCube();
            }
        }

        /// <summary>
        /// Shows the SAT payroll-receipts report only when permission index 2 is set. Without it, a
        /// warning appears. When no permission set is returned, nothing is shown at all.
        /// </summary>
        private void performReportRecibosNominasSAT()
        {
            CLS_PERMISOS v_Permissions = new CLS_PermissionBAL().GetUserPermissionsOverAuditaNet();
            if (v_Permissions != null)
            {
                if (v_Permissions[2])
                    performReport("NominasImportadasSAT");
                else
                    MessageBox.Show("No tiene los permisos para visualizar los recibos de nómina.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void performClientes8020()
        {
            performReport("GetVentasCliente80-20");
        }

        private void performProveedores8020()
        {
            performReport("GetComprasProveedor80-20");
        }

        private void performCompras()
        {
            performReport("GetComprasAnual");
        }

        private void performVentas()
        {
            performReport("GetVentasAnual");
        }

        private void performProductosAnual()
        {
            performReport("GetProductosAnual2");
        }

        private void performIngresoVsEgreso()
        {
            performReport("IngresoVsEgresoAnual");
        }

        private void performVentasProductos()
        {
            performReport("GetVentasProducto80-20");
        }

        private void performComprasProductos()
        {
            performReport("GetComprasProducto80-20");
        }

        /// <summary>
        /// Runs a stored report by name on screen with no parameters. The connection string is
        /// blanked only when both username and password are empty; if just one is empty, the system
        /// connection string is kept. A name that GetReport does not resolve fails when v_Book.Id
        /// is read.
        /// </summary>
        private void performReport(string reportName)
        {
            string userName = CONFIG.Username;
            string userPassword = CONFIG.Password;
            string strConnection = CONFIG.SystemConnectionString;
            if (String.IsNullOrEmpty(userName) && String.IsNullOrEmpty(userPassword))
                strConnection = "";

            var v_Book = new CLS_ReportBAL().GetReport(reportName);
            CLS_Report v_Reporte = new CLS_Report();
            v_Reporte.connectionString = strConnection;
            v_Reporte.PerformReport(v_Book.Id, null);
        }

        /// <summary>
        /// Runs the GetComprobantesSAT report with the receipt id as its single positional
        /// parameter. Any failure, from the lookup or the report, is shown in a message box rather
        /// than thrown.
        /// </summary>
        private void performComprobante(string id)
        {
            try
            {
                CLS_ReportInfo reporteComprobante = new CLS_ReportBAL().GetReport("GetComprobantesSAT");

                ArrayList alist = new ArrayList();
                alist.Add(id);

                CLS_Report v_Reporte = new CLS_Report();
                v_Reporte.connectionString = CONFIG.SystemConnectionString;
                v_Reporte.PerformReport(reporteComprobante.Id, alist);
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Gets the default client subset and runs it by Id with an empty parameter table. The
        /// process list is reloaded only when one is already present.
        /// </summary>
        private void performClientSubset(string rfc)
        {
            CLS_SubsetInfo v_SubsetInfo = new
                CLS_Clientes_BAL().createDefaultSubset();
            CLS_SubSet v_SubSetBAL = new CLS_SubSet();
            if (v_SubsetInfo.Processes != null)
            {
                v_SubsetInfo.Processes = v_SubSetBAL.GetSubsetProcessList(v_SubsetInfo.Id);
            }

            new CLS_Subset().PerformSubSet(v_SubsetInfo.Id, new Hashtable(), true);
        }

        /// <summary>
        /// Same flow as performClientSubset for the client-product subset.
        /// </summary>
        private void performClientProductSubset()
        {
            CLS_SubsetInfo v_SubsetInfo = new
                CLS_Clientes_BAL().getOrCreateProductClientSubset();
            CLS_SubSet v_SubSetBAL = new CLS_SubSet();
            if (v_SubsetInfo.Processes != null)
            {
                v_SubsetInfo.Processes = v_SubSetBAL.GetSubsetProcessList(v_SubsetInfo.Id);
            }

            new CLS_Subset().PerformSubSet(v_SubsetInfo.Id, new Hashtable(), true);
        }

        /// <summary>
        /// Same flow for the supplier-product subset, obtained through CLS_Proveedores_BAL.
        /// </summary>
        private void performSupplierProductSubset()
        {
            CLS_SubsetInfo v_SubsetInfo = new
                CLS_Proveedores_BAL().getOrCreateProductSupplierSubset();
            CLS_SubSet v_SubSetBAL = new CLS_SubSet();
            if (v_SubsetInfo.Processes != null)
            {
                v_SubsetInfo.Processes = v_SubSetBAL.GetSubsetProcessList(v_SubsetInfo.Id);
            }

            new CLS_Subset().PerformSubSet(v_SubsetInfo.Id, new Hashtable(), true);
        }

        private void performImportarPolizas()
        {
            xANC210013 v_Form = new xANC210013();
            v_Form.ShowDialog();
        }

        private void PerformMenuRestricciones()
        {
            xANC220010 Form = new xANC220010();
            Form.ShowDialog();
        }

        /// <summary>
        /// Exports to PDF using the process's current directory as the base for the RPT cache
        /// folder.
        /// </summary>
        public void PerformSavePDF(string Id, string SelectedPath, string fileName, string Origen)
        {
            SavePDF(Environment.CurrentDirectory, SelectedPath, fileName, Id, Origen);
        }

        public void SavePDF(string StartupPath, string SelectedPath, string fileName, string Id, string Origen)
        {
            var v_BAL = new CLS_gMaestraSAT_BAL();
            var v_Report = new CLS_ReportBAL();
            CLS_ReportInfo v_ReportInformation;
            string Argparam = "";
            if (Origen.Contains("Recibos"))
            {
                v_ReportInformation = v_Report.GetReport("GetRecibosSAT");
                Argparam = "@gMaestraIds";
            }
            else
            {
                v_ReportInformation = v_Report.GetReport("GetComprobantesSAT");
                Argparam = "@gMaestraIds";
            }
            if (v_ReportInformation == null)
                throw new Exception("No se ha encontrado el reporte.");
            try
            {
                Hashtable paramList = new Hashtable();
                paramList.Add(Argparam, Id.ToString());

                // The RPT folder must exist before GetRPTFilePath is given it. CreateDirectory
                // also builds any missing parent folders.
                if (!Directory.Exists(string.Format("{0}\\RPT\\", StartupPath)))
                {
                    Directory.CreateDirectory(string.Format("{0}\\RPT\\", StartupPath));
                }

                // The using block disposes the loaded report document after export, even when
                // ExportToDisk throws.
                using (var v_RPTReport = CLS_Report.LoadRPT(v_Report.GetRPTFilePath(string.Format("{0}\\RPT\\", StartupPath), v_ReportInformation.Id), paramList))
                {
                    v_RPTReport.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, String.Format(@"{0}\{1}", SelectedPath, fileName));
                }

            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message);
            }

        }

        //Paper
        private void PerformMenuImportacionPaper(string Automatico)
        {
            xANP100010 v_Form = new xANP100010();

            if (Automatico == "1")
            {
                v_Form.InicioAutomatico = true;
                v_Form.Show();
            }
            else
            {
                v_Form.InicioAutomatico = false;
                v_Form.ShowDialog();
            }
        }

        private void PerformMenuConfPaper()
        {
            xANP100011 v_Form = new xANP100011();
            v_Form.ShowDialog();
        }

        private void PerformMenuReportesPaper()
        {
            xANP100012 v_Form = new xANP100012();
            v_Form.ShowDialog();
        }

        private void PerformMenuFiltrosPaper()
        {
            xANP100013 v_Form = new xANP100013();
            v_Form.ShowDialog();
        }

        /// <summary>
        /// Same modal and modeless choice as PerformMenuImportacionPaper, for the B2B import form.
        /// </summary>
        private void PerformMenuImportacionB2BPaper(string ImportacionAutomatica)
        {
            xANP100014 v_Form = new xANP100014();
            if (ImportacionAutomatica == "1")
            {
                v_Form.InicioAutomatico = true;
                v_Form.Show();
            }
            else
            {
                v_Form.InicioAutomatico = false;
                v_Form.ShowDialog();
            }
        }

        /// <summary>
        /// Stops with a notice when GetHeaderTableName returns nothing for gMaestraSAT. Otherwise
        /// it asks for confirmation and runs the structure check.
        /// </summary>
        public void PerformBookVerificationPaper()
        {
            CLS_MAESTRA v_MaestraDAL = new CLS_MAESTRA();
            if (string.IsNullOrEmpty(v_MaestraDAL.GetHeaderTableName("gMaestraSAT")))
            {
                MessageBox.Show("No se Encuentra Auditanet Instalado", "Auditanet",
                    MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            if (MessageBox.Show("¿Confirma que desea ejecutar el proceso de verificación de tabla?", "Pregunta",
                MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                == DialogResult.Yes)
            {
                //Ejecuta Proceso
                var v_SE = new ChkPaper();
                // The progress form is shown modeless on the same thread that runs
                // ExecuteAssemblyBookStructure. If that call throws, the success message is
                // skipped, the exception propagates, and the using block still disposes the
                // progress form.
                using (var v_Progress = new xFrmProgress(v_SE.ProgressTable))
                {
                    v_Progress.Show();
                    v_SE.ExecuteAssemblyBookStructure();
                    v_Progress.Close();
                    MessageBox.Show("Proceso de verificación terminado correctamente.", "Información", MessageBoxButtons.OK,
                        MessageBoxIcon.Information);
                }
            }
        }

        public void PerformConfAutomatica()
        {
            xANP100015 v_Form = new xANP100015();
            v_Form.ShowDialog();
        }

        public void PerformFitrosNuevos()
        {
            xANP100016 v_Form = new xANP100016();
            v_Form.ShowDialog();
        }

        public void PerformMenuImportarExcelPaper()
        {
            xANP100018 v_Form = new xANP100018();
            v_Form.ShowDialog();
        }

        /// <summary>
        /// Opens the worker's payroll subset only when both permission indexes 2 and 3 are set. A
        /// null permission set does nothing. Errors are shown prefixed with the method name instead
        /// of propagating.
        /// </summary>
        public void PerformNominaXTrabajador(string RFC)
        {
            try
            {
                CLS_PERMISOS v_Permissions = new CLS_PermissionBAL().GetUserPermissionsOverAuditaNet();
                if (v_Permissions != null)
                {
                    if (v_Permissions[2] && v_Permissions[3])
                        PerformSubset(RFC);
                    else
                        MessageBox.Show("No tiene los permisos para visualizar las nóminas de los trabajadores.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
            catch (Exception e)
            {
                MessageBox.Show(String.Format("PerformNominaXTrabajador: {0}", e.Message));
            }
        }

        /// <summary>
        /// Prepares the payroll-by-worker report for the given RFC, runs its default subset, then
        /// calls the report setup again with an empty string. The order matters: the RFC-specific
        /// setup must exist before PerformSubSet, and it is replaced by the empty-RFC call only
        /// after PerformSubSet returns. If PerformSubSet throws, the reset call is skipped.
        /// </summary>
        private void PerformSubset(string rfc)
        {
            var v_Reporte = new CLS_EmployeeSAT_BAL();
            v_Reporte.GetOrCreateReportNominaXTrabajador(rfc);
            new CLS_Subset().PerformSubSet(
                v_Reporte.GetOrCreateDefaultSubsetNominaXTrabajador().Id, new Hashtable(), true);
            v_Reporte.GetOrCreateReportNominaXTrabajador("");
        }

        /// <summary>
        /// Runs only after the user confirms, because SetCodesToProducts assigns codes to
        /// unclassified products and, as the prompt says, also affects receipt line items. Its
        /// boolean result picks the completion message, and both messages use the information icon.
        /// </summary>
        private void PerformAsignarClavesProductosSinClasificar()
        {
            if (MessageBox.Show("Este proceso asignará claves automáticas a los productos sin clasificar, por lo tanto también los conceptos de los comprobantes serán afectados. ¿Desea Continuar?", "Confirmar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                var gmaestraBAL = new CLS_gMaestraSAT_BAL();

                if (gmaestraBAL.SetCodesToProducts())
                {
                    MessageBox.Show("Proceso terminado correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                else
                {
                    MessageBox.Show("Proceso con errores", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
        }
    }
}
