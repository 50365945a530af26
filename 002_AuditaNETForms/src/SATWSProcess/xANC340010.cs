/*
 * Runs a form that takes a date range and a document type (issued or received by the company),
 * checks the range against the daily count records, and sends a bulk-download request to the SAT
 * web service. Load reads the company and general configuration. In auto mode, Load fills the
 * fields from ParameterList, clicks submit itself, and the form then closes. Submit looks for the
 * same request locally and then on the central server before sending. An accepted request is saved
 * locally, applied to the daily records, stored centrally, and may start another AuditaNET.exe
 * process. bEnableEvents blocks reentry, a lazily built splash shows progress, and the grid is
 * reloaded after each submit.
 */
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET;
using AuditaNET.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.MonitorSAT;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using AuditaNET.Properties;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.Classes;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using System.Xml.Linq;

namespace AuditaNET.Forms.SATWSProcess
{
	public partial class xANC340010 : eBookGeneralRibbonForm
	{
		CLS_CompaniaBAL CompanyBAL = new CLS_CompaniaBAL();
		/// <summary>
		/// Set once in Load. A null result aborts Load, so the handlers below use its RFC without
		/// checking for null.
		/// </summary>
		CLS_CompaniaInfo CompanyInfo;
		/// <summary>
		/// Loaded in Load and accepted only with Id &gt; 0. It supplies the checkbox defaults,
		/// ForceAnalysis for IsRankValid and MonitorAutomatico for LaunchVerifyForm.
		/// </summary>
		CLS_GeneralConfig_Info GeneralConfigInfo;

		/// <summary>
		/// Positional arguments read by Load in auto mode: [0] initial date, [1] final date, [2]
		/// "0" issued or "1" received, [3] overwrite flag, [4] keep XML flag, [5] days back, [6]
		/// "1" for a single day or "0" for a range through yesterday, and an optional [7] for
		/// BusquedaCancelado.
		/// </summary>
		public List<string> ParameterList { get; set; }
		/// <summary>
		/// When true, Load fills the fields from ParameterList and clicks submit itself. Submit
		/// then skips most dialogs and closes the form in its finally block.
		/// </summary>
		public bool IsAuto { get; set; }
        /// <summary>
        /// When true, a successful submit does not call LaunchVerifyForm.
        /// </summary>
        public bool dontOpenMonitor { get; set; }

        /// <summary>
        /// Set only in auto mode, from ParameterList[7] or 0 when that entry is absent. It is
        /// passed as the last argument to the launched process.
        /// </summary>
        private int BusquedaCancelado;

		/// <summary>
		/// Created lazily by MessageToSplash and disposed and set to null by CloseSplash, so each
		/// show after a close builds a new manager.
		/// </summary>
		private SplashScreenManager splash;

		#region Constructors

		public xANC340010()
		{
			InitializeComponent();
		}

		#endregion

		#region Methods

		/// <summary>
		/// Fills the grid with requests in Aceptada or Recuperacion status, the two states that
		/// submit saves. It is called on load, on refresh and after every submit.
		/// </summary>
		void LoadData()
		{
			CLS_Solicitud_BAL SolicitudBAL = new CLS_Solicitud_BAL();

			int[] iArray = { (int)SolicitudSAT.Status.Aceptada, (int)SolicitudSAT.Status.Recuperacion };
			List<CLS_SolicitudInfo> SolicitudList = SolicitudBAL.GetEntityObjectByEstatus(iArray);

			SolicitudGridControl.DataSource = SolicitudList;
			SolicitudGridControl.RefreshDataSource();
		}

		/// <summary>
		/// Runs every check in order and keeps only the message of the last failing one. For
		/// example, a missing type replaces a reversed-range message. Shows that single message and
		/// returns true only when no check failed.
		/// </summary>
		bool IsFormValid()
		{
			String Mensaje = String.Empty;

			if (String.IsNullOrEmpty(Convert.ToString(InicialDateEdit.EditValue)))
			{	Mensaje = "Falta capturar la fecha inicial";	}

			if (String.IsNullOrEmpty(Convert.ToString(FinalDateEdit.EditValue)))
			{	Mensaje = "Falta capturar la fecha final";	}

			if (DateTime.Compare(InicialDateEdit.DateTime, FinalDateEdit.DateTime) > 0)
			{	Mensaje = "La fecha inicial debe ser menor a la final";	}

			// Compares the field text with the company RFC. The radio handler normally fills one
			// side, so this fails when neither field was set from it.
			if (EmisorTextEdit.Text != CompanyInfo.Rfc && ReceptorTextEdit.Text != CompanyInfo.Rfc)
			{	Mensaje = "Al menos un RFC especificado debe corresponder a la empresa";	}

			if (String.IsNullOrEmpty(EmisorTextEdit.Text) && String.IsNullOrEmpty(ReceptorTextEdit.Text))
			{	Mensaje = "Falta capturar el RFC de Emisor o RFC Receptor (al menos debe especificar uno)";	}

			if (TypeRadioGroup.SelectedIndex == -1)
			{Mensaje = "Seleccione el tipo de comprobante";}

			if (!string.IsNullOrEmpty(Mensaje))
			{	MessageBox.Show(Mensaje, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);	}

			return (String.IsNullOrEmpty(Mensaje));
		}

		/// <summary>
		/// With ForceAnalysis off, the range passes unchecked. Otherwise every day from
		/// GetDaysFromRank needs a daily count row in the matching direction, days flagged
		/// MasQuinientos ask for confirmation, and a summed Cantidad over 200,000 blocks the
		/// request. The result depends on notAnalyzed, which the over-limit branch reuses to hold
		/// its message.
		/// </summary>
		bool IsRankValid()
		{
			if (!GeneralConfigInfo.ForceAnalysis)
			{
				return true;
			}

			CLS_SatCfdiDiario_BAL SatCfdiDiarioBAL = new CLS_SatCfdiDiario_BAL();

			List<CLS_SatCfdiDiarioInfo> listDaysFromRank = CLS_SatCfdiDiario_BAL.GetDaysFromRank(InicialDateEdit.DateTime, FinalDateEdit.DateTime);
			List<CLS_SatCfdiDiarioInfo> TotalByDateRank = SatCfdiDiarioBAL.GetEntityObjectByRank(InicialDateEdit.DateTime, FinalDateEdit.DateTime);
			string notAnalyzed = string.Empty;
			string Superior500 = string.Empty;
			int total = 0;

			// The direction follows which field holds the company RFC: Emisor selects issued rows,
			// and anything else selects received rows.
			bool IsInvoice = (CompanyInfo.Rfc == EmisorTextEdit.Text ? true : false);

			foreach (CLS_SatCfdiDiarioInfo iDay in listDaysFromRank)
			{
				// Matching on yyyy-MM-dd text ignores the time of day, so a row stamped at any
				// hour counts for its date.
				CLS_SatCfdiDiarioInfo TmpDay = TotalByDateRank.Find(x =>
					x.TipoComprobante == (IsInvoice ? CLS_SatCfdiDiarioInfo.Tipo.Emitido : CLS_SatCfdiDiarioInfo.Tipo.Recibido) &&
					x.Fecha.ToString("yyyy-MM-dd") == iDay.Fecha.ToString("yyyy-MM-dd"));

				if (TmpDay != null)
				{
					total += TmpDay.Cantidad;
					if (TmpDay.MasQuinientos)
					{
						// Builds a comma list, so two flagged days give "d1,d2" with no leading
						// comma.
						Superior500 += String.IsNullOrEmpty(Superior500) ? iDay.Fecha.ToString("yyyy-MM-dd") : String.Format(",{0}", iDay.Fecha.ToString("yyyy-MM-dd"));
					}
				}
				else
				{
					// Days with no matching row are collected here. One missing day stops the
					// request before the warning or total checks run.
					notAnalyzed += String.IsNullOrEmpty(notAnalyzed) ? iDay.Fecha.ToString("yyyy-MM-dd") : String.Format(",{0}", iDay.Fecha.ToString("yyyy-MM-dd"));
				}
			}

			if (!String.IsNullOrEmpty(notAnalyzed))
			{
				MessageBox.Show("No puede continuar.\nLos siguientes días no han sido analizados previamente: \n" + notAnalyzed + "\nSe requiere ejecutar el proceso de análisis.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				return false;
			}

			if (!String.IsNullOrEmpty(Superior500))
			{
				// Only a Yes answer lets the flagged days through; any other answer returns false.
				if (MessageBox.Show($"ADVERTENCIA.{Environment.NewLine}Fechas encontradas con más de 500 en un segundo: {Superior500} {Environment.NewLine}No se pudo determinar con exactidud de la cantidad de comprobantes. {Environment.NewLine}¿Realmente desea continuar?", "Advertencia", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) != DialogResult.Yes)
				{
					return false;
				}
			}

			// For example, three days of 80,000 each sum to 240,000, which is over the limit. The
			// message is stored in notAnalyzed, so the final return is false.
			if (total > 200000)
			{
				notAnalyzed = "No puede continuar.\nNo se puede realizar esta solicitud con este rango, porque regresará más de 200,000 comprobantes. \nIntente buscar por rangos menores.";
				MessageBox.Show(notAnalyzed, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}

			return (String.IsNullOrEmpty(notAnalyzed));
		}

		/// <summary>
		/// Resets the form for the next request. Setting the index to -1 fires the radio handler,
		/// which leaves both RFC fields as cleared here.
		/// </summary>
		void ClearControls()
		{
			InicialDateEdit.DateTime = DateTime.Today;
			FinalDateEdit.DateTime = DateTime.Today;
			EmisorTextEdit.Text = String.Empty;
			ReceptorTextEdit.Text = String.Empty;
			TypeRadioGroup.SelectedIndex = -1;
		}
		/// <summary>
		/// Picks "ANCZ" when the monitor config file lists the current project code, and "ANCN"
		/// otherwise. Only for an automatic monitor, and only when the user's permission at index 6
		/// is set, it starts AuditaNET.exe from the startup folder. The arguments are the quoted
		/// login and password, the token, two literal 1s and BusquedaCancelado.
		/// </summary>
		void LaunchVerifyForm()
		{
			String hostedNameAccessToken = "ANCN";

			if (File.Exists(Resources.MonitorConfigFileName))
			{
				MonitorSAT SATMonitor = MonitorSAT.LoadFromFile(Resources.MonitorConfigFileName);
				if (SATMonitor.Proyectos.Exists(x => x.IdProyecto == int.Parse(CONFIG.ProjectCode)))
				{	hostedNameAccessToken = "ANCZ";	}
			}

			//Abrimos el otro proceso si el monitor esta configurado como auto
			if (GeneralConfigInfo.MonitorAutomatico == CLS_GeneralConfig_Info.TipoMonitor.Automatico)
			{
				CLS_PERMISOS PermisosAuditaNet = (new CLS_PermissionBAL().GetUserPermissionsOverAuditaNet());

				// Without a permissions object, nothing is launched.
				if (PermisosAuditaNet == null)
				{	return;	
				}	
				
				if (PermisosAuditaNet[6])
				{
					Process process = new Process();
					// Configure the process using the StartInfo properties.
					process.StartInfo.FileName = Path.Combine(System.Windows.Forms.Application.StartupPath, "AuditaNET.exe");
					string ArgsParam = $"\"{gUsuario.Login}\" \"{gUsuario.Password}\" {hostedNameAccessToken} 1 1 {BusquedaCancelado}";
					process.StartInfo.Arguments = ArgsParam;
					process.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
					process.Start();
					// Dispose releases only the Process object; the started program keeps running.
					process.Dispose();
				}		
			}
		}

		/// <summary>
		/// Creates the wait form on first use, shows it if hidden, then updates the caption and
		/// description. It can be called many times within one submit.
		/// </summary>
		private void MessageToSplash(string _caption, string _description)
		{
			if (splash == null)
			{	splash = new SplashScreenManager(this, typeof(WaitForm1), false, false);	}
			if (!splash.IsSplashFormVisible)
			{	splash.ShowWaitForm();	}
			splash.SetWaitFormCaption(_caption);
			splash.SetWaitFormDescription(_description);
		}

		/// <summary>
		/// The null check makes repeated calls harmless. Submit relies on this because it closes
		/// the splash in several branches and again in finally.
		/// </summary>
		private void CloseSplash()
		{
			if (splash != null)
			{
				if (splash.IsSplashFormVisible)
				{	splash.CloseWaitForm();	}
				splash.Dispose();
				splash = null;
			}
		}

		/// <summary>
		/// Asks the central server whether a request with the same range, RFCs and type exists. A
		/// positive Value id fills Id, the SAT status and the SAT request id, and returns true;
		/// zero or less returns false. A non-empty Comments attribute is raised as an exception,
		/// which the submit handler reports.
		/// </summary>
		bool ExistRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo, ref int Id, ref string Estatus, ref string IdSolicitudSAT)
		{
			try
			{
				Dictionary<string, string> Args = new Dictionary<string, string>();
				// Dates are sent as yyyy-MM-dd H:mm:ss, so the 23:59:59 end time built in submit
				// is part of the match.
				Args.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
				Args.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
				Args.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
				Args.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
				Args.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
				Args.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);

				CLS_RequestService RequestService = new CLS_RequestService();
				XDocument xDocRequest = RequestService.CreateXML_Call("Solicitud", Args);
				XDocument xDocResponse = RequestService.GetRequestSAT(xDocRequest);
				string id = RequestService.GetValueAttrib(xDocResponse, "Response", "Answer", "Result", "Value");
				string message = RequestService.GetValueAttrib(xDocResponse, "Response", "Answer", "Result", "Message");
				string comment = RequestService.GetValueAttrib(xDocResponse, "Response", "Answer", "Result", "Comments");

				if (!string.IsNullOrEmpty(comment))
				{	throw new Exception(comment);	}

				if (Convert.ToInt32(id) > 0)
				{
					Id = Convert.ToInt32(id);
					Estatus = RequestService.GetValueAttrib(xDocResponse, "Response", "Entities", "Entity", "StatusSAT");
					IdSolicitudSAT = RequestService.GetValueAttrib(xDocResponse, "Response", "Entities", "Entity", "IdRequestSAT");
					return true;
				}
				else
				{	return false;	}
			}
			catch (Exception ex)
			{	throw ex;	}
		}

		/// <summary>
		/// Stores the accepted request centrally with StatusSAT Aceptada and Id 0, and returns the
		/// server's id. Any failure, including a Comments reply or a non-numeric Value, returns -1,
		/// which the caller treats like any result of 0 or less.
		/// </summary>
		int SaveRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo)
		{
			try
			{
				Dictionary<string, string> Args = new Dictionary<string, string>();
				Args.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
				Args.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
				Args.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
				Args.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
				Args.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
				Args.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);
				Args.Add("IdRequestSAT", SATWSSolicitudInfo.IdSolicitud);
				Args.Add("StatusSAT", "Aceptada");
				Args.Add("Id", "0");

				CLS_RequestService RequestService = new CLS_RequestService();
				XDocument xDocRequest = RequestService.CreateXML_Call("Solicitud", Args);
				XDocument xDocResponse = RequestService.SaveRequestSAT(xDocRequest);
				string id = RequestService.GetValueAttrib(xDocResponse, "Response", "Answer", "Result", "Value");
				string message = RequestService.GetValueAttrib(xDocResponse, "Response", "Answer", "Result", "Message");
				string comment = RequestService.GetValueAttrib(xDocResponse, "Response", "Answer", "Result", "Comments");

				if (!string.IsNullOrEmpty(comment))
				{	throw new Exception(comment); }

				return Convert.ToInt32(id);
			}
			catch (Exception)
			{	return -1; }//No deberia irse a la catch.
		}
		#endregion

		#region Events
		/// <summary>
		/// Loads the company record first, because its RFC feeds the header label and the RFC
		/// fields. Then it loads the grid and the general config that sets the checkbox defaults.
		/// Any failure shows the message and closes the form.
		/// </summary>
		private void xANC340010_Load(object sender, EventArgs e)
		{
			try
			{
				FormNameBarStaticItem.Caption = this.Name;
				this.Cursor = Cursors.WaitCursor;
				InicialDateEdit.DateTime = DateTime.Today;
				FinalDateEdit.DateTime = DateTime.Today;

				CompanyInfo= CompanyBAL.GetCompaniaInfo();
				if (CompanyInfo == null)
				{
					throw new Exception("Falta configurar los datos de la empresa");
				}

				SolicitanteLabelControl.Text = string.Format("{0} - {1}", CompanyInfo.Rfc, CompanyInfo.RazonSocial);

				LoadData();

				//Verificar que la configuracion General este cargada correctamente en la BD
				CLS_GeneralConfig_BAL GeneralConfigBAL = new CLS_GeneralConfig_BAL();
				GeneralConfigInfo = GeneralConfigBAL.GetGeneralConfigInfo();
				bool GeneralConfigIsOk = true;
				// A null config and a config with Id of zero or less both count as missing.
				if (GeneralConfigInfo == null)
				{	GeneralConfigIsOk = false;	}
				else if (GeneralConfigInfo.Id <= 0)
				{	GeneralConfigIsOk = false;	}
				if (!GeneralConfigIsOk)
				{	throw new Exception("Falta guardar la configuración general");	}

				ClientescheckEdit.Checked = GeneralConfigInfo.AutoImmportClient;
				ProovedorescheckEdit.Checked = GeneralConfigInfo.AutoImmportSupplier;
				TrabajadorescheckEdit.Checked = GeneralConfigInfo.AutoImmportTrabajador;
				ProductoscheckEdit.Checked = GeneralConfigInfo.AutoImmportProduct;
				ProvProdcheckEdit.Checked = GeneralConfigInfo.AutoImportSupplierProduct;
				TrabProcheckEdit.Checked = GeneralConfigInfo.AutoImportTrabajadorProduct;
				VisualizarcheckEdit.Checked = GeneralConfigInfo.VisualizarInmediatamente;

				// With [5]="3" and [6]="0", the range becomes today minus 3 through yesterday.
				// With [6]="1", both ends are today minus 3. A [5] of zero or less keeps the dates
				// from [0] and [1].
				if (IsAuto)
				{
					InicialDateEdit.DateTime = Convert.ToDateTime(ParameterList[0]);
					FinalDateEdit.DateTime = Convert.ToDateTime(ParameterList[1]);
					//0 Emitidos
					//1 Recibidos
					if (ParameterList[2] == "0")
					{
						EmisorTextEdit.Text = CompanyInfo.Rfc;
						// Setting SelectedIndex also fires the radio handler, which writes the
						// same RFC and clears the other field.
						TypeRadioGroup.SelectedIndex = 0; //Indico Emitidos
					}
					else if (ParameterList[2] == "1")
					{
						ReceptorTextEdit.Text = CompanyInfo.Rfc;
						TypeRadioGroup.SelectedIndex = 1; //Indico Recibidos
					}
					SobrescribirCompcheckEdit.Checked = ParameterList[3] == "1" ? true : false;
					MantenerXMLcheckEdit.Checked = ParameterList[4] == "1" ? true : false;

					if (Convert.ToInt32(ParameterList[5]) > 0)
					{
						InicialDateEdit.DateTime = DateTime.Today.AddDays(Convert.ToInt32(ParameterList[5]) * (-1));
						if (ParameterList[6] == "1")
						{
							FinalDateEdit.DateTime = InicialDateEdit.DateTime;
						}
						else if (ParameterList[6] == "0")
						{
							FinalDateEdit.DateTime = DateTime.Today.AddDays(-1);
						}
					}

					if (ParameterList.Count > 7)
					{
						BusquedaCancelado = Convert.ToInt32(ParameterList[7]);
					}
					else
					{
						BusquedaCancelado = 0;
					}

					// Runs only after the config and fields are set. Submit's finally block then
					// closes the form because IsAuto is true.
					SubmitBarButtonItem.PerformClick();
				}
			}
			catch (Exception Ex)
			{
				System.Windows.Forms.MessageBox.Show("xANC340010_Load: " + Ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				this.Close();
			}
			finally
			{ this.Cursor = Cursors.Default; }
		}
		/// <summary>
		/// bEnableEvents guards against reentry. Validates, builds the request, warns about days
		/// already in earlier requests, and checks for a duplicate locally and then centrally. Only
		/// if none exists does it send to the SAT. The finally block also runs after the early
		/// return for viewing earlier requests: it clears the fields when input was valid, reloads
		/// the grid, re-enables events, closes the splash, and closes the form in auto mode.
		/// </summary>
		private void SubmitBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			// Starts true, so an exception before validation still clears the fields in finally.
			bool InputValid = true;
			try
			{
				this.Cursor = Cursors.WaitCursor;
				MessageToSplash("Enviando solicitud", String.Empty);
				if (bEnableEvents)
				{
					bEnableEvents = false;
					MessageToSplash("Enviando solicitud", "Validando datos ingresados");
					//Validar Campos
					InputValid = IsFormValid() && IsRankValid();
					// Because of the && on the line above, IsRankValid runs only after IsFormValid
					// passes, so its dialogs never follow a form error.
					if (InputValid)
					{
						CLS_Solicitud_BAL SolicitudBAL = new CLS_Solicitud_BAL();

						// FechaFinal extends the final day to its last second: a final date at
						// 00:00:00 becomes 23:59:59 of that day, so the whole day is requested.
						CLS_SolicitudInfo SATWSSolicitudInfo = new CLS_SolicitudInfo()
						{
							FechaSolicitud = DateTime.Now,
							FechaInicial = InicialDateEdit.DateTime,
							FechaFinal = FinalDateEdit.DateTime.AddDays(1).AddSeconds(-1),
							RFCSolicitante = CompanyInfo.Rfc,
							RFCEmisor = EmisorTextEdit.Text,
							RFCReceptor = ReceptorTextEdit.Text,
							TipoSolicitud = "CFDI",
							EstatusAuditaNET = SolicitudSAT.Status.Nueva,
							ImportClients = ClientescheckEdit.Checked,
							ImportEmployes = TrabajadorescheckEdit.Checked,
							ImportProducts = ProductoscheckEdit.Checked,
							ImportSuppliers = ProovedorescheckEdit.Checked,
							ImportEmployesProduct = TrabProcheckEdit.Checked,
							ImportSuplierProduct = ProvProdcheckEdit.Checked,
							Overwrite = SobrescribirCompcheckEdit.Checked,
							KeepFiles = MantenerXMLcheckEdit.Checked,
							VerReporte = VisualizarcheckEdit.Checked
						};

						//Mostrar mensaje si alguna fecha esta con estatus aceptada o terminada.
						List<CLS_SatCfdiDiarioInfo> DaysIntoRequestPreviously = (new CLS_SatCfdiDiario_BAL()).GetEntityObjectByRankStatus(SATWSSolicitudInfo.FechaInicial, SATWSSolicitudInfo.FechaFinal, TypeRadioGroup.SelectedIndex);
						// Only interactive runs ask. Yes opens the listing modally and returns
						// without sending, while No goes on to send.
						if (!IsAuto && DaysIntoRequestPreviously.Count > 0)
						{
							CloseSplash();
							if (MessageBox.Show("Algunas fechas se encuentran inmersas en solicitudes previas. ¿Desea visualizarlo?\n\nPulse Si para mostrarlas\nPulse No para omitir el mensaje y continuar con el envio de la solicitud", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
							{
								xANC440010 ConsultarForm = new xANC440010();
								ConsultarForm.SolicitudInfo = SATWSSolicitudInfo;
								ConsultarForm.Tipo = TypeRadioGroup.SelectedIndex;

								if (ConsultarForm.Tipo == 0)
								{
									ConsultarForm.Text += " [Emitidos]";
								}
								else
								{
									ConsultarForm.Text += " [Recibidos]";
								}

								ConsultarForm.ShowDialog();
								return;
							}
						}

						MessageToSplash("Enviando solicitud", "Verificando su existencia");
						int Id = 0;
						string Estatus = string.Empty;
						string IdSolicitudSAT = string.Empty;
						bool Continue = true;

						// A non-zero local id means this exact request already exists. Its stored
						// status is mapped to the server's status text so both paths feed the same
						// message logic. The server is queried only when no local record exists.
						Id = SolicitudBAL.SolicitudExist(SATWSSolicitudInfo);
						if (Id == 0)
						{	Continue = !(ExistRequestOnServer(SATWSSolicitudInfo, ref Id, ref Estatus, ref IdSolicitudSAT));	}
						else
						{
							Continue = false;
							CLS_SolicitudInfo SATWSSoliInfo = SolicitudBAL.GetEntityObject(Id);
							IdSolicitudSAT = SATWSSoliInfo.IdSolicitud;
							Estatus = CLS_Solicitud_BAL.GetEstatusEquivalent(SATWSSoliInfo.EstatusAuditaNET);
						}

						if (!Continue)
						{
							#region Mensaje de Advertencia
							string messagePrevy = string.Format("Ya se ha solicitado previamente esta descarga [IdSolicitud = {0}], no se pueden enviar nuevamente los mismos parámetros. {1}", IdSolicitudSAT, System.Environment.NewLine);
							// An Aceptada request is still being processed, so nothing else is
							// offered, and in auto mode no dialog appears.
							if (Estatus == "Aceptada")
							{
								messagePrevy = "Debe esperar a que la solicitud termine de procesarse, y se descarguen los paquetes.";

								if (!IsAuto)
								{	MessageBox.Show(messagePrevy, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk); }
							}
							else
							{
								if (!IsAuto)
								{
									// For Descargada or Importada requests, the user may save the
									// request again in Recuperacion state under the old SAT id.
									// This lists it in the grid and updates the daily records.
									if (Estatus == "Descargada" || Estatus == "Importada")
									{
										messagePrevy += "Sin embargo tiene la posibilidad de recuperar sus comprobantes entre sus respaldos (1. Directorio en disco, 2. Respaldo de Zip en BD Local, 3. Respaldo de Zip en BD Central). \n";
										messagePrevy += "¿Desea intentar recuperar la información de sus comprobantes en este momento? \n";
										messagePrevy += "Presione Si, para tener esta solicitud en modo de recuperación, y verlo disponible en las descargas. \n";
										messagePrevy += "Presione No, para continuar sin acciones. ";

										if (MessageBox.Show(messagePrevy, "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes)
										{
											SATWSSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Recuperacion;
											SATWSSolicitudInfo.IdSolicitud = IdSolicitudSAT;
											SATWSSolicitudInfo.Id = SolicitudBAL.Save(SATWSSolicitudInfo);
											CLS_SatCfdiDiario_BAL SatCfdiDiarioBAL = new CLS_SatCfdiDiario_BAL();
											SatCfdiDiarioBAL.ActualizarPorSolicitud(SATWSSolicitudInfo);
											MessageBox.Show($"Solicitud en modo de recuperación, puede ejecutarlo desde la ventana de descarags.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
										}
									}
								}
							}

							#endregion
						}
						else
						{
							MessageToSplash("Enviando solicitud", "Esperando respuesta del SAT");
							// Sends to the SAT and fills IdSolicitud, CodEstatus and Mensaje on
							// the passed object. A non-empty return string is raised to the catch
							// block.
							string SendRequestMesage = CLS_SATWSProcess.SendRequestWSSAT(ref SATWSSolicitudInfo, AuditaNET.Requester.TipoDescargaMasivaTerceros.CFDI);
							if (!string.IsNullOrEmpty(SendRequestMesage))
							{	throw new Exception(SendRequestMesage);	}

							string Mensaje = string.Empty;
							Mensaje += string.Format("IdSolicitud: {0} {1}", SATWSSolicitudInfo.IdSolicitud, System.Environment.NewLine);
							Mensaje += string.Format("CodEstatus: {0} {1}", SATWSSolicitudInfo.CodEstatus, System.Environment.NewLine);
							Mensaje += string.Format("Mensaje: {0} {1}", SATWSSolicitudInfo.Mensaje, System.Environment.NewLine);
							bool Allok = true;

							// Only code 5000 is handled as accepted: the request is saved locally,
							// applied to the daily records, then stored centrally. Any other code
							// saves nothing.
							if (SATWSSolicitudInfo.CodEstatus == "5000")
							{
								#region Solicitud Aceptada
								SATWSSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Aceptada;

								MessageToSplash("Enviando solicitud", "Guardando solicitud localmente");
								SATWSSolicitudInfo.Id = SolicitudBAL.Save(SATWSSolicitudInfo);
								CLS_SatCfdiDiario_BAL SatCfdiDiarioBAL = new CLS_SatCfdiDiario_BAL();
								SatCfdiDiarioBAL.ActualizarPorSolicitud(SATWSSolicitudInfo);
								MessageToSplash("Enviando solicitud", "Guardando solicitud centralizadamente");
								// A failed central save keeps the local record but marks the run
								// as not OK, so the external process is not started.
								if (SaveRequestOnServer(SATWSSolicitudInfo) <= 0)
								{
									Allok = false; //NO SE GUARDO EN LA BASE DE DATOS, NO SE PUEDE CONTINUAR
									Mensaje += string.Format("La información de la solicitud no se pudo guardar en el Servidor. Contacte soporte técnico para más información.{0}", System.Environment.NewLine);
								}
								#endregion
							}
							else
							{
								Allok = false;
								Mensaje += string.Format("Al no ser una solicitud aceptada, no se guardará el registro, ni continuará el proceso. Contacte soporte técnico para más información.{0}", System.Environment.NewLine);
							}
							CloseSplash();
							if (!IsAuto)
							{	MessageBox.Show(Mensaje, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);	}

                            // Starts the external process only after an accepted request was saved
                            // both locally and centrally, and only when dontOpenMonitor is false.
                            if (Allok && !dontOpenMonitor)
							{	LaunchVerifyForm();	}
						}
					}
				}
			}
			catch (Exception Ex)
			{
				CloseSplash();
				System.Windows.Forms.MessageBox.Show("SubmitBarButtonItem_ItemClick: " + Ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
			finally
			{
				if (InputValid)
				{	ClearControls();	}
				LoadData();
				this.Cursor = Cursors.Default;
				bEnableEvents = true;
				CloseSplash();
				if (IsAuto)
				{
					this.Close();
				}
			}
		}

		private void ActualizarbarButtonItem1_ItemClick(object sender, ItemClickEventArgs e)
		{
			try
			{	LoadData();	}
			catch (Exception Ex)
			{
				MessageBox.Show(String.Format("ActualizarbarButtonItem1_ItemClick: {0}", Ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
		}

		/// <summary>
		/// Keeps the RFC fields in step with the type. Index 0 puts the company RFC in Emisor and
		/// clears Receptor; index 1 does the reverse; -1 changes nothing.
		/// </summary>
		private void TypeRadioGroup_SelectedIndexChanged(object sender, EventArgs e)
		{
			var senderRG = sender as DevExpress.XtraEditors.RadioGroup;

			if (senderRG.SelectedIndex == 0)
			{
				EmisorTextEdit.Text = CompanyInfo.Rfc;
				ReceptorTextEdit.Text = String.Empty;
			}
			else if (senderRG.SelectedIndex == 1)
			{
				EmisorTextEdit.Text = String.Empty;
				ReceptorTextEdit.Text = CompanyInfo.Rfc;
			}
		}

		/// <summary>
		/// Opens the issued listing modally with Tipo 0. bEnableEvents blocks the other guarded
		/// actions until the listing closes.
		/// </summary>
		private void ConsultadasEbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			try
			{
				if (bEnableEvents)
				{
					bEnableEvents = false;
					this.Cursor = Cursors.WaitCursor;
					xANC440010 ConsultarForm = new xANC440010();
					ConsultarForm.Tipo = 0;
					ConsultarForm.Text += " [Emitidos]";
					ConsultarForm.ShowDialog();
				}
			}
			catch (Exception Ex)
			{	MessageBox.Show(String.Format("ConsultadasbarButtonItem_ItemClick: {0}", Ex.Message));
			}
			finally
			{	bEnableEvents = true;
				this.Cursor = Cursors.Default;
			}
		}

		/// <summary>
		/// Opens xANC420010 modally under the same bEnableEvents guard.
		/// </summary>
		private void CantidadesbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			try
			{
				if (bEnableEvents)
				{
					bEnableEvents = false;
					this.Cursor = Cursors.WaitCursor;
					xANC420010 cantidadesForm = new xANC420010();
					cantidadesForm.ShowDialog();
				}
			}
			catch (Exception Ex)
			{
				MessageBox.Show(String.Format("CantidadesbarButtonItem_ItemClick: {0}", Ex.Message));
			}
			finally
			{
				bEnableEvents = true;
				this.Cursor = Cursors.Default;
			}
		}

		/// <summary>
		/// Works like the issued listing, but with Tipo 1 and the received caption.
		/// </summary>
		private void ConsultadasRbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			try
			{
				if (bEnableEvents)
				{
					bEnableEvents = false;
					this.Cursor = Cursors.WaitCursor;
					xANC440010 ConsultarForm = new xANC440010();
					ConsultarForm.Tipo = 1;
					ConsultarForm.Text += " [Recibidos]";
					ConsultarForm.ShowDialog();
				}
			}
			catch (Exception Ex)
			{
				MessageBox.Show(String.Format("ConsultadasRbarButtonItem_ItemClick: {0}", Ex.Message));
			}
			finally
			{
				bEnableEvents = true;
				this.Cursor = Cursors.Default;
			}
		}
		#endregion
	}
}
