/*
 * Logs in to the SAT web portal through an embedded WebBrowser, imports the downloaded comprobante
 * XML files into the database and shows what was imported, keeping all state in static members.
 * DowloadCerAndKey writes the FIEL files and stores their paths, and authenticate is then called
 * again and again, each call taking one login step based on the page flags. SATBrowser_Navigating
 * and timer1_Tick cancel navigation while the internet is down and retry it later. import matches
 * each XML file to a TablaResultados row by UUID, saves it, fills the six side datasets and then
 * empties a download folder, after which the importX methods show those datasets.
 * splashScreenManager1, both timers, TablaResultados, generalConfig, CompanyInfo and frm500 are
 * read without null checks, so they must be assigned before any of these methods run.
 */
using System;
using System.Data;
using System.IO;
using System.Windows.Forms;
using AuditaNET.Forms;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using static LORVAVEX.EVRERA.GLOBAL;
using CLS_AdditionalComponentsBAL = LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL;
using CLS_gMaestraBAL = LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL;

namespace AuditaNET.Classes
{
	/// <summary>
	/// Every member is static, so one set of login, retry and import state is shared by every
	/// caller in the process.
	/// </summary>
	internal class CLS_ImportSAT
	{
		/// <summary>
		/// When true, authenticate does not replace the wait-form caption and description with the
		/// login text.
		/// </summary>
		public static bool downloadFlag;

		/// <summary>
		/// The six datasets below are rebuilt empty at the start of each import call, filled per
		/// file by FillAdditionalBooks and then shown by the matching importX method.
		/// </summary>
		public static CLS_BookDataset ClientsDataset;

		public static CLS_BookDataset SuppliersDataset;

		public static CLS_BookDataset TrabajadorDataset;

		public static CLS_BookDataset ProductDataset;

		public static CLS_BookDataset SupplierProductDataset;

		public static CLS_BookDataset TrabajadorProductDataset;

		public static bool ProcesoXFechas { get; set; }

		public static DateTime FechaInicialParam { get; set; }

		public static DateTime FechaFinalParam { get; set; }

		public static bool EmitidosParam { get; set; }

		public static bool RecibidosParam { get; set; }

		public static string PassParam { get; set; }

		/// <summary>
		/// PrimerIntento is read only together with EsDirectoParam. With both true, the next
		/// authenticate call only clears PrimerIntento and does nothing else.
		/// </summary>
		public static bool EsAutoParam { get; set; }

		public static bool DiasAntesParam { get; set; }

		public static bool EsDirectoParam { get; set; }

		public static bool DescargoEmitidos { get; set; }

		public static bool PrimerIntento { get; set; }

		/// <summary>
		/// authenticate reads this flag and never sets it, so it must be updated elsewhere as the
		/// browser moves between pages.
		/// </summary>
		public static bool estaEnPaginaFIEL { get; set; }

		/// <summary>
		/// authenticate fills and submits the login form only while this is 0, and the fill step
		/// raises it to 1. Any later call on the FIEL page goes back to the portal home instead of
		/// submitting again.
		/// </summary>
		public static int numInicioSesion { get; set; }

		public static bool clicAFiel { get; set; }

		/// <summary>
		/// Once timer1_Tick sets this, later ticks do nothing, and nothing in this class clears it.
		/// </summary>
		public static bool seDebioDetener { get; set; }

		public static int contIntentosDescarga { get; set; }

		public static bool seTerminoPorFallaDeInternet { get; set; }

		public static bool falloBusqueda { get; set; }

		public static bool falloBusquedaBandera { get; set; }

		/// <summary>
		/// rutaCer and rutaKey are set by DowloadCerAndKey and typed into the certificate and
		/// privateKey inputs by authenticate. They stay null until a successful download.
		/// </summary>
		public static string rutaCer { get; set; }

		public static string rutaKey { get; set; }

		public static DataTable FaltantesSAT { get; set; }

		public static DataTable ErroresSAT { get; set; }

		/// <summary>
		/// Holds one row per comprobante keyed by a UUID column. import and importFaltantes look
		/// rows up by UUID and add the Importado and Resultado columns when they are missing.
		/// </summary>
		public static DataTable TablaResultados { get; set; }

		public static string RFC { get; set; }

		/// <summary>
		/// Counts failed connection checks. SATBrowser_Navigating sets it to 1 on the first
		/// cancelled navigation and timer1_Tick counts it up to the limit of 10.
		/// </summary>
		public static int contIntentoConexion { get; set; }

		public static string msjDeTrabajo { get; set; }

		public static string FechaDeDescarga { get; set; }

		public static string tipoComprobante { get; set; }

		/// <summary>
		/// The address of the last navigation that began, so timer1_Tick can retry it once the
		/// connection returns.
		/// </summary>
		public static Uri urlActual { get; set; }

		public static WebBrowser SATBrowser { get; set; }

		public static SplashScreenManager splashScreenManager1 { get; set; }

		public static Timer timer1 { get; set; }

		public static Timer timer2 { get; set; }

		public static GridCheckMarksSelection TempGridCheckMarkSelection { get; set; }

		public static eBookGeneralRibbonForm frm500 { get; set; }

		public static CLS_FielTemporalInfo FielInfo { get; set; }

		public static CLS_GeneralConfig_Info generalConfig { get; set; }

		public static CLS_CompaniaInfo CompanyInfo { get; set; }

		/// <summary>
		/// Each of the six importX methods opens its dialog only when its dataset exists and has
		/// header rows. Otherwise it returns without any message, and any exception from the dialog
		/// is shown as a message box.
		/// </summary>
		public static void importClients()
		{
			try
			{
				if (ClientsDataset != null && ClientsDataset.HeaderTable.Rows.Count > 0)
				{
					// ImportClient is a property, so the form receives its current value rather
					// than a reference to it.
					using (xANC180010 form = new xANC180010(ClientsDataset.HeaderTable, ImportClient))
					{
						form.Text = "Clientes";
						form.ShowDialog();
					}
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
		}

		public static void importSuppliers()
		{
			try
			{
				if (SuppliersDataset != null && SuppliersDataset.HeaderTable.Rows.Count > 0)
				{
					using (xANC180010 form = new xANC180010(SuppliersDataset.HeaderTable, ImportSupplier))
					{
						form.Text = "Proveedores";
						form.ShowDialog();
					}
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
		}

		public static void importWorkers()
		{
			try
			{
				if (TrabajadorDataset != null && TrabajadorDataset.HeaderTable.Rows.Count > 0)
				{
					using (xANC180010 form = new xANC180010(TrabajadorDataset.HeaderTable, ImportTrabajador))
					{
						form.Text = "Trabajadores";
						form.ShowDialog();
					}
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
		}

		public static void importProducts()
		{
			try
			{
				if (ProductDataset != null && ProductDataset.HeaderTable.Rows.Count > 0)
				{
					using (xANC190010 form = new xANC190010(ProductDataset.HeaderTable, ImportProduct))
					{
						form.Text = "Productos";
						form.ShowDialog();
					}
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
		}

		public static void importSupplierProducts()
		{
			try
			{
				if (SupplierProductDataset != null && SupplierProductDataset.HeaderTable.Rows.Count > 0)
				{
					using (xANC190010 form = new xANC190010(SupplierProductDataset.HeaderTable, ImportSupplierProduct))
					{
						form.Text = "Productos Proveedores";
						form.ShowDialog();
					}
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
		}

		public static void importWorkerProducts()
		{
			try
			{
				if (TrabajadorProductDataset != null && TrabajadorProductDataset.HeaderTable.Rows.Count > 0)
				{
					using (xANC190010 form = new xANC190010(TrabajadorProductDataset.HeaderTable, ImportTrabajadorProduct))
					{
						form.Text = "Productos Trabajador";
						form.ShowDialog();
					}
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
		}

		/// <summary>
		/// Records each given row, using only the row's own columns. An existing comprobante is
		/// marked cancelled, and a new one is built from the row and saved. An exception stops the
		/// loop, so rows handled before it stay saved and the rest are skipped.
		/// </summary>
		public static void importFaltantes(DataRow[] rows)
		{
			try
			{
				new DateTime();
				if (!splashScreenManager1.IsSplashFormVisible)
				{
					splashScreenManager1.ShowWaitForm();
				}
				splashScreenManager1.SetWaitFormCaption("Verificando Cancelados.");
				splashScreenManager1.SetWaitFormDescription("");
				CLS_gMaestraSAT_BAL cls_gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
				foreach (DataRow dataRow in rows)
				{
					// The UUID is placed straight into the filter expression, and filasResultado[0] is used
					// without a length check, so each UUID in rows must already have a row in
					// TablaResultados.
					DataRow[] filasResultado = TablaResultados.Select(string.Format("UUID = '{0}'", dataRow["UUID"]), "", DataViewRowState.CurrentRows);
					// In the existing-record branch only Importado is set, so Resultado keeps its
					// previous value and its column may still be absent.
					if (cls_gMaestraSAT_BAL.ExistComprobante(dataRow["UUID"].ToString()))
					{
						CLS_gMaestraInfo entityObjectsByUUID = cls_gMaestraSAT_BAL.GetEntityObjectsByUUID(dataRow["UUID"].ToString(), new CLS_gMaestraSATFieldNames());
						entityObjectsByUUID.Cancelado = true;
						cls_gMaestraSAT_BAL.Save(entityObjectsByUUID);
						if (!TablaResultados.Columns.Contains("Importado"))
						{
							TablaResultados.Columns.Add("Importado", typeof(bool));
						}
						filasResultado[0]["Importado"] = true;
					}
					else
					{
						CLS_AgrupacionesBAL cls_AgrupacionesBAL = new CLS_AgrupacionesBAL();
						CLS_gMaestraInfo cls_gMaestraInfo = new CLS_gMaestraInfo();
						cls_gMaestraInfo.uuid = dataRow["UUID"].ToString();
						cls_gMaestraInfo.RFCEmisor = dataRow["RFC Emisor"].ToString();
						cls_gMaestraInfo.RFCReceptor = dataRow["RFC Receptor"].ToString();
						cls_gMaestraInfo.RazonSocialEmisor = dataRow["Razón Social Emisor"].ToString();
						cls_gMaestraInfo.RazonSocialReceptor = dataRow["Razón Social Receptor"].ToString();
						cls_gMaestraInfo.FechaFacturacion = Convert.ToDateTime(dataRow["Fecha de Emisión"]);
						cls_gMaestraInfo.FechaTimbrado = Convert.ToDateTime(dataRow["Fecha de Timbrado"]);
						// Chooses the date that gives Mes and Año. A TipoFecha of "Fecha de
						// Timbrado" or an empty or null value uses the timbrado date, and any
						// other value uses the emission date.
						DateTime value = string.Equals(generalConfig.TipoFecha, "Fecha de Timbrado") ? Convert.ToDateTime(cls_gMaestraInfo.FechaTimbrado) : (string.IsNullOrEmpty(generalConfig.TipoFecha) ? Convert.ToDateTime(cls_gMaestraInfo.FechaTimbrado) : cls_gMaestraInfo.FechaFacturacion);
						// Currency symbols and thousands separators are stripped before parsing,
						// so "$1,234.50" becomes "1234.50" and then 1234.5. The parse uses the
						// current culture.
						cls_gMaestraInfo.Total = Convert.ToDouble(dataRow["Total"].ToString().Replace("$", "").Replace(",", ""));
						cls_gMaestraInfo.TipoComprobante = dataRow["Tipo Comprobante"].ToString().ToUpper();
						cls_gMaestraInfo.Cancelado = string.Equals(dataRow["Estado"].ToString().ToUpper(), "CANCELADO");
						// No XML file exists for these rows, so XML gets a single space.
						cls_gMaestraInfo.XML = " ";
						cls_gMaestraInfo.Mes = getMonthName(value.Month);
						cls_gMaestraInfo.Año = value.Year;
						// The comparison is case-sensitive and only the company RFC is uppercased.
						// An emitter RFC "ABC" with RFC "abc" gives "Clientes", while an emitter
						// "abc" gives "Proveedores".
						cls_gMaestraInfo.Origen = (string.Equals(cls_gMaestraInfo.RFCEmisor, RFC.ToUpper()) ? "Clientes" : "Proveedores");
						// The record goes into the unclassified group for its origin and type, and
						// the call's result is dereferenced without a null check.
						cls_gMaestraInfo.AgrupacionId = cls_AgrupacionesBAL.GetAgrupacionSinClasificar(cls_gMaestraInfo.Origen, cls_gMaestraInfo.TipoComprobante).Id;
						cls_gMaestraSAT_BAL.Save(cls_gMaestraInfo);
						if (!TablaResultados.Columns.Contains("Importado"))
						{
							TablaResultados.Columns.Add("Importado", typeof(bool));
						}
						if (!TablaResultados.Columns.Contains("Resultado"))
						{
							TablaResultados.Columns.Add("Resultado", typeof(string));
						}
						filasResultado[0]["Importado"] = true;
						filasResultado[0]["Resultado"] = "OK";
					}
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
			finally
			{
				if (splashScreenManager1.IsSplashFormVisible)
				{
					splashScreenManager1.CloseWaitForm();
				}
			}
		}

		/// <summary>
		/// Works through FaltantesSAT instead of a given row array. Unlike the static overload, it
		/// sets no Mes, Año, Origen, AgrupacionId or XML and leaves TablaResultados alone. As an
		/// instance method, it needs an instance to run, although all state is static.
		/// </summary>
		private void importFaltantes()
		{
			try
			{
				if (!splashScreenManager1.IsSplashFormVisible)
				{
					splashScreenManager1.ShowWaitForm();
				}
				splashScreenManager1.SetWaitFormCaption("Verificando Cancelados.");
				splashScreenManager1.SetWaitFormDescription("");
				if (FaltantesSAT != null && FaltantesSAT.Rows.Count > 0)
				{
					CLS_gMaestraSAT_BAL cls_gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
					foreach (DataRow dataRow in FaltantesSAT.Rows)
					{
						if (cls_gMaestraSAT_BAL.ExistComprobante(dataRow["UUID"].ToString()))
						{
							CLS_gMaestraInfo entityObjectsByUUID = cls_gMaestraSAT_BAL.GetEntityObjectsByUUID(dataRow["UUID"].ToString(), new CLS_gMaestraSATFieldNames());
							entityObjectsByUUID.Cancelado = true;
							cls_gMaestraSAT_BAL.Save(entityObjectsByUUID);
						}
						else
						{
							CLS_gMaestraInfo cls_gMaestraInfo = new CLS_gMaestraInfo();
							cls_gMaestraInfo.uuid = dataRow["UUID"].ToString();
							cls_gMaestraInfo.RFCEmisor = dataRow["RFC Emisor"].ToString();
							cls_gMaestraInfo.RFCReceptor = dataRow["RFC Receptor"].ToString();
							cls_gMaestraInfo.RazonSocialEmisor = dataRow["Razón Social Emisor"].ToString();
							cls_gMaestraInfo.RazonSocialReceptor = dataRow["Razón Social Receptor"].ToString();
							cls_gMaestraInfo.FechaFacturacion = Convert.ToDateTime(dataRow["Fecha de Emisión"]);
							cls_gMaestraInfo.FechaTimbrado = Convert.ToDateTime(dataRow["Fecha de Timbrado"]);
							cls_gMaestraInfo.Total = Convert.ToDouble(dataRow["Total"].ToString().Replace("$", "").Replace(",", ""));
							cls_gMaestraInfo.TipoComprobante = dataRow["Tipo Comprobante"].ToString().ToUpper();
							cls_gMaestraInfo.Cancelado = string.Equals(dataRow["Estado"].ToString().ToUpper(), "CANCELADO");
							cls_gMaestraSAT_BAL.Save(cls_gMaestraInfo);
						}
					}
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
			finally
			{
				if (splashScreenManager1.IsSplashFormVisible)
				{
					splashScreenManager1.CloseWaitForm();
				}
			}
		}

		/// <summary>
		/// Imports every *.xml file directly in folder and returns in totalComprobantes how many
		/// were fully processed. An empty or null folder throws after the timers are stopped and
		/// before any import work. A missing folder fails inside the try and is only shown as a
		/// message.
		/// </summary>
		public static void import(string folder, out int totalComprobantes)
		{
			// Both timers are stopped first because Application.DoEvents in the loop below still
			// delivers timer ticks. A tick could otherwise start a retry navigation or set
			// falloBusqueda in the middle of the import.
			timer1.Stop();
			timer1.Enabled = false;
			timer2.Stop();
			timer2.Enabled = false;
			totalComprobantes = 0;
			if (!string.IsNullOrEmpty(folder))
			{
				try
				{
					new CLS_MAESTRA().GetHeaderTableName("gComprobanteSATENC");
					if (!splashScreenManager1.IsSplashFormVisible)
					{
						splashScreenManager1.ShowWaitForm();
					}
					splashScreenManager1.SetWaitFormCaption(string.Format("Importando {0}...", FechaDeDescarga));
					splashScreenManager1.SetWaitFormDescription("");
					int archivoActual = 1;
					CLS_Bitacora_BAL cls_Bitacora_BAL = new CLS_Bitacora_BAL();
					CLS_BitacoraInfo cls_BitacoraInfo = new CLS_BitacoraInfo();
					DirectoryInfo directoryInfo = new DirectoryInfo(folder);
					new global::System.Collections.Generic.List<CLS_gMaestraInfo>();
					CLS_gMaestraSAT_BAL cls_gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
					new CLS_gComproanteSAT_BAL();
					// Each dataset is created again with the expression 1 > 2, which is false, so
					// leftovers from an earlier import are dropped.
					ClientsDataset = new CLS_BookDataset("eClient", "1 > 2", null, cls_gMaestraSAT_BAL.ConnectionString);
					SuppliersDataset = new CLS_BookDataset("eClient", "1 > 2", null, cls_gMaestraSAT_BAL.ConnectionString);
					TrabajadorDataset = new CLS_BookDataset("eTrabajador", "1 > 2", null, cls_gMaestraSAT_BAL.ConnectionString);
					ProductDataset = new CLS_BookDataset("eProduct", "1 > 2", null, cls_gMaestraSAT_BAL.ConnectionString);
					SupplierProductDataset = new CLS_BookDataset("eProductSupplier", "1 > 2", null, cls_gMaestraSAT_BAL.ConnectionString);
					TrabajadorProductDataset = new CLS_BookDataset("eProductTrabajador", "1 > 2", null, cls_gMaestraSAT_BAL.ConnectionString);
					FileInfo[] files = directoryInfo.GetFiles("*.xml");
					// Both columns are added before the loop, so the per-file code and timer1_Tick
					// can rely on them existing.
					if (!TablaResultados.Columns.Contains("Importado"))
					{
						TablaResultados.Columns.Add("Importado", typeof(bool));
					}
					if (!TablaResultados.Columns.Contains("Resultado"))
					{
						TablaResultados.Columns.Add("Resultado", typeof(string));
					}
					foreach (FileInfo fileInfo in files)
					{
						// The file's base name up to the first dot is used as the UUID to find its
						// row in TablaResultados; a file with no matching row leaves filasResultado empty,
						// so filasResultado[0] below throws and the file is recorded as a failure in the
						// catch.
						DataRow[] filasResultado = TablaResultados.Select(string.Format("UUID = '{0}'", fileInfo.Name.Substring(0, fileInfo.Name.IndexOf('.'))), "", DataViewRowState.CurrentRows);
						try
						{
							// The counter shows position in the file list. archivoActual rises
							// only on the success path, so after a failed file the same number is
							// shown for the next one.
							splashScreenManager1.SetWaitFormDescription(string.Format(" {0} de {1} comprobantes", archivoActual, files.Length));
							// Pumps the message loop so the wait form repaints during a long
							// import. This is also why the timers must be stopped above.
							Application.DoEvents();
							CLS_gMaestraInfo cls_gMaestraInfo = new CLS_gMaestraInfo();
							cls_gMaestraInfo = CLS_SATBot.GetgMaestraInfoFromData(cls_gMaestraInfo, filasResultado[0], generalConfig, CompanyInfo);
							// Both infos are passed by ref, so the record and log object used
							// below may be replaced by this call.
							cls_gMaestraSAT_BAL.ImportComprobante(ref cls_gMaestraInfo, ref cls_BitacoraInfo, CompanyInfo, fileInfo, filasResultado[0]);
							CLS_AdditionalComponentsBAL cls_AdditionalComponentsBAL = new CLS_AdditionalComponentsBAL();
							// A failure here is kept apart from the main import. The comprobante
							// is already saved, so the error is only appended to Resultado and the
							// file still counts as imported.
							try
							{
								cls_AdditionalComponentsBAL.FillAdditionalBooks(cls_gMaestraInfo.Origen, fileInfo.FullName, ref ClientsDataset, ref SuppliersDataset, ref TrabajadorDataset, ref ProductDataset, ref SupplierProductDataset, ref TrabajadorProductDataset);
							}
							catch (Exception ex)
							{
								if (filasResultado != null && filasResultado.Length != 0)
								{
									filasResultado[0]["Resultado"] = string.Format("{0} - {1}", filasResultado[0]["Resultado"], ex.Message);
								}
							}
							// One log object serves every file. The success path overwrites these
							// fields before each Save.
							cls_BitacoraInfo.FileName = fileInfo.Name;
							cls_BitacoraInfo.FechaImportacion = DateTime.Now;
							cls_BitacoraInfo.XML = ((cls_gMaestraInfo == null || string.IsNullOrEmpty(cls_gMaestraInfo.XML)) ? "" : cls_gMaestraInfo.XML);
							cls_BitacoraInfo.FullFileName = fileInfo.FullName;
							cls_BitacoraInfo.Origen = (string.IsNullOrEmpty(cls_gMaestraInfo.Origen) ? "Desconocido" : cls_gMaestraInfo.Origen);
							cls_BitacoraInfo.FechaDeEvento = DateTime.Now;
							cls_BitacoraInfo.Usuario = gUsuario.Login;
							cls_BitacoraInfo.Evento = "Importación";
							archivoActual++;
							if (cls_BitacoraInfo != null)
							{
								cls_Bitacora_BAL.Save(cls_BitacoraInfo);
							}
							if (filasResultado != null && filasResultado.Length != 0)
							{
								filasResultado[0]["Importado"] = true;
								// A DBNull Resultado formats as empty, so a clean file ends with "
								// - OK", and one whose side datasets failed with message m ends
								// with " - m - OK".
								filasResultado[0]["Resultado"] = string.Format("{0} - {1}", filasResultado[0]["Resultado"], "OK");
								totalComprobantes++;
							}
						}
						catch (Exception ex2)
						{
							if (filasResultado != null && filasResultado.Length != 0)
							{
								filasResultado[0]["Importado"] = false;
								filasResultado[0]["Resultado"] = ex2.Message;
							}
							if (cls_BitacoraInfo != null)
							{
								cls_BitacoraInfo.Message = ex2.Message;
								cls_BitacoraInfo.FechaImportacion = DateTime.Now;
								cls_BitacoraInfo.FechaDeEvento = DateTime.Now;
								cls_Bitacora_BAL.Save(cls_BitacoraInfo);
							}
						}
					}
				}
				catch (Exception ex3)
				{
					MessageBox.Show(ex3.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				}
				finally
				{
					if (splashScreenManager1.IsSplashFormVisible)
					{
						splashScreenManager1.CloseWaitForm();
					}
					if (ProcesoXFechas)
					{
						// With ProcesoXFechas set, tipoComprobante "ingreso" picks the emitidas
						// folder and any other value the recibidas folder. Without it,
						// DescargoEmitidos makes the same choice.
						if (tipoComprobante == "ingreso")
						{
							Array.ForEach<string>(Directory.GetFiles(generalConfig.FolderFacturasEmitidas), new Action<string>(File.Delete));
						}
						else
						{
							Array.ForEach<string>(Directory.GetFiles(generalConfig.FolderFacturasRecibidas), new Action<string>(File.Delete));
						}
					}
					else if (DescargoEmitidos)
					{
						Array.ForEach<string>(Directory.GetFiles(generalConfig.FolderFacturasEmitidas), new Action<string>(File.Delete));
					}
					else
					{
						Array.ForEach<string>(Directory.GetFiles(generalConfig.FolderFacturasRecibidas), new Action<string>(File.Delete));
					}
				}
				return;
			}
			throw new Exception("No se pudo encontrar el directorio de origen");
		}

		/// <summary>
		/// Maps 1 to "Enero" through 12 to "Diciembre" and any other number to an empty string.
		/// importFaltantes uses it to fill Mes.
		/// </summary>
		public static string getMonthName(int month)
		{
			string result;
			switch (month)
			{
			case 1:
				result = "Enero";
				break;
			case 2:
				result = "Febrero";
				break;
			case 3:
				result = "Marzo";
				break;
			case 4:
				result = "Abril";
				break;
			case 5:
				result = "Mayo";
				break;
			case 6:
				result = "Junio";
				break;
			case 7:
				result = "Julio";
				break;
			case 8:
				result = "Agosto";
				break;
			case 9:
				result = "Septiembre";
				break;
			case 10:
				result = "Octubre";
				break;
			case 11:
				result = "Noviembre";
				break;
			case 12:
				result = "Diciembre";
				break;
			default:
				result = "";
				break;
			}
			return result;
		}

		/// <summary>
		/// Takes one login step per call, chosen from the page flags. On the FIEL page with
		/// numInicioSesion at 0 it fills and submits the form, on the FIEL page after that it
		/// returns to the portal home, and elsewhere it clicks the FIEL button. Any exception is
		/// rethrown as a new exception whose message starts with "Authenticate:". The finally
		/// closes the wait form, so it is visible only while a single call runs.
		/// </summary>
		public static void authenticate()
		{
			try
			{
				if (ProcesoXFechas)
				{
					// The condition is true unless both EsDirectoParam and PrimerIntento are set.
					// That pair skips one call, which only clears PrimerIntento.
					if (!EsDirectoParam || (!PrimerIntento && EsDirectoParam))
					{
						if (estaEnPaginaFIEL)
						{
							if (numInicioSesion == 0)
							{
								numInicioSesion++;
								// Inputs are matched by their name attribute. Inputs with other
								// names are left alone, and a page without one of these four
								// leaves that value unfilled.
								foreach (HtmlElement htmlElement in SATBrowser.Document.GetElementsByTagName("input"))
								{
									switch (htmlElement.Name)
									{
									case "certificate":
										htmlElement.InnerText = rutaCer;
										break;
									case "privateKey":
										htmlElement.InnerText = rutaKey;
										break;
									case "userID":
										htmlElement.InnerText = FielInfo.RFC;
										break;
									case "privateKeyPassword":
										htmlElement.InnerText = FielInfo.ClavePrivada;
										break;
									}
								}
								if (!splashScreenManager1.IsSplashFormVisible)
								{
									splashScreenManager1.ShowWaitForm();
								}
								if (!downloadFlag)
								{
									splashScreenManager1.SetWaitFormCaption("Iniciando sesión");
									splashScreenManager1.SetWaitFormDescription(string.Format("Usuario: {0}", RFC));
								}
								try
								{
									// If the submit element is missing, calling InvokeMember on
									// null throws, so the catch falls back to reloading the portal
									// home.
									SATBrowser.Document.GetElementById("submit").InvokeMember("Click");
								}
								catch
								{
									SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
								}
							}
							else
							{
								if (!splashScreenManager1.IsSplashFormVisible)
								{
									splashScreenManager1.ShowWaitForm();
								}
								if (!downloadFlag)
								{
									splashScreenManager1.SetWaitFormCaption("Iniciando sesión");
									splashScreenManager1.SetWaitFormDescription(string.Format("Usuario: {0}", RFC));
								}
								SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
							}
						}
						else
						{
							try
							{
								SATBrowser.Document.GetElementById("buttonFiel").InvokeMember("Click");
								clicAFiel = true;
								// In the direct mode the browser goes straight to the credential
								// login page after the click, rather than waiting for the page the
								// button opens.
								if (EsDirectoParam)
								{
									SATBrowser.Navigate("https://cfdiau.sat.gob.mx/nidp/app/login?id=SATx509Custom&sid=0&option=credential&sid=0");
								}
							}
							catch
							{
								SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
							}
						}
					}
					else
					{
						PrimerIntento = false;
					}
				}
				else
				{
					// This branch for runs not limited to a date range matches the one above,
					// except that there is no first-attempt skip and no direct navigation after
					// the FIEL click.
					if (estaEnPaginaFIEL)
					{
						if (numInicioSesion == 0)
						{
							numInicioSesion++;
							foreach (HtmlElement htmlElement2 in SATBrowser.Document.GetElementsByTagName("input"))
							{
								switch (htmlElement2.Name)
								{
								case "certificate":
									htmlElement2.InnerText = rutaCer;
									break;
								case "privateKey":
									htmlElement2.InnerText = rutaKey;
									break;
								case "userID":
									htmlElement2.InnerText = FielInfo.RFC;
									break;
								case "privateKeyPassword":
									htmlElement2.InnerText = FielInfo.ClavePrivada;
									break;
								}
							}
							if (!splashScreenManager1.IsSplashFormVisible)
							{
								splashScreenManager1.ShowWaitForm();
							}
							if (!downloadFlag)
							{
								splashScreenManager1.SetWaitFormCaption("Iniciando sesión");
								splashScreenManager1.SetWaitFormDescription(string.Format("Usuario: {0}", RFC));
							}
							try
							{
								SATBrowser.Document.GetElementById("submit").InvokeMember("Click");
							}
							catch
							{
								SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
							}
						}
						else
						{
							if (!splashScreenManager1.IsSplashFormVisible)
							{
								splashScreenManager1.ShowWaitForm();
							}
							if (!downloadFlag)
							{
								splashScreenManager1.SetWaitFormCaption("Iniciando sesión");
								splashScreenManager1.SetWaitFormDescription(string.Format("Usuario: {0}", RFC));
							}
							SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
						}
					}
					else
					{
						try
						{
							SATBrowser.Document.GetElementById("buttonFiel").InvokeMember("Click");
							clicAFiel = true;
						}
						catch
						{
							SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
						}
					}
				}
			}
			catch (Exception ex)
			{
				throw new Exception(string.Format("Authenticate: {0}", ex.Message));
			}
			finally
			{
				if (splashScreenManager1.IsSplashFormVisible)
				{
					splashScreenManager1.CloseWaitForm();
				}
			}
		}

		/// <summary>
		/// The dialog shows TablaResultados as it stands, including any Importado and Resultado
		/// columns added during import.
		/// </summary>
		public static void ShowResults()
		{
			var resultsForm = new xANR120010();
			resultsForm.Text = "RESUMEN DE LA DESCARGA";
			using (resultsForm)
			{
				resultsForm.setDatasource(TablaResultados);
				resultsForm.ShowDialog();
			}
		}

		public static void showErrors()
		{
			// The question is asked only when ErroresSAT has rows, and the table is shown only if
			// the user answers Yes.
			if (ErroresSAT != null && ErroresSAT.Rows.Count > 0 && MessageBox.Show(string.Format("No se han podido descargar {0} comprobantes. Desea visualizarlos?", ErroresSAT.Rows.Count), "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes)
			{
				using (var errorsForm = new xANR120010())
				{
					errorsForm.setDatasource(ErroresSAT);
					errorsForm.ShowDialog();
				}
			}
		}

		/// <summary>
		/// Returns false when no FIEL record exists or any step throws, and leaves rutaCer and
		/// rutaKey unchanged in that case. authenticate needs those paths for the certificate and
		/// privateKey inputs, so this call must succeed before it.
		/// </summary>
		public static bool DowloadCerAndKey()
		{
			bool result;
			try
			{
				CLS_FIEL_Info cls_FIEL_Info = new CLS_FIEL_BAL("").GetFiel();
				if (cls_FIEL_Info == null)
				{
					result = false;
				}
				else
				{
					cls_FIEL_Info.SaveToDisk();
					rutaCer = cls_FIEL_Info.CerFilePath;
					rutaKey = cls_FIEL_Info.KeyFilePath;
					result = true;
				}
			}
			catch
			{
				result = false;
			}
			return result;
		}

		/// <summary>
		/// Starts navigation to the portal's logout page and returns at once. This method leaves
		/// the wait form open, and any failure is rethrown with a "TerminateSesion:" prefix.
		/// </summary>
		public static void terminateSesion()
		{
			try
			{
				if (!splashScreenManager1.IsSplashFormVisible)
				{
					splashScreenManager1.ShowWaitForm();
				}
				splashScreenManager1.SetWaitFormCaption("Conectando con el SAT");
				splashScreenManager1.SetWaitFormDescription("Este proceso pueder tardar algunos minutos...");
				var uri = new Uri("https://portalcfdi.facturaelectronica.sat.gob.mx/logout.aspx?salir=y");
				SATBrowser.Navigate(uri);
			}
			catch (Exception ex)
			{
				throw new Exception(string.Format("TerminateSesion: {0}", ex.Message));
			}
		}

		/// <summary>
		/// Runs before each browser navigation. The connection check is skipped while
		/// SATBrowser.Url is null, so the first navigation always goes ahead.
		/// </summary>
		public static void SATBrowser_Navigating(object sender, WebBrowserNavigatingEventArgs e)
		{
			urlActual = e.Url;
			if (SATBrowser.Url != null)
			{
				// The navigation is cancelled, its address is kept in urlActual and the status
				// text is saved. The counter then rises and timer1 starts retrying.
				if (!CLS_Internet.isConnectedtoInternet())
				{
					contIntentoConexion++;
					e.Cancel = true;
					timer1.Enabled = true;
					msjDeTrabajo = frm500.ProgramMessageBarStaticItem.Caption;
					return;
				}
				// A successful check clears the retry state, so a later connection drop starts
				// counting from 1 again.
				contIntentoConexion = 0;
				e.Cancel = false;
				timer1.Stop();
				timer1.Enabled = false;
			}
		}

		/// <summary>
		/// Each tick checks the connection once. After the cancelled navigation sets the counter to
		/// 1, ticks show 1 to 10 of 10 as they fail, and the tick that finds it at 11 stops the
		/// process.
		/// </summary>
		public static void timer1_Tick(object sender, EventArgs e)
		{
			if (!seDebioDetener)
			{
				if (contIntentoConexion <= 10)
				{
					frm500.SetProgramMessage("Falló la Conexión a Internet. Intentando Recuperar Conexión: " + contIntentoConexion.ToString() + " de 10");
					if (CLS_Internet.isConnectedtoInternet())
					{
						frm500.SetProgramMessage(msjDeTrabajo);
						// Retrying urlActual runs SATBrowser_Navigating again, which checks the
						// connection once more before letting the navigation through.
						SATBrowser.Navigate(urlActual);
						contIntentoConexion = 0;
						timer1.Stop();
						timer1.Enabled = false;
						return;
					}
					contIntentoConexion++;
					return;
				}
				else
				{
					// Stopping is permanent for this process because nothing in this class resets
					// seDebioDetener.
					seDebioDetener = true;
					frm500.SetProgramMessage("La conexión a Internet no pudo recuperarse, el proceso se detuvo.");
					contIntentoConexion = 0;
					timer1.Stop();
					timer1.Enabled = false;
					// Both columns exist only after import has started, so their presence decides
					// whether the results summary is shown.
					if (TablaResultados.Columns.Contains("Importado") && TablaResultados.Columns.Contains("Resultado"))
					{
						MessageBox.Show("La conexión a Internet no pudo recuperarse, el proceso se detuvo. A continuación se mostrará el resumen de la operación.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
						ShowResults();
					}
					else
					{
						MessageBox.Show("La conexión a Internet no pudo recuperarse, el proceso se detuvo. No se realizaron operaciones", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
					}
					if (splashScreenManager1.IsSplashFormVisible)
					{
						splashScreenManager1.CloseWaitForm();
					}
					MessageBox.Show("Sesión Terminada Por Falla de conexión a Internet.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				}
			}
		}

		/// <summary>
		/// Only sets falloBusqueda. Nothing in this class clears it, and import stops this timer.
		/// </summary>
		public static void timer2_Tick(object sender, EventArgs e)
		{
			falloBusqueda = true;
		}

		/// <summary>
		/// The six Import flags are handed by value to the matching dialogs in the importX methods
		/// above.
		/// </summary>
		public static bool ImportClient { get; set; }

		public static bool ImportSupplier { get; set; }

		public static bool ImportTrabajador { get; set; }

		public static bool ImportProduct { get; set; }

		public static bool ImportSupplierProduct { get; set; }

		public static bool ImportTrabajadorProduct { get; set; }
	}
}
