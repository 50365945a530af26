/*
 * Lets the user pick a company and a way of running, fills the two read-only date fields from that
 * choice, and on the ribbon button passes the dates and the company's project ID to a verification
 * object, then shows its reply. Each editor's change handler recomputes the dates through one of
 * the three CalcularFechas methods. The inherited bEnableEvents flag is turned off inside a
 * handler so that the values it writes don't start the other handlers, and is turned back on in
 * finally. dtEmpresa is filled at load, and its row order must match the company combo's item
 * order, because the click handler finds the project ID by the combo's selected index.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.ViewInfo;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;

namespace AuditaNET.Forms.SATWSProcess
{
	public partial class xANC750010 : eBookGeneralRibbonForm
	{
		public xANC750010()
		{
			InitializeComponent();
		}
		/// <summary>The runs the combo offers, in its order: days back, by year, by month and year.</summary>
		public enum TipoEjecucion { DiasAtras, PorAnio, PorAnioMes }
		/// <summary>
		/// Set from the chosen company row only when the ribbon button is clicked.
		/// </summary>
		private int IdProject { get; set; }
		/// <summary>
		/// Business object used here only to fetch the company list in CargarEmpresas.
		/// </summary>
		CLS_Solicitud_BAL SolicitudSATBAL = new CLS_Solicitud_BAL("");
		/// <summary>
		/// Company rows. Row i matches combo item i because CargarComboboxEmpresa adds the items in
		/// row order, and barButtonItem1_ItemClick relies on that to read PROJECTID.
		/// </summary>
		DataTable dtEmpresa = new DataTable();

		#region UI
		/// <summary>
		/// Runs its setup with events off. Setting SelectedIndex to 0 last raises
		/// SelectedIndexChanged, but that handler returns at once while the flag is off, so both
		/// dates stay at the current time until the user changes an editor.
		/// </summary>
		private void xANC750010_Load(object sender, EventArgs e)
		{
			try
			{
				if (bEnableEvents)
				{
					bEnableEvents = false;
					FormNameBarStaticItem.Caption = GetType().Name;
					dateEditFechaInicial.DateTime = DateTime.Now;
					dateEditFechaFinal.DateTime = DateTime.Now;
					spinEditDiasHabiles.Value = 7;
					CargarComboboxEmpresa();
					comboBoxEditTipoEjecucion.SelectedIndex = 0;
				}
			}
			catch (Exception ex)
			{
				// Only the message is carried into the new exception, prefixed with the handler
				// name, so the original exception type and stack are not kept.
				throw new Exception($"xANC750010_Load: {ex.Message}");
			}
			finally
			{
				// Runs even when the guard was skipped, so the flag always ends up on after the
				// load.
				bEnableEvents = true;
			}
		}
		/// <summary>
		/// Shows only the layout group for the chosen run and recomputes the dates. Case 1 resets
		/// both years to the current year, and case 2 resets month and year to the previous month.
		/// For example, in January AddMonths(-1) gives month 12 of the previous year. These writes
		/// would re-enter the spin handlers if the flag were not turned off first.
		/// </summary>
		private void comboBoxEditTipoEjecucion_SelectedIndexChanged(object sender, EventArgs e)
		{
			try
			{
				if (bEnableEvents)
				{
					bEnableEvents = false;
					int nTipoEjecucion = comboBoxEditTipoEjecucion.SelectedIndex;
					int nDiasHabiles;
					switch (nTipoEjecucion)
					{
						case 0:
							layoutControlGroupDiasDespuesMes.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
							layoutControlGroupAnioMes.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
							layoutControlGroupAnio.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
							layoutControlGroupDiasHabiles.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always;
							nDiasHabiles = Convert.ToInt32(spinEditDiasHabiles.Value);
							int nDiasAtras = Convert.ToInt32(spinEditDiasAtras.Value);
							CalcularFechasbyDiasAtras(nDiasHabiles, nDiasAtras);
							break;
						case 1:
							layoutControlGroupDiasDespuesMes.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
							layoutControlGroupAnioMes.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
							layoutControlGroupAnio.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always;
							layoutControlGroupDiasHabiles.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
							spinEditAnioInicio.Value = DateTime.Now.Year;
							spinEditAnioFinal.Value = DateTime.Now.Year;
							int nAnioInicio = Convert.ToInt32(spinEditAnioInicio.Value);
							int nAnioFinal = Convert.ToInt32(spinEditAnioFinal.Value);
							nDiasHabiles = Convert.ToInt32(spinEditDiasHabiles.Value);
							CalcularFechasbyAnio(nAnioInicio, nAnioFinal, nDiasHabiles);
							break;
						case 2:
							layoutControlGroupDiasDespuesMes.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
							layoutControlGroupAnioMes.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always;
							layoutControlGroupAnio.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
							layoutControlGroupDiasHabiles.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
							spinEditMes.Value = DateTime.Now.AddMonths(-1).Month;
							spinEditAnio.Value = DateTime.Now.AddMonths(-1).Year;
							int nAnio = Convert.ToInt32(spinEditAnio.Value);
							int nMes = Convert.ToInt32(spinEditMes.Value);
							nDiasHabiles = Convert.ToInt32(spinEditDiasHabiles.Value);
							CalcularFechasbyMesAnio(nAnio, nMes, nDiasHabiles);
							break;
						default:
							break;
					}
				}
			}
			catch (Exception ex)
			{
				throw new Exception($"comboBoxEditTipoEjecucion_SelectedIndexChanged: {ex.Message}");
			}
			finally
			{
				bEnableEvents = true;
			}
		}
		/// <summary>
		/// Recomputes the days-back range with the current working-days value.
		/// </summary>
		private void spinEditDiasAtras_EditValueChanged(object sender, EventArgs e)
		{
			try
			{
				if (bEnableEvents)
				{
					bEnableEvents = false;
					int nDiasHabiles = Convert.ToInt32(spinEditDiasHabiles.Value);
					int nDiasAtras = Convert.ToInt32(spinEditDiasAtras.Value);
					CalcularFechasbyDiasAtras(nDiasHabiles, nDiasAtras);
				}
			}
			catch (Exception ex)
			{
				throw new Exception($"spinEditDiasAtras_EditValueChanged: {ex.Message}");
			}
			finally
			{
				bEnableEvents = true;
			}
		}
		/// <summary>
		/// Working days feed all three modes, so this handler picks the calculation from the combo
		/// index and reads that mode's other editors.
		/// </summary>
		private void spinEditDiasHabiles_EditValueChanged(object sender, EventArgs e)
		{
			try
			{
				if (bEnableEvents)
				{
					bEnableEvents = false;
					int nTipoEjecucion = comboBoxEditTipoEjecucion.SelectedIndex;
					int nDiasHabiles = Convert.ToInt32(spinEditDiasHabiles.Value);
					switch (nTipoEjecucion)
					{
						case 0:
							int nDiasAtras = Convert.ToInt32(spinEditDiasAtras.Value);
							CalcularFechasbyDiasAtras(nDiasHabiles, nDiasAtras);
							break;
						case 1:
							int nAnioFinal = Convert.ToInt32(spinEditAnioFinal.Value);
							int nAnioInicio = Convert.ToInt32(spinEditAnioInicio.Value);
							CalcularFechasbyAnio(nAnioInicio, nAnioFinal, nDiasHabiles);
							break;
						case 2:
							int nAnio = Convert.ToInt32(spinEditAnio.Value);
							int nMes = Convert.ToInt32(spinEditMes.Value);
							CalcularFechasbyMesAnio(nAnio, nMes, nDiasHabiles);
							break;
						default:
							break;
					}
				}
			}
			catch (Exception ex)
			{
				throw new Exception($"spinEditDiasAtras_EditValueChanged: {ex.Message}");
			}
			finally
			{
				bEnableEvents = true;
			}
		}
		/// <summary>
		/// Stores the flag's value on entry and in finally turns it back on only if it was on. So
		/// when this handler is raised by another handler's write, it does not turn events back on
		/// before the outer handler ends.
		/// </summary>
		private void spinEditAnioInicio_EditValueChanged(object sender, EventArgs e)
		{
			bool bHabilitado = bEnableEvents;
			try
			{
				if (bEnableEvents)
				{
					bEnableEvents = false;
					int nAnioInicio = Convert.ToInt32(spinEditAnioInicio.Value);
					int nAnioFinal = Convert.ToInt32(spinEditAnioFinal.Value);
					int nDiasHabiles = Convert.ToInt32(spinEditDiasHabiles.Value);
					CalcularFechasbyAnio(nAnioInicio, nAnioFinal, nDiasHabiles);
				}
			}
			catch (Exception ex)
			{
				throw new Exception($"spinEditAnioInicio_EditValueChanged: {ex.Message}");
			}
			finally
			{
				if (bHabilitado)
					bEnableEvents = true;
			}
		}
		/// <summary>
		/// Same year recalculation as the start-year handler, but finally turns the flag on
		/// whatever it was on entry.
		/// </summary>
		private void spinEditAnioFinal_EditValueChanged(object sender, EventArgs e)
		{
			try
			{
				if (bEnableEvents)
				{
					bEnableEvents = false;
					int nAnioInicio = Convert.ToInt32(spinEditAnioInicio.Value);
					int nAnioFinal = Convert.ToInt32(spinEditAnioFinal.Value);
					int nDiasHabiles = Convert.ToInt32(spinEditDiasHabiles.Value);
					CalcularFechasbyAnio(nAnioInicio, nAnioFinal, nDiasHabiles);
				}
			}
			catch (Exception ex)
			{
				throw new Exception($"spinEditAnioFinal_EditValueChanged: {ex.Message}");
			}
			finally
			{
				bEnableEvents = true;
			}
		}
		private void spinEditAnio_EditValueChanged(object sender, EventArgs e)
		{
			try
			{
				if (bEnableEvents)
				{
					bEnableEvents = false;
					int nAnio = Convert.ToInt32(spinEditAnio.Value);
					int nMes = Convert.ToInt32(spinEditMes.Value);
					int nDiasHabiles = Convert.ToInt32(spinEditDiasHabiles.Value);
					CalcularFechasbyMesAnio(nAnio, nMes, nDiasHabiles);
				}
			}
			catch (Exception ex)
			{
				throw new Exception($"spinEditAnio_EditValueChanged: {ex.Message}");
			}
			finally
			{
				bEnableEvents = true;
			}
		}
		/// <summary>
		/// Like the start-year handler, this restores the flag only if it was on when the handler
		/// started.
		/// </summary>
		private void spinEditMes_EditValueChanged(object sender, EventArgs e)
		{
			bool bHabilitado = bEnableEvents;
			try
			{
				if (bEnableEvents)
				{
					bEnableEvents = false;
					int nAnio = Convert.ToInt32(spinEditAnio.Value);
					int nMes = Convert.ToInt32(spinEditMes.Value);
					int nDiasHabiles = Convert.ToInt32(spinEditDiasHabiles.Value);
					CalcularFechasbyMesAnio(nAnio, nMes, nDiasHabiles);
				}
			}
			catch (Exception ex)
			{
				throw new Exception($"spinEditAnio_EditValueChanged: {ex.Message}");
			}
			finally
			{
				if (bHabilitado)
					bEnableEvents = true;
			}
		}
		private void barButtonItem1_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			// Formatting to a yyyy/MM/dd string and parsing it back drops the time of day, leaving
			// midnight.
			DateTime FechaInicial = Convert.ToDateTime(dateEditFechaInicial.DateTime.ToString("yyyy/MM/dd"));
			DateTime FechaFinal = Convert.ToDateTime(dateEditFechaFinal.DateTime.ToString("yyyy/MM/dd"));
			// Adding a day and taking away a second moves the end to 23:59:59 of the same day, so
			// the whole final day is inside the range. For example, day 31 at 00:00:00 becomes day
			// 31 at 23:59:59.
			FechaFinal = FechaFinal.AddDays(1);
			FechaFinal = FechaFinal.AddSeconds(-1);
			// The combo index is parsed as an enum name, so "0" gives DiasAtras. This only works
			// while the enum order matches the combo's item order.
			TipoEjecucion tipoEjecucion = (TipoEjecucion)Enum.Parse(typeof(TipoEjecucion), comboBoxEditTipoEjecucion.SelectedIndex.ToString());
			IdProject = Convert.ToInt32(dtEmpresa.Rows[comboBoxEditEmpresa.SelectedIndex]["PROJECTID"]);
			Execute(tipoEjecucion, FechaInicial, FechaFinal,IdProject);
		}
		#endregion
		#region Metodos
		/// <summary>
		/// Both dates count back from now. The end is now minus DiaRespaldo days, and the start is
		/// DiasAtras days before that. For example, 7 and 10 give a start 17 days ago and an end 7
		/// days ago. The time of day from now is kept here, and the click handler strips it later.
		/// </summary>
		public void CalcularFechasbyDiasAtras(int DiaRespaldo,int DiasAtras)
		{
			try
			{
				DateTime Fechainicial = DateTime.Now;
				DateTime FechaFinal = DateTime.Now;
				Fechainicial = Fechainicial.AddDays(-(DiaRespaldo + DiasAtras));
				FechaFinal = FechaFinal.AddDays(-DiaRespaldo);
				dateEditFechaInicial.DateTime = Fechainicial;
				dateEditFechaFinal.DateTime = FechaFinal;
			}
			catch (Exception ex)
			{
				throw new Exception($"CalcularFechasbyDiasAtras: {ex.Message}");
			}
		}
		/// <summary>
		/// The start is always January 1 of AnioInicio. When AnioFin is the current year, the end
		/// is the last day of the previous month. If today's day of the month is less than
		/// DiasRespaldo, it goes back one more month. For example, on the 5th with 7 working days,
		/// 5 &lt; 7, so the first of last month minus one day gives the last day of the month two
		/// months back. For any other AnioFin the end is December 31. A start year after the end
		/// year is not checked here; the Executeby methods report it.
		/// </summary>
		public void CalcularFechasbyAnio(int AnioInicio, int AnioFin,int DiasRespaldo)
		{
			try
			{
				DateTime FechaInicial = new DateTime(AnioInicio, 1, 1);
				DateTime FechaFinal;
				if (AnioFin == DateTime.Now.Year)
				{
					if(DateTime.Now.Day < DiasRespaldo)
					{
						FechaFinal = new DateTime(DateTime.Now.AddMonths(-1).Year, DateTime.Now.AddMonths(-1).Month, 1);
						FechaFinal = FechaFinal.AddDays(-1);
					}
					else
					{
						FechaFinal = new DateTime(DateTime.Now.Year, DateTime.Now.Month, 1);
						FechaFinal = FechaFinal.AddDays(-1);
					}
				}
				else
				{
					FechaFinal = new DateTime(AnioFin, 12, 31);
				}

				dateEditFechaInicial.DateTime = FechaInicial;
				dateEditFechaFinal.DateTime = FechaFinal;
			}
			catch (Exception ex)
			{
				throw new Exception($"CalcularFechasbyAnio: {ex.Message}");
			}
		}
		public void CalcularFechasbyMesAnio(int Anio, int Mes, int DiasRespaldo)
		{
			try
			{
				// A future year or month is refused with a message, and the dates are left
				// unchanged.
				if (Anio > DateTime.Now.Year || (Anio == DateTime.Now.Year && Mes > DateTime.Now.Month))
				{
					MessageBox.Show($"El Año o Mes no puede ser mayor a la fecha actual", $"Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
					return ;
				}
				// The current month is also refused.
				if (Anio == DateTime.Now.Year && Mes == DateTime.Now.Month)
				{
					MessageBox.Show($"El mes no puede ser igual al mes actual", $"Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
					return;
				}

				// The last day is found as the first of the next month minus one day. In a leap
				// year, month 2 gives March 1 minus one day, which is day 29. A month outside 1 to
				// 12 makes the DateTime constructor throw, and the exception is rethrown with this
				// method's name.
				DateTime FechaInicial = new DateTime(Anio, Mes, 1);
				DateTime Mesactual = FechaInicial.AddMonths(1);
				Mesactual = Mesactual.AddDays(-1);
				DateTime FechaFinal = new DateTime(Anio, Mes, Mesactual.Day);
				dateEditFechaInicial.DateTime = FechaInicial;
				dateEditFechaFinal.DateTime = FechaFinal;
			}
			catch (Exception ex)
			{
				throw new Exception($"CalcularFechasbyMesAnio: {ex.Message}");
			}
		}
		/// <summary>
		/// Adds each row's PROJECTNAME in table order and selects the first item. This keeps combo
		/// indexes aligned with dtEmpresa rows.
		/// </summary>
		public void CargarComboboxEmpresa()
		{
			try
			{
				dtEmpresa = CargarEmpresas();
				foreach(DataRow rows in dtEmpresa.Rows)
				{
					comboBoxEditEmpresa.Properties.Items.Add(rows["PROJECTNAME"]);
				}
				comboBoxEditEmpresa.SelectedIndex = 0;
			}
			catch (Exception ex)
			{
				throw new Exception($"CargarComboboxEmpresa: {ex.Message}");
			}
		}
		/// <summary>
		/// Sends the request to the Executeby method for the run type. Every path, including
		/// default with its empty reply, ends in MostrarMensaje.
		/// </summary>
		public void Execute(TipoEjecucion TipoEjecucion, DateTime FechaInicial, DateTime FechaFinal, int IdProject )
		{
			try
			{
				string Respuesta = string.Empty;
				switch (TipoEjecucion)
				{
					case TipoEjecucion.DiasAtras:
						Respuesta = ExecutebyDiasAtras(FechaInicial, FechaFinal, IdProject);
						break;
					case TipoEjecucion.PorAnio:
						Respuesta = ExecutebyAnios(FechaInicial, FechaFinal, IdProject);
						break;
					case TipoEjecucion.PorAnioMes:
						Respuesta = ExecutebyAnioMes(FechaInicial, FechaFinal, IdProject);
						break;
					default:
						break;
				}
				MostrarMensaje(Respuesta);
			}
			catch (Exception ex)
			{
				throw new Exception($"Execute: {ex.Message}"); 
			}
		}
		/// <summary>
		/// Both branches show the reply. Only a reply that does not contain the text "No hay
		/// solicitudes por generar" also opens the second form as a modal dialog, which is disposed
		/// when it closes.
		/// </summary>
		public void MostrarMensaje(string Respuesta)
		{
			if (Respuesta.Contains("No hay solicitudes por generar"))
			{
				MessageBox.Show($"{Respuesta}", $"Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
			}
			else
			{
				MessageBox.Show($"{Respuesta}", $"Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
				using (var frm = new xANC710010())
				{
					frm.ShowDialog();
				}
			}
		}
		public DataTable CargarEmpresas()
		{
			try
			{
				// Assigns dtEmpresa itself as well as returning it, so a caller that reassigns
				// gets the same table.
				dtEmpresa = SolicitudSATBAL.getAllUserDBMINETRAconAuditaNet();
				return dtEmpresa;
			}
			catch (Exception ex)
			{
				throw new Exception($"CargarEmpresa: {ex.Message}");
			}
		}
		/// <summary>
		/// Reversed dates return a message instead of throwing, so MostrarMensaje still shows them.
		/// Otherwise it gets the project's connection string, starts the verification over the
		/// range and returns ServerZeroResult, or the fixed text when that is null.
		/// </summary>
		public string ExecutebyDiasAtras(DateTime FechaInicial, DateTime FechaFinal,int IdProject)
		{
			try
			{
				if (FechaInicial.Date > FechaFinal.Date)
				{
					return $"La fecha inicial no puede ser mayor a la fecha final";
				}
				string connectionString = CLS_Solicitud_BAL.getConneccion(IdProject);
				CLS_VerificacionCFDIBAL Verificacion = new CLS_VerificacionCFDIBAL(connectionString);
				Verificacion.ProjectID = IdProject;
				Verificacion.Start(FechaInicial, FechaFinal);
				return Verificacion.ServerZeroResult ?? "Se generaron 2 solicitud(es) usuario";
			}
			catch (Exception ex)
			{
				throw new Exception($"ExecutebyDiasAtras: {ex.Message}");
			}
		}
		/// <summary>
		/// Does the same steps as ExecutebyDiasAtras for the by-year run.
		/// </summary>
		public string ExecutebyAnios(DateTime FechaInicial, DateTime FechaFinal, int IdProject)
		{
			try
			{
				if (FechaInicial.Date > FechaFinal.Date)
				{
					return $"La fecha inicial no puede ser mayor a la fecha final";
				}
				string connectionString = CLS_Solicitud_BAL.getConneccion(IdProject);
				CLS_VerificacionCFDIBAL Verificacion = new CLS_VerificacionCFDIBAL(connectionString);
				Verificacion.ProjectID = IdProject;
				Verificacion.Start(FechaInicial, FechaFinal);
				return Verificacion.ServerZeroResult ?? "Se generaron 2 solicitud(es) usuario";
			}
			catch (Exception ex)
			{
				throw new Exception($"ExecutebyAños: {ex.Message}");
			}
		}
		public string ExecutebyAnioMes(DateTime FechaInicial, DateTime FechaFinal, int IdProject)
		{
			try
			{
				if (FechaInicial.Date > FechaFinal.Date)
				{
					return $"La fecha inicial no puede ser mayor a la fecha final";
				}
				// Only the month-and-year run asks for confirmation when the working days exceed
				// today's day of the month. Answering No returns the text that MostrarMensaje
				// treats as nothing to generate, so the second form is not opened.
				if (Convert.ToInt32(spinEditDiasHabiles.Value) > DateTime.Now.Day)
				{
					if (MessageBox.Show($"Los dias habiles son mayor al dia actual, por lo que la informacion podria no estar completa.¿Desea continuar?", $"Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
					{
						return "No hay solicitudes por generar";
					}
				}
				string connectionString = CLS_Solicitud_BAL.getConneccion(IdProject);
				CLS_VerificacionCFDIBAL Verificacion = new CLS_VerificacionCFDIBAL(connectionString);
				Verificacion.ProjectID = IdProject;
				Verificacion.Start(FechaInicial, FechaFinal);
				return Verificacion.ServerZeroResult ?? "Se generaron 2 solicitud(es) usuario";
			}
			catch (Exception ex)
			{
				throw new Exception($"ExecutebyAnioMES: {ex.Message}");
			}
		}
		#endregion
	}
}
