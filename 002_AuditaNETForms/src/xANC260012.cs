/*
 * Lets a user pick a year and month, loads that period's invoices with their payment complements
 * and credit notes on a background thread into a master-detail grid, and offers viewing,
 * downloading, printing and reclassifying of the checked rows. The Load handler chooses business
 * objects, field-name sets and report names from CurrentSatellite, and writes the permitted
 * origins into OrigenlabelControl. SearchSimpleButton_Click checks the inputs and hands local
 * copies of those objects to LoadCFDIs on a thread. LoadCFDIs reaches the UI only by firing
 * CLS_BackgroundResponseInfo steps, which EventCallBackGral dispatches. Most handlers use the
 * inherited bEnableEvents flag as a re-entrancy guard: they run only while it is true, clear it
 * while working, and set it back in finally.
 */
using System;
using System.IO;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using System.Xml;
using System.Collections.Generic;
using System.Collections;
using System.Linq;
using System.Windows.Forms;
using System.Diagnostics;
using System.Globalization;
using System.Text.RegularExpressions;
using System.Threading;
using System.Web.Services;
using System.Xml.Serialization;
using System.ServiceModel;
using System.Security.Cryptography.X509Certificates;
using DevExpress.Utils;
using DevExpress.PivotGrid;
using DevExpress.XtraBars;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraVerticalGrid;
using DevExpress.XtraPivotGrid;
using DevExpress.XtraRichEdit;
using DevExpress.XtraScheduler;
using DevExpress.XtraPivotGrid.Data;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;

using LORVAVEX.EVRERA.Classes;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.EntityObjects;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using DevExpress.Data;
using LORVAVEX.MINETRA.CoreFoundation;
using DevExpress.XtraGrid.Skins;
using DevExpress.XtraGrid.Menu;
using DevExpress.XtraGrid.Printing;
using DevExpress.Data.Filtering;
using LORVAVEX.MINETRA.CoreFoundation.eBook;
using DevExpress.XtraEditors.Controls;
using System.Runtime.CompilerServices;
using AuditaNET.Properties;
using DevExpress.Spreadsheet;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;

namespace AuditaNET.Forms

{
	public partial class xANC260012 : eBookGeneralRibbonForm
	{
		#region Atributos
		//Class level enum:
		public enum SatelliteType
		{
			/// <summary>
			/// The integer value of each member (Guardata 0, AuditaNET 1) is the key for saving and
			/// restoring the grid layout, and it is also cast to xANC110012.SatelliteType.
			/// Reordering the members would change both.
			/// </summary>
			Guardata,
			AuditaNET
		}
		//Used to enable custom satellite operations.
		public SatelliteType CurrentSatellite { get; set; }
		public int SesionId { get; set; }
		/// <summary>
		/// Created in Load for both satellites and used by LoadCFDIs to fetch the credit-note
		/// table.
		/// </summary>
		private CLS_gMaestraEspecialBAL nm_gMaestraBAL;
		/// <summary>
		/// Declared with the base type. For AuditaNET, Load assigns a CLS_gMaestraSAT_BAL instance
		/// instead.
		/// </summary>
		private CLS_gMaestraBAL m_gMaestraBAL;
		/// <summary>
		/// Load assigns CLS_ComplementosPagosSATBAL for AuditaNET and CLS_ComplementosPagosBAL for
		/// Guardata.
		/// </summary>
		private CLS_ComplementosPagosBAL PagosBAL;
		/// <summary>
		/// Created once in Load over ImportGrid1View. SelectedCount and GetSelectedRow(i) supply
		/// the checked rows that every ribbon action reads. It stays null until Load has run, so
		/// the handlers test it before use.
		/// </summary>
		private GridCheckBoxRowSelector TempGridCheckMarkSelection;
		private DataTable dtImpuestos = new DataTable();
		/// <summary>
		/// Queried by ImportGrid1View_CustomUnboundColumnData with a filter on ID and IMP; its rows
		/// are read for an IMPORTE value.
		/// </summary>
		private DataTable dtFacturasImpuestos = new DataTable();
		/// <summary>
		/// Field names of the unbound columns that ImportGrid1View_CustomUnboundColumnData fills
		/// from dtFacturasImpuestos.
		/// </summary>
		private List<string> columnasNuevas = new List<string>();
		public Boolean ExisteConexion;
		public Boolean BaseVacia;

		/// <summary>
		/// These field-name sets are replaced in Load by the SAT subclasses for AuditaNET and by
		/// the base classes for Guardata. They then pass unchanged into LoadCFDIs.
		/// </summary>
		private CLS_gMaestraEspecialInfo.FieldNames nFieldsMaestra;
		private CLS_gMaestraInfo.FieldNames FieldsMaestra;
		private CLS_Pago.FieldNames FieldsPago;
		private CLS_DoctoRelacionado.FieldNames FieldsDocto;
		private CLS_gComprobanteInfo.FieldNames FieldsComprobante;

		/// <summary>
		/// Load resets it to false and ShowCancelledbarButtonItem toggles it.
		/// SearchSimpleButton_Click passes it to the master query as the show-cancelled argument.
		/// </summary>
		public bool m_IsCancelledVisible { get; set; }
		/// <summary>
		/// Created once and subscribed once in Load. It carries every step message from the worker
		/// thread back to EventCallBackGral.
		/// </summary>
		private CLS_BackgroundCallBack CallBack;
		private CTRL_LoadingSplash LoadingSplash;
		/// <summary>
		/// Taken from the satellite's general configuration. GetMaestraOutputFileName uses it to
		/// name downloaded XML and PDF files.
		/// </summary>
		string OutputNameFormat = string.Empty;
		/// <summary>
		/// Load fills the three report names per satellite; the viewer picks between the
		/// comprobante and recibo names by the row's origin.
		/// </summary>
		string ReportNameComprobante = string.Empty;
		string ReportNameRecibo = string.Empty;
		string ReportNameGenericPayments = string.Empty;
		/// <summary>
		/// Load uses ReportBal and ReportNameGenericPayments to fill ReportInfo, which is then
		/// passed through to LoadCFDIs.
		/// </summary>
		CLS_ReportBAL ReportBal = new CLS_ReportBAL();
		CLS_ReportInfo ReportInfo;
		#endregion

		#region Constructor
		public xANC260012()
		{
			// The business objects are not built here. They depend on CurrentSatellite, which has
			// to be set before the form loads.
			InitializeComponent();
		}
		#endregion

		#region Metodos y Funciones
		/// <summary>
		/// This method loads the widget with the actual year and month.
		/// </summary>
		private void loadActualDate()
		{
			//Principal Form.
			AnioSpinEdit.EditValue = DateTime.Now.Year;
			// The twelve combo items are in calendar order, so month 1 maps to index 0 ("Enero")
			// and month 6 to index 5 ("Junio").
			MonthComboBoxEdit.SelectedIndex = DateTime.Now.Month - 1;
		}

		/// <summary>
		/// This only reloads the data but it doesn't reset the date widgets or variables as it was done in the Load method.
		/// </summary>
		private void reloadData()
		{
			// The flag is set true first because Load and the search click do nothing while it is
			// false, and callers such as AgrupacionBarButtonItem_ItemClick clear it. The period is
			// captured before Load because Load calls loadActualDate, which resets both widgets to
			// today.
			bEnableEvents = true; string month = MonthComboBoxEdit.SelectedItem.ToString(); int anio = Convert.ToInt32(AnioSpinEdit.EditValue);
			// Calling the Load handler again rebuilds the business objects and permissions for
			// the current satellite.
			xANC110010_Load(this, new EventArgs());
			// If the user was viewing Marzo 2021, these assignments put the widgets back to that
			// period after Load moved them to the current date.
			AnioSpinEdit.EditValue = anio; MonthComboBoxEdit.SelectedItem = month;
			// The search only starts the background load, so reloadData returns before the grid is
			// filled again.
			SearchSimpleButton.PerformClick();
			// Leaves the flag cleared, as the calling handler had it, so that handler's finally is
			// what sets it back.
			bEnableEvents = false;
		}

		/// <summary>
		/// Writes a layout XML from the embedded resources into the working directory the first
		/// time it is needed, then restores the main view from that file on every call. A file
		/// already present there is used instead of the resource.
		/// </summary>
		private void verifyGridLayout(string origen, string tipoComprobante)
		{
			// The files are placed under whatever the process's working directory is at call time,
			// not the executable's folder.
			string path = System.Environment.CurrentDirectory;
			string pathName = System.IO.Path.Combine(path, "Recibo1.xml");
			string pathFacturaIngreso = System.IO.Path.Combine(path, "Factura1.xml");

			string pathName11 = System.IO.Path.Combine(path, "Recibo11.xml");
			string pathFacturaIngreso11 = System.IO.Path.Combine(path, "Factura11.xml");

			string pathNameEgreso11 = System.IO.Path.Combine(path, "Recibo11.xml");
			string pathFacturaEgreso11 = System.IO.Path.Combine(path, "Factura11.xml");

			// One XmlDocument is reused. LoadXml parses the resource string and Save writes it, so
			// a malformed resource throws before any file is created.
			XmlDocument xmlDoc = new XmlDocument();
			// Only the nómina origin enables the Zalbeno export button. Every other origin
			// disables it.
			if (string.Equals(origen.Trim(), "Recibos de Nómina".Trim()))
			{
				// The nómina origin writes the same Recibo resource to Recibo1.xml whatever the
				// comprobante type.
				ExportarZalbenobarButtonItem.Enabled = true;
				if (string.Equals(tipoComprobante, "INGRESO"))
				{
					//Se valida el grid de 4.0
					if (!File.Exists(pathName))
					{
						xmlDoc.LoadXml(Resources.Recibo);
						xmlDoc.Save(pathName);
					}
				}
				else
				{
					if (!File.Exists(pathName))
					{
						xmlDoc.LoadXml(Resources.Recibo);
						xmlDoc.Save(pathName);
					}
				}
				ImportGrid1View.RestoreLayoutFromXml(pathName);
			}
			else
			{
				ExportarZalbenobarButtonItem.Enabled = false;
				// Non-nómina origins use the FacturaEgreso resource for INGRESO and the
				// FacturaIngreso resource for every other type.
				if (string.Equals(tipoComprobante, "INGRESO"))
				{
					//Se valida el grid de 4.0
					if (!File.Exists(pathFacturaEgreso11))
					{
						xmlDoc.LoadXml(Resources.FacturaEgreso);
						xmlDoc.Save(pathFacturaEgreso11);
					}
					ImportGrid1View.RestoreLayoutFromXml(pathFacturaEgreso11);
				}
				else
				{
					if (!File.Exists(pathFacturaIngreso11))
					{
						xmlDoc.LoadXml(Resources.FacturaIngreso);
						xmlDoc.Save(pathFacturaIngreso11);
					}
					ImportGrid1View.RestoreLayoutFromXml(pathFacturaIngreso11);
				}
			}
		}

		/// <summary>
		/// Nómina restores its layout straight from the resource in memory on each call, with no
		/// file. Clientes shows the receptor columns and hides the emisor ones, and Proveedores
		/// does the reverse. Any other origin leaves column visibility as it is. Unlike the other
		/// overload, origen is compared without trimming.
		/// </summary>
		private void verifyGridLayout(string origen)
		{
			if (string.Equals(origen, "Recibos de Nómina".Trim()))
			{
				// The resource text is encoded as UTF-8 so the stream matches the XML text as
				// stored.
				Stream memory = new MemoryStream(Encoding.UTF8.GetBytes(Resources.Recibo));
				memory.Seek(0, SeekOrigin.Begin);
				ImportGrid1View.RestoreLayoutFromStream(memory);
			}
			else
			{
				if (string.Equals(origen, "Clientes".Trim()))
				{
					RFCEmisorGridColumn.Visible = false;
					RazonSocialEmisorGridColumn.Visible = false;
					RFCReceptorGridColumn.Visible = true;
					RazonSocialReceptorGridColumn.Visible = true;
				}
				else if (string.Equals(origen, "Proveedores".Trim()))
				{
					RFCEmisorGridColumn.Visible = true;
					RazonSocialEmisorGridColumn.Visible = true;
					RFCReceptorGridColumn.Visible = false;
					RazonSocialReceptorGridColumn.Visible = false;
				}
			}
		}

		/// <summary>
		/// Builds a comma-separated, single-quoted list in the label. For example, with Clientes
		/// and nómina allowed the text becomes 'Clientes','Recibos de Nómina', and
		/// SearchSimpleButton_Click later passes it to the master query as the origin. The
		/// permission indexes differ per satellite: 0, 1 and 2 for AuditaNET, and 2, 3 and 4 for
		/// Guardata. Text is appended, never replaced, so Load empties the label first.
		/// </summary>
		private void LoadUserPermissions()
		{
			///Gets the user permissions and sets the origins the user can see.
			try
			{
				CLS_PermissionBAL _PermissionBAL = new CLS_PermissionBAL();

				if (CurrentSatellite == SatelliteType.AuditaNET)
				{
					CLS_PERMISOS _permissionInfo = _PermissionBAL.GetUserPermissionsOverAuditaNet();
					if (_permissionInfo != null)
					{
						// The ternary adds a leading comma only when the label already holds an
						// origin, so the first entry has none.
						if (_permissionInfo[0]) { OrigenlabelControl.Text += OrigenlabelControl.Text != String.Empty ? ",'Clientes'" : "'Clientes'"; }
						if (_permissionInfo[1]) { OrigenlabelControl.Text += OrigenlabelControl.Text != String.Empty ? ",'Proveedores'" : "'Proveedores'"; }
						if (_permissionInfo[2]) { OrigenlabelControl.Text += OrigenlabelControl.Text != String.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'"; }

					}
				}

				if (CurrentSatellite == SatelliteType.Guardata)
				{
					CLS_PERMISOS _permissionInfo = _PermissionBAL.GetUserPermissionsOverGuardata();
					if (_permissionInfo != null)
					{
						if (_permissionInfo[2]) { OrigenlabelControl.Text += OrigenlabelControl.Text != String.Empty ? ",'Clientes'" : "'Clientes'"; }
						if (_permissionInfo[3]) { OrigenlabelControl.Text += OrigenlabelControl.Text != String.Empty ? ",'Proveedores'" : "'Proveedores'"; }
						if (_permissionInfo[4]) { OrigenlabelControl.Text += OrigenlabelControl.Text != String.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'"; }
					}
				}
			}
			catch (Exception ex)
			{
				// After a failure the label keeps only what was appended so far. If it is empty,
				// the search refuses to run.
				MessageBox.Show(string.Format("LoadUserPermissions: {0}", ex.Message));
			}
		}

		/// <summary>
		/// Runs on the worker thread. Every UI effect goes through CallBack.FireEvent, and the
		/// finally block always closes the connection, hides the splash and re-enables events. The
		/// master call returns nothing, and the later calls get no period except the credit-note
		/// one. They therefore rely on what that call leaves on the shared connection or in the
		/// business objects, so keep the four calls in this order on the one open connection.
		/// </summary>
		private void LoadCFDIs(int _anio, string _mes, int _mesNumero, string _origen, Boolean _showCancelled,
			CLS_gMaestraInfo.FieldNames _FieldsMaestra, CLS_Pago.FieldNames _FieldsPago, CLS_DoctoRelacionado.FieldNames _FieldsDocto, CLS_gComprobanteInfo.FieldNames _FieldsComprobante,
			CLS_ReportInfo _ReportInfo, CLS_ReportBAL _ReportBAL, CLS_gMaestraBAL _m_gMaestraBAL, CLS_ComplementosPagosBAL _PagosBAL, string _ReportNameGenericPayments, CLS_gMaestraEspecialBAL _nm_gMaestraBAL, CLS_gMaestraEspecialInfo.FieldNames _nFieldsMaestra)
		{
			// The connection is opened inside the try and closed in finally, whether the queries
			// succeed or throw.
			SqlConnection conn = new SqlConnection(CONFIG.CONN_STRING_BOOK);
			try
			{
				conn.Open();
				Stopwatch sw = new Stopwatch();
				sw.Start();
				// LOADGRID with a null table empties the grid. WAITGRID then clears bEnableEvents,
				// so other actions are ignored while the load runs.
				CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID", TableValue = null });
				CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "WAITGRID" });
				//Display the splash.
				CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Espere un momento porfavor...", MssgDet = "Obteniendo datos del mes seleccionado" });
				_m_gMaestraBAL.GetDTbyMesAñoCalculado(_mes, _anio, _showCancelled, _origen, _FieldsMaestra, ref conn);
				CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Espere un momento porfavor...", MssgDet = "Obteniendo los complementos de pagos" });
				DataTable dataPagos = _PagosBAL.GetPagosDtByUUIDsCalculado(_FieldsMaestra, _FieldsPago, _FieldsDocto, ref conn);
				CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Espere un momento porfavor...", MssgDet = "Obteniendo las notas de crédito" });
				DataTable dataNC = _nm_gMaestraBAL.GetNCDtByUUIDsCalculado(_anio, _mesNumero, _FieldsMaestra, _FieldsComprobante, ref conn);
				CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Espere un momento porfavor...", MssgDet = "Obteniendo saldos" });
				DataTable dataTotales = _m_gMaestraBAL.GetDtTotalesCalculado(ref conn);

				CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Espere un momento porfavor...", MssgDet = "Estableciendo origen de datos" });
				DataSet DS = new DataSet();
				// The relation names must match the RelationName values of the grid's level nodes
				// ("Pagos" and "Notas de Crédito") so the detail views attach to these child rows.
				dataTotales.TableName = "gMaestra";
				dataPagos.TableName = "Pag";
				dataNC.TableName = "NC";
				DS.Tables.Add(dataTotales);
				DS.Tables.Add(dataPagos);
				DS.Tables.Add(dataNC);
				// createConstraints is false, so no unique or foreign-key constraint is built. A
				// payment whose UUIDDoctoRel matches no master uuid, or a repeated master uuid,
				// does not throw.
				DataRelation RelationPagos = new DataRelation("Pagos", dataTotales.Columns["uuid"], dataPagos.Columns["UUIDDoctoRel"], false);
				DataRelation RelationNC = new DataRelation("Notas de Crédito", dataTotales.Columns["uuid"], dataNC.Columns["UUIDDoctoRelNC"], false);
				DS.Relations.Add(RelationPagos);
				DS.Relations.Add(RelationNC);
				//load Grid
				CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID", TableValue = DS.Tables["gMaestra"] });
				sw.Stop();
				// Elapsed time is shown as a TimeSpan string, for example "Tiempo:
				// 00:00:03.2510000".
				CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRAMMESSAGE", MssgGral = string.Format("Tiempo: {0}", sw.Elapsed.Duration().ToString()) });
			}
			catch (Exception ex)
			{
				// The error is sent as a SHOWMSSG step, so EventCallBackGral shows the message box
				// rather than this thread.
				CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWMSSG", MssgGral = ex.Message });
			}
			finally
			{
				conn.Close();
				CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDESPLASH" });
				// Once a search has started, this NOWAITGRID step is what sets bEnableEvents back
				// to true.
				CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "NOWAITGRID", MssgGral = string.Empty });
			}
		}
		#endregion

		#region Funciones heredados de eBookGeneralRibbonForm
		/// <summary>
		/// Formats Total, Subtotal and Iva cells as en-US currency with negative pattern 14, which
		/// is "($ n)". For example, 1234.5 shows as "$1,234.50" and -1234.5 as "($ 1,234.50)". The
		/// text is computed for every cell but assigned only for those three field names.
		/// </summary>
		private void ImportGrid1View_CustomColumnDisplayText(object sender, CustomColumnDisplayTextEventArgs e)
		{
			// The number format is cloned so the changed negative pattern stays local to this
			// call.
			NumberFormatInfo numInfor = (NumberFormatInfo)CultureInfo.CreateSpecificCulture("en-US").NumberFormat.Clone();
			numInfor.CurrencyNegativePattern = 14;
			String result = string.Format(numInfor, "{0:c2}", e.Value);
			if (e.Column.FieldName == "Total" ||
				e.Column.FieldName == "Subtotal" ||
				e.Column.FieldName == "Iva")
				e.DisplayText = result;
		}

		/// <summary>
		/// Saves the main view layout under the form name and the satellite's integer value. This
		/// is the same key Load restores from, so both calls must build it the same way. If a load
		/// is running and the flag is cleared, nothing is saved.
		/// </summary>
		private void xANC110010_FormClosing(object sender, FormClosingEventArgs e)
		{
			if (bEnableEvents == true)
			{
				bEnableEvents = false;
				///Save the preferences of the Grid and close the window.
				try
				{
					this.Cursor = Cursors.WaitCursor; SetProgramMessage("Guardando el layout del grid principal...");
					CLS_xtraGridControl gC = new CLS_xtraGridControl();
					gC.SaveDevexpressLayout(this.Name, ((int)CurrentSatellite).ToString(), ImportGrid1View);
				}
				catch (Exception ex)
				{ MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information); }
				finally
				{ bEnableEvents = true; this.Cursor = Cursors.Default; SetProgramMessage(""); }
			}
		}

		/// <summary>
		/// Also called again by reloadData. The steps run in this order: reuse or create the
		/// selector, reset the period to today, disable buttons by configuration, restore the
		/// layout, rebuild the origin list, create the callback once, then build the satellite's
		/// business objects. An exception stops the remaining steps, is shown, and the flag is
		/// still restored.
		/// </summary>
		private void xANC110010_Load(object sender, EventArgs e)
		{
			///Init the method to load the Form and enable the Preferences if set
			///and the CFDi grid.
			if (bEnableEvents == true)
			{
				bEnableEvents = false;
				m_IsCancelledVisible = false;
				// The export button is hidden again on every Load, so it never shows after a
				// reload.
				ExportarZalbenobarButtonItem.Visibility = BarItemVisibility.Never;
				try
				{
					SetProgramMessage("Cargando información");
					// Keeps the same selector, and its checked rows, across repeated Load calls.
					if (TempGridCheckMarkSelection == null)
						TempGridCheckMarkSelection = new GridCheckBoxRowSelector(ImportGrid1View);
					FormNameBarStaticItem.Caption = this.Name;
					loadActualDate();
					ActDesButton();
					CLS_xtraGridControl gC = new CLS_xtraGridControl();
					gC.RestoreDevexpressLayout(this.Name, ((int)CurrentSatellite).ToString(), ImportGrid1View);

					// Permissions are appended to the label text, so it is emptied first for a
					// Load called again, as reloadData does.
					OrigenlabelControl.Text = string.Empty;
					LoadUserPermissions();

					// Subscribing only once matters: each reload would otherwise add another
					// handler, and every step would be handled several times.
					if (CallBack == null)
					{
						CallBack = new CLS_BackgroundCallBack();
						CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(EventCallBackGral);
						LoadingSplash = new CTRL_LoadingSplash(this);
					}

					#region GUARDATA
					// Guardata uses the base field-name sets and business classes and the non-SAT
					// report names.
					if (CurrentSatellite == SatelliteType.Guardata)
					{
						this.Text = "Comprobantes con Pagos";
						nm_gMaestraBAL = new CLS_gMaestraEspecialBAL();
						nFieldsMaestra = new CLS_gMaestraEspecialInfo.FieldNames();
						FieldsComprobante = new CLS_gComprobanteInfo.FieldNames();
						FieldsMaestra = new CLS_gMaestraInfo.FieldNames();
						FieldsPago = new CLS_Pago.FieldNames();
						FieldsDocto = new CLS_DoctoRelacionado.FieldNames();
						m_gMaestraBAL = new CLS_gMaestraBAL();
						PagosBAL = new CLS_ComplementosPagosBAL();
						CLS_GeneralConfigInfo GeneralConfig = new CLS_GeneralConfigBAL().GetGeneralConfig();
						OutputNameFormat = GeneralConfig.ExportNameFormat;
						ReportNameComprobante = "GetComprobantes";
						ReportNameRecibo = "GetRecibos";
						ReportNameGenericPayments = "Guardata_GetGenericPayments";
						ReportInfo = ReportBal.GetReport(ReportNameGenericPayments);
					}
					#endregion

					#region AUDITANET
					// AuditaNET uses the SAT subclasses for field names and business objects and
					// the SAT report names. Both blocks fill the same fields, so later code does
					// not branch on the satellite except where it builds QR codes or gets report
					// ids.
					if (CurrentSatellite == SatelliteType.AuditaNET)
					{
						this.Text = "Comprobantes con Pagos [SAT]";
						nm_gMaestraBAL = new CLS_gMaestraEspecialBAL();
						nFieldsMaestra = new CLS_gMaestraEspecialInfo.FieldNames();
						FieldsComprobante = new CLS_gComprobanteSATFieldNames();
						FieldsMaestra = new CLS_gMaestraSATFieldNames();
						FieldsPago = new CLS_PagoSATFieldsName();
						FieldsDocto = new CLS_DoctoRelacionadoSATFieldsName();
						m_gMaestraBAL = new CLS_gMaestraSAT_BAL();
						PagosBAL = new CLS_ComplementosPagosSATBAL();
						CLS_GeneralConfig_Info GeneralConfig = new CLS_GeneralConfig_BAL().GetGeneralConfigInfo();
						OutputNameFormat = GeneralConfig.FormatOutputName;
						ReportNameComprobante = "GetComprobantesSAT";
						ReportNameRecibo = "GetRecibosSAT";
						ReportNameGenericPayments = "AuditaNET_GetGenericPayments";
						ReportInfo = ReportBal.GetReport(ReportNameGenericPayments);
					}
					#endregion

				}
				catch (Exception ex)
				{ MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information); }
				finally
				{ bEnableEvents = true; SetProgramMessage(""); }
			}
		}

		/// <summary>
		/// bStart comes from the base form. After the first activation it is false, so later
		/// activations skip the body entirely.
		/// </summary>
		private void xANC110010_Activated(object sender, EventArgs e)
		{
			if (bStart == true)
			{
				bStart = false;
				if (bEnableEvents == true)
				{
					bEnableEvents = false;
					try
					{
					}
					finally
					{
						bStart = false;
						bEnableEvents = true;
					}
				}
			}

		}
		#endregion

		#region Programmatic Events
		/// <summary>
		/// Validates the permitted origins, the year and the month, clears the grid, then starts
		/// LoadCFDIs on a thread. For example, a year of 2010 is rejected and 2011 passes.
		/// </summary>
		private void SearchSimpleButton_Click(object sender, EventArgs e)
		{
			///First  validates the user permissions without any comlpementary task or resource.
			///Second validates if the year and month are set by the customer to load the Grid data.
			///Then the Grid is displayed by the BAckground process.
			if (bEnableEvents == true)
			{
				try
				{
					#region Validations
					if (string.IsNullOrEmpty(OrigenlabelControl.Text))
					{
						throw new Exception(string.Format
							("Para poder visualizar los datos, debe tener al menos uno de los siguientes permisos en {0}: \n-Clientes \n-Proveedores \n-Recibos de nómina", CurrentSatellite));
					}
					if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011)
					{
						throw new Exception("Debe establecer un año superior al 2010");
					}
					if (string.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()))
					{
						throw new Exception("Debe establecer un mes");
					}
					#endregion

					// The grid is emptied before the worker starts, so rows from the previous
					// period are not left on screen while the new one loads.
					ImportGrid2Control1.DataSource = null;
					ImportGrid2Control1.RefreshDataSource();
					ImportGrid1View.BestFitColumns();

					#region Vars
					// The year, month and every business object are copied into locals. The lambda
					// then captures values fixed at click time, and a later Load that reassigns
					// the fields cannot change what the running worker uses.
					int anio = Convert.ToInt32(AnioSpinEdit.EditValue);
					string mes = MonthComboBoxEdit.SelectedItem.ToString();
					// The master query gets the month name and the credit-note query gets its
					// number. For example, "Junio" at index 5 gives 6.
					int _mesNumero = MonthComboBoxEdit.SelectedIndex + 1;
					string origen = OrigenlabelControl.Text;
					bool showCancelled = m_IsCancelledVisible;
					CLS_gMaestraInfo.FieldNames _FieldsMaestra = FieldsMaestra;
					CLS_Pago.FieldNames _FieldsPago = FieldsPago;
					CLS_DoctoRelacionado.FieldNames _FieldsDocto = FieldsDocto;
					CLS_gComprobanteInfo.FieldNames _FieldsComprobante = FieldsComprobante;
					CLS_ReportInfo _ReportInfo = ReportInfo;
					CLS_ReportBAL _ReportBAL = ReportBal;
					CLS_gMaestraBAL _m_gMaestraBAL = m_gMaestraBAL;
					CLS_ComplementosPagosBAL _PagosBAL = PagosBAL;
					string _ReportNameGenericPayments = ReportNameGenericPayments;
					CLS_gMaestraEspecialBAL _nm_gMaestraBAL = nm_gMaestraBAL;
					CLS_gMaestraEspecialInfo.FieldNames _nFieldsMaestra = nFieldsMaestra;
					#endregion

					// The flag is cleared before the thread is handed over. From here on, the
					// worker's WAITGRID and NOWAITGRID steps manage it.
					bEnableEvents = false;
					CallBack.RunMethod(new System.Threading.Thread(
					() =>
					{ LoadCFDIs(anio, mes, _mesNumero, origen, showCancelled, _FieldsMaestra, _FieldsPago, _FieldsDocto, _FieldsComprobante, _ReportInfo, _ReportBAL, _m_gMaestraBAL, _PagosBAL, _ReportNameGenericPayments, _nm_gMaestraBAL, _nFieldsMaestra); }
					));
				}
				catch (Exception ex)
				{ bEnableEvents = true; MessageBox.Show("SearchSimpleButton_Click: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information); }
			}
		}
		#endregion

		#region Programmatic Event Handlers
		//Callback
		private void EventCallBackGral(object sender, CLS_BackgroundResponse e)
		{
			// A null Response is ignored, and so is any StepCustom value not listed.
			if (e.Response != null)
			{
				///Sets tables tot render on the MainDataGrid on the Upper part of the window.
				switch (e.Response.StepCustom)
				{
					case "LOADGRID":
						// Binding a null TableValue clears the grid, which is how LoadCFDIs
						// empties it before loading.
						ImportGrid2Control1.DataSource = e.Response.TableValue;
						break;
					case "WAITGRID":
						bEnableEvents = false;
						break;
					case "NOWAITGRID":
						bEnableEvents = true;
						break;
					case "CLEARSELECTION":
						TempGridCheckMarkSelection.ClearSelection();
						break;
					case "PROGRAMMESSAGE":
						SetProgramMessage(e.Response.MssgGral);
						break;
					case "SHOWMSSG":
						SetProgramMessage(e.Response.MssgGral);
						MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
						break;
					case "SHOWSPLASH":
						LoadingSplash.Show(e.Response.MssgGral, e.Response.MssgDet);
						break;
					case "HIDESPLASH":
						LoadingSplash.Hide();
						break;
				}
			}
		}

		/// <summary>
		/// Shows only the first checked row, even when several are checked. A missing or
		/// whitespace-only XML is reported as an error. The selection is cleared in finally whether
		/// or not the viewer opened.
		/// </summary>
		private void VerXMLbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			if (bEnableEvents == true)
			{
				bEnableEvents = false; this.Cursor = Cursors.WaitCursor;
				try
				{
					if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
					{
						//Visualizar XML: Impuestos y Pagos.
						CLS_gMaestraInfo gMInfo = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(0));
						gMInfo.XML = m_gMaestraBAL.GetGenericXML(gMInfo.uuid);
						if (string.IsNullOrEmpty(gMInfo.XML) || string.Compare(gMInfo.XML.Trim(), string.Empty, true) == 0)
						{
							throw new Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verique el UUID seleccionado en el portal de contribuyente del SAT.");
						}
						using (xANV100010 xANV100010F = new xANV100010() { gMaestraInfo = gMInfo })
							xANV100010F.ShowDialog();
					}
					else { MessageBox.Show("Favor de seleccionar un xml para visualizar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information); }
				}
				catch (Exception ex) { MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information); }
				finally { bEnableEvents = true; this.Cursor = Cursors.Default; TempGridCheckMarkSelection.ClearSelection(); }
			}
		}

		/// <summary>
		/// For columns listed in columnasNuevas, finds the matching tax row by ID and column name.
		/// For example, ID 57 and column "ISR" give the filter "ID= 57 AND IMP='ISR'". The first
		/// match's IMPORTE becomes the cell value. No match leaves the value unset.
		/// </summary>
		private void ImportGrid1View_CustomUnboundColumnData(object sender, CustomColumnDataEventArgs e)
		{
			if (columnasNuevas.Contains(e.Column.FieldName) && e.IsGetData)
			{
				CLS_gMaestraInfo temp = (CLS_gMaestraInfo)e.Row;
				if (temp != null)
				{

					DataRow[] Row = dtFacturasImpuestos.Select("ID= " + temp.ID + " AND " + "IMP='" + e.Column.FieldName.Trim() + "'");
					if (Row.Count() > 0)
					{
						e.Value = Convert.ToDecimal(Row[0]["IMPORTE"].ToString());
					}
				}
			}
		}

		/// <summary>
		/// The report is chosen from the first checked row's origin, but it receives the IDs of all
		/// checked rows. A QR code is built for the first row only and is removed after the report
		/// runs.
		/// </summary>
		private void VerPrintFormatBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			if (bEnableEvents == true)
			{
				bEnableEvents = false; this.Cursor = Cursors.WaitCursor;
				try
				{
					if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
					{
						CLS_gMaestraInfo gMInfo = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(0));
						//Comprueba que exista el reporte en la base de datos
						CLS_ReportBAL reportBal = new CLS_ReportBAL(); CLS_ReportInfo rInfo;
						if (string.Equals(gMInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
						{ rInfo = reportBal.GetReport(ReportNameRecibo); }
						else
						{ rInfo = reportBal.GetReport(ReportNameComprobante); }
						if (rInfo == null)
						{
							throw new Exception("No se ha encontrado el reporte.");
						}
						ArrayList invokeValues = new ArrayList();
						string ids = string.Empty;
						// Joins the IDs with commas. For example, rows 12, 15 and 20 produce
						// "12,15,20", passed as the report's single parameter.
						for (int c = 0; c < TempGridCheckMarkSelection.SelectedCount; c++)
						{
							gMInfo = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(c));
							if (string.IsNullOrEmpty(ids))
							{ ids = gMInfo.ID.ToString(); }
							else { ids = string.Format("{0},{1}", ids, gMInfo.ID); }
						}
						invokeValues.Add(ids);
						CLS_Report report = new CLS_Report();
						report.connectionString = CONFIG.SystemConnectionString;
						CLS_QRCodeBAL qRCodeBAL = new CLS_QRCodeBAL();

						// The loop left gMInfo on the last checked row, so the first row is read
						// again for the QR code.
						gMInfo = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(0));

						int satellite;
						CLS_gComprobanteInfo temp;
						if (CurrentSatellite == SatelliteType.AuditaNET)
						{
							// The satellite code passed to the QR calls is 99 for AuditaNET and 98
							// otherwise. The same value must go to both the insert and the delete.
							satellite = 99;
							temp = new CLS_gComproanteSAT_BAL().GetEntityObject(gMInfo.ID);
						}
						else
						{
							satellite = 98;
							temp = new CLS_gComprobanteBAL().GetEntityObject(gMInfo.ID);
						}
						// If no comprobante is found, no QR code is inserted, but the delete in
						// finally still runs.
						if (temp != null)
							qRCodeBAL.BuildAndInsertQRCode(satellite, gMInfo.ID, gMInfo.Total, gMInfo.TipoDeCambio, gMInfo.VersionCFDI,
								temp.SelloCFD, gMInfo.RFCEmisor, gMInfo.RFCReceptor, gMInfo.uuid, 2);

						// The QR code has to be inserted before the report runs and removed after
						// it. The delete runs even if the report throws.
						try
						{
							report.PerformReport(rInfo.Id, invokeValues);
						}
						finally
						{
							qRCodeBAL.DeleteQRCode(satellite, gMInfo.ID);
						}

						// Reached only when the report succeeds. After an exception the checked
						// rows stay selected.
						TempGridCheckMarkSelection.ClearSelection();
					}
				}
				catch (Exception ex) { MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information); }
				finally { bEnableEvents = true; this.Cursor = Cursors.Default; }
			}
		}

		/// <summary>
		/// Writes each checked row's XML to a folder the user picks. A failure on one row does not
		/// stop the others, but only the last failure's text is shown once the loop ends.
		/// </summary>
		private void DownloadXMLbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			///Download XMLs to selected items.
			if (bEnableEvents == true)
			{
				bEnableEvents = false; this.Cursor = Cursors.WaitCursor;
				try
				{
					string notFoundXml = "";
					CLS_gMaestraSAT_BAL gmaestraSAT = new CLS_gMaestraSAT_BAL();

					if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
					{
						string argFilePath = "";
						// The save dialog only picks a folder: the folder of the chosen file name
						// is used. Cancelling leaves the path empty and nothing is written.
						SaveFileDialog dlg = new SaveFileDialog();
						dlg.FileName = "Save Here"; // Default file name
						if (dlg.ShowDialog() == DialogResult.OK)
						{
							argFilePath = Path.GetDirectoryName(dlg.FileName);
						}

						if (!string.IsNullOrEmpty(argFilePath))
						{
							for (int c = 0; c < TempGridCheckMarkSelection.SelectedCount; c++)
							{
								CLS_gMaestraInfo gInfo = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(c));
								if (gInfo != null)
								{
									try
									{
										gInfo.XML = m_gMaestraBAL.GetGenericXML(gInfo.uuid);
										XmlDocument xml = new XmlDocument();
										string temporalString = gInfo.XML.Trim(); ;
										// Removes whitespace between tags. For example, "</a>\n
										// <b>" becomes "</a><b>".
										temporalString = Regex.Replace(temporalString, @">\s+<", "><"); gInfo.XML = temporalString;
										using (StreamWriter ow = new StreamWriter(Path.Combine(argFilePath, string.Format("{0}.xml", m_gMaestraBAL.GetMaestraOutputFileName(gInfo, OutputNameFormat)))))
										{
											ow.Write(gInfo.XML);
										}
										// A log entry is pushed only after the file has been
										// written.
										CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", gInfo.Serie, gInfo.Folio), "", 0, "Descarga OK", gInfo.Origen, "");
									}
									catch (Exception ex)
									{
										// A null XML also ends here, because Trim throws and is
										// caught like any other failure.
										notFoundXml = string.Format("La factura con UUID [{0}] no contiene XML. Algunas veces el SAT no devuelve el XML de las facturas. Favor de revisar en el portal de contribuyente del SAT. {1}", gInfo.uuid, ex.Message);
									}
								}
							}
							if (!string.IsNullOrEmpty(notFoundXml)) { throw new Exception(notFoundXml); }
							MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
						}
					}
				}
				catch (Exception ex)
				{
					MessageBox.Show(ex.Message);
				}
				finally
				{ bEnableEvents = true; this.Cursor = Cursors.Default; }
			}
		}

		/// <summary>
		/// Loads both report files once before the loop and reuses them for every row. Each row
		/// either copies its stored PDF attachment or exports the report with that row's ID. The QR
		/// code is inserted before each row is exported and removed after it.
		/// </summary>
		private void DownLoadPDFbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			if (bEnableEvents == true)
			{
				bEnableEvents = false;
				Cursor.Current = Cursors.WaitCursor;
				try
				{
					string notFoundXml = "";
					if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
					{
						string argFilePath = "";
						SaveFileDialog dlg = new SaveFileDialog();
						dlg.FileName = "Save Here"; // Default file name
						if (dlg.ShowDialog() == DialogResult.OK)
						{
							argFilePath = Path.GetDirectoryName(dlg.FileName);
						}
						if (!string.IsNullOrEmpty(argFilePath))
						{
							#region CODIGO

							// The wait form is shown only if it is not already visible, because
							// showing it twice would fail.
							if (!splashScreenManager1.IsSplashFormVisible)
							{
								splashScreenManager1.ShowWaitForm();
								splashScreenManager1.SetWaitFormCaption("Exportando PDF");
								splashScreenManager1.SetWaitFormDescription("...");
							}
							CLS_gMaestraSAT_BAL gmaestraSAT = new CLS_gMaestraSAT_BAL();
							CLS_ReportBAL reportBal = new CLS_ReportBAL();
							CLS_ReportInfo rInfoF = reportBal.GetReport(ReportNameComprobante);
							CLS_ReportInfo rInfoR = reportBal.GetReport(ReportNameRecibo);

							// pathF is resolved from the recibo report and pathR from the
							// comprobante report, so rDocR holds the recibo report and rDocF the
							// comprobante report.
							string pathF = reportBal.GetRPTFilePath(Path.Combine(Environment.CurrentDirectory, "RPT"), rInfoR.Id);
							string pathR = reportBal.GetRPTFilePath(Path.Combine(Environment.CurrentDirectory, "RPT"), rInfoF.Id);

							ReportDocument rDocR = CLS_Report.LoadRPT(pathF, null);
							ReportDocument rDocF = CLS_Report.LoadRPT(pathR, null);
							// The inner finally closes and disposes both report documents even
							// when a row throws. The exception then reaches the outer catch.
							try
							{

							for (int c = 0; c < TempGridCheckMarkSelection.SelectedCount; c++)
							{
								// Progress is shown as "3 de 10" for the third of ten rows.
								splashScreenManager1.SetWaitFormDescription(string.Format("{0} de {1}", c + 1, TempGridCheckMarkSelection.SelectedCount));
								CLS_gMaestraInfo gInfo = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(c));
								string fileName = string.Format("{0}.PDF", m_gMaestraBAL.GetMaestraOutputFileName(gInfo, OutputNameFormat));
								String destinationPdf = Path.Combine(argFilePath, fileName);
								CLS_gComprobanteInfo temp;
								CLS_QRCodeBAL qRCodeBAL = new CLS_QRCodeBAL();

								int satellite;
								if (CurrentSatellite == SatelliteType.AuditaNET)
								{
									satellite = 99;
									temp = new CLS_gComproanteSAT_BAL().GetEntityObject(gInfo.ID);
								}
								else
								{
									satellite = 98;
									temp = new CLS_gComprobanteBAL().GetEntityObject(gInfo.ID);
								}
								if (temp != null)
									qRCodeBAL.BuildAndInsertQRCode(satellite, gInfo.ID, gInfo.Total, gInfo.TipoDeCambio, gInfo.VersionCFDI,
										temp.SelloCFD, gInfo.RFCEmisor, gInfo.RFCReceptor, gInfo.uuid, 2);

								try
								{
								// A positive IdPDF means a stored PDF exists. If the attachment
								// lookup returns null or Id 0, that row writes nothing and shows
								// no message.
								if (gInfo.IdPDF > 0)
								{
									CLS_FileAttachInfo fInfo = new CLS_FileAttachInfo();

									fInfo = new CLS_FileAttach().GetFileAttach(gInfo.IdPDF, true);
									if (fInfo != null && fInfo.Id > 0)
									{
										LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(destinationPdf, fInfo.FileData);
										CLS_BitacoraBAL.PushBitacora("Descargas de PDF", string.Format("{0}{1}.pdf", gInfo.Serie, gInfo.Folio), "", 0, "Descarga OK", gInfo.Origen, "");
									}
								}
								else
								{
									ReportDocument rDoc = null;
									if (string.Equals(gInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
									{ rDoc = rDocR; }
									else
									{ rDoc = rDocF; }
									// One document is reused for all rows, so the ID parameter is
									// set again for each row before exporting.
									rDoc.SetParameterValue("@gMaestraIds", gInfo.ID.ToString());
									rDoc.ExportToDisk(ExportFormatType.PortableDocFormat, destinationPdf);
								}
								}
								finally
								{
								qRCodeBAL.DeleteQRCode(satellite, gInfo.ID);
								}
							}
							}
							finally
							{
								rDocF.Close(); rDocF.Dispose(); rDocF = null;
								rDocR.Close(); rDocR.Dispose(); rDocR = null;
							}

							if (splashScreenManager1.IsSplashFormVisible)
							{ splashScreenManager1.CloseWaitForm(); }
							#endregion
							if (!string.IsNullOrEmpty(notFoundXml)) { throw new Exception(notFoundXml); }
							MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
						}
					}
				}
				catch (Exception ex)
				{
					MessageBox.Show(ex.Message + "\n" + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
				}
				finally
				{
					bEnableEvents = true; this.Cursor = Cursors.Default;
					if (splashScreenManager1.IsSplashFormVisible)
					{ splashScreenManager1.CloseWaitForm(); }
				}
			}
		}

		private void ExpandbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			this.ImportGrid1View.ExpandAllGroups();
		}

		private void ColapsebarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			this.ImportGrid1View.CollapseAllGroups();
		}

		private void FilterbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			// Toggles the auto-filter row. Columns set to AutoFilterCondition.Like filter by
			// partial text.
			this.ImportGrid1View.OptionsView.ShowAutoFilterRow = !this.ImportGrid1View.OptionsView.ShowAutoFilterRow;
		}

		private void SearchbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			//Filter Panel Search.
			if (this.ImportGrid1View.IsFindPanelVisible) { this.ImportGrid1View.HideFindPanel(); }
			else { this.ImportGrid1View.ShowFindPanel(); }
		}

		private void ExportExcelbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			//Exports Grid to Excel.
			if (bEnableEvents == true)
			{
				bEnableEvents = false;
				try
				{
					// The whole grid control is exported, not only the main view.
					LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(ImportGrid2Control1);
				}
				catch (Exception ex)
				{ MessageBox.Show(string.Format("ExportExcelbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning); }
				finally
				{ bEnableEvents = true; }
			}
		}

		private void PrintPreviewbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			//Print Preview.
			if (bEnableEvents == true)
			{
				bEnableEvents = false;
				try
				{
					this.ImportGrid1View.ShowPrintPreview();
				}
				catch (Exception ex)
				{ MessageBox.Show(string.Format("PrintPreviewbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning); }
				finally
				{ bEnableEvents = true; }
			}
		}

		/// <summary>
		/// Opens the xANC140010 dialog with the checked rows as a modal dialog, then reloads the
		/// current period. reloadData sets the cleared flag to true only for its own calls, and
		/// this handler's finally restores it.
		/// </summary>
		private void AgrupacionBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			if (bEnableEvents == true)
			{
				bEnableEvents = !bEnableEvents;
				this.Cursor = Cursors.WaitCursor;
				try
				{
					List<CLS_gMaestraInfo> gmInfoList = new List<CLS_gMaestraInfo>();					
					if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
					{
						for (int c = 0; c < TempGridCheckMarkSelection.SelectedCount; c++)
						{
							gmInfoList.Add(GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(c)));
						}
						if (gmInfoList.Count > 0)
						{
							
								using (xANC140010 xANC140010F = new xANC140010() { gMaestraInfoList = gmInfoList }) xANC140010F.ShowDialog();
								this.reloadData();
						
						}
					}
				}
				catch (Exception ex) { MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information); }
				finally { bEnableEvents = true; this.Cursor = Cursors.Default; }
			}
		}

		/// <summary>
		/// Asks for confirmation, then opens the xANC150010 dialog for the checked rows and reloads
		/// the period. CurrentSatellite is cast by integer value into xANC110012.SatelliteType, so
		/// both enums must list their members in the same order.
		/// </summary>
		private void CambiarañoBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			if (bEnableEvents == true)
			{
				bEnableEvents = !bEnableEvents;
				this.Cursor = Cursors.WaitCursor;
				try
				{
					List<CLS_gMaestraInfo> gmInfoList = new List<CLS_gMaestraInfo>();
					if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
					{
						if (MessageBox.Show("Confirma que desea mover los registros seleccionados a otro ejercicio?",
							"Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
						{

							for (int c = 0; c < TempGridCheckMarkSelection.SelectedCount; c++)
							{
								gmInfoList.Add(GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(c)));
							}
							if (gmInfoList.Count > 0)
							{
								
									using (xANC150010 xANC150010F = new xANC150010() { gMaestraInfoList = gmInfoList, gMaestraBal = m_gMaestraBAL, CurrentSatellite = (xANC110012.SatelliteType)CurrentSatellite }) xANC150010F.ShowDialog();
									this.reloadData();
								}
							
						}
					}
				}
				catch (Exception ex) { MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information); }
				finally { bEnableEvents = true; this.Cursor = Cursors.Default; }
			}
		}

		private void ShowInfobarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			if (ImportGrid1View.OptionsView.ShowPreview)
			{ ImportGrid1View.OptionsView.ShowPreview = false; }
			else { ImportGrid1View.OptionsView.ShowPreview = true; }
		}

		private void CancelarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			if (bEnableEvents == true)
			{
				bEnableEvents = !bEnableEvents;
				this.Cursor = Cursors.WaitCursor;
				try
				{
					// Nothing happens when every row is checked. That case is refused without a
					// message.
					if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0 && TempGridCheckMarkSelection.IsSelectedAll == false)
					{
						CLS_gMaestraSAT_BAL gmaestraSAT = new CLS_gMaestraSAT_BAL();
						if (MessageBox.Show("Confirma que desea cancelar los documentos seleccionados?",
							"Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
						{
							for (int c = 0; c < TempGridCheckMarkSelection.SelectedCount; c++)
							{
								CLS_gMaestraInfo gInfo = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(c));
								if (gInfo != null)
								{
									// Each row is marked invalid and cancelled, saved, and logged,
									// one row at a time. A failure stops the loop, and rows
									// already saved stay cancelled.
									gInfo.IsValid = false;
									gInfo.Cancelado = true;
									gInfo.Informacion = "Cancelado";
									m_gMaestraBAL.Save(gInfo);
									CLS_BitacoraBAL.PushBitacora("Canceladas", string.Format("{0}{1}.xml", gInfo.Serie, gInfo.Folio), "", 0, "Cancelada OK", gInfo.Origen, "");
								}
							}
							// The flag is set true so the search click is not ignored, then
							// cleared again to match this handler's state before its finally.
							bEnableEvents = true;
							SearchSimpleButton.PerformClick();
							bEnableEvents = false;
						}

					}
				}
				catch (Exception ex)
				{ MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Infromación", MessageBoxButtons.OK, MessageBoxIcon.Information); }
				finally { bEnableEvents = true; this.Cursor = Cursors.Default; }
			}
		}

		/// <summary>
		/// Toggles whether cancelled rows are queried. For example, after the first click the
		/// caption reads "Ocultar canceladas". The flag is left set so the search click can run.
		/// </summary>
		private void ShowCancelledbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			if (bEnableEvents == true)
			{
				try
				{
					m_IsCancelledVisible = !m_IsCancelledVisible;
					ShowCancelledbarButtonItem.Caption = (m_IsCancelledVisible ? "Ocultar" : "Mostrar") + " canceladas";
					SearchSimpleButton.PerformClick();
				}
				catch (Exception ex)
				{ MessageBox.Show(string.Format("ShowCancelledbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning); }
			}
		}

		private void ImportGrid1View_RowStyle(object sender, RowStyleEventArgs e)
		{
			if (e.RowHandle >= 0)
			{
				// Row handles below zero are group or special rows and have no cell values, so
				// they are skipped. A row whose Cancelado value converts to true is drawn with a
				// salmon-to-seashell gradient.
				if (Convert.ToBoolean(ImportGrid1View.GetRowCellValue(e.RowHandle, ImportGrid1View.Columns["Cancelado"])))
				{
					e.Appearance.BackColor = System.Drawing.Color.Salmon;
					e.Appearance.BackColor2 = System.Drawing.Color.SeaShell;
				}
			}
		}

		private void PagosGridView_RowStyle(object sender, RowStyleEventArgs e)
		{
			// Each expanded detail is a separate clone of the level template and arrives as the
			// sender. The value is therefore read from that view, not from the designer's template
			// view.
			GridView view = (GridView)sender;
			if (e.RowHandle >= 0)
			{
				if (Convert.ToBoolean(view.GetRowCellValue(e.RowHandle, CanceladoPagoGridColumn)))
				{
					e.Appearance.BackColor = System.Drawing.Color.Salmon;
					e.Appearance.BackColor2 = System.Drawing.Color.SeaShell;
				}
			}
		}

		private void NotasDeCreditoGridView_RowStyle(object sender, RowStyleEventArgs e)
		{
			GridView view = (GridView)sender;
			if (e.RowHandle >= 0)
			{
				if (Convert.ToBoolean(view.GetRowCellValue(e.RowHandle, CanceladoNCGridColumn)))
				{
					e.Appearance.BackColor = System.Drawing.Color.Salmon;
					e.Appearance.BackColor2 = System.Drawing.Color.SeaShell;
				}
			}
		}

		private void PagosERPGridView_RowStyle(object sender, RowStyleEventArgs e)
		{
			GridView view = (GridView)sender;
			if (e.RowHandle >= 0)
			{
				if (Convert.ToBoolean(view.GetRowCellValue(e.RowHandle, CanceladoGenericoGridColumn)))
				{
					e.Appearance.BackColor = System.Drawing.Color.Salmon;
					e.Appearance.BackColor2 = System.Drawing.Color.SeaShell;
				}
			}
		}

		private void ExportarZalbenobarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{

		}


		/// <summary>
		/// Gets the project by id from the license service and returns its system connection
		/// string. It returns an empty string when the service returns no project. Any failure is
		/// rethrown as a new exception carrying only the message.
		/// </summary>
		private string BuscaConexionZalbeno(int IDproy)
		{
			try
			{

				CLS_Project p = new CLS_Project(); 
				CLS_LicenseServiceProxy svc = new CLS_LicenseServiceProxy();
				svc.LicenseServiceActive();
				CLS_ProjectInfo pitemp = new CLS_ProjectInfo();
				pitemp = svc.GetProject(IDproy);
				if (pitemp != null)
				{
					CLS_Config99 conf = new CLS_Config99();
					CLS_ConnectionStringsInfo conifo = p.GetConnectionStringsObject(pitemp);
					return conifo.SystemConnectionString;
				}
				else { return ""; }
			}
			catch (Exception ex)
			{

				throw new Exception(ex.Message);
			}
		}



		private bool VerificaConexionZalbeno(string StringConexionZalbeno)
		{
			CLS_ExportarZalbeno_BAL BAL = new CLS_ExportarZalbeno_BAL();
			return BAL.VerificaConexionZalbeno(StringConexionZalbeno);
		}

		private bool CompruebaBaseVaciaZalbeno(string StringConexionZalbeno)
		{
			CLS_ExportarZalbeno_BAL BAL = new CLS_ExportarZalbeno_BAL();
			return BAL.CompruebaBaseVaciaZalbeno(StringConexionZalbeno);
		}
		/// <summary>
		/// Disables the viewer and download buttons when the configured ImportSource is not zero. A
		/// null configuration or a zero value leaves them as they were, and nothing here enables
		/// them again.
		/// </summary>
		private void ActDesButton()
		{
			CLS_GeneralConfigBAL Ly_generalconfig = new CLS_GeneralConfigBAL(); CLS_GeneralConfigInfo myGconfig;
			myGconfig = Ly_generalconfig.GetGeneralConfig();
			if (myGconfig != null)
				if (myGconfig.ImportSource != 0)
				{
					VerXMLbarButtonItem.Enabled = false;
					DownLoadPDFbarButtonItem.Enabled = false;
					DownloadXMLbarButtonItem.Enabled = false;
					VerPrintFormatBarButtonItem.Enabled = false;
				}

		}

		/// <summary>
		/// Builds a CLS_gMaestraInfo from the checked row. The ID comes from the row's first
		/// column, and every other field from the first row that matches "ID=&lt;id&gt;" in the
		/// same table. The direct DateTime and Double casts need those column types, so a DBNull
		/// value throws, and the error is rethrown with its message. An unparsable FechaPago
		/// becomes DateTime.MinValue.
		/// </summary>
		private CLS_gMaestraInfo GetMaestraFromGrid(object RowObject)
		{
			try
			{
				CLS_gMaestraInfo item = new CLS_gMaestraInfo();
				DataRowView rSelectedRow = (DataRowView)RowObject;
				item.ID = Convert.ToInt32(rSelectedRow.Row.ItemArray[0].ToString());

				string filter = string.Format("ID={0}", item.ID);
				item.uuid = rSelectedRow.Row.Table.Select(filter)[0]["UUID"].ToString();
				item.Serie = rSelectedRow.Row.Table.Select(filter)[0]["Serie"].ToString();
				item.Folio = rSelectedRow.Row.Table.Select(filter)[0]["Folio"].ToString();
				item.RFCEmisor = rSelectedRow.Row.Table.Select(filter)[0]["RFCEmisor"].ToString();
				item.RazonSocialEmisor = rSelectedRow.Row.Table.Select(filter)[0]["RazonSocialEmisor"].ToString();
				item.RFCReceptor = rSelectedRow.Row.Table.Select(filter)[0]["RFCReceptor"].ToString();
				item.RazonSocialReceptor = rSelectedRow.Row.Table.Select(filter)[0]["RazonSocialReceptor"].ToString();
				item.Origen = rSelectedRow.Row.Table.Select(filter)[0]["Origen"].ToString();
				item.TipoComprobante = rSelectedRow.Row.Table.Select(filter)[0]["TipoComprobante"].ToString();
				item.FechaFacturacion = (DateTime)rSelectedRow.Row.Table.Select(filter)[0]["FechaFacturacion"];
				item.FechaTimbrado = (DateTime)rSelectedRow.Row.Table.Select(filter)[0]["FechaTimbrado"];
				item.FormaDePago = rSelectedRow.Row.Table.Select(filter)[0]["FormaDePago"].ToString();
				item.MetodoDePago = rSelectedRow.Row.Table.Select(filter)[0]["MetodoDePago"].ToString();
				item.Moneda = rSelectedRow.Row.Table.Select(filter)[0]["Moneda"].ToString();
				item.TipoDeCambio = (Double)rSelectedRow.Row.Table.Select(filter)[0]["TipoCambio"];
				item.Subtotal = (Double)rSelectedRow.Row.Table.Select(filter)[0]["Subtotal"];
				item.Iva = (Double)rSelectedRow.Row.Table.Select(filter)[0]["Iva"];
				item.Total = (Double)rSelectedRow.Row.Table.Select(filter)[0]["Total"];
				item.Año = Convert.ToInt32(rSelectedRow.Row.Table.Select(filter)[0]["Anio"].ToString());
				item.Mes = rSelectedRow.Row.Table.Select(filter)[0]["Mes"].ToString();

				DateTime date;
				DateTime.TryParse(Convert.ToString(rSelectedRow.Row.Table.Select(filter)[0]["FechaPago"]), out date);

				item.FechaPago = date;
				item.ClaveNomina = rSelectedRow.Row.Table.Select(filter)[0]["ClaveNomina"].ToString();
				item.TipoNomina = rSelectedRow.Row.Table.Select(filter)[0]["TipoNomina"].ToString();
				item.PeriodicidadPago = rSelectedRow.Row.Table.Select(filter)[0]["PeriodicidadPago"].ToString();
				item.VersionCFDI = rSelectedRow.Row.Table.Select(filter)[0]["Version"].ToString();
				item.AgrupacionId = Convert.ToInt32(rSelectedRow.Row.Table.Select(filter)[0]["AgrupacionId"].ToString());
				string cancelado = rSelectedRow.Row.Table.Select(filter)[0]["Cancelado"].ToString();
				// Only the text "1" counts as true, so a boolean column whose text is "True" gives
				// false. The same rule applies to IsValid.
				item.Cancelado = cancelado == "1" ? true : false;
				item.Descuento = (Double)rSelectedRow.Row.Table.Select(filter)[0]["Descuento"];
				item.IdPDF = Convert.ToInt32(rSelectedRow.Row.Table.Select(filter)[0]["IdPDF"].ToString());
				item.ISHImporte = (Double)rSelectedRow.Row.Table.Select(filter)[0]["ISHImporte"];
				item.ISHPorcentaje = ((Double)rSelectedRow.Row.Table.Select(filter)[0]["ISHPorcentaje"]);
				string valida = rSelectedRow.Row.Table.Select(filter)[0]["IsValid"].ToString();
				item.IsValid = valida == "1" ? true : false;
				return item;
			}
			catch (Exception ex)
			{
				throw new Exception(ex.Message);
			}
		}

		/// <summary>
		/// Runs the linear report for the selected period once a search has filled the grid. For
		/// example, Marzo 2021 passes 2021 and 3, in that order.
		/// </summary>
		private void ExportacionLineal_ItemClick(object sender, ItemClickEventArgs e) {
			if (bEnableEvents == true) {
				bEnableEvents = false; this.Cursor = Cursors.WaitCursor;
				try {
					int rp = 0;
					if (ImportGrid1View.RowCount <= 0) {
						throw new Exception("Primero debe seleccionar el periodo a utilizar y hacer click sobre el botón buscar.");
					}
					if (CurrentSatellite == SatelliteType.AuditaNET) {
						rp = new CLS_gMaestraSAT_BAL().GetOrCreateReporteComprobantesConPagoLineal();
					} else {
						rp = new CLS_gMaestraBAL().GetOrCreateReporteComprobantesConPagoLineal();
					}
					// A report id of zero means none could be found or created, so the report is
					// not run.
					if (rp == 0) { throw new Exception("No tengo el id del reporte Comprobantes Con Pago Lineal."); }
					int pAñoSeleccionado = Convert.ToInt32(AnioSpinEdit.EditValue);
					int pnumeroMes = (MonthComboBoxEdit.SelectedIndex + 1);
					ArrayList lstMyValues = new ArrayList();
					lstMyValues.Add(pAñoSeleccionado);
					lstMyValues.Add(pnumeroMes);
					CLS_Report ls_Report = new CLS_Report();
					ls_Report.PerformReport(rp, lstMyValues);
				}
				catch (Exception ex) {
					MessageBox.Show(ex.Message, "Información");
				}
				finally {
					// Closes any wait form that is still open, so none is left behind on an error.
					if (splashScreenManager1.IsSplashFormVisible) { splashScreenManager1.CloseWaitForm(); }
					bEnableEvents = true; this.Cursor = Cursors.Default;
				}
			}
		}

		#endregion
	}
}
