/*
 * Menu actions of the partial class. Most take a positional list of strings, read values by index
 * into a form or into the static CLS_SATProcess settings, and then open the form through
 * performForm or ShowDialog. The FindUUID, payments and current-day SAT actions share state
 * through CLS_SATProcess.CurrentSettings and CLS_SATProcess.IsAutoImport, which are filled before
 * performForm runs the form in automatic mode. Other actions run jobs directly: writing the
 * article 69 and 69B tables to CSV, sending result emails, reloading the supplier master,
 * rendering a PDF report with a temporary QR code row, and checking stored procedures across
 * projects. Where this code shows a wait form, it closes it on both the success and the error
 * path.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Net.Mail;
using System.Net.Mime;
using System.Text;
using System.Web;
using System.Windows.Forms;

using DevExpress.XtraEditors;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.EntityObjects;

namespace AuditaNET.Classes
{
    public partial class CLS_MenuOptions : BaseMenuOptions
    {

        /// <summary>
		/// Se encarga de ejecutar el comando para poder encontrar los UUIDs de los documentos emitidos y recibidos
		/// </summary>
		/// <param name="m_ParameterList">Parametros que llegan del IMPORT</param>
		private void performFindUUID(List<String> m_ParameterList) {
			// The form is created before the parameter check, so a null or empty list opens it in
			// manual mode; only a list of one to three entries returns without showing it.
			var frmFindUUID = new AuditaNET.Forms.SATWSProcess.xANC560010();

			if (m_ParameterList != null && m_ParameterList.Count > 0) {
				// A non-empty list needs at least four entries, in the order initial date, final
				// date, save-invoice flag, save-received flag; extra entries are ignored. An
				// unparseable date makes Convert.ToDateTime throw, and the exception leaves this
				// method before the form opens.
				if (m_ParameterList.Count < 4) {
					MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
					return;
				}
				// A new settings object replaces any left from an earlier run, so every field not
				// set below keeps the default of a fresh CLS_SATProcess_Info.
				CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();
                CLS_SATProcess.CurrentSettings.InitialDate = Convert.ToDateTime(m_ParameterList[0]);
                CLS_SATProcess.CurrentSettings.FinalDate = Convert.ToDateTime(m_ParameterList[1]);
                // A flag is true only for the exact string "1"; "0", "true" or " 1" all give
                // false.
                CLS_SATProcess.CurrentSettings.SaveInvoice = m_ParameterList[2] == "1";
                CLS_SATProcess.CurrentSettings.SaveReceived = m_ParameterList[3] == "1";
				frmFindUUID.IsAuto = true;
				// IsAuto on the form and the static IsAutoImport are set only on this automatic
				// path, and nothing in these methods sets IsAutoImport back to false.
				CLS_SATProcess.IsAutoImport = true;
			}
			performForm(frmFindUUID);
		}

        /// <summary>
        /// Unlike performFindUUID, the dates and flags go onto the form's own properties, and
        /// CLS_SATProcess is left untouched.
        /// </summary>
        private void performFindUUIDWS(List<String> m_ParameterList) {
            var frmFindUUID = new AuditaNET.Forms.SATWSProcess.xANC630010();

            if (m_ParameterList != null && m_ParameterList.Count > 0) {
                if (m_ParameterList.Count < 4) {
                    MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                frmFindUUID.InitialDate = Convert.ToDateTime(m_ParameterList[0]);
                frmFindUUID.FinalDate = Convert.ToDateTime(m_ParameterList[1]);
                frmFindUUID.SaveInvoice = m_ParameterList[2] == "1";
                frmFindUUID.SaveReceived = m_ParameterList[3] == "1";
                // An optional fifth entry sets showMesssages. With four entries the form keeps its
                // own default, and with six or more this exact-count check fails, so the fifth
                // entry is ignored as well.
                if (m_ParameterList.Count == 5) {
                    frmFindUUID.showMesssages = m_ParameterList[4] == "1";
                }
                frmFindUUID.IsAuto = true;
            }
            performForm(frmFindUUID);
        }

        /// <summary>
        /// Same parameter rules and the same static settings as performFindUUID, but for the
        /// payments form xANC560110.
        /// </summary>
        private void performFindUUIDPagos(List<String> m_ParameterList) {
			var frmFindUUID = new AuditaNET.Forms.SATWSProcess.xANC560110();

			if (m_ParameterList != null && m_ParameterList.Count > 0) {
				if (m_ParameterList.Count < 4) {
					MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
					return;
				}
				CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();
                CLS_SATProcess.CurrentSettings.InitialDate = Convert.ToDateTime(m_ParameterList[0]);
                CLS_SATProcess.CurrentSettings.FinalDate = Convert.ToDateTime(m_ParameterList[1]);
                CLS_SATProcess.CurrentSettings.SaveInvoice = m_ParameterList[2] == "1";
                CLS_SATProcess.CurrentSettings.SaveReceived = m_ParameterList[3] == "1";
				frmFindUUID.IsAuto = true;
				CLS_SATProcess.IsAutoImport = true;
			}
			performForm(frmFindUUID);
		}

		#region Lineas Lorvavex

		private void PerformLnFull() {
			try {
				var dlg2 = new FolderBrowserDialog();
				// Cancelling the dialog leaves SelectedPath empty, so no files are written and
				// "Proceso Completado" is not shown.
				dlg2.ShowDialog();

				string path = dlg2.SelectedPath;
				if (!string.IsNullOrEmpty(path)) {
					Cursor.Current = Cursors.WaitCursor;
					// Both tables are fetched before any file is written, so a failure in either
					// query leaves no CSV written.
					var service = new DalvatixService();
					var art69 = service.GetFull69();
					var art69B = service.GetFull69B();
					// se define la variable sb para poder realizar la escritura de archivo con formato
					var sb = new StringBuilder();
					// se realiza el bucle de datos para cada columna de la tabla
					var columnNames = art69.Columns.Cast<DataColumn>().Select(column => column.ColumnName);
					// se da formato de fila
					sb.AppendLine(string.Join(",", columnNames));
					// Commas are stripped from Nombre, writing back into the DataTable row itself,
					// because fields are joined with plain commas and no quoting; for example "A,
					// B" is written as "A B". Each table must have a Nombre column, or the row
					// indexer throws.
					foreach (DataRow row in art69.Rows) {
						row["Nombre"] = row["Nombre"].ToString().Replace(",", "");
						var fields = row.ItemArray.Select(field => field.ToString());
						// se da formato de fila
						sb.AppendLine(string.Join(",", fields));
					}
					// end foreach
					System.IO.File.WriteAllText(path + @"\Art69.csv", sb.ToString());
					// se define la variable sb para poder realizar la escritura de archivo con formato
					var sb2 = new StringBuilder();
					// se realiza el bucle de datos para cada columna de la tabla
					var columnNames2 = art69B.Columns.Cast<DataColumn>().Select(column => column.ColumnName);
					// se da formato de fila
					sb2.AppendLine(string.Join(",", columnNames2));
					// Same row formatting as the Art69 loop, applied to the 69B table and written
					// to its own file.
					foreach (DataRow row in art69B.Rows) {
						row["Nombre"] = row["Nombre"].ToString().Replace(",", "");
						var fields = row.ItemArray.Select(field => field.ToString());
						// se da formato de fila
						sb2.AppendLine(string.Join(",", fields));
					}
					// end foreach
					System.IO.File.WriteAllText(path + @"\Art69B.csv", sb2.ToString());
					MessageBox.Show("Proceso Completado", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
				}
			} catch (Exception e) {
				// Any failure, file write errors included, is rethrown with the method name
				// prefixed; only the message is kept, not the inner exception.
				throw new Exception("PerformLnFull: " + e.Message);
			} finally {
				// Restores the cursor on every path, including the cancelled-dialog path where it
				// was never changed.
				Cursor.Current = Cursors.Default;
			}
		}
		#endregion

		/// <summary>
		/// Only the first entry is used, as the report type; the message suggests C for clients and
		/// P for suppliers, but any string is handed to the form unchanged.
		/// </summary>
		private void PerformComplementosPagos(List<String> m_ParameterList) {
			if (m_ParameterList != null && m_ParameterList.Count > 0) {
				var frmBrowser = new AuditaNET.Forms.ERP.xERP130010();
				frmBrowser.Tipo = m_ParameterList[0];
				performForm(frmBrowser);
			} else {
				MessageBox.Show("Hace falta un parámetro." + "\n" +
					"Considere agregar: C = Clientes P = Proveedores según el tipo de reporte que desea visualizar.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
			}
		}

		private void PerformReporteComplementosPagos(List<String> m_ParameterList) {
			if (m_ParameterList == null || m_ParameterList.Count <= 0) {
				MessageBox.Show("Hace falta un parámetro." + "\n" +
				"Considere agregar: C = Clientes P = Proveedores según el tipo de reporte que desea visualizar.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
				return;
			}
			var frmBrowser = new AuditaNET.Forms.ERP.xERP130011();
			frmBrowser.Tipo = m_ParameterList[0];
			if ( m_ParameterList.Count > 1) {
				// With two or more entries, any entry, index 0 included, that contains "AUTO"
				// (case-sensitive) turns automatic reconciliation on. Example: ["P","AUTO"] gives
				// true, ["P","auto"] gives false, and ["PAUTO"] alone never reaches this check.
				frmBrowser.AutoConciliacion = m_ParameterList.FindAll(item => { return item.Contains("AUTO"); }).Count > 0;
			}
			performForm(frmBrowser);

		}

		#region Art69

		/// <summary>
		/// The wait form is created hidden and shown only once the list is known to be non-empty.
		/// </summary>
		private void performSendEmail(List<String> m_ParameterList) {
			var m_Splash = new SplashScreenManager(this.ParentForm, typeof(WaitForm1), false, false);
			try {
				if (m_ParameterList != null && m_ParameterList.Count > 0) {
					m_Splash.ShowWaitForm();
					m_Splash.SetWaitFormCaption("Por favor espere un momento...");

					// Index 0 picks the article: "0" sends through CLS_Articulo69BAL, "1" through
					// CLS_Articulo69B_BAL, and any other value shows and closes the wait form
					// without sending anything.
					if (m_ParameterList[0].ToString() == "0") {
						m_Splash.SetWaitFormDescription("Obteniendo información...");
						var _Art69Bal = new CLS_Articulo69BAL();
						m_Splash.SetWaitFormDescription("Enviando Correo");
						// With more than one parameter, indexes 1 to 3 are read, and any of
						// indexes 2 and 3 that is missing defaults to "1".
						if (m_ParameterList.Count > 1) {
							// Example: ["0","0"] calls SendEmailResult("0","1","1"), while ["0"]
							// calls it with "1","1","1".
							_Art69Bal.SendEmailResult(m_ParameterList[1].ToString(), m_ParameterList.Count > 2 ? m_ParameterList[2].ToString() : "1", m_ParameterList.Count > 3 ? m_ParameterList[3].ToString() : "1");
						} else {
							_Art69Bal.SendEmailResult("1", "1", "1");
						}
					}
					if (m_ParameterList[0].ToString() == "1") {
						m_Splash.SetWaitFormDescription("Obteniendo información...");
						var _Art69B_Bal = new CLS_Articulo69B_BAL();
						m_Splash.SetWaitFormDescription("Enviando Correo");
						if (m_ParameterList.Count > 1) {
							_Art69B_Bal.SendEmailResult(m_ParameterList[1].ToString(), m_ParameterList.Count > 2 ? m_ParameterList[2].ToString() : "1", m_ParameterList.Count > 3 ? m_ParameterList[3].ToString() : "1");
						} else {
							_Art69B_Bal.SendEmailResult("1", "1", "1");
						}
					}

					m_Splash.CloseWaitForm();
				} else {
					// Thrown only to reach the catch below, so an empty list ends in an error box
					// rather than an exception for the caller.
					throw new Exception("No se recibieron todos los parámetros necesarios: 0 - Art 69 o 1 - Art 69B, 0 - Con detalle o 1 - Sin detalle");
				}
			} catch (Exception Ex) {
				// The wait form may not be up yet (empty list) or may already be closed, so it is
				// closed only if visible.
				if (m_Splash.IsSplashFormVisible) {
					m_Splash.CloseWaitForm();
				}

				MessageBox.Show(string.Format("performSendEmail: {0}", Ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		#endregion

		#region ERP

		private void PerformLoadSupplierVendorMaster(List<String> m_ParameterList) {
			var m_Splash = new SplashScreenManager(this.ParentForm, typeof(WaitForm1), false, false);
			try {
				if (m_ParameterList != null && m_ParameterList.Count > 0) {
					// Truncate is called before ImportSupplierERP, which gets the first entry;
					// errors from either are shown in a box and not rethrown.
					var supplierBAL = new CLS_SupplierERP_BAL();
					supplierBAL.Truncate();
					supplierBAL.ImportSupplierERP(m_ParameterList[0]);
				} else {
					MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
				}
			} catch (Exception Ex) {
				if (m_Splash.IsSplashFormVisible) {
					m_Splash.CloseWaitForm();
				}
				MessageBox.Show(string.Format("PerformLoadSupplierVendorMaster: {0}", Ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		#endregion

		/// <summary>
		/// Opens the form modally with ShowDialog instead of performForm, passing the first entry
		/// as the supplier RFC.
		/// </summary>
		public void performListaNegraProveedores(List<string> m_ParameterList) {
			if (m_ParameterList != null && m_ParameterList.Count > 0) {
				var frmNegativeList = new AuditaNET.Forms.Articulo69.xANC290110();
				frmNegativeList.RFCProveedor = m_ParameterList[0];
				frmNegativeList.ShowDialog();
			} else {
				MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
			}
		}

        private void performFindUUIDWSCN(List<string> m_ParameterList) {
			var frmFindUUIDCN = new AuditaNET.Forms.SATProcess.xANC590010();

			// Automatic mode needs exactly two entries; any other count skips project selection
			// and login, and the form opens in manual mode.
			if (m_ParameterList != null && m_ParameterList.Count > 0 && m_ParameterList.Count == 2) {
				VerifySelectProject(m_ParameterList);
				int m_Attempt = 0;
				bool flag_intento = true;
				// Shows the login form until a session is detected, passing the attempt number
				// each time; after the third failed pass an exception leaves the method and the
				// search form is never opened.
				while (flag_intento) {
					m_Attempt = m_Attempt + 1;
					bool sesionIniciada = true;
					var loginSAT = new AuditaNET.Forms.SATProcess.xANC100013();
					// The login dialog is shrunk to 5 by 5 pixels, so it is barely visible while
					// it runs.
					loginSAT.Size = new Size(5, 5);
					loginSAT.AttemptLogin = m_Attempt;
					loginSAT.ShowDialog();
					// A session counts as started only when no error message is set, a browser
					// exists, its URL equals the portal address exactly (trailing slash included),
					// and, when a document is loaded, the search panel element is present.
					if (!string.IsNullOrEmpty(loginSAT.ErrorMessage)) {
						sesionIniciada = false;
					} else if (loginSAT.WebBrowserSAT == null) {
						sesionIniciada = false;
					} else if (loginSAT.WebBrowserSAT != null) {
						if (loginSAT.WebBrowserSAT.Url.ToString() != "https://portalcfdi.facturaelectronica.sat.gob.mx/") {
							sesionIniciada = false;
						} else if (loginSAT.WebBrowserSAT != null && loginSAT.WebBrowserSAT.Document != null) {
							if (loginSAT.WebBrowserSAT.Document.GetElementById("ctl00_MainContent_UpnlBusqueda") == null) {
								sesionIniciada = false;
							}
						}
					}
					// Disposed on each pass after its browser state has been read, so every
					// attempt uses a new login form.
					loginSAT.Dispose();
					//inicia session, primera validación
					if (!sesionIniciada && m_Attempt == 3) {
						throw new Exception("No se pudo iniciar sesión en SAT");
					}
					if (sesionIniciada) {
						flag_intento = false;//sale del while
					}
				}
				frmFindUUIDCN.UUIDEmitidos = m_ParameterList[1];
				frmFindUUIDCN.UUIDRecibidos = m_ParameterList[1];
				frmFindUUIDCN.IsAuto = true;
			}
			performForm(frmFindUUIDCN);
		}

		private void ReporteGlobalERP( List<string> m_ParameterList) {
            if (m_ParameterList == null || m_ParameterList.Count <= 0) {
                MessageBox.Show("Hace falta un parámetro." + "\n" +
                "Considere agregar: C = Clientes P = Proveedores según el tipo de reporte que desea visualizar.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            // The second entry, when present, is passed as the reconciliation option string;
            // otherwise an empty string is passed.
            string Tipo = m_ParameterList[0].ToString();

            string autoConciliacion = "";
            if ( m_ParameterList.Count > 1 ) {
                autoConciliacion = m_ParameterList[1].ToString();
            }

            // The wait form is only created here and handed over through LoadingSplash; this
            // method neither shows nor closes it.
            SplashScreenManager m_Splash = new SplashScreenManager(this.ParentForm, typeof(WaitForm1), false, false);
            var handler = new CLS_PagosERP { LoadingSplash = m_Splash };
            handler.CreateFileCsv(Tipo, autoConciliacion);
        }

		#region Recepcion de Pagos

		private void ExclusionPagosREP() {
			try {
				ChkAuditaNET _ChkAuditaNET = new ChkAuditaNET();
				// The completion box appears only for a positive result; zero or less finishes
				// silently, and errors appear as a plain message box.
				if (_ChkAuditaNET.ExecuteAssemblyBookStructure() > 0) {
					MessageBox.Show("Proceso terminado", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
				}
			}catch (Exception E) {
				MessageBox.Show(E.Message);
			}
		}

		#endregion

		#region .CSV

		private void ImportarArchivosCSV() {
			// No parameters and no error handling here, so any exception from ImportarCSV reaches
			// the caller.
			CLS_FieldsImport_BAL _objImport = new CLS_FieldsImport_BAL();
			_objImport.ImportarCSV();
		}

		#endregion

		#region Funciones Manuales

		/// <summary>
		/// Abre el formulario de importación manual de archivos .XML
		/// </summary>
		private void PerformImportXMLManual(List<string> paramList) {
			// Positional parameters: 0 error path, 1 overwrite, 2 keep files, 3 to 8 the client,
			// supplier, supplier product, product, employee and employee product import flags, and
			// 9 auto start.
			try {
				string _errorPath = string.Empty;
				bool IsClient = false;
				bool IsSupplier = false;
				bool IsSupplierProduct = false;
				bool IsProduct = false;
				bool IsEmployee = false;
				bool IsEmployeeProduct = false;
				bool overwritten = true;
				bool keepFiles = true;
				bool selectedAll = false;
				var m_solicitudInfo = new CLS_SolicitudInfo();

				var m_GeneralConfigBAL = new CLS_GeneralConfig_BAL();
				var configuration = m_GeneralConfigBAL.GetGeneralConfigInfo();
				// Index 0 is required: a null or empty list fails here and is rethrown below with
				// the method name; "-1" selects the configured ImportErrorPath.
				if (paramList[0].ToString().ToUpper() != "-1") {
					_errorPath = paramList[0].ToString();
				} else {
					_errorPath = configuration.ImportErrorPath;
				}
				// For overwrite and keep files, a missing entry or any value other than "0" or "1"
				// leaves the default true.
				if (paramList.Count > 1) {
					if (paramList[1].ToString() == "0") {
						overwritten = false;
					}
					if (paramList[1].ToString() == "1") {
						overwritten = true;
					}
				}
				if (paramList.Count > 2) {
					if (paramList[2].ToString() == "0") {
						keepFiles = false;
					}
					if (paramList[2].ToString() == "1") {
						keepFiles = true;
					}
				}
				// For each import kind, "-1" or an empty string takes the matching flag from the
				// general configuration, "0" and "1" force it, and a missing entry or any other
				// value leaves it false. Example: ["-1","1","0","1"] uses the configured path,
				// overwrites, sets KeepFiles false, imports clients and leaves the other kinds
				// off.
				if (paramList.Count > 3) {
					if (paramList[3].ToString() == "-1" || paramList[3].ToString() == "") {
						IsClient = configuration.AutoImmportClient;
					}
					if (paramList[3].ToString() == "0") {
						IsClient = false;
					}
					if (paramList[3].ToString() == "1") {
						IsClient = true;
					}
				}
				if (paramList.Count > 4) {
					if (paramList[4].ToString() == "-1" || paramList[4].ToString() == "") {
						IsSupplier = configuration.AutoImmportSupplier;
					}
					if (paramList[4].ToString() == "0") {
						IsSupplier = false;
					}
					if (paramList[4].ToString() == "1") {
						IsSupplier = true;
					}
				}
				if (paramList.Count > 5) {
					if (paramList[5].ToString() == "-1" || paramList[5].ToString() == "") {
						IsSupplierProduct = configuration.AutoImportSupplierProduct;
					}
					if (paramList[5].ToString() == "0") {
						IsSupplierProduct = false;
					}
					if (paramList[5].ToString() == "1") {
						IsSupplierProduct = true;
					}
				}
				if (paramList.Count > 6) {
					if (paramList[6].ToString() == "-1" || paramList[6].ToString() == "") {
						IsProduct = configuration.AutoImmportProduct;
					}
					if (paramList[6].ToString() == "0") {
						IsProduct = false;
					}
					if (paramList[6].ToString() == "1") {
						IsProduct = true;
					}
				}
				if (paramList.Count > 7) {
					if (paramList[7].ToString() == "-1" || paramList[7].ToString() == "") {
						IsEmployee = configuration.AutoImmportTrabajador;
					}
					if (paramList[7].ToString() == "0") {
						IsEmployee = false;
					}
					if (paramList[7].ToString() == "1") {
						IsEmployee = true;
					}
				}
				if (paramList.Count > 8) {
					if (paramList[8].ToString() == "-1" || paramList[8].ToString() == "") {
						IsEmployeeProduct = configuration.AutoImportTrabajadorProduct;
					}
					if (paramList[8].ToString() == "0") {
						IsEmployeeProduct = false;
					}
					if (paramList[8].ToString() == "1") {
						IsEmployeeProduct = true;
					}
				}
				// Only "1" turns AutoStart on; a missing entry or any other value leaves it off.
				if (paramList.Count > 9) {
					if (paramList[9].ToString() == "-1" || paramList[9].ToString() == "") {
						selectedAll = false;
					}
					if (paramList[9].ToString() == "0") {
						selectedAll = false;
					}
					if (paramList[9].ToString() == "1") {
						selectedAll = true;
					}
				}
				m_solicitudInfo.ImportClients = IsClient;
				m_solicitudInfo.ImportEmployes = IsEmployee;
				m_solicitudInfo.ImportEmployesProduct = IsEmployeeProduct;
				m_solicitudInfo.ImportProducts = IsProduct;
				m_solicitudInfo.ImportSuplierProduct = IsSupplierProduct;
				m_solicitudInfo.ImportSuppliers = IsSupplier;
				m_solicitudInfo.Overwrite = overwritten;
				m_solicitudInfo.KeepFiles = keepFiles;
				var frmAddImport = new AuditaNET.Forms.SATProcess.xANC710010();
				frmAddImport.Path = _errorPath;
				frmAddImport.solicitud = m_solicitudInfo;
				frmAddImport.AutoStart = selectedAll;
				frmAddImport.ShowDialog();
				frmAddImport.Dispose();
			} catch (Exception e) {
				// As in PerformLnFull, only the inner message is kept in the rethrown exception.
				throw new Exception("PerformImportXMLManual: " + e.Message);
			}
		}

        #endregion

        #region

        public void PerformSATProcessCurrentDay(List<string> m_ParameterList) {
			var frmSATProcessCurrentDay = new AuditaNET.Forms.SATProcess.xANC210015();
			if (m_ParameterList != null && m_ParameterList.Count > 0) {
				// Automatic mode needs at least six entries: two dates, save-invoice,
				// save-received, overwrite and a day count; entries 7 to 9 are optional.
				if (m_ParameterList.Count < 6) {
					MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
					return;
				}
				CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();
				CLS_SATProcess.CurrentSettings.InitialDate = Convert.ToDateTime(m_ParameterList[0]);
				CLS_SATProcess.CurrentSettings.FinalDate = Convert.ToDateTime(m_ParameterList[1]);
				CLS_SATProcess.CurrentSettings.SaveInvoice = m_ParameterList[2] == "1";
				CLS_SATProcess.CurrentSettings.SaveReceived = m_ParameterList[3] == "1";
				CLS_SATProcess.CurrentSettings.Overwrite = m_ParameterList[4] == "1";
				// A positive day count replaces both dates with a window ending today; for example
				// 3 gives today minus three days through today. Zero or less keeps the passed
				// dates, a non-numeric value throws, and indexes 0 and 1 must parse as dates even
				// when they are replaced here.
				if (Convert.ToInt32(m_ParameterList[5]) > 0) {
					CLS_SATProcess.CurrentSettings.FinalDate = DateTime.Today;
					CLS_SATProcess.CurrentSettings.InitialDate = DateTime.Today.AddDays(Convert.ToInt32(m_ParameterList[5]) * -1);
				}
				frmSATProcessCurrentDay.IsAuto = true;
				CLS_SATProcess.IsAutoImport = true;
				if (m_ParameterList.Count >= 7) {
					// Any positive number keeps files and "0" does not; a non-numeric value
					// throws.
					CLS_SATProcess.CurrentSettings.KeepFiles = Convert.ToInt32(m_ParameterList[6]) > 0;
				}
				if (m_ParameterList.Count >= 8) {
					CLS_SATProcess.CurrentSettings.Complement = m_ParameterList[7].ToString();
				}
				// With index 8 set to "1", the window shrinks to its initial date; with a day
				// count of 3 that is the single day three days ago.
				if (m_ParameterList.Count >= 9 && m_ParameterList[8] == "1") {
					CLS_SATProcess.CurrentSettings.FinalDate = CLS_SATProcess.CurrentSettings.InitialDate;
				}
			}
			performForm(frmSATProcessCurrentDay);
		}

		/// <summary>
		/// Visualizador de PDFs
		/// </summary>
		/// <param name="UUID">Identificador Fiscal</param>
		public void PerformVerPDF(string UUID) {
			// Looks up the record by UUID, inserts a QR code row for it, runs the
			// GetComprobantesSAT report with the record ID as its only parameter, then deletes the
			// QR row.
			try {
				CLS_gMaestraSAT_BAL _Bal = new CLS_gMaestraSAT_BAL();
				CLS_gMaestraInfo _gMaestraInfo = _Bal.GetEntityObjectByUUID(UUID, null);
				CLS_gComproanteSAT_BAL _gComproanteSATB = new CLS_gComproanteSAT_BAL();
				CLS_gComprobanteInfo _gComprobanteInfo = null;
				// A missing report definition stops the method before any QR row is inserted.
				CLS_ReportInfo _Report = new CLS_ReportBAL().GetReport("GetComprobantesSAT");
				if (_Report == null) {
					throw new Exception("No se ha encontrado el reporte.");
				}
				var _Parameters = new ArrayList();
				string _Ids = string.Empty;
				var qrService = new CLS_QRCodeBAL();
				int IdMaeterSat = 99;
				if (string.IsNullOrEmpty(_Ids)) {
					_Ids = _gMaestraInfo.ID.ToString();
				} else {
					_Ids = string.Format("{0},{1}", _Ids, _gMaestraInfo.ID);
				}
				//Create and inser QR Code from AddenndaField
				_gComprobanteInfo = _gComproanteSATB.GetEntityObject(_gMaestraInfo.ID);
				// The QR code is built only when a comprobante exists for the ID; the report still
				// runs without it, and the delete in finally still runs.
				if ( _gComprobanteInfo != null ) {
					qrService.BuildAndInsertQRCode(IdMaeterSat,
												_gMaestraInfo.ID,
												_gMaestraInfo.Total,
												_gMaestraInfo.TipoDeCambio,
												_gMaestraInfo.VersionCFDI,
												_gComprobanteInfo.SelloCFD,
												_gMaestraInfo.RFCEmisor,
												_gMaestraInfo.RFCReceptor,
												_gMaestraInfo.uuid,
												2);
				}
				_Parameters.Add(_Ids);
				CLS_Report _Report1 = new CLS_Report();
				_Report1.connectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
				try {
					_Report1.PerformReport(_Report.Id, _Parameters,0);
				} finally {
					// Runs whether or not the report throws, so the QR code row never stays.
					qrService.DeleteQRCode(IdMaeterSat, _Ids);
				}
			}
			catch (Exception Ex) {
				// Errors are shown with their stack trace in an information box and not rethrown.
				MessageBox.Show(Ex.Message + Environment.NewLine + Ex.StackTrace,
					"Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
			}
		}

		public void PerformVisorFacturasIngreso() {
			// The using block disposes the viewer once its modal run returns.
			using (AuditaNET.Forms.Talvatec.xANC710010 frmVIsorFacturasIngreso = new AuditaNET.Forms.Talvatec.xANC710010()) {
				frmVIsorFacturasIngreso.ShowDialog();
			}
		}

		/// <summary>
		/// Visualizador de UUid's importados de la base de datos de AuditaNET
		/// </summary>
		public void ComprobantesImportadosBusquedaAvanzada( List<String> parameters ) {
			try {
				var frmForm = new AuditaNET.Forms.xANC110312();
				// AuditaNET is the default satellite; it is replaced only when the check below
				// passes.
				frmForm.CurrentSatellite = AuditaNET.Forms.xANC110012.SatelliteType.AuditaNET;
				if (m_ParameterList != null && m_ParameterList.Count > 0) {
					// The first entry of parameters is read as an integer and cast to
					// SatelliteType; Enum.ToObject accepts numbers with no named member, and a
					// non-numeric entry throws and ends in the warning box.
					var paramSatelliteType = Convert.ToInt32(parameters[0]);
					frmForm.CurrentSatellite = (AuditaNET.Forms.xANC110012.SatelliteType)Enum.ToObject(typeof(AuditaNET.Forms.xANC110012.SatelliteType), paramSatelliteType);
				}
				performForm(frmForm);
			} catch (Exception ex) {
				MessageBox.Show("ComprobantesImportadosBusquedaAvanzada: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
		}

		private void VerifySp() {
			try {
				// Nothing runs unless the user answers Yes.
				if ( MessageBox.Show( "¿Confirma que desea ejecutar el proceso de verificación de Procedimiento?", "Pregunta", 
					MessageBoxButtons.YesNo, MessageBoxIcon.Question ) == DialogResult.Yes ) {
					// The static ShowForm is used with a new parent Form, and the finally block
					// closes it through SplashScreenManager.Default only when it is visible.
					SplashScreenManager.ShowForm(new Form(), typeof(WaitForm1), true, true, false);
					SplashScreenManager.Default.SetWaitFormDescription("Verificando Procedimiento...");
					DataTable dtProyectos = CLS_Functions.GetProjectsWithAuditaNET();
					// With no projects, nothing is checked and no completion message appears.
					if ( dtProyectos != null && dtProyectos.Rows.Count > 0 ) {
						var _bal = new CLS_VerifyProyectsBAL();
						foreach (DataRow item in dtProyectos.Rows) {
							// Each project's EbookConnection string is checked in turn; the first
							// failure stops the loop, so later projects go unchecked.
							_bal.ValidExistProcedures(item["EbookConnection"].ToString());
						}
						MessageBox.Show("Proceso de verificación de Procedimiento terminado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
					}
				}
			} catch (Exception Ex) {
				throw new Exception(string.Format("VerifySp:{0}", Ex.Message));
			} finally {
				if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible) {
					SplashScreenManager.CloseForm();
				}
			}
		}

        private void PerformValidateOfConciliation() {
			try {
				var phpScraper = new CLS_PHPScraper_BAL(Environment.CurrentDirectory, true);

				// If the PHP runtime and scripts are missing, the user may download and unpack
				// them first; declining shows a message and returns without opening the form.
				if (!phpScraper.VerifyIfPhpAndScriptsExist()) {
					if (MessageBox.Show("Para usar esta opción se necesitan algunos recursos adicionales.\n" + 
						"¿Desea descargarlos ahora?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes) {
						string TempPath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Minetra");
						using (var frmSplash = new SplashScreenManager(ParentForm, typeof(WaitForm1), false, false)) {
							try {
								frmSplash.ShowWaitForm();
								frmSplash.SetWaitFormCaption("Por favor, espere.");
								// descargar el recurso necesario
								frmSplash.SetWaitFormDescription("Descargando recurso...");
								string fileZipPath = phpScraper.DownloadZipResource();
								frmSplash.SetWaitFormDescription("Descomprimiendo recurso...");
								// Unpacking follows the download, and afterwards the form opens
								// without running VerifyIfPhpAndScriptsExist again.
								phpScraper.DescompressZip(fileZipPath);
							} finally {
								if (frmSplash.IsSplashFormVisible) {
									frmSplash.CloseWaitForm();
								}
							}
						}
					} else {
						MessageBox.Show( "Descargue los recursos primero para ejecutar esta opción", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
						return;
					}
				}
				performForm(new AuditaNET.Forms.SATWSProcess.xANC720010());
			} catch (Exception Ex) {
				// Unlike the other wrappers here, the original exception is kept as
				// InnerException.
				throw new Exception(string.Format("PerformImportacionMas2000SATxUUID: {0}", Ex.Message), Ex);
			}
		}
		#endregion
	}
}
