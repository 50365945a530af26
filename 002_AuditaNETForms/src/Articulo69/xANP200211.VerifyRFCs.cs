/*
 * Runs the form's automatic RFC verification and its supporting tasks: exporting a grid to Excel,
 * recording each verification in a history store, reading back the latest verification date and
 * showing tray balloon notifications. verifyRFCs drives the flow when AutoVerify is Yes. Before
 * each validation pass it switches the shared CurrentArticle, first to Articulo 69 and then to
 * 69B, so the history and date methods see the article of the current pass. Both of those methods
 * turn CurrentArticle into the text "69" or "69B", and the history counts come from filtering
 * dtRFCsInternos by origin. The form closes itself once both passes finish or a pass throws.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using AuditaNET.Properties;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.MINETRA.WinForms;
using DevExpress.Utils;
using DevExpress.XtraPrinting;
using DevExpress.XtraEditors;
using IOFile = System.IO.File;
using Path = System.IO.Path;
using FileInfo = System.IO.FileInfo;
using System.Data;
using System.Runtime.InteropServices;

namespace AuditaNET.Forms.Articulo69
{
    public partial class xANP200211 : eBookGeneralRibbonForm
    {

        #region [ EXPORTACION EXCEL ] 
        /// <summary>
        /// Metodo generico para exportar a excel
        /// </summary>
        /// <param name="FileName">Ruta incluyendo el nombre del archivo con su extension. MiExcel.xlsx</param>
        /// <param name="DataView">Agregar la vista del grid a exportar</param>
        /// <param name="GridC">Agregar GridControl a Exportar</param>
        /// <param name="AutoSize">Indica si ajusta o no el tamaño de las columnas al exportar a excel.</param>

        private void ExportToExcel(string FileName, DevExpress.XtraGrid.Views.Grid.GridView DataView, DevExpress.XtraGrid.GridControl GridC, bool AutoSize) {
            string Ext;
            // The extension comes from the path alone. FileInfo throws if the path is invalid, and
            // the switch below compares exactly and case-sensitively, so only a lowercase ".xlsx"
            // produces a file.
            FileInfo objFileInfo = new FileInfo(FileName);
            Ext = objFileInfo.Extension;
            //  Personaliza el aspecto que mostrará la impresión
            DataView.OptionsPrint.PrintFooter = false;
            DataView.OptionsPrint.UsePrintStyles = false;
            // These settings are written onto the view itself and stay in effect after the export.
            // AutoSize decides whether columns are fitted to the page width.
            DataView.OptionsPrint.AutoWidth = AutoSize;
            // Groups and detail rows are expanded so the file holds every row, not only those
            // currently expanded in the grid.
            DataView.OptionsPrint.ExpandAllDetails = true;
            DataView.OptionsPrint.ExpandAllGroups = true;
            DataView.OptionsBehavior.AutoPopulateColumns = true;
            DataView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;

            //&&&&    Setea la exportación para que busque las propiedades de style o styleXF que
            //&&&&    se encuentren en los registros en el Excel
            XlsxExportOptions objXls = new XlsxExportOptions(TextExportMode.Text);
            // SingleFile writes the whole grid into one workbook, and TextExportMode.Text writes
            // cells as their displayed text rather than as typed values.
            objXls.ExportMode = XlsxExportMode.SingleFile;
            // Any extension other than ".xlsx" falls through the switch and nothing is written.
            switch (Ext) {
                case ".xlsx":
                    GridC.ExportToXlsx(FileName, objXls);
                    break;
            }
        }
        #endregion

        #region [ GUARDAR HISTORIAL VERIFICACION ]

        /// <summary>
        /// Builds one history entry for the current article and saves it. RFCs must be a
        /// comma-separated list of quoted values, because it is placed verbatim inside a DataTable
        /// IN filter. Any failure, from a bad filter to a save error, is shown in a message box
        /// rather than thrown.
        /// </summary>
        private void GuardarBitacoraVerificacion(int TotalVericacion, int CantidadEncontrados, String RFCs, String mensaje, String Acccion) {
            try {
                CLS_HistorialVerificacionArticulo69Info HistorialVerificacion = new CLS_HistorialVerificacionArticulo69Info();
                CLS_HistorialVerificacionArticulo69BAL wHistorialVerificacion = new CLS_HistorialVerificacionArticulo69BAL();

                // Formatting to text and parsing back drops the fractional seconds, so the stored
                // timestamp is whole-second; e.g. 14:05:09.734 is saved as 14:05:09.
                string fechaHoy = System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                HistorialVerificacion.FechaVerificacion = Convert.ToDateTime(fechaHoy);
                HistorialVerificacion.CantidadEncontrados = CantidadEncontrados;
                HistorialVerificacion.TotalVericacion = TotalVericacion;
                HistorialVerificacion.Message = mensaje;
                HistorialVerificacion.Accion = Acccion;

                // An empty list is replaced so the filter still reads IN (''), valid syntax
                // instead of an empty IN ().
                if (String.IsNullOrEmpty(RFCs))
                    RFCs = "''";

                if(CurrentArticle == ArticleType.Articulo69)
                    HistorialVerificacion.Articulo = "69";
                else
                    HistorialVerificacion.Articulo = "69B";

                // Counts the supplier rows whose RFC is in the checked list; e.g. RFCs
                // "'AAA','BBB'" with only AAA present as a Proveedores row gives 1.
                var CantP = dtRFCsInternos.Compute("count(RFC)", string.Format("Origen = 'Proveedores' and RFC in ({0})", RFCs));

                // A null or DBNull result is recorded as zero.
                if (CantP != null && CantP != DBNull.Value){
                    HistorialVerificacion.CantidadRFCProveedores = Convert.ToInt32(CantP);
                }
                else {
                    HistorialVerificacion.CantidadRFCProveedores = 0;
                }

                // The same count for rows of origin Clientes, using the same list.
                var CantC = dtRFCsInternos.Compute("count(RFC)", string.Format("Origen = 'Clientes' and RFC in ({0})", RFCs));

                if (CantC != null && CantC != DBNull.Value){
                    HistorialVerificacion.CantidadRFCClientes = Convert.ToInt32(CantC);
                }
                else {
                    HistorialVerificacion.CantidadRFCClientes = 0;
                }

                wHistorialVerificacion.Save(HistorialVerificacion);
            }
            catch(Exception ex) {
                MessageBox.Show("GuardarBitacoraVerificacion: " + ex.Message);
            }
        }

        /// <summary>
        /// Obtiene la última fecha de verificación de RFCs
        /// </summary>
        private void getDateVerification() {
            CLS_HistorialVerificacionArticulo69Info wHistorialVerificacion = new CLS_HistorialVerificacionArticulo69Info();
            CLS_HistorialVerificacionArticulo69BAL wBLHistorialVerificacion = new CLS_HistorialVerificacionArticulo69BAL();

            string varArticulo = string.Empty;

            if (CurrentArticle == ArticleType.Articulo69) {
                varArticulo = "69";
            }
            else {
                varArticulo = "69B";
            }

            // Fetches the most recent history entry for the current article. When none exists, the
            // label keeps its previous text.
            wHistorialVerificacion = (wBLHistorialVerificacion.GetLasHistorial(varArticulo));

            if (wHistorialVerificacion != null) {
                this.labelControlDateVerification.Text = wHistorialVerificacion.FechaVerificacion.ToString();
            }
        }
        #endregion

        #region [ EXECUTES ]
        
        /// <summary>
        /// Proceso de revision de RFCs de manera automática
        /// </summary>
        public void verifyRFCs() {
            // Runs only in auto-start mode; otherwise the method returns without doing anything.
            if (AutoVerify == AutoStart.Yes) {

                Bitmap bmpIcon = new Bitmap(Resources.Search);
                // GetHicon creates an unmanaged icon handle that Icon.FromHandle does not take
                // ownership of. That is why the finally block frees it with DestroyIcon after
                // disposing the Icon.
                IntPtr hIcon = bmpIcon.GetHicon();
                Icon icon = Icon.FromHandle(hIcon);

                try {

                    getNotifyIcon(icon, CurrentArticle.ToString(), CurrentArticle.ToString(), "Iniciando proceso: Verificar RFC.", ToolTipIcon.Info, 3000);

                    // Two passes run in a fixed order: pass 0 checks Articulo 69 and pass 1 checks
                    // Articulo 69B. CurrentArticle is set before each validation so the validation
                    // and the balloon text refer to the same article.
                    for(int i = 0; i < 2; i++) {

                        if(i == 0) {
                            //Verificar Articulo 69
                            CurrentArticle = ArticleType.Articulo69;

                            ValidateGeneralArticulo69();
                        }

                        if (i == 1) {
                            //Verificar Articulo 69b
                            CurrentArticle = ArticleType.Articulo69B;

                            ValidateGeneralArticulo69B();
                        }

                        // VerificacionFinalizada is read after each pass to choose between a
                        // completion balloon and a warning balloon. A warning for 69 does not stop
                        // the 69B pass.
                        if (VerificacionFinalizada) {
                            getNotifyIcon(icon, CurrentArticle.ToString(), CurrentArticle.ToString(), "Proceso completo: Verificar RFCs.", ToolTipIcon.Info, 3000);  
                        }
                        else {
                            getNotifyIcon(icon, CurrentArticle.ToString(), CurrentArticle.ToString(), "La verificación de RFCs no terminó correctamente.", ToolTipIcon.Warning, 3000);
                        }
                    }// End For

                    // The form closes after both passes, and the catch block also closes it when
                    // any pass throws.
                    this.Close();
                }
                catch (Exception ex) {
                    // The error balloon names whichever article was active when the exception
                    // occurred.
                    getNotifyIcon(icon, CurrentArticle.ToString(), CurrentArticle.ToString(), "verifyRFCs: " + ex.Message, ToolTipIcon.Error, 3000);
                    this.Close();
                }
                finally {
                    icon.Dispose();
                    // The handle is a Windows icon only on Windows; Mono has no user32 DestroyIcon.
                    if (Environment.OSVersion.Platform == PlatformID.Win32NT)
                        DestroyIcon(hIcon);
                    bmpIcon.Dispose();
                }
            }
        }
        #endregion

        #region [ METHODS ]

        /// <summary>
        /// Frees the icon handle that verifyRFCs obtains from GetHicon.
        /// </summary>
        [DllImport("user32.dll", SetLastError = true)]
        private static extern bool DestroyIcon(IntPtr hIcon);
        
        /// <summary>
        /// Config notify icon
        /// </summary>
        /// <param name="text">Text to display</param>
        /// <param name="iconText">Icon type</param>
        /// <param name="time">Time in milliseconds</param>
        private void getNotifyIcon(System.Drawing.Icon iconBase, string placeHolder, string title, String text, System.Windows.Forms.ToolTipIcon iconText, int time) {
            // All calls share one tray icon, so each call replaces the icon, hover text and
            // balloon of the previous one. placeHolder becomes the hover text, and time is the
            // requested display duration in milliseconds.
            this.VerificationNotifyIcon.Icon = iconBase;
            this.VerificationNotifyIcon.Text = placeHolder;
            this.VerificationNotifyIcon.BalloonTipTitle = title;
            this.VerificationNotifyIcon.BalloonTipIcon = iconText;
            this.VerificationNotifyIcon.BalloonTipText = text;
            this.VerificationNotifyIcon.ShowBalloonTip(time);
        }
        #endregion

        #region [ REVIEW CONTROLS ]

        private void RibbonControl_Click(object sender, EventArgs e) {
        }

        protected override void Dispose(bool disposing) {
            // Releases the designer-created components only when disposing from code, then lets
            // the base form do its own cleanup.
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion
    }
}
