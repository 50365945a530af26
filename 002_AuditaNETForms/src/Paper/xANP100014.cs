/*
 * Reads CFDI XML files from a configured folder into a staging grid, then imports those rows
 * through CLS_PaperB2B_BAL and writes a log. On load the form takes the input, processed and error
 * folders from configuration, builds the staging table and parses every *.xml file. Already-logged
 * or unreadable files go to a skipped-files table that the summary dialog shows; parsed files
 * become one or more staging rows and are moved to the processed folder. Importar inserts rows
 * whose UUIDs are not yet stored, then GuardarBitacora logs each file with its rows. The shared
 * bEnableEvents flag keeps a load and an import from overlapping while DoEvents lets UI events
 * through.
 */
using DevExpress.Data;
using DevExpress.XtraGrid;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
using LORVAVEX.MINETRA.WinForms;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace AuditaNET.Forms.Paper
{
	public partial class xANP100014 : eBookGeneralRibbonForm
	{
		#region Variables
		/// <summary>
		/// When true, Load starts the import itself once loading has produced rows, and CargarXML
		/// shows neither its completion message nor the summary dialog. It must be set before the
		/// form loads.
		/// </summary>
		public bool InicioAutomatico;
		/// <summary>
		/// Staging rows bound to gridControl1. CargarTabla builds its schema and runs only on Load,
		/// so rows from a later folder pick are appended to the earlier ones.
		/// </summary>
		DataTable TablaTemporal = new DataTable();
		/// <summary>
		/// Files skipped during a load, one per row in the single "Archivo" column. It is shown in
		/// the summary dialog and then set to null, so each writer recreates it through
		/// CargarTableB2B when it finds null.
		/// </summary>
		DataTable TablaB2BRegistrados = new DataTable();
		CLS_PaperB2B_BAL PaperBAL = new CLS_PaperB2B_BAL();
		CLS_ConfPaper_BAL ConfPaper = new CLS_ConfPaper_BAL();
		CLS_ConfPaper_Info ConfInfo = new CLS_ConfPaper_Info();
		private bool ArchivosImportados;
		/// <summary>
		/// Progress counter shared by both passes. CargarXML advances it per file handled and never
		/// resets it; Importar resets it to 0 and counts only the rows it inserts.
		/// </summary>
		private int contador=0;
		/// <summary>
		/// Full path of the XML file being read; MoverArchivos receives it to move that file to the
		/// processed or error folder.
		/// </summary>
		string DireccionArchivo =string.Empty;
		string DirectorioProcesados = string.Empty;

		#endregion
		public xANP100014()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Order matters: CargarTableB2B gives the skipped-files table its column and CargarTabla
		/// builds the staging schema before CargarXML writes to either table.
		/// </summary>
		private void xANP100014_Load(object sender, EventArgs e)
		{
			FormNameBarStaticItem.Caption = this.Name;
			// The processed and error text boxes filled here are what CargarXML passes to
			// MoverArchivos, so these configured values decide where files end up.
			ConfInfo = ConfPaper.GetGeneralConfigInfo();
			XmlButtonEdit.Text = ConfInfo.DirectorioB2B;
			ProcesadostextEdit.Text = ConfInfo.DirectorioProcesadosB2B;
			ErrorestextEdit.Text = ConfInfo.DirectorioErroresB2B;
			DirectorioProcesados = ConfInfo.DirectorioProcesadosB2B;
			this.FormNameBarStaticItem.Caption = this.Name;
			CargarTableB2B();
			CargarTabla();
			CargarXML(XmlButtonEdit.Text);
			// The automatic import runs only when loading staged at least one row; PerformClick
			// goes through the same handler and bEnableEvents check as a user click.
			if (InicioAutomatico == true && gridView1.RowCount>0)
			{
				Importar_BarButtonItem.PerformClick();
            }


        }
		/// <summary>
		/// Column names must match the grid FieldNames and the names CargarComplemento writes. Only
		/// the two amount columns are typed double, which lets the grid's "C2" format show
		/// CfdiMontoTotal as money; every other column, Linea included, holds strings.
		/// </summary>
		public void CargarTabla()
		{
			TablaTemporal = new DataTable();
			TablaTemporal.Columns.Add("DocumentCode");
			TablaTemporal.Columns.Add("ReceptionDate");
			TablaTemporal.Columns.Add("BatchNumber");
			TablaTemporal.Columns.Add("CompanyCode");
			TablaTemporal.Columns.Add("CompanyName");
			TablaTemporal.Columns.Add("CompanyRFC");
			TablaTemporal.Columns.Add("CustomerNumber");
			TablaTemporal.Columns.Add("CustomerName");
			TablaTemporal.Columns.Add("CustomerRFC");
			TablaTemporal.Columns.Add("VendorNumber");
			TablaTemporal.Columns.Add("VendorName");
			TablaTemporal.Columns.Add("VendorRFC");
			TablaTemporal.Columns.Add("CfdiDocumentType");
			TablaTemporal.Columns.Add("CfdiUUID");
			TablaTemporal.Columns.Add("CfdiMontoTotal", typeof(double));
			TablaTemporal.Columns.Add("CfdiMoneda");
			// CargarComplemento writes "CfdiTipodeCambio"; DataTable name lookup falls back to a
			// case-insensitive match, so that name reaches this column.
			TablaTemporal.Columns.Add("CfdiTipodecambio");
			// The grid column FieldName and the write in CargarComplemento use this same name, so
			// all three change together.
			TablaTemporal.Columns.Add("fdiTaxCode");
			TablaTemporal.Columns.Add("CfdiPaymentTerms");
			TablaTemporal.Columns.Add("CfdiNumRegistroSAP");
			TablaTemporal.Columns.Add("CfdiFechaRegistroSAP");
			TablaTemporal.Columns.Add("PaymentBanckName");
			TablaTemporal.Columns.Add("PaymentUUID");
			TablaTemporal.Columns.Add("PaymentMontoTotal", typeof(double));
			TablaTemporal.Columns.Add("PaymentMoneda");
			TablaTemporal.Columns.Add("PaymentTipodeCambio");
			TablaTemporal.Columns.Add("PaymentNumRegistroSAP");
			TablaTemporal.Columns.Add("PaymentFechaRegistroSAP");
			TablaTemporal.Columns.Add("ProfitCenter");
			TablaTemporal.Columns.Add("Factura");
			TablaTemporal.Columns.Add("Errores");
			TablaTemporal.Columns.Add("FileName");
			TablaTemporal.Columns.Add("Linea");
		}
		/// <summary>
		/// Walks every staging row and inserts it when VerificarUUID returns zero or less for its
		/// CFDI and payment UUID pair. Rows already stored are skipped without advancing contador.
		/// Only after the loop completes is the button disabled and the log written.
		/// </summary>
		private void Importar_BarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			try
			{
				contador = 0;
				if (TablaTemporal != null)
				{


					//Importar Tabla Final
					if (bEnableEvents == true)
					{
						// Cleared before DoEvents runs, so a click or folder pick arriving
						// mid-loop cannot start another import or a load; the finally block
						// restores it.
						bEnableEvents = false;
						Cursor = Cursors.WaitCursor;
						try
						{
							if (!this.splashScreenManager1.IsSplashFormVisible)
								this.splashScreenManager1.ShowWaitForm();
							splashScreenManager1.SetWaitFormCaption("Por favor espere...");
							// Lets the wait form paint before the loop holds the UI thread.
							Application.DoEvents();
							foreach (DataRow Importar in TablaTemporal.Rows)
							{
								// "CFDIUUID" and "PAYMENTUUID" resolve to the CfdiUUID and
								// PaymentUUID columns through the case-insensitive name lookup.
								if (PaperBAL.VerificarUUID(Importar["CFDIUUID"].ToString(), Importar["PAYMENTUUID"].ToString()) <= 0)
								{
									PaperBAL.Insertar(Importar);
									if (contador <= TablaTemporal.Rows.Count)
									{
										contador++;
                                    }
									// Example: if 3 of 5 rows are new, the last text reads "3 de
									// 5", since stored rows do not advance contador.
									splashScreenManager1.SetWaitFormDescription("Importando Informacion." + contador + " de " + TablaTemporal.Rows.Count);
								}
							}
							Importar_BarButtonItem.Enabled = false;
							GuardarBitacora();
							MessageBox.Show("Importación finzalizada satisfactoriamente","Importar",MessageBoxButtons.OK);
							
						}
						catch (Exception E)
						{
							// An exception stops the loop at the failing row; rows already passed
							// to Insertar were sent, the button stays enabled and GuardarBitacora
							// is not called.
							MessageBox.Show(E.Message + Environment.NewLine + E.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
						}
						finally
						{
							if (this.splashScreenManager1.IsSplashFormVisible)
								this.splashScreenManager1.CloseWaitForm();
							bEnableEvents = true;
                            Cursor = Cursors.Default;
						}
					}
				}
				else
				{
					MessageBox.Show("No se ha cargado los Archivos XML", "Importar", MessageBoxButtons.OK);
				}
			}
			catch(Exception ex)
			{
                // The rethrown exception carries only the original message text, not the original
                // exception.
                throw new Exception(string.Format("Error al Importar Archivo Paper: {0}", ex.Message));
            }
		}
		private void ConfiguracionBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			// Runs modally. The folders on this form were read on Load, so changes made in the
			// dialog show here only after the form loads again.
			xANP100011 ConfiguracionPaper = new xANP100011();
			ConfiguracionPaper.ShowDialog();
		}
		private void ReporteBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			xANP100013 Reporte = new xANP100013();
			// The new instance is used for its Name. If an open form has that name, the new one is
			// discarded and the open one activated. SingleOrDefault throws when two open forms
			// share the name.
			Form ReporteAbierto = Application.OpenForms.OfType<Form>().Where(pre => pre.Name == Reporte.Name).SingleOrDefault();
			if (ReporteAbierto != null)
			{
				Reporte.Close();
				ReporteAbierto.Activate();
				return;
			}
			Reporte.ShowDialog();
        }
		private void XmlButtonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
		{
			string Directorio = string.Empty;
			System.Windows.Forms.FolderBrowserDialog FolderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
			// Cancelling changes nothing. On OK the rows are appended to the current staging
			// table, because CargarTabla is not called here.
			if (FolderBrowserDialog1.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
				Directorio = FolderBrowserDialog1.SelectedPath;
				XmlButtonEdit.Text = FolderBrowserDialog1.SelectedPath;
                CargarXML(Directorio);
            }
		}

		private void gridControl1_Click(object sender, EventArgs e)
		{

		}

		/// <summary>
		/// Each *.xml file takes one of four paths. Already in the log: recorded as skipped, logged
		/// as "Archivo ya Importado" and left in place. Parsed: rows staged and file moved to the
		/// processed folder. Parse failure: recorded as skipped, logged as "Error de Lectura" and
		/// moved to the error folder. IsValid false: nothing staged, logged or moved.
		/// </summary>
		private void CargarXML(string DirectorioXML)
		{
			CLS_BitacoraPaper_BAL BitacoraPaper_BAL = new CLS_BitacoraPaper_BAL();
			CLS_BitacoraPaper_Info BitacoraPaper_Info = new CLS_BitacoraPaper_Info();
			CLS_CompaniaBAL Compaia = new CLS_CompaniaBAL();
			CLS_CompaniaInfo CompanyInfo = Compaia.GetCompaniaInfo();
			// The AR/AP split in LlenarTablaFinal compares against the company RFC, so without
			// company info loading stops before any file is touched.
			if (CompanyInfo == null)
			{
				MessageBox.Show("RFC no configurado", "Cargar XML", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				return;
			}
			// When a load or import is already running, the call returns without doing anything or
			// showing a message.
			if (bEnableEvents == true)
			{
				bEnableEvents = false;
				Cursor = Cursors.WaitCursor;
				try
				{
					// Reset per run; any skipped file sets it, and it decides between the plain
					// message and the summary dialog below.
					ArchivosImportados = false;
					// A missing folder makes GetFiles throw; the catch below shows the message and
					// stack trace.
					DirectoryInfo CargarArchivos = new DirectoryInfo(DirectorioXML);
					if (!this.splashScreenManager1.IsSplashFormVisible)
						this.splashScreenManager1.ShowWaitForm();
					splashScreenManager1.SetWaitFormCaption("Por favor espere...");
					// An empty folder returns here without rebinding the grid; the finally still
					// closes the wait form and restores the flag and cursor.
					int NumberArchivos = CargarArchivos.GetFiles("*.xml").Length;
					if (NumberArchivos == 0)
						return;
					foreach (System.IO.FileInfo XMLFile in CargarArchivos.GetFiles("*.xml"))
					{
						DireccionArchivo = XMLFile.FullName;

						//Verificar si el archivo ya existe en la bitacora
						if (BitacoraPaper_BAL.ValidarArchivo(XMLFile.Name.ToString()) > 0)
						{
							// The table is null after a summary dialog has been shown;
							// CargarTableB2B must add the Archivo column before index 0 can be
							// written.
							if (TablaB2BRegistrados == null)
							{
								TablaB2BRegistrados = new DataTable();
								CargarTableB2B();
							}
							DataRow TablaTempo = TablaB2BRegistrados.NewRow();
							TablaTempo[0] = XMLFile.Name;
							TablaB2BRegistrados.Rows.Add(TablaTempo);
							// One log object is reused for every file in the run; its fields are
							// overwritten before each save.
							BitacoraPaper_Info.FileName = XMLFile.Name;
							BitacoraPaper_Info.FechaImportacion = DateTime.Now;
							BitacoraPaper_Info.UsuarioPaper = gUsuario.Login;
							BitacoraPaper_Info.Procesado = false;
							BitacoraPaper_Info.ErrorImportacion = "Archivo ya Importado";
							BitacoraPaper_BAL.Save(BitacoraPaper_Info);
							// Already-logged files are not moved, so they stay in the input folder
							// and are found again on the next load.
							ArchivosImportados = true;
						}
						else
						{

							// The number shown continues from contador's last value, since it is
							// reset only in Importar.
							splashScreenManager1.SetWaitFormDescription("Cargando Informacion...." + contador + " de " + NumberArchivos);
							Application.DoEvents();
							List<CLS_PagoSATInfo> Pagos = new List<CLS_PagoSATInfo>();
							CLS_gMaestraInfo gMaestraInfo = new CLS_gMaestraInfo();
							CLS_gMaestraSAT_BAL gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
							CLS_IoXML_BAL IoXML_BAL = new CLS_IoXML_BAL
							{
								FacturakInfo = CompanyInfo
							};
							// A file failing IsValid gets no staging row, log entry or move, so it
							// stays in the input folder.
							if (IoXML_BAL.IsValid(XMLFile.FullName))
							{
								gMaestraInfo.XML = IoXML_BAL.ReadTextFile(XMLFile.FullName, null);
								// Seeds comprobanteInfo from the raw XML; the version-specific
								// builder below refines it.
								CLS_gComprobanteInfo comprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(null, gMaestraInfo, 0);
								Comprobante myCFdi3_3 = new Comprobante();
								LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante myCFdi = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();
								CLS_BitacoraInfo Bitacora = new CLS_BitacoraInfo();
								// Version "3.3" uses the 3.3 model and can yield payment rows; any
								// other version string uses the 3.2 model and yields one row.
								if (gMaestraSAT_BAL.GetVersionComprobante(gMaestraInfo.XML) == "3.3")
								{
                                    try
                                    {

										myCFdi3_3 = Comprobante.LoadFromFile(XMLFile.FullName);
										gMaestraInfo = IoXML_BAL.GetXMLInfo3_3(gMaestraInfo, myCFdi3_3, Bitacora);
										comprobanteInfo = IoXML_BAL.CreategComprobanteObject3_3(comprobanteInfo, myCFdi3_3, XMLFile.FullName);
										// When GetPagos returns a non-empty list, LlenarTablaFinal
										// makes one row per related document instead of one row
										// per invoice.
										Pagos = IoXML_BAL.GetPagos();
										LlenarTablaFinal(comprobanteInfo, CompanyInfo, gMaestraInfo, Pagos, XMLFile.Name);
										contador++;
										// The move follows the staging, so if moving fails the
										// catch logs the file as a read error while its rows stay
										// staged and contador advances twice.
										PaperBAL.MoverArchivos(ProcesadostextEdit.Text, DireccionArchivo, "XMLs");
                                    }
                                    catch (Exception Error)
                                    {
										if (TablaB2BRegistrados == null)
										{
											TablaB2BRegistrados = new DataTable();
											CargarTableB2B();
										}
 										DataRow TablaTempo = TablaB2BRegistrados.NewRow();
										TablaTempo[0] = XMLFile.Name;
										TablaB2BRegistrados.Rows.Add(TablaTempo);
										BitacoraPaper_Info.FileName = XMLFile.Name;
										BitacoraPaper_Info.FechaImportacion = DateTime.Now;
										BitacoraPaper_Info.UsuarioPaper = gUsuario.Login;
										BitacoraPaper_Info.Procesado = false;
										BitacoraPaper_Info.ErrorImportacion = "Error de Lectura";
										BitacoraPaper_BAL.Save(BitacoraPaper_Info);
										ArchivosImportados = true;
										// Unreadable files go to the error folder, and contador
										// still advances so the progress text counts them.
										PaperBAL.MoverArchivos(ErrorestextEdit.Text, DireccionArchivo, "XMLs");
										contador++;
									}
									
								}
								else
								{

									try
									{
										myCFdi = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XMLFile.FullName);
										gMaestraInfo = IoXML_BAL.GetXMLInfo(gMaestraInfo, myCFdi, Bitacora);

										comprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(comprobanteInfo, myCFdi, XMLFile.FullName);
										// Null payments send LlenarTablaFinal to its single-row
										// branch, so each 3.2 file yields one row with Linea 0.
										LlenarTablaFinal(comprobanteInfo, CompanyInfo, gMaestraInfo, null, XMLFile.Name);
										contador++;
										PaperBAL.MoverArchivos(ProcesadostextEdit.Text, DireccionArchivo, "XMLs");
									}
									catch (Exception error)
									{
										if (TablaB2BRegistrados == null)
										{
											TablaB2BRegistrados = new DataTable();
											CargarTableB2B();
										}
										DataRow TablaTempo = TablaB2BRegistrados.NewRow();
										TablaTempo[0] = XMLFile.Name;
										TablaB2BRegistrados.Rows.Add(TablaTempo);
										BitacoraPaper_Info.FileName = XMLFile.Name;
										BitacoraPaper_Info.FechaImportacion = DateTime.Now;
										BitacoraPaper_Info.UsuarioPaper = gUsuario.Login;
										BitacoraPaper_Info.Procesado = false;
										BitacoraPaper_Info.ErrorImportacion = "Error de Lectura";
										BitacoraPaper_BAL.Save(BitacoraPaper_Info);
										ArchivosImportados = true;
										PaperBAL.MoverArchivos(ErrorestextEdit.Text, DireccionArchivo, "XMLs");
										contador++;
									}
								}
							}
						}
					
					}
					// Binding after the loop shows every staged row, including rows from earlier
					// loads in this form.
					gridControl1.DataSource = TablaTemporal;
					
					// The plain message appears only on a manual run with no skipped files.
					// Otherwise, on a manual run, the summary dialog opens. The wait form is closed before
					// ShowDialog here, because the finally block runs only after the dialog
					// returns.
					if (InicioAutomatico==false && ArchivosImportados==false)
					{
                        // gridView1.RowCount counts staged rows, not files; one payment file with
                        // 3 related documents adds 3 to "Procesados".
                        MessageBox.Show("Cargar de XML Completada: " + Environment.NewLine + "Archivos Totales:" + NumberArchivos + Environment.NewLine + " Procesados:" + gridView1.RowCount, "Cargar XML", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    }
                    else if (InicioAutomatico==false)
                    {
						if (this.splashScreenManager1.IsSplashFormVisible)
							this.splashScreenManager1.CloseWaitForm();
						bEnableEvents = true;
                        Cursor = Cursors.Default;
                        //Abrir resumen 
                        xANP100023 Resumen = new xANP100023();
						Resumen.textEditTotal.Text = NumberArchivos.ToString();
						// The errors box counts all skipped files, both already-logged and
						// unreadable.
						Resumen.textEditErrores.Text = (TablaB2BRegistrados == null ? 0 : TablaB2BRegistrados.Rows.Count).ToString();
						Resumen.gridControl1.DataSource = TablaB2BRegistrados;
						Resumen.ShowDialog();
						// Cleared so the next load starts with an empty skipped list; writers
						// recreate it when needed.
						TablaB2BRegistrados = null;

                    }


				}
				catch(Exception ex)
                {
					// Returning from the catch still runs the finally, which closes the wait form
					// and restores the flag and cursor.
					MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
					return;
                }
				finally
                {
					if (this.splashScreenManager1.IsSplashFormVisible)
						this.splashScreenManager1.CloseWaitForm();
					bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
			}
		}
		/// <summary>
		/// Turns one parsed CFDI into staging rows. With payments there is one row per related
		/// document across all payments, Linea counting from 1; otherwise there is a single row
		/// with Linea 0. Example: payments holding 2 and 1 related documents give three rows, Linea
		/// 1 to 3, each with this CFDI's UUID as PaymentUUID and the related document's UUID as
		/// CfdiUUID.
		/// </summary>
		public void LlenarTablaFinal(CLS_gComprobanteInfo comprobanteInfo, CLS_CompaniaInfo CompanyInfo, CLS_gMaestraInfo gMaestraInfo, List<CLS_PagoSATInfo> Pagos, string FileNameXML)
		{ 
			int Linea = 0;
			bool Factura = false;
			//Agrupar datos de CFDi o Pagos
			CLS_PaperB2B_Info PaperB2B_Info = new CLS_PaperB2B_Info();
			DataRow TablaTemp = TablaTemporal.NewRow();
			// Exact string comparison: when the company issued the document it is "AR" with the
			// receiver as customer; otherwise it is "AP" with the issuer as vendor and the
			// receiver as the company. An RFC differing only in case goes to AP.
			if(CompanyInfo.Rfc == comprobanteInfo.EmisorRFC)
			{
				//Es una Cuenta por cobrar
				PaperB2B_Info.DocumentCode = "AR";
				PaperB2B_Info.CustomerNumber = string.Empty;
				PaperB2B_Info.CustomerName = comprobanteInfo.ReceptorRazonSocial;
                PaperB2B_Info.CustomerRFC = comprobanteInfo.ReceptorRFC;
				PaperB2B_Info.CompanyName = comprobanteInfo.EmisorRazonSocial;
				PaperB2B_Info.CompanyRFC= comprobanteInfo.EmisorRFC;
			}
			else
			{
				//Cuenta por Pagar
				PaperB2B_Info.DocumentCode = "AP";
				PaperB2B_Info.VendorNumber = string.Empty;
				PaperB2B_Info.VendorName = comprobanteInfo.EmisorRazonSocial;
				PaperB2B_Info.VendorRFC = comprobanteInfo.EmisorRFC;
				PaperB2B_Info.CompanyName = comprobanteInfo.ReceptorRazonSocial;
				PaperB2B_Info.CompanyRFC = comprobanteInfo.ReceptorRFC;
			}
			// BatchNumber, CompanyCode, CfdiDocumentType and CfdiTaxCode are always written as 0
			// or empty by this method.
			PaperB2B_Info.ReceptionDate = comprobanteInfo.FechaTimbrado;
			PaperB2B_Info.BatchNumber = 0;
			PaperB2B_Info.CompanyCode= string.Empty;
			PaperB2B_Info.CfdiDocumentType= string.Empty;
			PaperB2B_Info.CfdiTaxCode = 0;
			
			if (Pagos!=null && Pagos.Count>0)
			{
                // PaperB2B_Info is one object changed for each row. CargarComplemento copies its
                // current values into a new DataRow, so fields not rewritten for a payment carry
                // over from the previous one.
                foreach (CLS_PagoSATInfo PagosInfo in Pagos)
                {
					PaperB2B_Info.PaymentUUID = comprobanteInfo.UUID;
					PaperB2B_Info.PaymentMoneda = PagosInfo.MonedaP;

					// Empty text becomes 0; other text goes through Convert.ToDecimal with the
					// current culture. A value it cannot parse throws, the caller logs the file as
					// a read error, and rows already added from this file stay staged.
					if (String.IsNullOrEmpty(PagosInfo.TipoCambioP))
					{
						PaperB2B_Info.PaymentTipodeCambio = 0;
					}
					else
					{
						PaperB2B_Info.PaymentTipodeCambio = System.Convert.ToDecimal(PagosInfo.TipoCambioP);
                    }
                    if (String.IsNullOrEmpty(PagosInfo.Monto))
                    {
						PaperB2B_Info.PaymentMontoTotal = 0;
					}
					else
					{
						PaperB2B_Info.PaymentMontoTotal = Convert.ToDecimal(PagosInfo.Monto);
                    }
					
					PaperB2B_Info.PaymentNumRegistroSAP = string.Empty;
					
                    foreach (var DoctoRel in PagosInfo.Documentos)
                    {
						// Linea is not reset between payments, so it numbers related documents
						// across the whole file.
						Linea++;
						PaperB2B_Info.CfdiUUID = DoctoRel.IdDocumento;

                        if (String.IsNullOrEmpty(DoctoRel.ImpPagado))
                        {

							PaperB2B_Info.CfdiMontoTotal = 0;
                        }
                        else
                        {
							PaperB2B_Info.CfdiMontoTotal = Convert.ToDecimal(DoctoRel.ImpPagado);
                        }
                        if (String.IsNullOrEmpty(DoctoRel.TipoCambioDR))
                        {
							PaperB2B_Info.CfdiTipodeCambio = 0;
                        }
                        else
                        {
							PaperB2B_Info.CfdiTipodeCambio = Convert.ToDecimal(DoctoRel.TipoCambioDR);
                        }
                        if (String.IsNullOrEmpty(DoctoRel.MonedaDR))
                        {
							PaperB2B_Info.CfdiMoneda = string.Empty;
                        }
                        else
                        {
							PaperB2B_Info.CfdiMoneda = DoctoRel.MonedaDR;
                        }
						// Folio then Serie with no separator; folio "120" and series "A" give
						// "120A".
						PaperB2B_Info.Factura = DoctoRel.Folio + DoctoRel.Serie;
						Factura = true;
                        if (TablaTemporal.Rows.Count>=1)
                        {
							TablaTemp = TablaTemporal.NewRow();
						}
					
						TablaTemp = CargarComplemento(PaperB2B_Info,FileNameXML, Linea);
						TablaTemporal.Rows.Add(TablaTemp);
						

					}
				}
			}
			else
			{
				// Payment fields are not set in this branch and keep whatever the fresh info
				// object holds.
				PaperB2B_Info.CfdiPaymentTerms = string.Empty;
				PaperB2B_Info.PaymentBanckName= string.Empty;
				PaperB2B_Info.CfdiUUID = comprobanteInfo.UUID;
				if (String.IsNullOrEmpty(gMaestraInfo.Total.ToString()))
				{

					PaperB2B_Info.CfdiMontoTotal = 0;
				}
				else
				{
					PaperB2B_Info.CfdiMontoTotal = Convert.ToDecimal(gMaestraInfo.Total);
				}
				PaperB2B_Info.CfdiMoneda = gMaestraInfo.Moneda;
				PaperB2B_Info.CfdiTipodeCambio = Convert.ToDecimal(gMaestraInfo.TipoDeCambio);
				PaperB2B_Info.CfdiNumRegistroSAP = string.Empty;
				
				// Still false in this branch, so the label comes from the document's Folio
				// followed by its Serie.
				if(Factura == false)
				{
					PaperB2B_Info.Factura = gMaestraInfo.Folio + gMaestraInfo.Serie; 
                }
				// Linea 0 marks a plain invoice row, distinct from payment rows numbered from 1.
				TablaTemp = CargarComplemento(PaperB2B_Info, FileNameXML, 0);
				TablaTemporal.Rows.Add(TablaTemp);
			}
		}

		/// <summary>
		/// Builds, but does not add, a row of TablaTemporal from the info object; the caller adds
		/// it. The SAP date fields, ProfitCenter and Errores are always empty, so GuardarBitacora
		/// takes the imported branch for these rows.
		/// </summary>
		private DataRow CargarComplemento(CLS_PaperB2B_Info B2BInfo,string FileNameXML,int LineaXML)
		{
			DataRow TablaTemp = TablaTemporal.NewRow();
			TablaTemp["DocumentCode"] = B2BInfo.DocumentCode;
			TablaTemp["ReceptionDate"] = B2BInfo.ReceptionDate;
			TablaTemp["BatchNumber"] = B2BInfo.BatchNumber;
			TablaTemp["CompanyCode"] = B2BInfo.CompanyCode;
			TablaTemp["CompanyName"] = B2BInfo.CompanyName;
			TablaTemp["CompanyRFC"] = B2BInfo.CompanyRFC;
			TablaTemp["CustomerNumber"] = B2BInfo.CustomerNumber;
			TablaTemp["CustomerName"] = B2BInfo.CustomerName;
			TablaTemp["CustomerRFC"] = B2BInfo.CustomerRFC;
			TablaTemp["VendorNumber"] = B2BInfo.VendorNumber;
			TablaTemp["VendorName"] = B2BInfo.VendorName;
			TablaTemp["VendorRFC"] = B2BInfo.VendorRFC;
			TablaTemp["CfdiDocumentType"] = B2BInfo.CfdiDocumentType;
			TablaTemp["CfdiUUID"] = B2BInfo.CfdiUUID;
			TablaTemp["CfdiMontoTotal"] = B2BInfo.CfdiMontoTotal;
			TablaTemp["CfdiMoneda"] = B2BInfo.CfdiMoneda;
			// Reaches the "CfdiTipodecambio" column through the case-insensitive name lookup.
			TablaTemp["CfdiTipodeCambio"] = B2BInfo.CfdiTipodeCambio;
			TablaTemp["fdiTaxCode"] = B2BInfo.CfdiTaxCode;
			TablaTemp["CfdiPaymentTerms"] = B2BInfo.CfdiPaymentTerms;
			TablaTemp["CfdiNumRegistroSAP"] = B2BInfo.CfdiNumRegistroSAP;
			TablaTemp["CfdiFechaRegistroSAP"] = string.Empty;
			TablaTemp["PaymentBanckName"] = B2BInfo.PaymentBanckName;
			TablaTemp["PaymentUUID"] = B2BInfo.PaymentUUID;
			TablaTemp["PaymentMontoTotal"] = B2BInfo.PaymentMontoTotal;
			TablaTemp["PaymentMoneda"] = B2BInfo.PaymentMoneda;
			TablaTemp["PaymentTipodeCambio"] = B2BInfo.PaymentTipodeCambio;
			TablaTemp["PaymentNumRegistroSAP"] = B2BInfo.PaymentNumRegistroSAP;
			TablaTemp["PaymentFechaRegistroSAP"] = string.Empty;
			TablaTemp["ProfitCenter"] = string.Empty;
			TablaTemp["Factura"] = B2BInfo.Factura;
			TablaTemp["Errores"] = string.Empty;
			TablaTemp["FileName"] = FileNameXML;
			TablaTemp["Linea"] = LineaXML;
			return TablaTemp;
        }
		/// <summary>
		/// Writes one log header per distinct FileName in the staging table, each with one detail
		/// per staged row of that file. It covers every staging row, including rows Importar
		/// skipped because their UUIDs were already stored.
		/// </summary>
		private void GuardarBitacora()
		{
			CLS_BitacoraPaper_Info BitacoraPaper_Info = new CLS_BitacoraPaper_Info();
			CLS_BitacoraPaper_BAL BitacoraPaper_BAL = new CLS_BitacoraPaper_BAL();
			CLS_BitacoraPaperDet_Info BitacoraPaperDet_Info = new CLS_BitacoraPaperDet_Info();
			List<CLS_BitacoraPaperDet_Info> Detalles = new List<CLS_BitacoraPaperDet_Info>();
			
			// ToTable(true, "FileName") yields distinct names, so a file with three rows gives one
			// header.
			foreach (DataRow Archivo in TablaTemporal.DefaultView.ToTable(true, "FileName").Rows)
			{
				Detalles = new List<CLS_BitacoraPaperDet_Info>();
				BitacoraPaper_Info.FileName = Archivo[0].ToString();
				BitacoraPaper_Info.FechaImportacion = DateTime.Now;
				BitacoraPaper_Info.UsuarioPaper = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
				BitacoraPaper_Info.Procesado = true;
				BitacoraPaper_Info.ErrorImportacion = "";
				// Single quotes are doubled for the filter syntax; a'b.xml becomes
				// FileName='a''b.xml'.
				DataRow[] Temporal = TablaTemporal.Select(string.Format("FileName='{0}'", Archivo[0].ToString().Replace("'", "''")));

				for (int i = 0; i < Temporal.Length; i++)
				{
					BitacoraPaperDet_Info = new CLS_BitacoraPaperDet_Info();
					string UuidCFDI = Temporal[i]["CfdiUUID"].ToString();
					BitacoraPaperDet_Info.Origen = Temporal[i]["DocumentCode"].ToString();
					BitacoraPaperDet_Info.CfdiUUID = UuidCFDI;
					// "CFDINumRegistroSAP" resolves to CfdiNumRegistroSAP through the
					// case-insensitive name lookup.
					BitacoraPaperDet_Info.CFDINumRegistroSAP = Temporal[i]["CFDINumRegistroSAP"].ToString();
					BitacoraPaperDet_Info.PaymentNumRegistroSAP = Temporal[i]["PaymentNumRegistroSAP"].ToString();
					if (String.IsNullOrEmpty(Temporal[i]["Errores"].ToString()))
					{
						BitacoraPaperDet_Info.Importado = true;
						BitacoraPaperDet_Info.ErrorPaper = "";
						// Linea is stored as text, so it is parsed back; "3" gives 3.
						BitacoraPaperDet_Info.Linea = Convert.ToInt32(Temporal[i]["Linea"]);

					}
                    else
                    {
						BitacoraPaperDet_Info.Importado = false;
						BitacoraPaperDet_Info.ErrorPaper = Temporal[i]["Errores"].ToString();
						BitacoraPaperDet_Info.Linea = Convert.ToInt32(Temporal[i]["Linea"]);

					}

					Detalles.Add(BitacoraPaperDet_Info);
				}
				
				// Each file gets a new detail list, though the header object itself is reused
				// across files.
				BitacoraPaper_Info.Detalles = Detalles;
				BitacoraPaper_BAL.Save(BitacoraPaper_Info);
			}
		}

		/// <summary>
		/// Adds the table's only column. Adding it twice to the same table throws because the name
		/// already exists, so it runs on Load and right after the table is recreated.
		/// </summary>
		private void CargarTableB2B()
		{
			TablaB2BRegistrados.Columns.Add("Archivo");
        }
    }
}
