/*
 * Backs a ribbon form where the user sets up a request by date range, issuer or receiver RFC,
 * voucher type and request kind, and shows pending requests in a grid. IsFormValid checks the
 * inputs, and IsRankValid then compares the chosen range against per-day counts stored by an
 * earlier analysis. ExistRequestOnServer and SaveRequestOnServer both build a key/value dictionary
 * and wrap it as a "Solicitud" XML call through CLS_RequestService. Both read the Value, Message
 * and Comments attributes of the reply. MessageToSplash and CloseSplash share the splash field so
 * that only one wait form is alive at a time. LaunchVerifyForm may start AuditaNET.exe as a hidden
 * background process.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraLayout;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.WinForms;

namespace AuditaNET.Forms.SATWSProcess
{
	public partial class xANC340112 : eBookGeneralRibbonForm
	{
		/// <summary>
		/// Company whose RFC the validators compare against: at least one of the issuer and
		/// receiver fields must equal it, and an issuer match picks issued rather than received day
		/// counts.
		/// </summary>
		private CLS_CompaniaInfo CompanyInfo;

		public List<string> ParameterList { get; set; }

		public bool IsAuto { get; set; }

		public bool dontOpenMonitor { get; set; }

		public int NumParticiones { get; set; }

		private CLS_CompaniaBAL CompanyBAL = new CLS_CompaniaBAL();

		/// <summary>
		/// Supplies two switches used here: ForceAnalysis turns IsRankValid's checks on, and
		/// MonitorAutomatico must be AppServer for LaunchVerifyForm to start anything.
		/// </summary>
		private CLS_GeneralConfig_Info GeneralConfigInfo;

		private int ExecMonitor = 0;

		private string messageMetadata = string.Empty;

		/// <summary>
		/// Created lazily by MessageToSplash and disposed and set to null by CloseSplash, so it is
		/// null whenever no wait form exists.
		/// </summary>
		private SplashScreenManager splash;

		/// <summary>
		/// Controls read or reset by the methods below include the date editors, the RFC text
		/// boxes, TypeRadioGroup and the three request-kind check boxes.
		/// </summary>
		private BarButtonItem SubmitBarButtonItem;
		private RibbonPage OptionsRibbonPage;
		private RibbonPageGroup GeneralRibbonPageGroup;
		private LayoutControl layoutControl1;
		private LayoutControlGroup layoutControlGroup1;
		private GridControl SolicitudGridControl;
		private GridView SolicitudGridView;
		private GridColumn FechaGridColumn;
		private GridColumn IdSolicitudGridColumn;
		private GridColumn FechaInicialGridColumn;
		private GridColumn FechaFinalGridColumn;
		private GridColumn RFCEmisorGridColumn;
		private GridColumn RFCReceptorGridColumn;
		private TextEdit EmisorTextEdit;
		private DateEdit FinalDateEdit;
		private DateEdit InicialDateEdit;
		private LabelControl SolicitanteLabelControl;
		private LayoutControlItem layoutControlItem1;
		private LayoutControlItem layoutControlItem2;
		private LayoutControlItem layoutControlItem3;
		private LayoutControlItem layoutControlItem4;
		private LayoutControlItem layoutControlItem6;
		private GridColumn EstatusGridColumn;
		private EmptySpaceItem emptySpaceItem2;
		private GridColumn DescEstatusGridColumn;
		private CheckEdit ProovedorescheckEdit;
		private CheckEdit ClientescheckEdit;
		private CheckEdit ProductoscheckEdit;
		private CheckEdit TrabajadorescheckEdit;
		private CheckEdit ProvProdcheckEdit;
		private CheckEdit TrabProcheckEdit;
		private LayoutControlGroup layoutControlGroup2;
		private LayoutControlItem layoutControlItem7;
		private LayoutControlItem layoutControlItem8;
		private LayoutControlItem layoutControlItem9;
		private LayoutControlItem layoutControlItem10;
		private LayoutControlItem layoutControlItem11;
		private LayoutControlItem layoutControlItem12;
		private CheckEdit SobrescribirCompcheckEdit;
		private CheckEdit MantenerXMLcheckEdit;
		private SimpleSeparator simpleSeparator1;
		private LayoutControlItem layoutControlItem13;
		private LayoutControlItem layoutControlItem14;
		private SimpleLabelItem simpleLabelItem1;
		private SimpleLabelItem simpleLabelItem2;
		private BarButtonItem ActualizarbarButtonItem;
		private CheckEdit VisualizarcheckEdit;
		private LayoutControlItem layoutControlItem15;
		private CheckButton checkButton1;
		private LayoutControlItem layoutControlItem16;
		private RadioGroup TypeRadioGroup;
		private LayoutControlItem layoutControlItem17;
		private BarSubItem CantidadesbarSubItem;
		private BarButtonItem ConsultadasEbarButtonItem;
		private BarButtonItem barButtonItem2;
		private BarButtonItem ConsultadasRbarButtonItem;
		private GridColumn TipoDeSolicitud;
		private LayoutControlItem layoutControlItem5;
		private GridColumn gridColumn1;
		private CheckEdit MetadatacheckEdit;
		private CheckEdit CFDIcheckEdit;
		private LabelControl SolicitarTipolabelControl;
		private LayoutControlItem layoutControlItem18;
		private LayoutControlItem layoutControlItem19;
		private LayoutControlItem layoutControlItem20;
		private SpinEdit SegundoFinalSpinEdit;
		private SpinEdit SegundoInicialSpinEdit;
		private SpinEdit HoraFinalSpinEdit;
		private SpinEdit MinutoFinalSpinEdit;
		private SpinEdit MinutoInicialSpinEdit;
		private CheckEdit UsarHorasCheckEdit;
		private LayoutControlItem layoutControlItem21;
		private LayoutControlItem MinutoInicialLayoutControlItem;
		private LayoutControlItem MinutoFinalLayoutControlItem;
		private LayoutControlItem HoraFinalLayoutControlItem;
		private LayoutControlItem SegundoInicialLayoutControlItem;
		private LayoutControlItem SegundoFinalLayoutControlItem;
		private SpinEdit HoraInicialSpinEdit;
		private LayoutControlItem HoraInicialLayoutControlItem;
		private EmptySpaceItem emptySpaceItem3;
		private EmptySpaceItem emptySpaceItem4;
		private EmptySpaceItem emptySpaceItem5;
		private TextEdit ReceptorTextEdit;
		private CheckEdit VerifyCancelCheckEdit;
		private LayoutControlItem layoutControlItem22;
		private GridColumn VeriCancelgridColumn;
		private SimpleSeparator simpleSeparator3;
		private LayoutControl layoutControl61;
		private LayoutControlGroup layoutControlGroup61;
		private LayoutControlItem layoutControlItem27;
		private BarButtonItem SubmitBarButtonItem1;
		private BarButtonItem ActualizarbarButtonItem1;
		private BarSubItem CantidadesbarSubItem1;
		private BarButtonItem barButtonItem21;
		private BarButtonItem ConsultadasEbarButtonItem1;
		private BarButtonItem ConsultadasRbarButtonItem1;
		private RibbonPage OptionsRibbonPage1;
		private RibbonPageGroup GeneralRibbonPageGroup1;
		private BarButtonItem SubmitBarButtonItem2;
		private BarButtonItem ActualizarbarButtonItem2;
		private BarSubItem CantidadesbarSubItem2;
		private BarButtonItem barButtonItem22;
		private BarButtonItem ConsultadasEbarButtonItem2;
		private BarButtonItem ConsultadasRbarButtonItem2;
		private RibbonPage OptionsRibbonPage2;
		private RibbonPageGroup GeneralRibbonPageGroup2;
		private BarButtonItem SubmitBarButtonItem3;
		private BarButtonItem ActualizarbarButtonItem3;
		private BarSubItem CantidadesbarSubItem3;
		private BarButtonItem barButtonItem23;
		private BarButtonItem ConsultadasEbarButtonItem3;
		private BarButtonItem ConsultadasRbarButtonItem3;
		private RibbonPage OptionsRibbonPage3;
		private RibbonPageGroup GeneralRibbonPageGroup3;
		private TextEdit UUIDTextEdit;
		private CheckEdit GlobalesCheckEdit;
		private CheckEdit XMetadatosCheckEdit;
		private LayoutControlItem layoutControlItem35;
		private LayoutControlItem layoutControlItem36;
		private LayoutControlItem layoutControlItem37;
		private EmptySpaceItem emptySpaceItem1;
		private LayoutControl layoutControl7;
		private CheckEdit RFCCheckEdit;
		private CheckEdit SegCheckEdit;
		private CheckEdit MinCheckEdit;
		private CheckEdit HoraCheckEdit;
		private LayoutControlGroup layoutControlGroup7;
		private LayoutControlItem layoutControlItem31;
		private LayoutControlItem layoutControlItem32;
		private LayoutControlItem layoutControlItem33;
		private LayoutControlItem layoutControlItem34;
		private LayoutControlItem layoutControlItem30;
		private LayoutControl layoutControl31;
		private ComboBoxEdit Num_SolitudescomboBoxEdit;
		private LayoutControlGroup layoutControlGroup31;
		private LayoutControlItem layoutControlItem28;
		private EmptySpaceItem emptySpaceItem11;
		private LayoutControl layoutControl4;
		private SpinEdit SegundosSpinEdit;
		private LayoutControlGroup layoutControlGroup41;
		private LayoutControlItem layoutControlItem29;
		private EmptySpaceItem emptySpaceItem61;
		private LayoutControlGroup ANFA5ControlGroup;
		private LayoutControlGroup ANFAUUIDlayoutControlGroup;
		private LayoutControlGroup ANFA3Group4;
		private LayoutControlItem layoutControlItem24;
		private LayoutControlGroup ANFA4ControlGroup;
		private LayoutControlItem layoutControlItem25;
		private CheckEdit GlobalesCheckEdit2;
		private LayoutControlItem layoutControlItem23;
		private EmptySpaceItem emptySpaceItem6;
		private ComboBoxEdit ComplementoNominacomboBoxEdit;
		private LayoutControlGroup NominaLayoutControlGroup;
		private LayoutControlItem layoutControlItem26;
		private EmptySpaceItem emptySpaceItem7;


		public xANC340112()
		{
			// Builds every control field, so it must run before any method that reads or resets
			// them.
			InitializeComponent();
		}

		private void LoadData()
		{
			// Fills the grid with the requests whose status is 1 or 15, then refreshes it so the
			// view matches the new list.
			CLS_Solicitud_BAL cLS_Solicitud_BAL = new CLS_Solicitud_BAL();
			int[] array = new int[2] { 1, 15 };
			List<CLS_SolicitudInfo> lst = cLS_Solicitud_BAL.GetEntityObjectByEstatus(array);
			SolicitudGridControl.DataSource = lst;
			SolicitudGridControl.RefreshDataSource();
		}

		private bool IsFormValid()
		{
			// Every check runs, and each failing one overwrites the message. Only the last failure
			// in this order is shown. For example, a missing start date together with no voucher
			// type shows only "Seleccione el tipo de comprobante".
			string empty = string.Empty;
			// Convert.ToString turns a null EditValue into an empty string, so a cleared editor
			// counts as missing.
			if (string.IsNullOrEmpty(Convert.ToString(InicialDateEdit.EditValue)))
			{
				empty = "Falta capturar la fecha inicial";
			}
			if (string.IsNullOrEmpty(Convert.ToString(FinalDateEdit.EditValue)))
			{
				empty = "Falta capturar la fecha final";
			}
			// The comparison uses the editors' DateTime values, which include the time of day.
			// Equal start and end values pass.
			if (InicialDateEdit.DateTime.CompareTo(FinalDateEdit.DateTime) > 0)
			{
				empty = "La fecha inicial debe ser menor a la final";
			}
			// With both RFCs empty this check also fails, but the next check then replaces its
			// message with the more specific one about missing RFCs.
			if (EmisorTextEdit.Text != CompanyInfo.Rfc && ReceptorTextEdit.Text != CompanyInfo.Rfc)
			{
				empty = "Al menos un RFC especificado debe corresponder a la empresa";
			}
			if (string.IsNullOrEmpty(EmisorTextEdit.Text) && string.IsNullOrEmpty(ReceptorTextEdit.Text))
			{
				empty = "Falta capturar el RFC de Emisor o RFC Receptor (al menos debe especificar uno)";
			}
			if (TypeRadioGroup.SelectedIndex == -1)
			{
				empty = "Seleccione el tipo de comprobante";
			}
			// At least one of metadata, CFDI or cancellation verification must be ticked. This is
			// the last check, so its message wins over all the others.
			if (!MetadatacheckEdit.Checked && !CFDIcheckEdit.Checked && !VerifyCancelCheckEdit.Checked)
			{
				empty = "Seleccione el tipo de Solicitud";
			}
			if (!string.IsNullOrEmpty(empty))
			{
				MessageBox.Show(empty, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
			// A true result means no check failed and no dialog was shown.
			return string.IsNullOrEmpty(empty);
		}

		private bool IsRankValid()
		{
			// When the configuration does not require analysis, the range is accepted without
			// loading any day data.
			if (!GeneralConfigInfo.ForceAnalysis)
			{
				return true;
			}
			CLS_SatCfdiDiario_BAL cLS_SatCfdiDiario_BAL = new CLS_SatCfdiDiario_BAL();
			// Expands the range into one entry per calendar day; entityObjectByRank holds the
			// stored analysis rows for the same range.
			List<CLS_SatCfdiDiarioInfo> daysFromRank = CLS_SatCfdiDiario_BAL.GetDaysFromRank(InicialDateEdit.DateTime, FinalDateEdit.DateTime);
			List<CLS_SatCfdiDiarioInfo> entityObjectByRank = cLS_SatCfdiDiario_BAL.GetEntityObjectByRank(InicialDateEdit.DateTime, FinalDateEdit.DateTime);
			string text = string.Empty;
			string text2 = string.Empty;
			int num = 0;
			// An issuer RFC equal to the company RFC means the issued counts are checked. Any
			// other case, including a match only on the receiver, uses the received counts.
			bool isInvoice = CompanyInfo.Rfc == EmisorTextEdit.Text;
			using (List<CLS_SatCfdiDiarioInfo>.Enumerator enumerator = daysFromRank.GetEnumerator())
			{
				while (enumerator.MoveNext())
				{
					CLS_SatCfdiDiarioInfo iDay = enumerator.Current;
					// Days are matched by their yyyy-MM-dd text, so the time part of either date
					// is ignored. The first row with the right voucher kind wins.
					CLS_SatCfdiDiarioInfo cLS_SatCfdiDiarioInfo = entityObjectByRank.Find((CLS_SatCfdiDiarioInfo x) => x.TipoComprobante == (isInvoice ? CLS_SatCfdiDiarioInfo.TipoComprobantes.Emitidos : CLS_SatCfdiDiarioInfo.TipoComprobantes.Recibidos) && x.Fecha.ToString("yyyy-MM-dd") == iDay.Fecha.ToString("yyyy-MM-dd"));
					if (cLS_SatCfdiDiarioInfo != null)
					{
						// Only analyzed days add to the total. Days flagged with more than 500 in
						// one second are also listed, because their counts are not exact.
						num += cLS_SatCfdiDiarioInfo.Cantidad;
						if (cLS_SatCfdiDiarioInfo.MasQuinientos)
						{
							text2 += ((string.IsNullOrEmpty(text2) ? iDay.Fecha.ToString("yyyy-MM-dd") : $",{iDay.Fecha:yyyy-MM-dd}"));
						}
					}
					else
					{
						// Builds a comma-separated list of days that have no analysis row, for
						// example "2020-01-01,2020-01-02".
						text += ((string.IsNullOrEmpty(text) ? iDay.Fecha.ToString("yyyy-MM-dd") : $",{iDay.Fecha:yyyy-MM-dd}"));
					}
				}
			}
			// Any day without analysis blocks the request outright, before the warning and the
			// total are considered.
			if (!string.IsNullOrEmpty(text))
			{
				MessageBox.Show("No puede continuar.\nLos siguientes días no han sido analizados previamente: \n" + text + "\nSe requiere ejecutar el proceso de análisis.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				return false;
			}
			if (!string.IsNullOrEmpty(text2))
			{
				string text3 = $"ADVERTENCIA.{Environment.NewLine}Fechas encontradas con más de 500 en un segundo: {text2} {Environment.NewLine}No se pudo determinar con exactidud de la cantidad de comprobantes. {Environment.NewLine}¿Realmente desea continuar?";
				// Flagged days only warn. Answering anything other than Yes cancels the request.
				if (MessageBox.Show(text3, "Advertencia", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) != DialogResult.Yes)
				{
					return false;
				}
			}
			// The limit is strictly greater than 200,000. For example, three days of 80,000 give
			// 240,000 and block the request, while exactly 200,000 passes. The message is stored
			// in text so the return below yields false.
			if (num > 200000)
			{
				text = "No puede continuar.\nNo se puede realizar esta solicitud con este rango, porque regresará más de 200,000 comprobantes. \nIntente buscar por rangos menores.";
				MessageBox.Show(text, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
			return string.IsNullOrEmpty(text);
		}

		private void ClearControls()
		{
			// Puts the form back to its opening state: both dates set to today, RFCs and UUID
			// cleared, and the voucher type unselected, which IsFormValid will reject until the
			// user chooses one.
			InicialDateEdit.DateTime = DateTime.Today;
			FinalDateEdit.DateTime = DateTime.Today;
			EmisorTextEdit.Text = string.Empty;
			ReceptorTextEdit.Text = string.Empty;
			TypeRadioGroup.SelectedIndex = -1;
			Num_SolitudescomboBoxEdit.EditValue = 0;
			ComplementoNominacomboBoxEdit.EditValue = "No seleccionado";
			SegundosSpinEdit.EditValue = 0;
			HoraCheckEdit.Checked = false;
			MinCheckEdit.Checked = false;
			SegCheckEdit.Checked = false;
			RFCCheckEdit.Checked = false;
			GlobalesCheckEdit2.Checked = false;
			UUIDTextEdit.Text = string.Empty;
			XMetadatosCheckEdit.Checked = false;
			GlobalesCheckEdit.Checked = false;
			// Re-enables the option groups, since other handlers can leave them disabled.
			ANFA4ControlGroup.Enabled = true;
			ANFA5ControlGroup.Enabled = true;
			ANFAUUIDlayoutControlGroup.Enabled = true;
			ANFA3Group4.Enabled = true;
			NominaLayoutControlGroup.Enabled = true;
		}

		private void LaunchVerifyForm()
		{
			// Default mode argument for the launched process. It changes to "ANFC" only when the
			// monitor configuration file exists and lists a project whose IdProyecto equals the
			// current project code.
			string text = "ANFBCANCEL";
			if (File.Exists(AuditaNET.Properties.Resources.MonitorConfigFileName))
			{
				LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.MonitorSAT.MonitorSAT monitorSAT = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.MonitorSAT.MonitorSAT.LoadFromFile(AuditaNET.Properties.Resources.MonitorConfigFileName);
				// int.Parse throws if the configured project code is not numeric. The file is read
				// before the monitor type check below, so this can happen even when nothing is
				// launched.
				if (monitorSAT.Proyectos.Exists((LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.MonitorSAT.MonitorSATProyecto x) => x.IdProyecto == int.Parse(LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode)))
				{
					text = "ANFC";
				}
			}
			if (GeneralConfigInfo.MonitorAutomatico != CLS_GeneralConfig_Info.TipoMonitor.AppServer)
			{
				return;
			}
			LORVAVEX.EVRERA.Classes.CLS_PERMISOS userPermissionsOverAuditaNet = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL().GetUserPermissionsOverAuditaNet();
			// Starts the process only when permissions were returned and entry 6 is set. Otherwise
			// the method ends silently.
			if (userPermissionsOverAuditaNet != null && userPermissionsOverAuditaNet[6])
			{
				System.Diagnostics.Process process = new System.Diagnostics.Process();
				process.StartInfo.FileName = Path.Combine(Application.StartupPath, "AuditaNET.exe");
				// Produces the quoted login, the quoted password, the mode code and then two
				// literal 1 values, because the interpolated constants format as "1".
				string arguments = $"\"{LORVAVEX.EVRERA.GLOBAL.gUsuario.Login}\" \"{LORVAVEX.EVRERA.GLOBAL.gUsuario.Password}\" {text} {1} {1}";
				process.StartInfo.Arguments = arguments;
				// The process runs hidden in the current directory and is not waited on, so this
				// method returns as soon as it has started.
				process.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;
				process.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
				process.Start();
			}
		}

		private void MessageToSplash(string _caption, string _description)
		{
			// Reuses one manager for the form's lifetime until CloseSplash clears it. The wait
			// form is shown only if it is not already visible, so repeated calls just update its
			// text.
			if (splash == null)
			{
				splash = new SplashScreenManager(this, typeof(LORVAVEX.MINETRA.WinForms.WaitForm1), useFadeIn: false, useFadeOut: false);
			}
			if (!splash.IsSplashFormVisible)
			{
				splash.ShowWaitForm();
			}
			splash.SetWaitFormCaption(_caption);
			splash.SetWaitFormDescription(_description);
		}

		private void CloseSplash()
		{
			// Closes the form only if it is visible before disposing the manager. The field is set
			// to null afterwards, so a later MessageToSplash builds a fresh manager.
			if (splash != null)
			{
				if (splash.IsSplashFormVisible)
				{
					splash.CloseWaitForm();
				}
				splash.Dispose();
			}
			splash = null;
		}

		/// <summary>
		/// Asks the server whether a request with the same range, RFCs and type already exists. A
		/// positive Value means a match: the id, SAT status and SAT request id are then written
		/// back through the ref parameters. Otherwise those parameters keep the caller's values.
		/// </summary>
		private bool ExistRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo, ref int Id, ref string Estatus, ref string IdSolicitudSAT)
		{
			try
			{
				Dictionary<string, string> dictionary = new Dictionary<string, string>();
				// The "s" format gives sortable ISO text such as 2020-01-31T00:00:00, so the
				// server receives the full date and time.
				dictionary.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("s"));
				dictionary.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("s"));
				dictionary.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
				dictionary.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
				dictionary.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
				dictionary.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);
				AuditaNET.Classes.CLS_RequestService cLS_RequestService = new AuditaNET.Classes.CLS_RequestService();
				System.Xml.Linq.XDocument inXML = cLS_RequestService.CreateXML_Call("Solicitud", dictionary);
				System.Xml.Linq.XDocument xml_R = cLS_RequestService.GetRequestSAT(inXML);
				string value = cLS_RequestService.GetValueAttrib(xml_R, new string[] { "Response", "Answer", "Result", "Value" });
				string msg = cLS_RequestService.GetValueAttrib(xml_R, new string[] { "Response", "Answer", "Result", "Message" });
				string valueAttrib = cLS_RequestService.GetValueAttrib(xml_R, new string[] { "Response", "Answer", "Result", "Comments" });
				// A non-empty Comments attribute carries a server-side error and is raised as an
				// exception, which the catch passes on to the caller.
				if (!string.IsNullOrEmpty(valueAttrib))
				{
					throw new Exception(valueAttrib);
				}
				// Convert.ToInt32 returns 0 for a null string, so a missing Value counts as no
				// match. Non-numeric text throws a FormatException.
				if (Convert.ToInt32(value) > 0)
				{
					Id = Convert.ToInt32(value);
					Estatus = cLS_RequestService.GetValueAttrib(xml_R, new string[] { "Response", "Entities", "Entity", "StatusSAT" });
					IdSolicitudSAT = cLS_RequestService.GetValueAttrib(xml_R, new string[] { "Response", "Entities", "Entity", "IdRequestSAT" });
					return true;
				}
				return false;
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		/// <summary>
		/// Registers a new request on the server with status "Aceptada" and Id "0", and returns the
		/// Value from the reply as the id.
		/// </summary>
		private int SaveRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo)
		{
			try
			{
				Dictionary<string, string> dictionary = new Dictionary<string, string>();
				dictionary.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("s"));
				dictionary.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("s"));
				dictionary.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
				dictionary.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
				dictionary.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
				dictionary.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);
				dictionary.Add("IdRequestSAT", SATWSSolicitudInfo.IdSolicitud);
				dictionary.Add("StatusSAT", "Aceptada");
				dictionary.Add("Id", "0");
				AuditaNET.Classes.CLS_RequestService cLS_RequestService = new AuditaNET.Classes.CLS_RequestService();
				System.Xml.Linq.XDocument inXML = cLS_RequestService.CreateXML_Call("Solicitud", dictionary);
				System.Xml.Linq.XDocument xml_R = cLS_RequestService.SaveRequestSAT(inXML);
				// Value is converted before Comments is checked, so a non-numeric Value fails
				// first. Both failures end in the catch below.
				int result = Convert.ToInt32(cLS_RequestService.GetValueAttrib(xml_R, new string[] { "Response", "Answer", "Result", "Value" }));
				string msg = cLS_RequestService.GetValueAttrib(xml_R, new string[] { "Response", "Answer", "Result", "Message" });
				string valueAttrib = cLS_RequestService.GetValueAttrib(xml_R, new string[] { "Response", "Answer", "Result", "Comments" });
				if (!string.IsNullOrEmpty(valueAttrib))
				{
					throw new Exception(valueAttrib);
				}
				return result;
			}
			catch (Exception)
			{
				// Every failure, including a server error reported in Comments, is turned into -1,
				// so callers must test for that value instead of catching exceptions.
				return -1;
			}
		}
	}
}
