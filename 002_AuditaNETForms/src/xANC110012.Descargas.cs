/*
 * Handles the ribbon buttons of a form that lists invoice records in a grid. Each download handler
 * reads the rows ticked in TempGridCheckMarkSelection, asks for a folder, and writes one file per
 * row, named by GetMaestraOutputFileName with CurrentSettings.OutputNameFormat: raw XML, a PDF, or
 * the cancellation acknowledgement. The download handlers share the bEnableEvents flag as a guard:
 * it is cleared on entry and set again in finally. The other handlers toggle grid features, format
 * money columns, fill tax columns from dtFacturasImpuestos, colour cancelled rows and save the
 * grid layout. A last group of helpers looks up Zalbeno connection data through the license
 * service.
 */
using System;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using DevExpress.XtraGrid.Views.Layout;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using static LORVAVEX.EVRERA.GLOBAL;
using CrystalDecisions.Shared;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using System.IO;
using System.Xml;

using System.Web;
using System.Data.OleDb;
using Microsoft.Win32;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using System.Text.RegularExpressions;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using DevExpress.XtraGrid.Columns;
using LORVAVEX.EVRERA.EntityObjects;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Base;
using CrystalDecisions.CrystalReports.Engine;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.WinForms.eBook;
using System.Numerics;

namespace AuditaNET.Forms
{
	public partial class xANC110012 : eBookGeneralRibbonForm
	{
		void DownloadXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{ 
			// A click that arrives while any guarded handler is still running is ignored, because
			// the flag is only set back to true in finally.
			if (bEnableEvents)
			{
				bEnableEvents = false;
				this.Cursor = Cursors.WaitCursor;
				try
				{
					string sError = "";
					// With no ticked rows nothing is exported, but the finally block still clears
					// the selection and closes any wait form.
					if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
					{
						// The wait form opens before the folder dialog, so it is already up while
						// the user picks a folder; if the user cancels, the finally block closes
						// it.
						if (!splashScreenManager1.IsSplashFormVisible)
						{
							splashScreenManager1.ShowWaitForm();
						}
						splashScreenManager1.SetWaitFormDescription("Iniciando la exportacion...");

						string sPath = "";
						FolderBrowserDialog oDialog = new FolderBrowserDialog();

						// The dialog starts at the user's profile folder only when the license
						// serial equals this fixed value; otherwise the dialog's default root is
						// used.
						if (CONFIG.LicenseSerial == "XXXX-XXXX-XXXX-0000")
						{
							oDialog.RootFolder = Environment.SpecialFolder.UserProfile;
						}
                        
                        // The dialog result is not checked, but a cancel leaves SelectedPath
                        // empty, and the check below then skips the export.
                        oDialog.ShowDialog();
						sPath = oDialog.SelectedPath;
						if (!string.IsNullOrEmpty(sPath))
						{
							for (Int32 i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
							{
								// Rows that are not CLS_gMaestraInfo are skipped without any
								// message.
								CLS_gMaestraInfo oMaestra = TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
								if (oMaestra != null)
								{
									try
									{
										// i is zero-based here, so one is added and the first invoice
										// of three shows "Exportando [1 de 3]".
										splashScreenManager1.SetWaitFormCaption(string.Format("Exportando [{0} de {1}]", i + 1, TempGridCheckMarkSelection.SelectedCount));
										splashScreenManager1.SetWaitFormDescription(string.Format("Exportando [{0}] ...", oMaestra.uuid));

										string xml = CurrentSettings.m_gMaestraBAL.GetGenericXML(oMaestra.uuid);
										// Whitespace between tags is removed, so "</a>\n  <b>"
										// becomes "</a><b>". Whitespace inside text content stays
										// as it is.
										xml = Regex.Replace(xml, @">\s+<", "><");

										// A file that already has this name is overwritten, so two
										// rows that produce the same output name leave only the
										// later row's XML.
										using (StreamWriter sw = new StreamWriter(System.IO.Path.Combine(sPath, string.Format("{0}.xml", CurrentSettings.m_gMaestraBAL.GetMaestraOutputFileName(oMaestra, CurrentSettings.OutputNameFormat)))))
										{
											sw.Write(xml);
											sw.Close();
										}
									}
									catch (Exception err)
									{
										// A failing invoice does not stop the loop. Each failure
										// replaces sError, so only the last failing UUID is raised
										// after the loop. Files already written stay on disk, and
										// the success message is not shown.
										sError = string.Format("La factura con UUID [{0}] no contiene XML. Algunas veces el SAT no devuelve el XML de las facturas. Favor de revisar en el portal de contribuyente del SAT. {1} {2}", oMaestra.uuid, err.Message, err.StackTrace);
									}
								}
							}
							if (!string.IsNullOrEmpty(sError))
							{
								throw new Exception(sError);
							}
							// The wait form is closed before the message box so that it does not
							// cover the box.
							if (splashScreenManager1.IsSplashFormVisible)
							{
								splashScreenManager1.CloseWaitForm();
							}
							MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
						}
					}
				}
				catch (Exception err)
				{
					MessageBox.Show(err.Message);
				}
				finally
				{
					// The selection is cleared after success, failure or a cancelled dialog, so
					// the next run starts with no rows ticked.
					if (TempGridCheckMarkSelection != null)
					{
						TempGridCheckMarkSelection.ClearSelection();
					}
					if (splashScreenManager1.IsSplashFormVisible)
					{
						splashScreenManager1.CloseWaitForm();
					}
                    bEnableEvents = true;
					this.Cursor = Cursors.Default;
				}
			}
		}

		void DownLoadPDFbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			if (bEnableEvents)
			{
				bEnableEvents = false;
				Cursor.Current = Cursors.WaitCursor;
				try
				{
					string sError = "";
					if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
					{
						string sPath = "";
						FolderBrowserDialog oDialog = new FolderBrowserDialog();
						// Unlike the XML handler, the folder is chosen before the wait form opens,
						// so a cancel never shows the wait form.
						oDialog.ShowDialog();
						sPath = oDialog.SelectedPath;

						if (!string.IsNullOrEmpty(sPath))
						{
							if (!splashScreenManager1.IsSplashFormVisible)
							{
								splashScreenManager1.ShowWaitForm();
								splashScreenManager1.SetWaitFormCaption("Exportando PDF");
								splashScreenManager1.SetWaitFormDescription("...");
							}

							CLS_ReportBAL oReportBAL = new CLS_ReportBAL();

							// Both reports are looked up and loaded once, from the RPT folder
							// under the current directory, and reused for every row. doc comes
							// from the receipts report name and doc2 from the comprobante report
							// name.
							CLS_ReportInfo oReportComprobante = oReportBAL.GetReport(CurrentSettings.ReportNamegComprobante);
							CLS_ReportInfo oReportRecibos = oReportBAL.GetReport(CurrentSettings.ReportNamegRecibos);

							string sReportCFD = oReportBAL.GetRPTFilePath(System.IO.Path.Combine(Environment.CurrentDirectory, "RPT"), oReportRecibos.Id);
							string sReportCFD2 = oReportBAL.GetRPTFilePath(System.IO.Path.Combine(Environment.CurrentDirectory, "RPT"), oReportComprobante.Id);
							ReportDocument doc = CLS_Report.LoadRPT(sReportCFD, null);
							ReportDocument doc2 = CLS_Report.LoadRPT(sReportCFD2, null);
							// This finally closes and disposes both report documents even when a
							// row throws partway through the loop.
							try
							{
							// The same id is passed to both BuildAndInsertQRCode and DeleteQRCode,
							// so the QR data for each row is inserted and removed under one key.
							int QRID = CurrentSatellite == SatelliteType.AuditaNET ? 99 : 98;

							for (Int32 i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
							{
								splashScreenManager1.SetWaitFormDescription("" + (i + 1) + " de " + (TempGridCheckMarkSelection.SelectedCount));

								CLS_gMaestraInfo oMaestra = TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;

								string sNameFile = string.Format("{0}.PDF", CurrentSettings.m_gMaestraBAL.GetMaestraOutputFileName(oMaestra, CurrentSettings.OutputNameFormat));
								string sPathFile = System.IO.Path.Combine(sPath, sNameFile);

								CLS_QRCodeBAL oQRCode = new CLS_QRCodeBAL();
								CLS_gComprobanteInfo oComprobante = new CLS_gComprobanteInfo();
								oComprobante = CurrentSettings.ComprobanteBAL.GetEntityObject(oMaestra.ID);

								// The QR code is built only when a comprobante record exists for
								// the row ID. It uses the row's total, exchange rate, CFDI
								// version, seal, both RFCs and UUID.
								if (oComprobante != null)
								{
									oQRCode.BuildAndInsertQRCode(QRID,
									oMaestra.ID,
									oMaestra.Total,
									oMaestra.TipoDeCambio,
									oMaestra.VersionCFDI,
									oComprobante.SelloCFD,
									oMaestra.RFCEmisor,
									oMaestra.RFCReceptor,
									oMaestra.uuid,
									2);
								}
								// This try/finally pairs every QR insert with a DeleteQRCode for
								// the same row ID, even when writing or exporting throws. The
								// delete also runs when no QR code was built.
								try
								{
								// A stored PDF attachment is written as it is and logged. The
								// report export runs only when the row has no attachment id. If
								// the attachment lookup returns nothing, no file is written and
								// nothing is logged.
								if (oMaestra.IdPDF > 0)
								{
									CLS_FileAttachInfo oFileAttach = new CLS_FileAttachInfo();
									oFileAttach = new CLS_FileAttach().GetFileAttach(oMaestra.IdPDF, true);

									if (oFileAttach != null && oFileAttach.Id > 0)
									{
										LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(sPathFile, oFileAttach.FileData);
										CLS_BitacoraBAL.PushBitacora("Descargas de PDF", string.Format("{0}{1}.pdf", oMaestra.Serie, oMaestra.Folio), "", 0, "Descarga OK", oMaestra.Origen, "");
									}
								}
								else
								{
									ReportDocument rep = null;
									// Both sides are trimmed, but the match is still case- and
									// accent-sensitive. Only this exact origin uses the receipts
									// report, and every other origin uses the comprobante report.
									if (oMaestra.Origen.Trim() == "Recibos de Nómina".Trim())
									{
										rep = doc;
									}
									else
									{
										rep = doc2;
									}
									// The reused report is reparameterised with this row's ID
									// before each export, so every PDF renders a single record.
									rep.SetParameterValue("@gMaestraIds", oMaestra.ID.ToString());
									rep.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, sPathFile);                                    
								}
								}
								finally
								{
								oQRCode.DeleteQRCode(QRID, oMaestra.ID);
								}
							}
							}
							finally
							{
							doc.Close();
							doc.Dispose();
							doc = null;

							doc2.Close();
							doc2.Dispose();
							doc2 = null;
							}
							if (splashScreenManager1.IsSplashFormVisible)
							{
								splashScreenManager1.CloseWaitForm();
							}                            
							if (!string.IsNullOrEmpty(sError))
							{
								throw new Exception(sError);
							}
							MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
						}
					}
				}
				catch (Exception err)
				{
					// The first row that throws ends the loop. Its message and stack trace are
					// shown, and the PDFs written before it remain.
					MessageBox.Show(err.Message + "\n" + err.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
				}
				finally
				{
					if (TempGridCheckMarkSelection != null)
					{
						TempGridCheckMarkSelection.ClearSelection();
					}
                    bEnableEvents = true;
					this.Cursor = Cursors.Default;
					if (splashScreenManager1.IsSplashFormVisible)
					{
						splashScreenManager1.CloseWaitForm();
					}
				}
			}
		}

		void DescargarACBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			if (bEnableEvents)
			{
				bEnableEvents = false;
				this.Cursor = Cursors.WaitCursor;
				try
				{
					string sError = "";
					if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
					{
						string sPath = "";
						FolderBrowserDialog oDialog = new FolderBrowserDialog();
						oDialog.ShowDialog();
						sPath = oDialog.SelectedPath;
                        
						if (!string.IsNullOrEmpty(sPath))
						{
							for (Int32 i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
							{
								CLS_gMaestraInfo oMaestra = TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
								if (oMaestra != null)
								{
									try
									{
										// The grid row's XML property is overwritten with the
										// acknowledgement text, and the row keeps that value after
										// the export.
										oMaestra.XML = oMaestra.AcuseCancelado;
										XmlDocument xmlDoc = new XmlDocument();
										// A null acknowledgement makes Trim throw. The catch below
										// reports this as an invoice without a cancellation
										// acknowledgement.
										string sXML = oMaestra.XML.Trim();

										//Quitamos los espacios entre tags
										sXML = Regex.Replace(sXML, @">\s+<", "><");

										using (StreamWriter sw = new StreamWriter(System.IO.Path.Combine(sPath, string.Format("{0}.xml", CurrentSettings.m_gMaestraBAL.GetMaestraOutputFileName(oMaestra, CurrentSettings.OutputNameFormat)))))
										{
											sw.Write(sXML);
										}

										// The log entry is written only after the file is saved.
										// Its name joins Serie and Folio with a hyphen, whereas
										// the PDF log entry joins them directly.
										CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", oMaestra.Serie, oMaestra.Folio), "", 0, "Descarga OK", oMaestra.Origen, "");

									}
									catch (Exception)
									{
										// The exception detail is dropped. As in the XML handler,
										// only the last failing UUID is raised after the loop.
										sError = string.Format("La factura con UUID [{0}] no contiene Acuse de Cancelación", oMaestra.uuid);
									}
								}
							}
							if (!string.IsNullOrEmpty(sError))
							{
								throw new Exception(sError);
							}
							MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
						}
					}
				}
				catch (Exception err)
				{
					MessageBox.Show(err.Message);
				}
				finally
				{
                    // Unlike the other two download handlers, this one leaves the selection ticked
                    // and never opens a wait form.
                    bEnableEvents = true;
					this.Cursor = Cursors.Default;
				}
			}
		}

		void ExpandbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			ImportGrid1View.ExpandAllGroups();
		}

		void ColapsebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			ImportGrid1View.CollapseAllGroups();
		}

		void FilterbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			ImportGrid1View.OptionsView.ShowAutoFilterRow = !ImportGrid1View.OptionsView.ShowAutoFilterRow;
		}

		void SearchbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			if (ImportGrid1View.IsFindPanelVisible)
			{
				ImportGrid1View.HideFindPanel();
			}
			else
			{
				ImportGrid1View.ShowFindPanel();
			}
		}

		void ExportExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			Stream ms = new MemoryStream();
			try
			{
				// The layout is saved first so that the finally block can restore it even if the
				// export throws. This undoes the column visibility change made for the export.
				ImportGrid1View.SaveLayoutToStream(ms);
				ms.Seek(0, SeekOrigin.Begin);

				// The Cancelado column is included in the Excel file even when the user has hidden
				// it, and is hidden again afterwards.
				bool IsVisible = ImportGrid1View.Columns["Cancelado"].Visible;

				if (!IsVisible)
				{
					IsCancelledGridColumn.Visible = true;
				}
                LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(ImportGrid2Control1);
				if (!IsVisible)
				{
					IsCancelledGridColumn.Visible = false;
				}
			}
			catch (Exception err)
			{
				// The error is raised again as a new exception that carries only the message.
				throw new Exception(err.Message);
			}
			finally
			{
				ImportGrid1View.RestoreLayoutFromStream(ms);
				ms.Seek(0, SeekOrigin.Begin);
				ms.Dispose();
			}
		}

		void PrintPreviewbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			ImportGrid1View.ShowPrintPreview();
		}

		void ImportGrid1View_CustomColumnDisplayText(object sender, DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs e)
		{
			// This is the en-US currency format with CurrencyNegativePattern 9, which puts the
			// minus before the symbol followed by a space. For example, -1234.5 becomes "-$
			// 1,234.50" and 1234.5 becomes "$1,234.50".
			NumberFormatInfo nf = (NumberFormatInfo)CultureInfo.CreateSpecificCulture("en-US").NumberFormat.Clone();
			nf.CurrencyNegativePattern = 9;
			string displayText = string.Format(nf, "{0:c2}", e.Value);
			// The text is computed for every cell but applied only to these four money columns;
			// other columns keep their default text.
			if ((e.Column.FieldName == "Total")
			|| (e.Column.FieldName == "Subtotal")
			|| (e.Column.FieldName == "Iva")
			|| (e.Column.FieldName == "Descuento"))
			{
				e.DisplayText = displayText;
			}
		}

		void ImportGrid1View_CustomUnboundColumnData(object sender, DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs e)
		{
			// Only the unbound tax columns listed in columnasNuevas are filled, and only on reads,
			// so edits to them are ignored.
			if (columnasNuevas.Contains(e.Column.FieldName))
			{
				if (e.IsGetData)
				{
					CLS_gMaestraInfo oMaestra = (CLS_gMaestraInfo)e.Row;
					if (oMaestra != null)
					{
						if (dtFacturasImpuestos != null )
						{
							if (dtFacturasImpuestos.Rows.Count > 0)
							{
								// The filter is built from the row ID and the trimmed column name,
								// for example "ID=15 AND IMP='IVA'". When nothing matches, the
								// cell stays empty.
								DataRow[] facturasimpuestos = dtFacturasImpuestos.Select($"ID={oMaestra.ID} AND IMP='{e.Column.FieldName.Trim()}'");
								if (facturasimpuestos.Length > 0)
								{
									// IMPORTE is converted through its string form, so parsing
									// follows the current culture before ToCurrency formats the
									// value for this row.
									double importe = Convert.ToDouble(facturasimpuestos[0]["IMPORTE"].ToString());
									e.Value = ToCurrency(importe, oMaestra);
								}
							}
						}
					}
				}
			}
		}

		void ImportGrid1View_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
		{
			// Negative handles (for example group rows) have no record behind them and are
			// skipped.
			if (e.RowHandle >= 0)
			{
				if (Convert.ToBoolean(ImportGrid1View.GetRowCellValue(e.RowHandle, ImportGrid1View.Columns["Cancelado"])))
				{
					// Cancelled rows are painted with Salmon as the main colour and SeaShell as
					// the second colour.
					e.Appearance.BackColor = Color.Salmon;
					e.Appearance.BackColor2 = Color.SeaShell;
				}
			}
		}

		void ImportGrid1View_Layout(object sender, EventArgs e)
		{
			// The layout is saved under the name for the selected origin on every layout change.
			// Errors are swallowed so that saving never interrupts the grid.
			try
			{
				var oLayout = new CLS_xtraGridControl();
				oLayout.SaveDevexpressLayout(GetNameLayout(OrigenSeleccionado), ImportGrid1View);
			}
			catch
			{
			}
		}

		void ExportarZalbenobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
		}
		
		#region Métodos para exportar "A Zalbeno catálogo de empleados"

		private string BuscaConexionZalbeno(int IDproy)
		{
			try
			{
				CLS_Project oProyInfo = new CLS_Project();
				CLS_LicenseServiceProxy m_lic = new CLS_LicenseServiceProxy();
				// The license service is activated before the project lookup on every call.
				m_lic.LicenseServiceActive();

				CLS_ProjectInfo oProyEntityObj = new CLS_ProjectInfo();

				oProyEntityObj = m_lic.GetProject(IDproy);

				if (oProyEntityObj != null)
				{
					CLS_Config99 oConfig = new CLS_Config99();

					// The connection string comes from the project's connection settings. A
					// project that is not found yields an empty string.
					return oProyInfo.GetConnectionStringsObject(oProyEntityObj).SystemConnectionString;
				}               
				else
				{
					return "";
				}
			}
			catch (Exception err)
			{
				// Errors are raised again carrying only the message, so the original stack trace
				// is not kept.
				throw new Exception(err.Message);
			}
		}

		/// <summary>
		/// This works like BuscaConexionZalbeno but returns the database name.
		/// </summary>
		private string BuscaBaseDatosZalbeno(int IDproy)
		{
			try
			{
				CLS_Project oProyInfo = new CLS_Project();
				CLS_LicenseServiceProxy m_lic = new CLS_LicenseServiceProxy();
				m_lic.LicenseServiceActive();

				CLS_ProjectInfo oProyEntityObj = new CLS_ProjectInfo();

				oProyEntityObj = m_lic.GetProject(IDproy);

				if (oProyEntityObj != null)
				{
					CLS_Config99 oConfig = new CLS_Config99();

					// The project lookup is the same as in BuscaConexionZalbeno; only the DbSystem
					// field is taken here.
					return oProyInfo.GetConnectionStringsObject(oProyEntityObj).DbSystem;
				}
				else
				{
					return "";
				}
			}
			catch (Exception err)
			{
				throw new Exception(err.Message);
			}
			
		}

		/// <summary>
		/// The check is passed on to the Zalbeno business layer with the connection string
		/// unchanged.
		/// </summary>
		private bool VerificaConexionZalbeno(string StringConexionZalbeno)
		{
			CLS_ExportarZalbeno_BAL oExportarZalbenoBAL = new CLS_ExportarZalbeno_BAL();
			return oExportarZalbenoBAL.VerificaConexionZalbeno(StringConexionZalbeno);
		}

		private bool CompruebaBaseVaciaZalbeno(string StringConexionZalbeno)
		{
			CLS_ExportarZalbeno_BAL oExportarZalbenoBAL = new CLS_ExportarZalbeno_BAL();
			// A new business-layer instance is created on each call, and its result is returned
			// unchanged.
			return oExportarZalbenoBAL.CompruebaBaseVaciaZalbeno(StringConexionZalbeno);
		}

		#endregion

		void TrabajadoresZalbenobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
		}

		/// <summary>
		/// Clean the resources used
		/// </summary>
		/// <param name="disposing">true if the resource is administered; otherwise, false</param>
		protected override void Dispose(bool disposing)
		{
			// Designer components are disposed only on an explicit dispose, while the base class
			// is called in both cases.
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
	}
}
