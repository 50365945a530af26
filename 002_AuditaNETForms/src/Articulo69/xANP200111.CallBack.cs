/*
 * Drives an Articulo 69/69B validation form. A background callback dispatches step strings into
 * grid, combo, splash and field updates. Loaders build the internal RFC list, invoice table and
 * empty result structure, and a verifier queries a web service per RFC with retries and persists
 * each outcome. The fields dsVALIDATIONS, dtRFCsInternos, dtBOLETINADOS, dtFACTURAS and
 * ValidarDatatable are shared between these paths. InitDataCallBack fires LOCALTOGLOBAL1 and
 * LOCALTOGLOBAL2 before LOADONGRID so the fields are set before the grid binds to them. Grid
 * layouts are saved and restored per view on tab changes, when loading hides and when the form
 * closes.
 */
using System;
using System.Collections.Generic;
using System.Data;
namespace AuditaNET.Forms.Articulo69
{
	public partial class xANP200111 : DevExpress.XtraEditors.XtraForm
	{
		/// <summary>
		/// Reacts only to double-clicks on the "Adjuntos" column: opens a modal attachments form
		/// for the focused row, passing its RFC and Origen text and an article flag.
		/// </summary>
		private void gridViewBoletinados_DoubleClick(object sender, System.EventArgs e)
		{
			//Validamos que de elija la columna de Adjuntos
			if (gridViewBoletinados.FocusedColumn.FieldName == "Adjuntos") {
				//Anadimos la funcionalidad para ver los Adjuntos
				System.Data.DataRow dr = gridViewBoletinados.GetFocusedDataRow();
				AuditaNET.Forms.Articulo69.Digitalizador.xAND100010 DigitalizadorForm = new Digitalizador.xAND100010();
				DigitalizadorForm.RFC =dr["RFC"].ToString();
				DigitalizadorForm.Origen =dr["Origen"].ToString();
				// Articulo is 0 for Articulo69; any other article type sends 1.
				if (CurrentArticle ==  ArticleType.Articulo69)
				{
					DigitalizadorForm.Articulo = 0;
				}
				else
				{
					DigitalizadorForm.Articulo = 1;
				}
				DigitalizadorForm.ShowDialog();
			}
		}

		//Evento que se encarga del resultado de alguna operacion (exito o error)
		private void CallBack_GralCallBack(object sender, LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponse e)
		{
			// Any exception raised while handling a step ends up in a message box, so a failing
			// step never propagates to the sender.
			try {
				// Dispatch is by exact, case-sensitive StepCustom text; a step not listed here is
				// silently ignored.
				switch (e.Response.StepCustom) {
					case "ERROR":
						System.Windows.Forms.MessageBox.Show(e.Response.StrValue);
						break;
					case "CANCELLED":
						System.Windows.Forms.MessageBox.Show("Proceso cancelado por el usuario.");
						break;
					// Binds the RFCInternos table of the current dsVALIDATIONS field, so
					// LOCALTOGLOBAL1 must have replaced that field first; if the dataset has no
					// such table the grid gets a null source.
					case "LOADONGRID":
						gridControl1.DataSource = this.dsVALIDATIONS.Tables["RFCInternos"];
                            gridControl1.RefreshDataSource();
						CreateNewColumnsInGrid(gridViewBoletinados);
						break;
					case "LOADONGRID2":
						// Unlike LOADONGRID, this binds the table carried in the response itself
						// rather than a form field.
						gridControl2.DataSource = e.Response.TableValue;
						CreateNewColumnsInGrid(RFCSgridView);
						break;
                    case "CARGACAMPOSARTICULO69AND69B":
                            // StrValue names the column field and IntValue its position; the same
                            // column is placed and shown in both views, so it must exist in both
                            // or the step fails into the outer catch.
                            RFCSgridView.Columns[e.Response.StrValue].VisibleIndex = e.Response.IntValue;
                            gridViewBoletinados.Columns[e.Response.StrValue].VisibleIndex = e.Response.IntValue;
                            gridViewBoletinados.Columns[e.Response.StrValue].Visible = true;
                            RFCSgridView.Columns[e.Response.StrValue].Visible = true;
                        
                        break;

					case "CARGARCOMBOFILTROS":
						if (CurrentArticle == ArticleType.Articulo69)
						{
							TipoFiltrocomboBoxEdit.Properties.Items.Add("Todos");
							TipoFiltrocomboBoxEdit.Properties.Items.Add("FechaInicial");
							TipoFiltrocomboBoxEdit.Properties.Items.Add("FechaPublicacion");
							comboBoxEditTipoIndividual.Properties.Items.Add("Todos");
							comboBoxEditTipoIndividual.Properties.Items.Add("FechaInicial");
							comboBoxEditTipoIndividual.Properties.Items.Add("FechaPublicacion");
						}
						else
						{
							TipoFiltrocomboBoxEdit.Properties.Items.Add("Todos");
							TipoFiltrocomboBoxEdit.Properties.Items.Add("FechaSATPresunto");
							TipoFiltrocomboBoxEdit.Properties.Items.Add("FechaDOFpresunto");
							TipoFiltrocomboBoxEdit.Properties.Items.Add("FechaSATdesvirtuaron");
							TipoFiltrocomboBoxEdit.Properties.Items.Add("FechaDOFdesvirtuaron");
							TipoFiltrocomboBoxEdit.Properties.Items.Add("FechaSATdefinitivo");
							TipoFiltrocomboBoxEdit.Properties.Items.Add("FechaDOFdefinitivo");

							comboBoxEditTipoIndividual.Properties.Items.Add("Todos");
							comboBoxEditTipoIndividual.Properties.Items.Add("FechaSATPresunto");
							comboBoxEditTipoIndividual.Properties.Items.Add("FechaDOFpresunto");
							comboBoxEditTipoIndividual.Properties.Items.Add("FechaSATdesvirtuaron");
							comboBoxEditTipoIndividual.Properties.Items.Add("FechaDOFdesvirtuaron");
							comboBoxEditTipoIndividual.Properties.Items.Add("FechaSATdefinitivo");
							comboBoxEditTipoIndividual.Properties.Items.Add("FechaDOFdefinitivo");
						}
						break;
					case "GENERAL":
						// Resets the form to its first tab and the first item of each combo, so
						// the combos must already be filled; a combo with no items cannot take
						// index 0.
						xtraTabControl1.SelectedTabPageIndex = 0;
						TipoFiltrocomboBoxEdit.SelectedIndex = 0;
						comboBoxEditOrigen.SelectedIndex = 0;
						// All four date editors start at the current date and time; the formats
						// below only change how the value is shown and typed.
						dateEdit1.EditValue = System.DateTime.Now;
						dateEdit2.EditValue = System.DateTime.Now;
						dateEditFHAINI.EditValue = System.DateTime.Now;
						dateEditFHAFINAL.EditValue = System.DateTime.Now;
						comboBoxEditorigenindividual.SelectedIndex = 0;
						comboBoxEditTipoIndividual.SelectedIndex = 0;
						//Solucion para que salga en formato (letras)
						this.dateEditFHAFINAL.Properties.DisplayFormat.FormatString = "yyyy-MM-dd";
						this.dateEditFHAFINAL.Properties.DisplayFormat.FormatString = "yyyy-MM-dd";
						// Display, edit and mask all use yyyy-MM-dd, so a value like 5 Jan 2018
						// appears and is typed as 2018-01-05 instead of in a lettered date format.
						this.dateEditFHAFINAL.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
						this.dateEditFHAFINAL.Properties.EditFormat.FormatString = "yyyy-MM-dd";
						this.dateEditFHAFINAL.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
                        dateEditFHAFINAL.Properties.Mask.EditMask = "yyyy-MM-dd";

                        this.dateEditFHAINI.Properties.DisplayFormat.FormatString = "yyyy-MM-dd";
                        this.dateEditFHAINI.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
                        this.dateEditFHAINI.Properties.EditFormat.FormatString = "yyyy-MM-dd";
                        this.dateEditFHAINI.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
                        dateEditFHAINI.Properties.Mask.EditMask = "yyyy-MM-dd";

                        this.dateEdit1.Properties.DisplayFormat.FormatString = "yyyy-MM-dd";
                        this.dateEdit1.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
                        this.dateEdit1.Properties.EditFormat.FormatString = "yyyy-MM-dd";
                        this.dateEdit1.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
                        dateEdit1.Properties.Mask.EditMask = "yyyy-MM-dd";

                        this.dateEdit2.Properties.DisplayFormat.FormatString = "yyyy-MM-dd";
                        this.dateEdit2.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
                        this.dateEdit2.Properties.EditFormat.FormatString = "yyyy-MM-dd";
                        this.dateEdit2.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
                        dateEdit2.Properties.Mask.EditMask = "yyyy-MM-dd";
						break;
					case "CONTROLDATEVERIFICATION":
						// Shows the date text sent by the sender as-is; no parsing or formatting
						// happens here.
						labelControlDateVerification.Text = e.Response.StrValue;
						break;
					case "SETCOMBOORIGEN":
						// Origin's enum value is used directly as the combo index, so the enum
						// order must match the order of the Origen items.
						comboBoxEditOrigen.SelectedIndex = (int)(this.Origin);
						// Pumps pending window messages before the handler returns, so the new
						// selection is processed immediately.
						System.Windows.Forms.Application.DoEvents();
						break;
					case "SHOWLOADING":
						Splash.Show("Espere un momento", "Procesando...");
						break;
					case "HIDELOADING":
						// Hides the splash first, then reapplies the saved layouts of both views;
						// a failed restore is ignored so hiding always completes.
						Splash.Hide();
						try {
							LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_xtraGridControl GridControl = new LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_xtraGridControl();
							GridControl.RestoreDevexpressLayout(this.Name, null, gridViewBoletinados);
							GridControl.RestoreDevexpressLayout(this.Name, null, RFCSgridView);
						} catch {}						
						break;
					case "LOCALTOGLOBAL1":
						// Obj must be a DataSet; with `as`, any other type leaves dsVALIDATIONS
						// null and later steps that read it fail.
						dsVALIDATIONS = e.Response.Obj as DataSet;
						dtRFCsInternos = e.Response.TableValue;
						break;
					case "LOCALTOGLOBAL2":
						dtBOLETINADOS = e.Response.Obj as DataTable;
						dtFACTURAS = e.Response.TableValue;
						// ValidarDatatable records whether the Facturas table and relation are
						// already in the dataset; ValidateGeneralArticulo69B reads it to decide
						// what to remove.
						ValidarDatatable = e.Response.BoolValue;
						break;
					case "INICIARESTATUS":
						// Obj is read with `as`, so anything other than a DataTable leaves
						// dtEstatus null.
						dtEstatus = e.Response.Obj as DataTable;
						break;
					case "BUTTONTEMP":
						// Builds a bar button on the BarManager passed in Obj with StrValue as
						// caption and IntValue as Id, wires its click and adds it to the
						// investigation-status submenu; each firing adds another button.
						this.ButtonTEMP = new DevExpress.XtraBars.BarButtonItem(e.Response.Obj as DevExpress.XtraBars.BarManager, e.Response.StrValue);
						this.ButtonTEMP.Id = e.Response.IntValue;
						this.ButtonTEMP.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ButtonTEMP_ItemClick);
						this.EstInvestbarSubItem.AddItem(ButtonTEMP);
						break;
					case "BTNCONSULTAR":
						// Runs the Consultar button's click handler as if the user had pressed it.
						bbtnConsultar.PerformClick();
						break;
				}
			} catch (System.Exception ex) {
				System.Windows.Forms.MessageBox.Show(ex.Message);
			}
		}

		//Evento para visualizar reporte del acuse de verificación
		private void VerAcuseVerifbarLargeButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			try {
				System.Data.DataSet ReportDataSet = null;
				string Error = string.Empty;
				// The wait cursor is restored in the finally block whether the report opens, shows
				// the warning or throws.
				this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
				ReportDataSet = GetReportSource();
				string RPTPath = LookForReportRPT();

				// The viewer opens only when the report dataset exists and its ValidatedRFCs table
				// has rows; if that table is missing the indexer returns null and the resulting
				// exception is shown with its stack trace.
				if ((ReportDataSet != null && ReportDataSet.Tables["ValidatedRFCs"].Rows.Count > 0)) {
					// The viewer is disposed by the using block once its modal dialog closes.
					using (LORVAVEX.MINETRA.WinForms.eBOOK.Forms.xEBR170010 xEBR170010Form = new LORVAVEX.MINETRA.WinForms.eBOOK.Forms.xEBR170010()) {
						xEBR170010Form.ReportSource = ReportDataSet;
						xEBR170010Form.RPTPath = RPTPath;
						xEBR170010Form.ShowDialog();
					}
				} else {
					System.Windows.Forms.MessageBox.Show("No se ha seleccionado registros para visualizar.", "Acuse de Verificación", System.Windows.Forms.MessageBoxButtons.OK);
				}
			} catch (System.Exception ex) {
				System.Windows.Forms.MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
			} finally {
				this.Cursor = System.Windows.Forms.Cursors.Default;
			}
		}
		private void xtraTabControl1_SelectedPageChanged(object sender, DevExpress.XtraTab.TabPageChangedEventArgs e)
		{
			try {
				LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_xtraGridControl GridControl = new LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_xtraGridControl();

				//Guardamos el diseño del grid anterior y creamos nuevas columnas en el grid
				if ((object)xtraTabControl1.SelectedTabPage == (object)this.xtraTabPage1) {
					GridControl.SaveDevexpressLayout(this.Name, null, RFCSgridView);
					CreateNewColumnsInGrid(RFCSgridView,this.gridViewBoletinados);
				} else {
					GridControl.SaveDevexpressLayout(this.Name, null, this.gridViewBoletinados);
					CreateNewColumnsInGrid(this.gridViewBoletinados,RFCSgridView);
				}

				// Both views are restored after the save, so the layout just stored is reapplied
				// along with the other view's saved one.
				GridControl.RestoreDevexpressLayout(this.Name, null, this.gridViewBoletinados);
				GridControl.RestoreDevexpressLayout(this.Name, null, RFCSgridView);
				// The acuse button starts disabled and is visible only on the second page.
				VerAcuseVerifbarLargeButtonItem.Enabled = false;
				VerAcuseVerifbarLargeButtonItem.Visibility = (object)this.xtraTabControl1.SelectedTabPage == (object)this.xtraTabPage2 ? DevExpress.XtraBars.BarItemVisibility.Always : DevExpress.XtraBars.BarItemVisibility.Never;
				//Solo sera activo si se a hecho alguna verificacion
				if ((object)xtraTabControl1.SelectedTabPage == (object)this.xtraTabPage2 && ((System.Data.DataTable)gridControl2.DataSource).Rows.Count > 0) {
					VerAcuseVerifbarLargeButtonItem.Enabled = true;
				}

				// PDF export is available only on the second page.
				if ((object)this.xtraTabControl1.SelectedTabPage == (object)this.xtraTabPage2) {
					ExportPDFbarButtonItem.Enabled = true;
				} else {
					ExportPDFbarButtonItem.Enabled = false;
				}
			} catch (System.Exception) {
			}
		}

		private void xANP200111_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			try {
				LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_xtraGridControl GridControl = new LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_xtraGridControl();
				// Saves only the view of the currently selected page; the empty catch ensures a
				// failed save never blocks closing.
				if ((object)this.xtraTabControl1.SelectedTabPage == (object)this.xtraTabPage1) {
					GridControl.SaveDevexpressLayout(this.Name, null, this.gridViewBoletinados);
				} else {
					GridControl.SaveDevexpressLayout(this.Name, null, this.RFCSgridView);
				}
			} catch {}
		}
		//Inicializa pero sin usar el callback
		private void InitData()
		{
			// Synchronous loader that sets the shared fields and binds both grids directly,
			// without posting steps through the callback.
			System.Data.DataTable dtMuestra;
			LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69BAL Articulo69BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69BAL();
			LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69B_BAL Articulo69BBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69B_BAL();
			System.Data.DataTable dtRFCsRelacionados = new System.Data.DataTable();
			try {
				System.Windows.Forms.Application.DoEvents();
				Articulo69BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69BAL();
                // A CurrentArticle value of 0 selects the Articulo 69 business layer; any other
                // value uses the 69B one.
                dtRFCsInternos =(int)CurrentArticle == 0 ? Articulo69BAL.GetListaRFC(): Articulo69BBAL.GetListaRFC();

				dsVALIDATIONS = new DataSet("ARTICULO69");
				dtBOLETINADOS =(int) CurrentArticle == 0 ? Articulo69BAL.CreateDefaultResultTableStructureArticulo69() :  Articulo69BBAL.CreateDefaultResultTableStructureArticulo69B();
				// The default invoice structure always comes from the 69B layer, whatever the
				// article.
				dtFACTURAS = Articulo69BBAL.CreateDefaulFacturas();

				// The RFC table is named, added to the dataset and bound only when it has rows; an
				// empty or null result leaves gridControl1 as it was.
				if ((dtRFCsInternos != null && dtRFCsInternos.Rows.Count > 0)) {
					dtRFCsInternos.TableName = "RFCInternos";
					dsVALIDATIONS.Tables.Add(dtRFCsInternos);
					gridControl1.DataSource = dsVALIDATIONS.Tables["RFCInternos"];
					if ((dtRFCsInternos != null && dtRFCsInternos.Rows.Count > 0 && VerRelacion == VerRelacionType.Yes)) {
						// Related invoices are fetched only when VerRelacion is Yes, passing 0 or
						// 1 for the article and the Origin enum as an integer.
						dtFACTURAS = Articulo69BAL.GetRelatedInvoicesCallBack(CurrentArticle == ArticleType.Articulo69 ? 0 : 1, (int)this.Origin, false);
						// The flag lets the Facturas table and relation be added only once; when
						// it is already true, the fetched invoices stay in dtFACTURAS but are not
						// added to this dataset.
						if ((!ValidarDatatable)) {
							dtFACTURAS.TableName = "Facturas";
							dsVALIDATIONS.Tables.Add(dtFACTURAS);
							ValidarDatatable = true;
							DataRelation FacdRelation1;
							// Links RFCInternos.RFC (parent) to Facturas.RFC (child); with
							// createConstraints false, no unique or foreign-key constraint is
							// created, so invoices whose RFC has no parent row still load.
							FacdRelation1 = new DataRelation("Facturas",dtRFCsInternos.Columns["RFC"],dtFACTURAS.Columns["RFC"],false);
							dsVALIDATIONS.Relations.Add(FacdRelation1);
						}
					}
					gridControl1.DataSource = dsVALIDATIONS.Tables["RFCInternos"];
					gridControl1.RefreshDataSource();
				}

				//Se muestra la carga de mustra
				dtMuestra =CurrentArticle == ArticleType.Articulo69 ? Articulo69BAL.CreateDefaultResultTableStructureArticulo69() : Articulo69BBAL.CreateDefaultResultTableStructureArticulo69B();
				// The second grid starts with an empty result structure for the current article,
				// ready for verification results.
				gridControl2.DataSource = dtMuestra;
			} catch (System.Exception ex) {
				System.Windows.Forms.MessageBox.Show("InitData: " + ex.Message);
			}
		}

		/// <summary>
		/// Variant of InitData meant to run off the form: results go back through callback steps
		/// instead of form fields. The table and dataset parameters are only overwritten locally,
		/// so the caller's references never change.
		/// </summary>
		private void InitDataCallBack(bool ValidDT, System.Data.DataTable dtRFCsInternosCallBack, System.Data.DataSet dsVALIDATIONSCallBack, System.Data.DataTable dtBOLETINADOSCallBack, System.Data.DataTable dtFACTURASCallBack)
		{
			LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69BAL Articulo69BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69BAL();
			LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69B_BAL Articulo69BBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69B_BAL();
			System.Data.DataTable dtRFCsRelacionados = new System.Data.DataTable();
			try {
				Articulo69BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69BAL();
				// Uses GetListaRFC2(false) for either article, where InitData uses GetListaRFC.
				dtRFCsInternosCallBack = (int)CurrentArticle == 0 ? Articulo69BAL.GetListaRFC2(false):Articulo69BBAL.GetListaRFC2(false);
				dsVALIDATIONSCallBack = new DataSet("ARTICULO69");
				dtBOLETINADOSCallBack =(int)CurrentArticle == 0 ? Articulo69BAL.CreateDefaultResultTableStructureArticulo69() :  Articulo69BBAL.CreateDefaultResultTableStructureArticulo69B();
				dtFACTURASCallBack = Articulo69BBAL.CreateDefaulFacturas();

				if ((dtRFCsInternosCallBack != null && dtRFCsInternosCallBack.Rows.Count > 0)) {
                    // Extra columns are looked up on the RFC table before it is added to the
                    // dataset and sent to the form.
                    FindExtraColumns(dtRFCsInternosCallBack);

					dtRFCsInternosCallBack.TableName = "RFCInternos";
					dsVALIDATIONSCallBack.Tables.Add(dtRFCsInternosCallBack);
					if ((dtRFCsInternosCallBack != null && dtRFCsInternosCallBack.Rows.Count > 0 && VerRelacion == VerRelacionType.Yes)) {
						// Picks GetRelatedInvoices from the layer that matches the article, unlike
						// InitData, which always uses the Articulo 69 layer's
						// GetRelatedInvoicesCallBack.
						dtFACTURASCallBack = (int)CurrentArticle == 0 ? Articulo69BAL.GetRelatedInvoices() : Articulo69BBAL.GetRelatedInvoices() ;
						// ValidDT plays the role of ValidarDatatable: once true, no further
						// Facturas table or relation is added, and its final value is sent in
						// LOCALTOGLOBAL2.
						if ((!ValidDT)) {
							dtFACTURASCallBack.TableName = "Facturas";
							dsVALIDATIONSCallBack.Tables.Add(dtFACTURASCallBack);
							ValidDT = true;
							DataRelation FacdRelation1;
							FacdRelation1 = new DataRelation("Facturas",dtRFCsInternosCallBack.Columns["RFC"],dtFACTURASCallBack.Columns["RFC"],false);
							dsVALIDATIONSCallBack.Relations.Add(FacdRelation1);
						}
					}
				}

				// Order matters: the two LOCALTOGLOBAL steps store the dataset and tables in the
				// form fields before LOADONGRID binds dsVALIDATIONS.Tables["RFCInternos"]. If the
				// RFC list was empty, that table was never added and the grid gets a null source.
				CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo {StepCustom = "LOCALTOGLOBAL1",Obj = dsVALIDATIONSCallBack,TableValue = dtRFCsInternosCallBack});
				CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo {StepCustom = "LOCALTOGLOBAL2",Obj = dtBOLETINADOSCallBack,TableValue = dtFACTURASCallBack,BoolValue = ValidDT});
				CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo {StepCustom = "LOADONGRID"});

				//Se muestra la carga de mustra
				dtBOLETINADOSCallBack =(int)CurrentArticle == 0 ? Articulo69BAL.CreateDefaultResultTableStructureArticulo69() :  Articulo69BBAL.CreateDefaultResultTableStructureArticulo69B();
				// A fresh empty result structure is sent for the second grid; the one sent in
				// LOCALTOGLOBAL2 stays as the dtBOLETINADOS field.
				CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo {StepCustom = "LOADONGRID2",TableValue = dtBOLETINADOSCallBack});
			} catch (System.Exception ex) {
				//Salida de error
				CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo {StepCustom = "ERROR",StrValue = ex.Message});
			}
		}

		private void CreateImageColumn()
		{
			//Modificamos el Boletinados grido de Validacion
			DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit checkEdit = (DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)gridControl1.RepositoryItems.Add("CheckEdit");
			// For each grid, check-edit repository items are registered and one of them gets a
			// checkmark picture with a user-defined check style.
			DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit imageEdit = (DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)gridControl1.RepositoryItems.Add("CheckEdit");
			checkEdit.PictureChecked = AuditaNET.Properties.Resources.Symbol_Check;
			checkEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
			// The checkmark editor is assigned to the IsArticulo69 column of each view; a view
			// without that column gets null here and the next line throws.
			DevExpress.XtraGrid.Columns.GridColumn ISArticulocolumn = gridViewBoletinados.Columns["IsArticulo69"];
			ISArticulocolumn.ColumnEdit = checkEdit;
			// A null caption is replaced with an empty string; an existing caption is kept.
			ISArticulocolumn.Caption = ISArticulocolumn.Caption  ??  "";
			checkEdit = (DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)gridControl2.RepositoryItems.Add("CheckEdit");
			imageEdit = (DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)gridControl2.RepositoryItems.Add("CheckEdit");
			checkEdit.PictureChecked = AuditaNET.Properties.Resources.Symbol_Check;
			checkEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
			ISArticulocolumn = RFCSgridView.Columns["IsArticulo69"];
			ISArticulocolumn.ColumnEdit = checkEdit;
			ISArticulocolumn.Caption = ISArticulocolumn.Caption ?? "";
		}

		//Metodo que realiza la verificaciòn, tambièn va en el callback de CQTiweb
		private void ValidateGeneralArticulo69B()
		{
			// ContadorTotales counts every RFC processed, including the one where a cancel stops
			// the loop; ContadorPositico counts only listed RFCs. Both go to the verification log.
			int ContadorTotales = 0;
			//Contador de possitivos
			string RFC ;
			int ContadorPositico = 0;
			System.Data.DataTable dtEstatusInversionista = new System.Data.DataTable();
			System.Data.DataRow dr;
			LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69B_BAL Articulo69BBAL;
			string ListOfRFCPresuntos = string.Empty;
			int IDInsertado;
			string EstatusBitacora = "OK";
			Articulo69Bresponse Articulo69Bresponse = new Articulo69Bresponse();
			LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL MaestraSATBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();
			try {
				Articulo69BBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69B_BAL();
				System.Data.DataTable dtRFCs;
				if ((this.comboBoxEditOrigen.EditValue).ToString() != "Todos") {
					dtRFCs = Articulo69BBAL.GetSuppliersOrClient((this.comboBoxEditOrigen.EditValue).ToString());
				} else {
					dtRFCs = Articulo69BBAL.GetSuppliersAndClient();
				}
				DalvatixService wsCQtiweb = new DalvatixService();
				// Both result tables are emptied in place before the loop, so their objects and
				// column schemas survive while old rows are dropped.
				if ((this.dtBOLETINADOS != null)) {
					this.dtBOLETINADOS.Clear();
				}
				if ((this.dtRFCsInternos != null)) {
					this.dtRFCsInternos.Clear();
				}
				if ((dtRFCs != null && dtRFCs.Rows.Count > 0)) {
                    // Total_A_Verificar and Total_Encontrado hold the overall and current counts
                    // during the loop; with 40 RFCs, the third iteration sets them to 40 and 3.
                    Total_A_Verificar = dtRFCs.Rows.Count;
					ContadorTotales = 0;
					foreach (System.Data.DataRow row in dtRFCs.Rows) {
						ContadorTotales ++;
						Total_Encontrado = ContadorTotales;
						// Each RFC gets up to 5 service calls with a 5-second pause after every
						// failure. If all fail, about 25 seconds are spent, the response stays
						// null and the RFC goes to the delete branch below.
						int Reintentos = 5;
						RFC = row["RFC"].ToString();
						
						string cliente = string.Empty;
						bool ErrorDeConsulta = true;
						Articulo69Bresponse = null;
						while ((ErrorDeConsulta && Reintentos > 0)) {
							try {
								Articulo69Bresponse = wsCQtiweb.ValidateArticulo69BEx(RFC);
								ErrorDeConsulta = false;
							} catch (System.Exception Ex) {
								string errormsg = Ex.Message;
								Reintentos--;
								System.Threading.Thread.Sleep(5000);
							}
						} 
						// An RFC counts as positive only when the service answered and flagged it
						// with IsArticulo69.
						if (Articulo69Bresponse != null && Articulo69Bresponse.IsArticulo69) {
							ContadorPositico ++;
							//Guardamos el RFC.
							IDInsertado = Articulo69BBAL.ValidarRFC(Articulo69Bresponse.RFC,Articulo69Bresponse.Tipo);
							// The stored investigation status is read after ValidarRFC; only the
							// first row's value is used, or an empty string when there is none.
							System.Data.DataTable dtEstatusInvestigacion = Articulo69BBAL.ValidarEstatusRFC(Articulo69Bresponse.RFC);
							//NO CAMBIAR EL ORDEN, ES MUY IMPORTANTE. LUEGO SE REDUCE AL QUERER CAMBIAR ALGO.
							dr = dtBOLETINADOS.NewRow();
							// ID comes from ValidarRFC and later decides between insert and
							// update.
							dr["ID"] = IDInsertado;
							dr["RFC"] = Articulo69Bresponse.RFC;
							dr["RazonSocial"] = Articulo69Bresponse.RazonSocial;
							dr["Tipo"] = Articulo69Bresponse.Tipo;
							dr["InfoSATpresunto"] = Articulo69Bresponse.InfoSATpresunto;
							dr["InfoDOFpresunto"] = Articulo69Bresponse.InfoDOFpresunto;
							dr["InfoDesvirtuaron"] = Articulo69Bresponse.InfoDesvirtuaron;
							dr["InfoDefinitivo"] = Articulo69Bresponse.InfoDefinitivo;
							// A date is written only when its year is after 2000, so unset values
							// such as DateTime.MinValue leave the column null; a kept date appears
							// as, for example, 2018-01-05 9:03:00.
							if (Articulo69Bresponse.FechaSATpresunto.Year > 2000) {
								dr["FechaSATpresunto"] = Articulo69Bresponse.FechaSATpresunto.ToString("yyyy-MM-dd H:mm:ss");
							}
							if (Articulo69Bresponse.FechaDOFpresunto.Year > 2000) {
								dr["FechaDOFpresunto"] = Articulo69Bresponse.FechaDOFpresunto.ToString("yyyy-MM-dd H:mm:ss");
							}
							if (Articulo69Bresponse.FechaSATdesvirtuaron.Year > 2000) {
								dr["FechaSATdesvirtuaron"] = Articulo69Bresponse.FechaSATdesvirtuaron.ToString("yyyy-MM-dd H:mm:ss");
							}
							if (Articulo69Bresponse.FechaDOFdesvirtuaron.Year > 2000) {
								dr["FechaDOFdesvirtuaron"] = Articulo69Bresponse.FechaDOFdesvirtuaron.ToString("yyyy-MM-dd H:mm:ss");
							}
							if (Articulo69Bresponse.FechaSATdefinitivo.Year > 2000) {
								dr["FechaSATdefinitivo"] = Articulo69Bresponse.FechaSATdefinitivo.ToString("yyyy-MM-dd H:mm:ss");
							}
							if (Articulo69Bresponse.FechaDOFdefinitivo.Year > 2000) {
								dr["FechaDOFdefinitivo"] = Articulo69Bresponse.FechaDOFdefinitivo.ToString("yyyy-MM-dd H:mm:ss");
							}
							dr["IsArticulo69"] = Articulo69Bresponse.IsArticulo69;
							//Para la consulta de enero del 2018 se añaden algunos campos mas
							dr["EstatusInvestigacion"] = dtEstatusInvestigacion != null && dtEstatusInvestigacion.Rows.Count > 0 ? dtEstatusInvestigacion.Rows[0]["EstatusInvestigacion"].ToString() : "";
							// Origen is taken from the source row, not from the service response.
							dr["Origen"] = row["Origen"].ToString();
							//Insertamos el registro validado al DT de resultado final
							this.dtBOLETINADOS.Rows.Add(dr);
							if ((string.IsNullOrEmpty(ListOfRFCPresuntos))) {
								// Builds a quoted, comma-separated list with single quotes
								// doubled: RFCs A'B and C give 'A''B','C'.
								ListOfRFCPresuntos = "'" + RFC.Replace("'", "''") + "'";
							} else {
								ListOfRFCPresuntos = ListOfRFCPresuntos + ",'" + RFC.Replace("'", "''") + "'";
							}
							// An ID of zero or below is inserted as a new record; a positive ID
							// updates the existing one.
							if (IDInsertado <= 0) {
								Articulo69BBAL.Insertar(dr);
							} else {
								Articulo69BBAL.Update(dr);
							}
						} else {
							// Non-positive RFCs, including ones whose every retry failed, have
							// their stored record deleted.
							Articulo69BBAL.DeleteByRFC(RFC);
						}
						// Cancellation is checked only after an RFC is fully processed, so the
						// current RFC is always saved before the loop stops.
						if (CancelarVerificacion) {
							EstatusBitacora = "Cancelado";
							break;
						}
					} //Fin del foreach que recorre toda la tabla de la Consulta_RFC

					LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69.CLS_HistorialVerificacionArticulo69Info HistorialVerificacion = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69.CLS_HistorialVerificacionArticulo69Info();

					//Se Visualiza
					if ((this.dtBOLETINADOS != null && this.dtBOLETINADOS.Rows.Count > 0)) {
						// Invoices are reloaded only when there are results; otherwise dtFACTURAS
						// keeps its previous table. The origin combo's index is passed as the
						// origin number.
						dtFACTURAS = Articulo69BBAL.GetRelatedInvoicesCallBack(CurrentArticle == ArticleType.Articulo69 ? 0 : 1, this.comboBoxEditOrigen.SelectedIndex,false);
					}
					// The internal RFC list is rebuilt from the positive RFCs only; with none
					// found, an empty list string is passed.
					dtRFCsInternos = Articulo69BBAL.GetListaRFC(ListOfRFCPresuntos);

					if (ValidarDatatable == true) {
						// The relation is removed before the tables because a DataSet refuses to
						// remove a table that still takes part in a relation.
						if ((this.dsVALIDATIONS.Relations.Contains("Facturas"))) {
							this.dsVALIDATIONS.Relations.Remove("Facturas");
						}
						if ((this.dsVALIDATIONS.Tables.Contains("RFCInternos"))) {
							this.dsVALIDATIONS.Tables.Remove("RFCInternos");
						}
						if ((this.dsVALIDATIONS.Tables.Contains("Facturas"))) {
							this.dsVALIDATIONS.Tables.Remove("Facturas");
						}
						dtRFCsInternos.TableName = "RFCInternos";
						this.dsVALIDATIONS.Tables.Add(dtRFCsInternos);

						dtFACTURAS.TableName = "Facturas";
						this.dsVALIDATIONS.Tables.Add(dtFACTURAS);
					} else {
						// With the flag false, only RFCInternos is removed before both tables are
						// added, which assumes no Facturas table is in the dataset yet.
						if ((this.dsVALIDATIONS.Tables.Contains("RFCInternos"))) {
							this.dsVALIDATIONS.Tables.Remove("RFCInternos");
						}
						dtRFCsInternos.TableName = "RFCInternos";
						this.dsVALIDATIONS.Tables.Add(dtRFCsInternos);

						dtFACTURAS.TableName = "Facturas";
						this.dsVALIDATIONS.Tables.Add(dtFACTURAS);
						ValidarDatatable = true;
					}
					if (VerRelacion == VerRelacionType.Yes) {
						DataRelation FacdRelation;

						// The relation is rebuilt on the new tables only when VerRelacion is Yes,
						// with the same RFC keys and no constraints as in the loaders.
						FacdRelation = new DataRelation("Facturas", this.dtRFCsInternos.Columns["RFC"], this.dtFACTURAS.Columns["RFC"], false);
						this.dsVALIDATIONS.Relations.Add(FacdRelation);
					}

					//Guardamos levantar en la bitacora de verificación el No. total de consultados y el No. total con advertencias(CONFIRMADOS 69B).
					GuardarBitacoraVerificacion(ContadorTotales,ContadorPositico,ListOfRFCPresuntos,EstatusBitacora, "Verificacion");

					// Consultar is re-enabled and the run marked finished before any abort, so
					// they reflect completion even when the run was cancelled.
					bbtnConsultar.Enabled = true;
					VerificacionFinalizada = true;
					if (CancelarVerificacion) {
						//Destruimos el hilo
						try {
							// On cancel, hilo1 is aborted; the cancellation message is shown from
							// the ThreadAbortException handler.
							hilo1.Abort();
                        } catch (System.Threading.ThreadAbortException) {
							System.Windows.Forms.MessageBox.Show("La verificación a sido cancelado", "Cancelar", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
						}
					}
				} //Fin del if que se encarga de validad si hay info en la tabla CONSULTA_RFC
			} catch (System.Exception ex) {
				// Errors are shown prefixed with the name of the Consultar handler, and nothing
				// after the failing step runs, including the log entry.
				System.Windows.Forms.MessageBox.Show("bbtnConsultar_ItemClick: " + ex.Message);
			}
		}
	}
}
