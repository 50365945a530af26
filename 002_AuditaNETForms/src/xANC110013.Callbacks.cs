/*
 * Handles the ribbon buttons and background task callbacks of a form that lists document rows,
 * groups them and checks their status. Each callback switches on the response's StepCustom text:
 * "MESSAGE" updates the status text, "ERROR" reports and restores the UI, and "FINISHED" (plus
 * "EXPORT" for Excel) applies the result. The FINISHED step of Callback_GralCallBack recreates the
 * shared lists and tables that Callback_GralCallBack2 later merges into, so that order of
 * responses matters. The bEnableEvents flag works as a re-entry guard: most handlers return while
 * it is false, clear it while they work and set it back in a finally block.
 */
using AuditaNET.Controls;
using AuditaNET.Forms.Grupos;
using DevExpress.Data;
using DevExpress.Dialogs.Core.View;
using DevExpress.LookAndFeel;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Docking;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.DXErrorProvider;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraExport;
using DevExpress.XtraExport.Implementation;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Columns;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.Drawing;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DevExpress.XtraNavBar;
using DevExpress.XtraPivotGrid.Data;
using DevExpress.XtraReports.UI;
using DevExpress.XtraTab;
using DevExpress.XtraTreeList.Nodes;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.Win32.TaskScheduler;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Controls;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.ServiceModel;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml;

namespace AuditaNET.Forms
{
	public partial class xANC110013 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
	{
		/// <summary>
		/// Handles the pivot load task. Any StepCustom value other than the three handled here is
		/// ignored, and exceptions are shown in a message box rather than raised to the caller.
		/// </summary>
		private void Callback_GralCallBack(object sender, CLS_BackgroundResponse e)
		{
			try
			{
				switch (e.Response.StepCustom)
				{
				// On error the UI is put back as it was before the run: status text cleared,
				// splash hidden, pivot re-enabled, and the event guard opened again.
				case "ERROR":
					SetProgramMessage(string.Empty);
					LoadingSplash.Hide();
					ctrL_GeneralAgrupacion1.pivot.Enabled = true;
					MessageBox.Show($"El proceso terminó con error: {e.Response.MssgError}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					bEnableEvents = true;
					break;
				case "MESSAGE":
					SetProgramMessage(e.Response.StrValue);
					break;
				// This step does not hide the splash or reset bEnableEvents. It empties the
				// accumulators that Callback_GralCallBack2 appends to, so rows from an earlier
				// search do not carry over into the next one.
				case "FINISHED":
					m_gMaestraCancList = new List<CLS_gMaestraInfo>();
					m_gMaestraVigeList = new List<CLS_gMaestraInfo>();
					OrigenesConsultados = new List<OrigenStruct>();
					dtNombresImpuestos = new DataTable();
					dtFacturasImpuestos = new DataTable();
					// The year and month are copied to the grouping control before
					// LoadPivotGridData runs, so that the loaded data is read with the period
					// currently shown in the editors.
					ctrL_GeneralAgrupacion1.m_anio = Convert.ToInt32(AnioSpinEdit.EditValue);
					ctrL_GeneralAgrupacion1.m_Mes = MonthComboBoxEdit.SelectedItem.ToString();
					ctrL_GeneralAgrupacion1.LoadPivotGridData(e.Response.Obj as DataTable);
					ctrL_GeneralAgrupacion1.FocusedCellChanged();
					break;
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show($"Callback_GralCallBack: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
		}

		/// <summary>
		/// Handles the detail task. Its FINISHED result is a dictionary keyed "NOMBRES_IMPUESTOS",
		/// "FACTURAS_IMPUESTOS", "VIGENTES_LIST" and "CANCELADOS_LIST", which is merged into the
		/// state recreated by Callback_GralCallBack and then bound to ImportGrid2Control1.
		/// </summary>
		private void Callback_GralCallBack2(object sender, CLS_BackgroundResponse e)
		{
			try
			{
				switch (e.Response.StepCustom)
				{
				case "ERROR":
					SetProgramMessage(string.Empty);
					LoadingSplash.Hide();
					ctrL_GeneralAgrupacion1.pivot.Enabled = true;
					MessageBox.Show($"El proceso terminó con error: {e.Response.MssgError}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					bEnableEvents = true;
					break;
				case "MESSAGE":
					SetProgramMessage(e.Response.StrValue);
					break;
				case "FINISHED":
					try
					{
						// The grid is unbound first, so that if nothing below qualifies it stays
						// empty instead of showing the rows from the previous search.
						ImportGrid2Control1.DataSource = null;
						if (ctrL_GeneralAgrupacion1.AgrupacionIdList.Count == 0)
						{
							TrabajadoresZalbenobarButtonItem.Enabled = false;
						}
						Dictionary<string, object> response = e.Response.Obj as Dictionary<string, object>;
						// Merge appends to the tables recreated in Callback_GralCallBack. Each
						// FINISHED response therefore adds rows until that reset runs again.
						dtNombresImpuestos.Merge(response["NOMBRES_IMPUESTOS"] as DataTable);
						dtFacturasImpuestos.Merge(response["FACTURAS_IMPUESTOS"] as DataTable);
						if (dtNombresImpuestos != null && dtNombresImpuestos.Rows.Count > 0)
						{
							foreach (DataRow item2 in dtNombresImpuestos.Rows)
							{
								string _impuesto = item2["IMP"].ToString();
								// column stays 0 when no existing column has this field name, and
								// in that case nothing is removed before the new column is added.
								int column = 0;
								foreach (GridColumn item3 in ImportGrid1View.Columns.Reverse())
								{
									if (_impuesto == item3.FieldName)
									{
										column = item3.AbsoluteIndex;
										break;
									}
								}
								if (column != 0)
								{
									ImportGrid1View.Columns.RemoveAt(column);
								}
								// Each tax name gets a fresh unbound decimal column with currency
								// formatting and a Sum summary. Its values come from
								// ImportGrid1View_CustomUnboundColumnData.
								GridColumn colImp = ImportGrid1View.Columns.AddField(_impuesto);
								colImp.Name = _impuesto;
								colImp.Caption = _impuesto;
								colImp.Visible = true;
								colImp.FieldName = _impuesto;
								colImp.UnboundType = DevExpress.Data.UnboundColumnType.Decimal;
								colImp.DisplayFormat.FormatType = FormatType.Numeric;
								colImp.DisplayFormat.FormatString = "c2";
								colImp.SummaryItem.FieldName = colImp.FieldName;
								colImp.SummaryItem.DisplayFormat = "{0:C}";
								colImp.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum;
								// Detaching and then attaching the handler keeps exactly one
								// subscription, even though this runs once per tax row.
								ImportGrid1View.CustomUnboundColumnData -= ImportGrid1View_CustomUnboundColumnData;
								ImportGrid1View.CustomUnboundColumnData += ImportGrid1View_CustomUnboundColumnData;
								columnasNuevas.Add(colImp.FieldName);
							}
						}
						List<CLS_gMaestraInfo> vigesL = response["VIGENTES_LIST"] as List<CLS_gMaestraInfo>;
						List<CLS_gMaestraInfo> cancL = response["CANCELADOS_LIST"] as List<CLS_gMaestraInfo>;
						if (vigesL != null && vigesL.Count > 0)
						{
							m_gMaestraVigeList.AddRange(vigesL);
						}
						if (cancL != null && cancL.Count > 0)
						{
							m_gMaestraCancList.AddRange(cancL);
						}
						m_gMaestraList = new List<CLS_gMaestraInfo>();
						// An empty EstatusList means no status filter, so both lists are used.
						// Only current rows are limited to ID > 0, while every cancelled row is
						// appended.
						if (m_gMaestraVigeList != null && m_gMaestraVigeList.Count > 0 && (ctrL_GeneralAgrupacion1.EstatusList.Count == 0 || ctrL_GeneralAgrupacion1.EstatusList.Contains("Vigente")))
						{
							m_gMaestraList = m_gMaestraVigeList.FindAll((CLS_gMaestraInfo x) => x.ID > 0);
						}
						if (m_gMaestraCancList != null && m_gMaestraCancList.Count > 0 && (ctrL_GeneralAgrupacion1.EstatusList.Count == 0 || ctrL_GeneralAgrupacion1.EstatusList.Contains("Cancelado")))
						{
							m_gMaestraList.AddRange(m_gMaestraCancList);
						}
						// Sorting by ID keeps rows in ID order inside each group, because FindAll
						// below preserves the order of the list it searches.
						m_gMaestraList.Sort((CLS_gMaestraInfo x, CLS_gMaestraInfo y) => x.ID.CompareTo(y.ID));
						// Rows are shown only when there are rows and at least one grouping ID.
						// Otherwise the grid stays unbound from the step above.
						if (m_gMaestraList != null && m_gMaestraList.Count > 0 && ctrL_GeneralAgrupacion1.AgrupacionIdList != null && ctrL_GeneralAgrupacion1.AgrupacionIdList.Count > 0)
						{
							base.Cursor = Cursors.WaitCursor;
							string _oriOld = string.Empty;
							string lastOri = string.Empty;
							TempGridCheckMarkSelection.ClearSelection();
							TrabajadoresZalbenobarButtonItem.Enabled = false;
							List<CLS_gMaestraInfo> tmpList = new List<CLS_gMaestraInfo>();
							// Reverse works in place on the control's list. The groups are then
							// appended in that order, and rows whose AgrupacionId is not in the
							// list are left out.
							ctrL_GeneralAgrupacion1.AgrupacionIdList.Reverse();
							foreach (int Agrupacion in ctrL_GeneralAgrupacion1.AgrupacionIdList)
							{
								List<CLS_gMaestraInfo> gMaestraGroup = m_gMaestraList.FindAll((CLS_gMaestraInfo x) => x.AgrupacionId == Agrupacion);
								if (gMaestraGroup == null || gMaestraGroup.Count <= 0)
								{
									continue;
								}
								{
									foreach (CLS_gMaestraInfo item in gMaestraGroup)
									{
										// The button is enabled when any row is an "egreso"
										// payroll receipt.
										if (item.Origen.Trim() == "Recibos de Nómina" && string.Equals(item.TipoComprobante, "egreso"))
										{
											TrabajadoresZalbenobarButtonItem.Enabled = true;
										}
										// SeConvirtioMXN marks rows already converted by
										// ToCurrency. The same objects can reach this loop again
										// from the accumulated lists, and without the flag they
										// would be converted a second time.
										if (!item.SeConvirtioMXN)
										{
											item.Total = ToCurrency(item.Total, item);
											item.Subtotal = ToCurrency(item.Subtotal, item);
											item.Iva = ToCurrency(item.Iva, item);
											item.Descuento = ToCurrency(item.Descuento, item);
											item.SeConvirtioMXN = true;
										}
										tmpList.Add(item);
										// After the loop, _oriOld holds the Origen of the last row
										// added. That value alone decides the layout passed to
										// verifyGridLayout.
										_oriOld = item.Origen;
										lastOri = item.TipoComprobante.Trim().ToUpper();
									}
									continue;
								}
							}
							if (!string.IsNullOrEmpty(_oriOld))
							{
								verifyGridLayout(_oriOld);
							}
							ImportGrid2Control1.DataSource = tmpList;
							ImportGrid1View.ExpandAllGroups();
						}
						// With ImportZalbeno set, the Zalbeno button is only made visible and the
						// export button keeps its current visibility. Otherwise both buttons are
						// hidden.
						if (CurrentSettings.ImportZalbeno)
						{
							TrabajadoresZalbenobarButtonItem.Visibility = BarItemVisibility.Always;
							// break leaves the switch, but the finally block below still restores
							// the UI.
							break;
						}
						ExportarZalbenobarButtonItem.Visibility = BarItemVisibility.Never;
						TrabajadoresZalbenobarButtonItem.Visibility = BarItemVisibility.Never;
						break;
					}
					catch (Exception ex3)
					{
						Exception ex = ex3;
						// The rethrow hands the exception to the outer catch, which shows it. The
						// inner finally runs first and restores the UI.
						throw ex;
					}
					finally
					{
						// This runs whether FINISHED succeeded or failed, so the pivot and the
						// event guard are never left disabled after this step.
						bEnableEvents = true;
						SetProgramMessage(string.Empty);
						ctrL_GeneralAgrupacion1.pivot.Enabled = true;
						LoadingSplash.Hide();
					}
				}
			}
			catch (Exception ex4)
			{
				Exception ex2 = ex4;
				SetProgramMessage(string.Empty);
				LoadingSplash.Hide();
				MessageBox.Show($"Callback_GralCallBack2: {ex2.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				bEnableEvents = true;
			}
			finally
			{
				// The wait cursor set while building the grid is reset here on every path,
				// including the ERROR and MESSAGE steps.
				base.Cursor = Cursors.Default;
			}
		}

		/// <summary>
		/// Handles the Excel export task. Each "EXPORT" response writes one DataTable through
		/// CLS_Excel.Save2ExcelFile, with StrValue as the second argument, so several files can be
		/// written before "FINISHED".
		/// </summary>
		private void Callback_GralCallBackExcel(object sender, CLS_BackgroundResponse e)
		{
			try
			{
				switch (e.Response.StepCustom)
				{
				// Unlike the other callbacks, this error path leaves the status text as it was.
				case "ERROR":
					MessageBox.Show($"El proceso terminó con error: {e.Response.MssgError}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					bEnableEvents = true;
					LoadingSplash.Hide();
					break;
				case "MESSAGE":
					SetProgramMessage(e.Response.StrValue);
					break;
				case "EXPORT":
					CLS_Excel.Save2ExcelFile((DataTable)e.Response.Obj, e.Response.StrValue);
					break;
				case "FINISHED":
					MessageBox.Show("La exportación termino exitosamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
					bEnableEvents = true;
					LoadingSplash.Hide();
					break;
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show($"Callback_GralCallBackExcel: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				bEnableEvents = true;
			}
		}

		/// <summary>
		/// Collects the checked rows and passes them to the grouping dialog. The selection is
		/// cleared only after that modal dialog closes.
		/// </summary>
		private void AgrupacionBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			if (bEnableEvents)
			{
				bEnableEvents = !bEnableEvents;
				base.Cursor = Cursors.WaitCursor;
				try
				{
					if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
					{
						List<CLS_gMaestraInfo> _cgl = new List<CLS_gMaestraInfo>();
						for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
						{
							// Selected rows are read by selection index, not by grid row handle,
							// so filtering or sorting the grid does not change which rows are
							// collected.
							_cgl.Add(TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo);
						}
						if (_cgl.Count > 0)
						{
							using (xANC140010 FormAgrupador = new xANC140010())
							{
								FormAgrupador.gMaestraInfoList = _cgl;
								FormAgrupador.CurrentSettings = CurrentSettings;
								FormAgrupador.ShowDialog();
							}
							TempGridCheckMarkSelection.ClearSelection();
						}
					}
				}
				catch (Exception ex)
				{
					MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				}
				finally
				{
					bEnableEvents = true;
					base.Cursor = Cursors.Default;
				}
			}
		}

		/// <summary>
		/// Moves the checked rows to another fiscal year through a modal dialog, after a Yes/No
		/// confirmation, and reloads the data once the dialog closes.
		/// </summary>
		private void CambiarañoBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			if (!bEnableEvents)
			{
				return;
			}
			bEnableEvents = !bEnableEvents;
			base.Cursor = Cursors.WaitCursor;
			try
			{
				if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0 && MessageBox.Show("Confirma que desea mover los registros seleccionados a otro ejercicio?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes)
				{
					List<CLS_gMaestraInfo> _gml = new List<CLS_gMaestraInfo>();
					for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
					{
						_gml.Add(TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo);
					}
					if (_gml.Count > 0)
					{
						using (xANC150010 FormOficios = new xANC150010())
						{
							FormOficios.gMaestraInfoList = _gml;
							FormOficios.gMaestraBal = CurrentSettings.m_gMaestraBAL;
							// The satellite value is converted to the enum type that xANC110012
							// declares before it is handed to the dialog.
							FormOficios.CurrentSatellite = (xANC110012.SatelliteType)CurrentSatellite;
							FormOficios.ShowDialog();
						}
						reloadData();
					}
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
			finally
			{
				bEnableEvents = true;
				base.Cursor = Cursors.Default;
			}
		}

		/// <summary>
		/// Toggles the preview row under each grid record on and off.
		/// </summary>
		private void ShowInfobarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			if (ImportGrid1View.OptionsView.ShowPreview)
			{
				ImportGrid1View.OptionsView.ShowPreview = false;
			}
			else
			{
				ImportGrid1View.OptionsView.ShowPreview = true;
			}
		}

		/// <summary>
		/// Marks the checked documents as cancelled one at a time. It runs only when some rows, but
		/// not all of them, are checked and the user confirms.
		/// </summary>
		private void CancelarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			if (!bEnableEvents)
			{
				return;
			}
			bEnableEvents = !bEnableEvents;
			base.Cursor = Cursors.WaitCursor;
			try
			{
				if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0 && !TempGridCheckMarkSelection.IsSelectedAll && MessageBox.Show("Confirma que desea cancelar los documentos seleccionados?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes)
				{
					for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
					{
						CLS_gMaestraInfo _gm = TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
						if (_gm != null)
						{
							// The in-memory row is changed before CancelOnSatellite is called. A
							// log entry is pushed only when that call returns true.
							_gm.Cancelado = true;
							_gm.Informacion = "Cancelado";
							_gm.FechaCambioEstatus = DateTime.Now;
							if (CurrentSettings.m_gMaestraBAL.CancelOnSatellite(_gm, CurrentSettings.FieldsMaestra))
							{
								if (CurrentSatellite == SatelliteType.AuditaNET)
								{
									CLS_BitacoraBAL.PushBitacora("Canceladas", $"{_gm.Serie}{_gm.Folio}.xml", "", 0, "Cancelada OK", _gm.Origen, "");
								}
								else
								{
									CLS_BitacoraBAL.PushBitacora("Canceladas", $"{_gm.Serie}{_gm.Folio}.xml", "", 0, "Cancelada OK", _gm.Origen, "");
								}
							}
						}
					}
					// The guard is opened around PerformClick so that a click handler which checks
					// bEnableEvents, as the handlers in this file do, can run the search. It is
					// then closed again until the finally block opens it for good.
					bEnableEvents = true;
					SearchSimpleButton.PerformClick();
					bEnableEvents = false;
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Infromación", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
			finally
			{
				bEnableEvents = true;
				base.Cursor = Cursors.Default;
			}
		}

		/// <summary>
		/// Runs for each relation that DataSet.ReadXml adds. It appends DataSetCounter to the
		/// relation name and to its child table name, then increments the counter. For example,
		/// relation "A_B" with child table "B" becomes "A_B0" and "B0", and the next relation gets
		/// suffix 1, so the generated names stay distinct.
		/// </summary>
		private void Relations_CollectionChanged(object sender, EventArgs e)
		{
			DataRelation _dsr = (DataRelation)((CollectionChangeEventArgs)e).Element;
			_dsr.ChildTable.TableName = _dsr.ChildTable.TableName + DataSetCounter.ToString();
			_dsr.RelationName = _dsr.RelationName + DataSetCounter.ToString();
			DataSetCounter += 1;
		}

		/// <summary>
		/// Checks each selected row's status with EstatusAnteSAT and writes back any row whose
		/// stored cancelled flag differs. It then reports the counts and, in finally, clears the
		/// selection and re-runs the search, even after an error.
		/// </summary>
		private void ValidarVsSATBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			try
			{
				int cnt_cancVsvigente = 0;
				int cnt_yaCancelado = 0;
				int cnt_sinResult = 0;
				if (TempGridCheckMarkSelection.SelectedCount == 0)
				{
					// An empty selection throws straight to the catch, which shows this text. The
					// finally block still runs the search.
					throw new Exception("No se ha seleccionado ningún comprobante para validar.");
				}
				CLS_ComprobanteBAL BALcb = new CLS_ComprobanteBAL();
				for (int UUIDrowHandle = 0; UUIDrowHandle < TempGridCheckMarkSelection.SelectedCount; UUIDrowHandle++)
				{
					if (!splashScreenManager1.IsSplashFormVisible)
					{
						splashScreenManager1.ShowWaitForm();
					}
					splashScreenManager1.SetWaitFormDescription($"Validando {(UUIDrowHandle + 1).ToString()} de {TempGridCheckMarkSelection.SelectedCount.ToString()}");
					// DoEvents lets the wait form repaint its description while this loop holds
					// the UI thread.
					Application.DoEvents();
					CLS_gMaestraInfo gm = TempGridCheckMarkSelection.GetSelectedRow(UUIDrowHandle) as CLS_gMaestraInfo;
					if (gm != null)
					{
						if (gm.Cancelado)
						{
							// This counts rows already cancelled in the system before the query,
							// whatever result it then returns.
							cnt_yaCancelado++;
						}
						gm.XML = CurrentSettings.m_gMaestraBAL.GetXML(gm.ID);
						if (string.IsNullOrEmpty(gm.XML))
						{
							// Rows without stored XML are skipped and counted in none of the
							// totals.
							continue;
						}
						bool vigente = true;
						XmlDocument xml = new XmlDocument();
						DataSet gmdsTemp = new DataSet();
						xml.LoadXml(gm.XML);
						XmlReader xr;
						CLS_IoXMLBAL BALxml = new CLS_IoXMLBAL();
						// When an addenda node is found, it is removed from its parent, and the
						// reader then reads that parent node instead of the whole document.
						var addenda = (BALxml.GetAddendaNode(xml.InnerXml));
						if (addenda != null)
						{
							var xmlWithoutAddenda = addenda.ParentNode;
							var xmlDocWA = xmlWithoutAddenda.OwnerDocument;
							xmlWithoutAddenda.RemoveChild(addenda);
							var topNodeWriter = new XmlTextWriter(new StringWriter());
							xmlDocWA.WriteTo(topNodeWriter);
							xr = new XmlNodeReader(xmlWithoutAddenda);
						}
						else
						{
							xr = new XmlNodeReader(xml);
						}
						// The counter is reset and the rename handler attached before ReadXml, so
						// the relations of this document are numbered from 0.
						DataSetCounter = 0;
						gmdsTemp.Relations.CollectionChanged += Relations_CollectionChanged;
						gmdsTemp.ReadXml(xr);
						// The total is read from the "total" column of the first row of the first
						// table that ReadXml created.
						double _total = Convert.ToDouble(gmdsTemp.Tables[0].Rows[0]["total"].ToString());
						// IDs longer than the 36-character UUID form lose a trailing dash and one
						// to five digits. For example, a 39-character value ending in "-12" drops
						// those three characters and becomes 36 characters long.
						string _uuid = gm.uuid.Length > 36 ? Regex.Replace(gm.uuid, "-[0-9]{1,5}$", "") : gm.uuid;
						string result = BALcb.EstatusAnteSAT(gm.RFCEmisor, gm.RFCReceptor, _total, _uuid);
						// Any answer other than "VIGENTE" or "CANCELADO" is counted as not found
						// and does not change the row.
						if (result != "VIGENTE" && result != "CANCELADO")
						{
							cnt_sinResult++;
						}
						if (!(result != "VIGENTE" && result != "CANCELADO"))
						{
							vigente = result == "VIGENTE";
							if (!vigente)
							{
								// This counts every "CANCELADO" answer, including rows that were
								// already cancelled in the system.
								cnt_cancVsvigente++;
							}
							// The row is written back only when the stored cancelled flag
							// disagrees with the answer. Such a row can be set back to valid as
							// well as cancelled.
							if (gm.Cancelado != !vigente)
							{
								gm.Cancelado = !vigente;
								gm.Informacion = (vigente ? "Documento Válido" : "Cancelado");
								if (CurrentSettings.m_gMaestraBAL.CancelOnSatellite(gm, CurrentSettings.FieldsMaestra))
								{
									splashScreenManager1.SetWaitFormDescription($"Guardando Estatus de Factura {(UUIDrowHandle + 1).ToString()} de {TempGridCheckMarkSelection.SelectedCount.ToString()}");
									Application.DoEvents();
								}
							}
						}
						continue;
					}
					// This is reached only when the selected row is not a CLS_gMaestraInfo.
					splashScreenManager1.SetWaitFormDescription($"No se encontró Factura {(UUIDrowHandle + 1).ToString()} de {TempGridCheckMarkSelection.SelectedCount.ToString()}");
					Application.DoEvents();
				}
				if (splashScreenManager1.IsSplashFormVisible)
				{
					splashScreenManager1.CloseWaitForm();
				}
				string msj = $"El proceso de validación ha finalizado, se encontraron: {Environment.NewLine}";
				msj = $"{msj}{cnt_cancVsvigente} comprobantes cancelados en SAT.{Environment.NewLine}";
				msj = $"{msj}{cnt_yaCancelado} comprobantes cancelados en el Sistema.{Environment.NewLine}";
				msj = $"{msj}{cnt_sinResult} comprobantes NO encontrados en el SAT.{Environment.NewLine}{Environment.NewLine}";
				msj = $"{msj}Los comprobantes han sido actualizados en base a la información del SAT, de la siguiente manera: {Environment.NewLine}";
				msj = $"{msj}{cnt_cancVsvigente} comprobantes cancelados en SAT.{Environment.NewLine}";
				msj = $"{msj}{cnt_cancVsvigente} comprobantes cancelados en el Sistema.{Environment.NewLine}";
				MessageBox.Show(msj, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, "Informacion ", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
			finally
			{
				TempGridCheckMarkSelection.ClearSelection();
				SetProgramMessage(string.Empty);
				bEnableEvents = true;
				base.Cursor = Cursors.Default;
				if (splashScreenManager1.IsSplashFormVisible)
				{
					splashScreenManager1.CloseWaitForm();
				}
				SearchbarButtonItem.PerformClick();
			}
		}

		/// <summary>
		/// Sends the IDs of the checked rows, as strings, to DesmarcarPoliza in a single call. Rows
		/// that are not CLS_gMaestraInfo are skipped, and the selection is cleared afterwards.
		/// </summary>
		private void DesmarcarPolizaBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			if (!bEnableEvents)
			{
				return;
			}
			bEnableEvents = false;
			try
			{
				base.Cursor = Cursors.WaitCursor;
				if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
				{
					List<string> _gml = new List<string>();
					for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
					{
						CLS_gMaestraInfo _gm = TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
						if (_gm != null)
						{
							_gml.Add(_gm.ID.ToString());
						}
					}
					// An exception here skips ClearSelection, so the rows stay checked.
					CurrentSettings.m_gMaestraBAL.DesmarcarPoliza(_gml);
					TempGridCheckMarkSelection.ClearSelection();
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show($"DesmarcarPolizaBarButtonItem_ItemClick: {ex.Message}");
			}
			finally
			{
				SetProgramMessage("");
				base.Cursor = Cursors.Default;
				bEnableEvents = true;
			}
		}

		/// <summary>
		/// Opens the groups dialog as a modal window, passing the current satellite converted to
		/// the enum type xANC110012 declares, together with the current settings.
		/// </summary>
		private void VerGruposBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			if (!bEnableEvents)
			{
				return;
			}
			bEnableEvents = false;
			try
			{
				xANC290010 FormX = new xANC290010();
				FormX.CurrentSatellite = (xANC110012.SatelliteType)CurrentSatellite;
				FormX.CurrentSettings = CurrentSettings;
				FormX.ShowDialog();
			}
			catch (Exception ex)
			{
				MessageBox.Show($"VerGruposBarButtonItem_ItemClick: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
			finally
			{
				bEnableEvents = true;
			}
		}
	}
}
