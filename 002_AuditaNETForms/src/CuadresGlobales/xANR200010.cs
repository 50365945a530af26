/*
 * Shows, for a chosen year, a pivot grid of percentages per company and month returned by
 * CLS_CuadresGlobales_BAL, and colours each cell by its value and by the row's METADATOSCOMPLETOS
 * flag. On load the form fixes the company lookup to the current company, sets the year to today's
 * and runs a first search. Searches and the "Ver Faltantes" lookup run on threads started through
 * Callback.RunMethod. They report back by firing CLS_BackgroundResponseInfo steps (STARTED,
 * SETDATASOURCE, SETFORM, FINISHED, ERROR), which EventCallBackGral turns into splash updates,
 * grid binding, message boxes or the xANP200010 dialog.
 */
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraPivotGrid;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Linq.Expressions;
using System.Threading;
using System.Windows.Forms;

namespace AuditaNET.Forms.CuadresGlobales
{
	public partial class xANR200010 : eBookGeneralRibbonForm
	{
		/// <summary>
		/// Created in Load. Every background search and the missing-items query go through it.
		/// </summary>
		private CLS_CuadresGlobales_BAL CuadresGlobalesBAL;
		/// <summary>
		/// Carries the steps that the background threads fire back to EventCallBackGral. It must
		/// exist before anything calls RunMethod or FireEvent.
		/// </summary>
		private CLS_BackgroundCallBack Callback;
		/// <summary>
		/// Progress overlay shown on STARTED or SHOWSPLASH and hidden on FINISHED or ERROR.
		/// </summary>
		private CTRL_LoadingSplash LoadingSplash;

		public xANR200010()
		{
			this.InitializeComponent();
		}

		/// <summary>
		/// The bEnableEvents check makes the body run only while events are enabled. The finally
		/// block turns them back on even if a step throws, and any exception is shown with the
		/// method name as a prefix.
		/// </summary>
		private void xANR200010_Load(object sender, EventArgs e)
		{
			if (this.bEnableEvents)
			{
				this.bEnableEvents = false;
				try
				{
					this.FormNameBarStaticItem.Caption = this.Name;
					CuadresGlobalesBAL = new CLS_CuadresGlobales_BAL();
					SetProjectDefault();

					// The designer starts the spin editor at 0, so the first search would
					// otherwise ask for year 0.
					AnioSpinEdit.Value = DateTime.Today.Year;

					// The callback is wired before PerformClick because the click handler calls
					// Callback.RunMethod straight away.
					Callback = new CLS_BackgroundCallBack();
					Callback.GralCallBack += new EventHandler<CLS_BackgroundResponse>(EventCallBackGral);
					this.LoadingSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.NormalBar, HorzAlignment.Default);
					SearchSimpleButton.PerformClick();

					// The "p2" percent format multiplies by 100, so a stored 0.4567 is displayed
					// as 45.67 %.
					PorcentajePivotGridField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
					PorcentajePivotGridField.CellFormat.FormatString = "p2";
				}
				catch (Exception ex)
				{
					MessageBox.Show("xANR200010_Load: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
				finally
				{
					this.bEnableEvents = true;
				}
			}
		}

		private void SearchSimpleButton_Click(object sender, EventArgs e)
		{
			try
			{
				// Both values are read here on the UI thread and captured by the lambdas, so the
				// worker thread never touches the editors. A ProjectID of 0 is passed through as
				// "every company".
				int anio = Convert.ToInt32(AnioSpinEdit.Value);
				int ProjectID = Convert.ToInt32((ProjectsLookUpEdit.EditValue).ToString());
				if (ProjectID == 0)
				{
					Callback.RunMethod(new Thread(() =>
					{
						SearchProjectsDownloadsProgress(anio);
					}));
				}
				else
				{
					Callback.RunMethod(new Thread(() =>
					{
						SearchProjectsDownloadsProgress(anio, ProjectID);
					}));
				}
			}
			catch (Exception x)
			{
				MessageBox.Show("SearchSimpleButton: " + x.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}

		#region PIVOTE
		/// <summary>
		/// Runs for each pivot cell being drawn. When a cell has no month or project value,
		/// ToString on the null value throws NullReferenceException, which is swallowed so the cell
		/// keeps only the black text colour.
		/// </summary>
		private void PorcentajeDescargasPivotGridControl_CustomAppearance(object sender, PivotCustomAppearanceEventArgs e)
		{
			try
			{
				e.Appearance.ForeColor = System.Drawing.Color.Black;
				double valorPorcentaje = Convert.ToDouble(e.GetFieldValue(PorcentajePivotGridField));
				string Mes = (e.GetFieldValue(MesPivotGridField)).ToString();
				string NombreEmpresa = (e.GetFieldValue(ProjectPivotGridField)).ToString();

				// The row is found by exact percentage, month label and company name. The number
				// is written in invariant culture so the filter sees a '.' decimal point, and
				// single quotes are doubled to keep the filter string valid.
				DataRow[] drDatos = this.dtResult.Select($"PORCENTAJE = {valorPorcentaje.ToString(System.Globalization.CultureInfo.InvariantCulture)} AND MES = '{Mes.Replace("'", "''")}' AND PROYECTO = '{NombreEmpresa.Replace("'", "''")}'");
				bool Complete = false;
				if(drDatos != null && drDatos.Length > 0)
                {
					Complete = Convert.ToBoolean(drDatos[0]["METADATOSCOMPLETOS"]);
				}

				// Colour bands: 0 to 0.33 Salmon, above 0.33 to 0.66 SandyBrown, above 0.66 to
				// 0.99 Khaki. Exactly 1 is YellowGreen when the flag is true and Salmon when it is
				// false. For example, 0.5 gives SandyBrown. Negative values and values between
				// 0.99 and 1 keep the default background.
				if (valorPorcentaje >= 0 && valorPorcentaje <= 0.33)
				{
					e.Appearance.BackColor = System.Drawing.Color.Salmon;
				}
				else if (valorPorcentaje > 0.33 && valorPorcentaje <= 0.66)
				{
					e.Appearance.BackColor = System.Drawing.Color.SandyBrown;
				}
				else if (valorPorcentaje > 0.66 && valorPorcentaje <= 0.99)
				{
					e.Appearance.BackColor = System.Drawing.Color.Khaki;
				}
				else if(valorPorcentaje == 1 && Complete != false)
				{
					e.Appearance.BackColor = System.Drawing.Color.YellowGreen;
				}
				else if(valorPorcentaje == 1 && Complete == false)
                {
					e.Appearance.BackColor = System.Drawing.Color.Salmon;
				}
			}
			catch (NullReferenceException)
			{
			}
			catch (Exception x)
			{
				MessageBox.Show("PorcentajeDescargasPivotGridControl_CustomAppearance: " + x.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}

		/// <summary>
		/// The exported file follows the extension of the chosen name. The comparison is
		/// case-sensitive, so a name such as "A.XLSX", or any other extension, writes nothing.
		/// </summary>
		private void ExportarExcelBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			try
			{
				System.Windows.Forms.SaveFileDialog importDialog = new System.Windows.Forms.SaveFileDialog();
				importDialog.Filter = "Excel (2010) (.xlsx)|*.xlsx|Excel (2010) (.xls)|*.xls";
				importDialog.Title = "Exportar tabla a Excel";
				if (System.Windows.Forms.DialogResult.OK == importDialog.ShowDialog())
				{
					string fileName = importDialog.FileName;
					string extension = System.IO.Path.GetExtension(fileName);
					if (extension == ".xlsx")
					{
						this.PorcentajeDescargasPivotGridControl.ExportToXlsx(fileName);
					}
					else if (extension == ".xls")
					{
						this.PorcentajeDescargasPivotGridControl.ExportToXls(fileName);
					}
				}
			}
			catch (Exception x)
			{
				MessageBox.Show("ExportarExcelBarButtonItem: " + x.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}

		private void VerFaltantesBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			try 
			{
				// The focused cell's X is a column index, which maps to the month field, and its Y
				// is a row index, which maps to the project field. Both values are read on the UI
				// thread before the worker starts.
				System.Drawing.Point Celda = PorcentajeDescargasPivotGridControl.Cells.FocusedCell;
				object selectedMonth = PorcentajeDescargasPivotGridControl.GetFieldValue(MesPivotGridField, Celda.X);
				object selectedProject = PorcentajeDescargasPivotGridControl.GetFieldValue(ProjectPivotGridField, Celda.Y);
				Callback.RunMethod(new Thread(() =>
				{
					VerFaltantes(Convert.ToString(selectedMonth), Convert.ToString(selectedProject));
				}));
			}
			catch (Exception x)
			{
				MessageBox.Show("VerFaltantesBarButtonItem: " + x.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		#endregion
		#region METODOS
		/// <summary>
		/// Builds a company list from getAllUserDBMINETRAconAuditaNet and puts an "all companies"
		/// row with ID 0 first, then selects that row.
		/// </summary>
		private void LoadProjects()
		{
			try
			{
				DataTable dtProject = new CLS_Solicitud_BAL().getAllUserDBMINETRAconAuditaNet();
				DataRow row = dtProject.NewRow();
				row["PROJECTNAME"] = "Todas Las Empresas";
				row["PROJECTID"] = 0;
				row["ConnectionString"] = "Todas Las Empresas";
				dtProject.Rows.InsertAt(row, 0);
				this.ProjectsLookUpEdit.Properties.DataSource = dtProject;
				this.ProjectsLookUpEdit.Properties.DisplayMember = "PROJECTNAME";
				this.ProjectsLookUpEdit.Properties.ValueMember = "PROJECTID";
				this.ProjectsLookUpEdit.ItemIndex = 0;
			}
			catch (Exception ex)
			{
				throw new Exception("LoadProjects: " + ex.Message);
			}
		}

		/// <summary>
		/// Locks the lookup to one row: CONFIG.ProjectCode, shown with RazonSocial or, when that is
		/// blank, NombreComercial. A search therefore asks for every company only if ProjectCode is
		/// 0. Errors are rethrown with the method name prefixed and only the original message kept.
		/// </summary>
		private void SetProjectDefault()
        {
			try
			{
				this.ProjectsLookUpEdit.Enabled = false;
				CLS_CompaniaInfo Info = new CLS_CompaniaBAL().GetCompaniaInfo();
				string NombreEmpresa = !string.IsNullOrWhiteSpace(Info.RazonSocial) ? Info.RazonSocial : Info.NombreComercial;
				DataTable dtProject = new DataTable()
				{
					Columns = { new DataColumn() { ColumnName = "PROJECTID" }, new DataColumn() { ColumnName = "PROJECTNAME" } }
				};

				DataRow row = dtProject.NewRow();
				row["PROJECTID"] = CONFIG.ProjectCode;
				row["PROJECTNAME"] = NombreEmpresa;
				dtProject.Rows.Add(row);
				ProjectsLookUpEdit.Properties.DataSource = dtProject;
				ProjectsLookUpEdit.Properties.DisplayMember = "PROJECTNAME";
				ProjectsLookUpEdit.Properties.ValueMember = "PROJECTID";
				ProjectsLookUpEdit.ItemIndex = 0;
			}
			catch (Exception ex)
			{
				throw new Exception("SetProjectDefault: " + ex.Message);
			}
		}

		/// <summary>
		/// Returns twelve month rows for the current year with percentage 0 and an empty company
		/// name. Month labels use the "NN. Name" shape, which VerFaltantes splits on spaces.
		/// </summary>
		private DataTable EmptyTable()
		{
			try 
			{
				DataTable dtTable = new DataTable();
				dtTable.Columns.Add("ANIO", typeof(int));
				dtTable.Columns.Add("NUMEROMES", typeof(float));
				dtTable.Columns.Add("MES", typeof(string));
				dtTable.Columns.Add("PORCENTAJE", typeof(float));
				dtTable.Columns.Add("PROYECTO", typeof(string));
				dtTable.Rows.Add(DateTime.Now.Year, 1, "01. Enero", 0, "");
				dtTable.Rows.Add(DateTime.Now.Year, 2, "02. Febrero", 0, "");
				dtTable.Rows.Add(DateTime.Now.Year, 3, "03. Marzo", 0, "");
				dtTable.Rows.Add(DateTime.Now.Year, 4, "04. Abril", 0, "");
				dtTable.Rows.Add(DateTime.Now.Year, 5, "05. Mayo", 0, "");
				dtTable.Rows.Add(DateTime.Now.Year, 6, "06. Junio", 0, "");
				dtTable.Rows.Add(DateTime.Now.Year, 7, "07. Julio", 0, "");
				dtTable.Rows.Add(DateTime.Now.Year, 8, "08. Agosto", 0, "");
				dtTable.Rows.Add(DateTime.Now.Year, 9, "09. Septiembre", 0, "");
				dtTable.Rows.Add(DateTime.Now.Year, 10, "10. Octubre", 0, "");
				dtTable.Rows.Add(DateTime.Now.Year, 11, "11. Noviembre", 0, "");
				dtTable.Rows.Add(DateTime.Now.Year, 12, "12. Diciembre", 0, "");
				return dtTable;
			}
			catch (Exception ex)
			{
				throw new Exception("EmptyTable: " + ex.Message);
			}
		}

		/// <summary>
		/// Fires STARTED, then either SETDATASOURCE with the result or a FINISHED carrying "no
		/// results". It always ends with a plain FINISHED, whose only effect is to re-enable events
		/// and hide the splash if it is still visible.
		/// </summary>
		private void SearchProjectsDownloadsProgress(int anio, int ProjectID = 0)
		{
			try
			{
				Callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "STARTED", MssgGral = "Espere un momento...", MssgDet = "Obteniendo datos" });
				if (ProjectID == 0)
				{
					dtResult = this.CuadresGlobalesBAL.GetPorcentajesMultiempresa(anio, Callback, 0);
				}
				else
				{
					dtResult = this.CuadresGlobalesBAL.GetPorcentajesMultiempresa(anio, Callback, ProjectID);
				}

                if (dtResult != null && dtResult.Rows.Count > 0)
                {
					Callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETDATASOURCE", TableValue = dtResult });
				}
                else
                {
					Callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED", MssgGral = "No se encontraron resultados" });
				}
				Callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
			}
			catch (Exception x)
			{
				Callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = "SearchProjectsDownloadsProgress: " + x.Message });
			}
		}
		/// <summary>
		/// Stays null until the first SETDATASOURCE. A VerFaltantes call before that throws inside
		/// its try and is reported as an ERROR step.
		/// </summary>
		DataTable dtEmpresasPorcentaje;
		DataTable dtResult = new DataTable();
        private void VerFaltantes(string selectedMonth, string selectedProject)
        {
			try
			{
				Callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "STARTED", MssgGral = "Espere un momento...", MssgDet = "Obteniendo datos" });
				// Both tables are filtered by the same month label and company name, with quotes
				// doubled. The year and month number sent to the query come from the grid table's
				// row, not from the label text.
				DataRow[] DataRows = dtEmpresasPorcentaje.Select("MES = '" + selectedMonth.Replace("'", "''") + "' AND PROYECTO = '" + selectedProject.Replace("'", "''") + "'");
				DataRow[] DataRowsDatos = dtResult.Select("MES = '" + selectedMonth.Replace("'", "''") + "' AND PROYECTO = '" + selectedProject.Replace("'", "''") + "'");
				bool Complete = false;
				if (DataRowsDatos != null && DataRowsDatos.Length > 0)
				{
					Complete = Convert.ToBoolean(DataRowsDatos[0]["METADATOSCOMPLETOS"]);
				}

				if (DataRows != null && DataRows.Count() > 0)
				{
					DataTable dtComprobantes = this.CuadresGlobalesBAL.GetDataTableComprobantesFaltantesMultiempresa(Convert.ToInt32(DataRows[0]["ANIO"]), Convert.ToInt32(DataRows[0]["NUMEROMES"]), Convert.ToString(DataRows[0]["PROYECTO"]));
					// For "03. Marzo" the split gives ["03.", "Marzo"], so the message ends "del
					// mes de Marzo." A label with no space makes index 1 throw, which is reported
					// as an ERROR step.
					string[] lstMensaje = selectedMonth.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
					string Mensaje = "Metadatos incompletos del mes de " + lstMensaje[1] + ".";

					if (dtComprobantes != null && dtComprobantes.Rows.Count > 0)
					{
						// The dialog is opened only when there are missing items. Otherwise the
						// same message is shown through FINISHED.
						Callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETFORM", TableValue = dtComprobantes, BoolValue = Complete, MssgGral = Mensaje });
					}
					else
					{
						Callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED", MssgGral = Mensaje });
					}
				}
				Callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
			}
			catch (Exception x)
			{
				Callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = "SearchProjectsDownloadsProgress: " + x.Message });
			}
		}

		/// <summary>
		/// Dispatches on StepCustom. A null Response and unknown step names are ignored. STARTED
		/// clears bEnableEvents, while FINISHED and ERROR set it again, so a search start blocks
		/// the Load body until the run ends.
		/// </summary>
		private void EventCallBackGral(object sender, CLS_BackgroundResponse e)
		{
			try
			{
				if (e.Response != null)
				{
					switch (e.Response.StepCustom)
					{
						case "STARTED":
							{
								if (this.bEnableEvents)
								{
									this.bEnableEvents = false;
								}
								if (!string.IsNullOrWhiteSpace(e.Response.MssgGral))
								{
									this.LoadingSplash.SetCaption(e.Response.MssgGral);
								}
								if (!string.IsNullOrWhiteSpace(e.Response.MssgDet))
								{
									this.LoadingSplash.SetDescription(e.Response.MssgDet);
								}
								this.LoadingSplash.Show();
								break;
							}
						case "SHOWSPLASH":
							{
								if (!string.IsNullOrWhiteSpace(e.Response.MssgGral))
								{
									this.LoadingSplash.SetCaption(e.Response.MssgGral);
								}
								if (!string.IsNullOrWhiteSpace(e.Response.MssgDet))
								{
									this.LoadingSplash.SetDescription(e.Response.MssgDet);
								}
								this.LoadingSplash.Show();
								break;
							}
						case "SETFORM":
							{
								// Opened modally and disposed as soon as it closes.
								xANP200010 frmP200010 = new xANP200010() { dtComprobantes = e.Response.TableValue, Complete = e.Response.BoolValue, Mensaje = e.Response.MssgGral };
								frmP200010.ShowDialog();
								frmP200010.Dispose();
								break;
							}
						case "SETDATASOURCE":
							{
								this.dtEmpresasPorcentaje = e.Response.TableValue;
								// Rebinding replaces the whole pivot content, and the
								// CustomAppearance handler then colours the new cells.
								this.PorcentajeDescargasPivotGridControl.DataSource = this.dtEmpresasPorcentaje;
								break;
							}
						case "FINISHED":
							{
								this.bEnableEvents = true;
								if (this.LoadingSplash.Visible)
								{
									this.LoadingSplash.Hide();
								}
								if (!string.IsNullOrWhiteSpace(e.Response.MssgGral))
								{
									MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
								}
								break;
							}
						case "ERROR":
							{
								this.bEnableEvents = true;
								if (this.LoadingSplash.Visible)
								{
									this.LoadingSplash.Hide();
								}
								if (!string.IsNullOrWhiteSpace(e.Response.MssgError))
								{
									MessageBox.Show(e.Response.MssgError, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
								}
								break;
							}
					}
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
		}
		#endregion
	}
}
