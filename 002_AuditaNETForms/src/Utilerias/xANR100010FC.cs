/*
 * Shows the comprobante rows passed in through Comprobantes in a check-mark grid and saves the XML
 * of each checked row into a folder the user picks. On load, the multi-select helper is attached
 * to gridView1, gMaestraBAL is created and a DataView of Comprobantes is bound. The Download
 * button depends on both being set by load. For each selected row it reads NUM_DOC, loads the
 * entity, fetches its XML by uuid, removes whitespace between tags and writes one file. The shared
 * bEnableEvents flag stops both handlers from running again while one is still busy.
 */
#region Using directives

using System;
using System.Data;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using DevExpress.XtraBars;
using System.Xml.Serialization;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using System.Web;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using System.Text.RegularExpressions;

#endregion

namespace AuditaNET.Forms.Utilerias
{
    public partial class xANR100010FC : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Objeto que permitirá la selección múltiple
        /// </summary>
        private GridCheckMarksSelection TempGridCheckMarkSelection;

        private CLS_gMaestraSAT_BAL gMaestraBAL;
        
        public System.Windows.Forms.WebBrowser Browser { get; set; }

        /// <summary>
        /// Must be assigned before the form loads, because the Load handler reads its Rows without
        /// a null check.
        /// </summary>
        public DataTable Comprobantes { get; set; }

        /// <summary>
        /// Constructor de la clase
        /// </summary>
        public xANR100010FC()
        {
            InitializeComponent();
        }

        private void xANR100010FC_Load(object sender, EventArgs e)
        {
            // Runs only while events are enabled. The flag is cleared for the whole body and
            // restored in finally, even after an error.
            if (bEnableEvents)
            {
                try
                {
                    bEnableEvents = false;
                    
                    gMaestraBAL = new CLS_gMaestraSAT_BAL();
                    

                    FormNameBarStaticItem.Caption = this.Name;

                    #region Selección multiple

                    // The helper is attached before the data is bound, so the check marks are in
                    // place before any rows appear.
                    TempGridCheckMarkSelection = new GridCheckMarksSelection(gridView1);

                    #endregion

                    // The binding is cleared first, so a table with zero rows leaves the grid
                    // empty. A null table throws here, and the catch below shows the message.
                    gridControl1.DataSource = null;

                    if (Comprobantes.Rows.Count > 0)
                    {
                        DataView dv = new DataView(Comprobantes);
                        gridControl1.DataSource = dv;

                    }

                }
                catch (Exception ex)
                {
                    MessageBox.Show( ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void SATbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Opens the dialog modally and reads its table only after it closes. The table is
            // bound directly, not through a DataView. If it has no rows, the current binding is
            // kept.
            using (xANC170010 frm = new xANC170010())
            {
                frm.ShowDialog();
                if (frm.Comprobantes.Rows.Count> 0)
                {
                    gridControl1.DataSource = frm.Comprobantes;
                }
               
            }
         
        }

        private void DownloadbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                    bEnableEvents = false;

                    this.Cursor = Cursors.WaitCursor;

                    string mensaje = "";

                    if (TempGridCheckMarkSelection != null)
                    {
                        // With nothing checked, nothing is written. The finally block still clears
                        // the selection and restores the cursor.
                        if (TempGridCheckMarkSelection.SelectedCount > 0)
                        {
                            string strSelectedPath = "";

                            FolderBrowserDialog fbd = new FolderBrowserDialog();

                            // Only when the serial equals this fixed value does the dialog start
                            // at the user profile. Otherwise the dialog's own default root is
                            // used.
                            if (CONFIG.LicenseSerial == "XXXX-XXXX-XXXX-0000")
                            {
                                fbd.RootFolder = Environment.SpecialFolder.UserProfile;
                            }

                            fbd.ShowDialog();
                            strSelectedPath = fbd.SelectedPath;
                            fbd.Dispose();

                            // Cancelling the dialog leaves the path empty, so no files are written
                            // and no message is shown.
                            if (!string.IsNullOrEmpty(strSelectedPath))
                            {
                                for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                                {
                                    // The id comes from the NUM_DOC column of each checked row. If
                                    // the lookup returns null, that row is skipped without any
                                    // message.
                                    CLS_gMaestraInfo gMaestraCFDInfoNew = gMaestraBAL.GetEntityObjects(Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i))["NUM_DOC"].ToString()));
                                   
                                    if (gMaestraCFDInfoNew != null)
                                    {
                                        
                                        // Each file has its own try block, so one failing invoice
                                        // adds to the message and the loop goes on with the rest.
                                        try
                                        {
                                            string xml = gMaestraBAL.GetGenericXML(gMaestraCFDInfoNew.uuid);

                                            // Whitespace between tags is collapsed, for example
                                            // "<a>\n  <b>" becomes "<a><b>". Text inside elements
                                            // is left as it is.
                                            xml = Regex.Replace(xml, @">\s+<", "><", RegexOptions.Multiline);

                                            // The general config is read again for every file, and
                                            // its FormatOutputName sets how each file is named.
                                            CLS_GeneralConfig_Info generalConfigInfo = new CLS_GeneralConfig_BAL().GetGeneralConfigInfo();

                                            // A file with the same name in the folder is
                                            // overwritten, so two rows that map to one name keep
                                            // only the last XML written.
                                            using (System.IO.StreamWriter sw = new System.IO.StreamWriter(System.IO.Path.Combine(strSelectedPath, $"{gMaestraBAL.GetMaestraOutputFileName(gMaestraCFDInfoNew, generalConfigInfo.FormatOutputName)}.xml")))
                                            {
                                                sw.Write(xml);
                                                sw.Close();
                                            }
                                           
                                        }
                                        catch (Exception ex)
                                        {
                                            mensaje += $"La factura con UUID [{gMaestraCFDInfoNew.uuid}] " +
                                                $"no contiene XML. Algunas veces el SAT no devuelve el XML de las facturas. " +
                                                $"Favor de revisar en el portal de contribuyente del SAT. {ex.Message} {ex.StackTrace}{Environment.NewLine}";
                                        }

                                    }
                                }

                                // All the collected errors are raised together, so the outer catch
                                // shows them in one box instead of the success message. Files
                                // already written are kept.
                                if (!string.IsNullOrEmpty(mensaje))
                                    throw new Exception(mensaje);

                                MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show( ex.Message);
                }
                finally
                {
                    // The check marks are cleared on every path, including after an error.
                    TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }

            }
        }
    }
}
