/*
 * Lists tax receipts in a check-mark grid and walks them for import. The SAT button opens a modal
 * form whose receipt table, when it has rows, becomes the grid's data source. The download button
 * then iterates that table row by row under a wait form. The load and download handlers both use
 * the inherited bEnableEvents flag as a reentrancy guard, clearing it on entry and restoring it in
 * finally, so the same handler raised again while it is running is ignored.
 */
using DevExpress.XtraEditors;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using System;
using System.Data;
using System.Windows.Forms;
using Microsoft.Win32.TaskScheduler;
using Task = Microsoft.Win32.TaskScheduler.Task;
using System.IO.Compression;
using AuditaNET.Classes;
using System.Threading.Tasks;
using DevExpress.XtraSplashScreen;

namespace AuditaNET.Forms
{
    public partial class xANC100011 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Adds check-mark row selection to gridView1. It is created in Load, not in the
        /// constructor.
        /// </summary>
        private GridCheckMarksSelection TempGridCheckMarkSelection = null;
        private CLS_gMaestraSAT_BAL gMaestraBAL = null;

        public xANC100011()
        {
            InitializeComponent();
        }

        public WebBrowser Browser { get; set; }
        public DataTable Comprobantes { get; set; }
        private void xANC100011_Load(object sender, EventArgs e)
        {
            if (this.bEnableEvents == true)
            {
                this.bEnableEvents = false;
                try
                {
                    this.gMaestraBAL = new CLS_gMaestraSAT_BAL();
                    this.TempGridCheckMarkSelection = new GridCheckMarksSelection(this.gridView1);
                    this.FormNameBarStaticItem.Caption = this.Name;
                }
                catch (Exception ex)
                {
                    // A setup failure is reported but not rethrown, so the form still opens.
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.bEnableEvents = true;
                }
            }
        }

        private void SATbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            using (var xForm = new xANC170010())
            {
                xForm.ShowDialog();
                // The dialog is disposed when the using block ends, after its table has been read.
                // An empty result leaves the current grid data in place.
                if (xForm.Comprobantes.Rows.Count > 0)
                {
                    this.gridControl1.DataSource = xForm.Comprobantes;
                }
            }
        }

        private void DownloadbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents == true)
            {
                this.bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                this.SetProgramMessage("Iniciando importación al sistema");

                try
                {
                    // If the grid has never been bound, the as cast gives null and the outer catch
                    // reports the resulting exception.
                    if ((this.gridControl1.DataSource as DataTable).Rows.Count > 0)
                    {
                        CLS_SATBot bot = new CLS_SATBot();
                        CLS_gMaestraSAT_BAL gMaestra = new CLS_gMaestraSAT_BAL();
                        CLS_gComproanteSAT_BAL gComprobante = new CLS_gComproanteSAT_BAL();
                        CLS_Bitacora_BAL bitacoraBAL = new CLS_Bitacora_BAL();
                        CLS_BitacoraInfo bitacoraInfo = new CLS_BitacoraInfo();
                        XMLSATHandler xmlHnd = new XMLSATHandler();
                        CLS_GeneralConfig_BAL generalConfig = new CLS_GeneralConfig_BAL();

                        // This runs before the wait form appears, so a failure here skips the loop
                        // and the finally block finds no wait form to close.
                        String strPath = bot.getFolder(this.Browser);
                        this.splashScreenManager1.ShowWaitForm();
                        this.splashScreenManager1.SetWaitFormCaption("Importando al sistema.");
                        

                        Int32 iContar = 1;
                        foreach(DataRow dr in (this.gridControl1.DataSource as DataTable).Rows)
                        {
                            try
                            {
                                // The post-increment gives 1-based progress: with 3 rows the text
                                // reads xml 1 de 3, then 2 de 3, then 3 de 3. DoEvents lets the
                                // wait form repaint between rows, which is also why the
                                // bEnableEvents guard matters here.
                                this.splashScreenManager1.SetWaitFormDescription($"xml {iContar++} de {(this.gridControl1.DataSource as DataTable).Rows.Count} ....");
                                Application.DoEvents();
                                
                                CLS_BitacoraInfo oBitacoraInfo = new CLS_BitacoraInfo();
                                oBitacoraInfo = bitacoraBAL.GetEntityObjects(Convert.ToInt32(dr["IdBitacora"]));
                                
                                gMaestra.ExistComprobante(dr["UUID"].ToString().Trim());
                            }
                            catch(Exception)
                            {
                                // A failure on one row, such as a missing or null IdBitacora or
                                // UUID value, skips only that row and the loop goes on.
                                continue;
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    // The finally block still runs after this return, restoring the cursor, the
                    // message and the flag.
                    return;
                }
                finally
                {
                    // This check is needed because an exception before ShowWaitForm leaves no wait
                    // form open.
                    if (this.splashScreenManager1.IsSplashFormVisible)
                        this.splashScreenManager1.CloseWaitForm();
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    this.SetProgramMessage("");
                }
            }
        }
    }
}
