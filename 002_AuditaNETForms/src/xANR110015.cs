/*
 * Queries invoice records ("comprobantes") for a date range through the stored procedure
 * usp_RPT_AUDITANET_AUDITORIA2 and binds the resulting DataTable to the grid. It then hides RFC
 * and RazonSocial for origins the user lacks permission on, and counts rows by how the SAT status
 * and the company status compare. The Load handler must run first, because it fills
 * GeneralConfigInfo, the check-mark selection and the origin list in OrigenLabelControl, and
 * getData and the ribbon handlers depend on all three. Every handler is guarded by the inherited
 * bEnableEvents flag, which it clears while working and restores in finally. The ribbon actions
 * work on the checked rows: they show the XML or a report, save XML or PDF files to a folder, or
 * mail the XML and PDF of supplier rows that lack a company status to stored addresses.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using AuditaNET.Controls;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.EVRERA.DataAccess;

namespace AuditaNET.Forms
{
    public partial class xANR110015 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Only builds the designer controls. The configuration, the check-mark selection and the
        /// origin filter are set later in the Load handler, so none of the search or export
        /// handlers work until the form has loaded.
        /// </summary>
        public xANR110015()
        {
            InitializeComponent();
        }
        public int SesionId { get; set; }

        public bool m_IsCancelledVisible { get; set; }

        /// <summary>
        /// Connection string passed to the stored procedure in getData and to CLS_Report.LoadRPT in
        /// sendPDF. It must be set before the first search.
        /// </summary>
        public string StringConnection { get; set; }
        /// <summary>
        /// Report names used by sendPDF for records loaded through CLS_gMaestraSAT_BAL. The report
        /// viewer uses them for rows that have a SAT status, and the PDF download repeats the same
        /// names as literals.
        /// </summary>
        private readonly string ReportNamegComprobante= "GetComprobantesSAT";
        private readonly string ReportNamegRecibos= "GetRecibosSAT";

        /// <summary>
        /// Adds check marks to gridView1. It is created in the Load handler, and the view, download
        /// and report handlers read the checked rows from it by index and clear it in their finally
        /// blocks.
        /// </summary>
        private GridCheckMarksSelection TempGridCheckMarkSelection;
        /// <summary>
        /// Loaded once in the Load handler. TipoFecha picks the date column the stored procedure
        /// filters on, and FormatOutputName shapes the file names of downloaded XML files.
        /// </summary>
        private CLS_GeneralConfig_Info GeneralConfigInfo;
        /// <summary>
        /// When true, sendPDF, sendXML and SendEmailButtonItem_ItemClick suppress their message
        /// boxes. The email handler also closes the form after sending, or when no addresses are
        /// stored. The flag is reset to false in that handler's finally block.
        /// </summary>
        public bool sendMailAuto;
        public int NumeroDias;
        private void loadActualDate()
        {
            AnioSpinEdit.EditValue = DateTime.Now;
            MonthComboBoxEdit.EditValue = DateTime.Now;
            bEnableEvents = true;
            bEnableEvents = false;
        }
        private void getData()
        {
            // Only updates the description text. SearchSimpleButton_Click shows the wait form
            // before calling this method.
            splashScreenManager1.SetWaitFormDescription("Obteniendo los datos de comprobantes...");
            // Keys are the stored procedure's parameter names. Values are passed as the editors'
            // EditValue objects, which hold DateTime values after loadActualDate.
            var mydic = new Hashtable();
            mydic.Add("@FINI", AnioSpinEdit.EditValue);
            mydic.Add("@FFIN", MonthComboBoxEdit.EditValue);
            // 1 only when the configured date type is exactly "Fecha de Timbrado". Any other text,
            // including different casing, gives 0.
            mydic.Add("@PORFECHATIMBRADO", (GeneralConfigInfo.TipoFecha == "Fecha de Timbrado")? 1:0);
            // The origin list comes from the invisible zero-width label, filled by
            // LoadUserPermissions as a quoted, comma-separated list such as
            // 'Clientes','Proveedores','Recibos de Nómina'.
            mydic.Add("@ORIGEN", OrigenLabelControl.Text);
            var Dt = SqlHelper.GetTableFromStoredProcedure("usp_RPT_AUDITANET_AUDITORIA2", mydic, StringConnection);
            // The table is bound before masking. The masking loop below edits the same DataRow
            // objects in place, so the grid ends up showing the masked values.
            gridControl1.DataSource = Dt;
            CLS_PermissionBAL PermissionBal = new CLS_PermissionBAL();
            // The indexer positions map to origins through the checks below: 0 is Clientes, 1 is
            // Proveedores, 2 is Recibos de Nómina.
            CLS_PERMISOS Permissions= PermissionBal.GetUserPermissionsOverAuditaNet();
            // The masking loop runs only when a permissions object was returned and at least one
            // of the three flags is false.
            if (Permissions != null && (!Permissions[0] || !Permissions[1] || !Permissions[2]))
            {
                foreach (DataRow dr in Dt.Rows)
                {
                    // Origin names are compared exactly and case-sensitively, so a row whose
                    // origin differs in spelling or casing is not masked.
                    var Origen = dr["Origen"].ToString();

                    if (!Permissions[0] &&  Origen == "Clientes")
                    {
                        // The "*****" value is the marker that the view, report, download and
                        // email code test on the RFC column to refuse a row.
                        dr["RFC"] = "*****";
                        dr["RazonSocial"] = "*****";
                    }
                    if (!Permissions[1] && Origen == "Proveedores")
                    {
                        dr["RFC"] = "*****";
                        dr["RazonSocial"] = "*****";
                    }
                    if (!Permissions[2] && Origen == "Recibos de Nómina")
                    {
                        dr["RFC"] = "*****";
                        dr["RazonSocial"] = "*****";
                    }
                }
            }
            // Totals are recomputed only when at least one origin flag is true. Otherwise the
            // summary labels keep their previous values, which start at "0".
            if (Permissions[0] || Permissions[1] || Permissions[2])
            { 
                GetTotals(); 
            }
        }
        /// <summary>
        /// Turns a layout string into UTF-8 bytes and lets the grid view restore its layout from
        /// that stream.
        /// </summary>
        private void restoreFromStream(string resource, DevExpress.XtraGrid.Views.Grid.GridView view)
        {
            view.RestoreLayoutFromStream(new MemoryStream((new UTF8Encoding()).GetBytes(resource)));
        }
        private void GetTotals()
        {
            // Relies on getData having bound a DataTable. The cast throws if the grid has no data
            // source yet.
            var dt = (DataTable)gridControl1.DataSource;


            // Each Compute call counts uuid values over the rows that match a filter expression.
            // The five filters match the five summary labels in the legend.
            var Count = dt.Compute("count(uuid)", "EstatusSAT = EstatusEmpresa");
            // Convert.ToInt32 throws on DBNull, so every result is checked before it is formatted
            // with group separators, for example 1234 becomes "1,234" under an en-US culture.
            if (Count != null && Count != DBNull.Value)
            {
                CorrectoslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(Count));
            }

            // This count requires the company status to be null and the SAT status to be present.
            // The radio filter for the same category tests only "EstatusEmpresa is null", so the
            // count and the filtered row total can differ for rows where both statuses are null.
            Count = dt.Compute("Count(uuid)", "EstatusSAT is not null and EstatusEmpresa is null");
            if (Count != null && Count != DBNull.Value)
            {
                SoloSATlabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(Count));
            }


            Count = dt.Compute("Count(uuid)", "EstatusSAT is null and EstatusEmpresa is not null");
            if (Count != null && Count != DBNull.Value)
            {
                SoloEmpresalabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(Count));
            }

            // Rows that differ need both statuses present, so rows counted as SAT-only or
            // company-only are excluded here.
            Count = dt.Compute("Count(uuid)", "EstatusSAT is not null and EstatusEmpresa is not null and EstatusSAT <> EstatusEmpresa");
            if (Count != null && Count != DBNull.Value)
            {
                DiferenteslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(Count));
            }
            // An empty filter applies the count to every row of the table.
            Count = dt.Compute("Count(uuid)", "");
            if (Count != null && Count != DBNull.Value)
            {
                TodoslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(Count));
            }
        }

        private void LoadUserPermissions()
        {
            try
            {
                CLS_PermissionBAL PermissionBal = new CLS_PermissionBAL();
             
                CLS_PERMISOS Permissions = PermissionBal.GetUserPermissionsOverAuditaNet();
                if (Permissions != null)
                {
                    // The first append finds the label empty and adds no leading comma; the next
                    // two do. From an empty label the result is 'Clientes','Proveedores','Recibos
                    // de Nómina'. Calling the method again would append the same names a second
                    // time.
                    OrigenLabelControl.Text += (OrigenLabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'");
                    OrigenLabelControl.Text += (OrigenLabelControl.Text != string.Empty ? ",'Proveedores'" : "'Proveedores'");
                    OrigenLabelControl.Text += (OrigenLabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'");
                }
            }
            catch (Exception ex)
            {
                // The error is reported with the method name, and loading continues with whatever
                // text the label holds.
                MessageBox.Show(string.Format("LoadUserPermissions: {0}",ex.Message));
            }
            
                
            
        }
        #region codigo Factorian
        /// <summary>
        /// Returns a two-column table of IdgMaestra and RFC for rows whose company status is empty.
        /// DBNull.ToString() gives "", so null statuses count as empty. The new columns are untyped
        /// strings, and any exception returns null, which the email handler treats the same as
        /// finding no rows.
        /// </summary>
        private DataTable SeleccionarFacturas(DataTable dts)
        {
            DataTable dt = dts;
            
            try
            {
                DataTable listFactu = new DataTable();
                listFactu.Columns.Add("IdgMaestra");
                listFactu.Columns.Add("RFC");
                foreach (DataRow dr in dt.Rows)
                {
                    if (dr["EstatusEmpresa"].ToString() == "")
                        listFactu.Rows.Add(dr["IdgMaestra"], dr["RFC"]);
                }
                return listFactu;
            }
            catch (Exception){
                return null;
            }
        }

        /// <summary>
        /// Wraps the table in a DataSet named ResultadoMarcado and serializes it with
        /// DataSet.WriteXml. Tables.Add throws if the table already belongs to another DataSet, so
        /// callers pass a new table.
        /// </summary>
        public string ConvertDataTableToXMLString(DataTable table)
        {
            DataSet data = new DataSet("ResultadoMarcado");
            data.Tables.Add(table);
            using (StringWriter writer = new StringWriter())
            {
                data.WriteXml(writer);
                return writer.ToString();
            }
        }

        // Read a string base64 returns MemoryStream
        public MemoryStream ReadDataBase64XML(string xml)
        {
            // Decodes the base64 text as UTF-8 and replaces two two-character sequences with ü and
            // Ü before re-encoding the text into a stream for DataSet.ReadXml.
            var array = Convert.FromBase64String(xml);
            string encod = Encoding.UTF8.GetString(array, 0, array.Length)
                .Replace("Ã¼", "ü")
                .Replace("Ãœ", "Ü");
            return new MemoryStream(Encoding.UTF8.GetBytes(encod));
        }

        /// <summary>
        /// Stores the address string as the single row of a table named Correos, in a column named
        /// Respuesta, and writes it to the XML file. Any existing file is deleted first. Errors are
        /// caught and ignored, so a failed save leaves no visible trace.
        /// </summary>
        private void GuardarCorreo(string correos, string XMLFilePath)
        {
            try
            {

                DataTable dt = new DataTable("Correos");
                dt.Columns.Add("Respuesta");
                dt.Rows.Add(correos);

                string _XML = ConvertDataTableToXMLString(dt);

                if (File.Exists(XMLFilePath))
                {
                    File.Delete(XMLFilePath);
                }

                if (!string.IsNullOrEmpty(_XML))
                    CLS_FileAccess.WriteTextFile(XMLFilePath, _XML);
            }
            catch (Exception)
            {

            }
        }

        /// <summary>
        /// Reads the stored address list back from the file written by GuardarCorreo and returns it
        /// in lower case. It returns an empty string when the file is missing or reading fails, and
        /// null when the file exists but is empty. The text is base64-encoded and then decoded
        /// through ReadDataBase64XML, so the ü and Ü replacements are also applied on the way back.
        /// </summary>
        private string Existe(string XMLFilePath)
        {
            try
            {
                if (!File.Exists(XMLFilePath))
                    return string.Empty;

                string myXML = File.ReadAllText(XMLFilePath);

                if (myXML == "")
                    return null;

                string base64 = Convert.ToBase64String(Encoding.UTF8.GetBytes(myXML));


                MemoryStream xmlStream = ReadDataBase64XML(base64);
                DataSet dsReaded = new DataSet();
                dsReaded.ReadXml(xmlStream);
                return dsReaded.Tables["Correos"].Rows[0]["Respuesta"].ToString().ToLower();
            }
            catch (Exception)
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// Uses reflection to turn a sequence into a DataTable: one column per public property,
        /// typed as that property, and one row per item with the values in property order. The
        /// email handler uses it on an anonymous type, giving an int IdgMaestra column and string
        /// RFC and EstatusEmpresa columns.
        /// </summary>
        private DataTable ConvertToDataTable<TSource>(IEnumerable<TSource> source)
        {
            var props = typeof(TSource).GetProperties();

            var dt = new DataTable();
            dt.Columns.AddRange(
              props.Select(p => new DataColumn(p.Name, p.PropertyType)).ToArray());

            source.ToList().ForEach(
              i => dt.Rows.Add(props.Select(p => p.GetValue(i, null)).ToArray())
            );

            return dt;
        }

        /// <summary>
        /// Writes the PDF of one record to a Temp folder under the current directory as
        /// "&lt;uuid&gt;.PDF" and returns the path. A masked RFC returns "", and any exception
        /// returns null. A stored PDF attachment is used when IdPDF is positive; otherwise the
        /// Crystal report for the record's origin is exported. A QR row keyed by 99 and the record
        /// ID is inserted before the PDF is produced and deleted afterwards.
        /// </summary>
        public string sendPDF(object row, object RFC)
        {
            Cursor = Cursors.WaitCursor;
            try
            {
                string XMLFilePath = "";
                string tempFolder = Environment.CurrentDirectory + "\\" + "Temp";
                if (!string.IsNullOrEmpty(tempFolder))
                {
                    // For a masked row no file is written and the returned path stays "". The
                    // warning appears only in interactive mode.
                    if (RFC.ToString() == "*****")
                    {
                        if (!sendMailAuto)
                        {
                            MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }
                        
                    }
                    else
                    {
                        // The row argument is the IdgMaestra value. It is converted to int and the
                        // record is always loaded through CLS_gMaestraSAT_BAL.
                        LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo myItem = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL().GetEntityObjects(Convert.ToInt32(row));

                        string myFileName = string.Format("{0}.PDF", myItem.uuid);

                        Console.WriteLine(myFileName);
                        string myFilePath = Path.Combine(tempFolder, myFileName);

                        Console.WriteLine(myFilePath);

                        CLS_QRCodeBAL QRCodeBal = new CLS_QRCodeBAL();
                        LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo gComrobanteItem = new CLS_gComproanteSAT_BAL().GetEntityObject(myItem.ID);
                        if (gComrobanteItem != null){
                            // The QR row is built only when a comprobante record exists for the
                            // ID. DeleteQRCode below runs either way.
                            QRCodeBal.BuildAndInsertQRCode(99, myItem.ID, myItem.Total, myItem.TipoDeCambio,
                    myItem.VersionCFDI, gComrobanteItem.SelloCFD, myItem.RFCEmisor, myItem.RFCReceptor, myItem.uuid, 2);
                        }
                        

                        // A positive IdPDF means a stored attachment. Its bytes are written
                        // unchanged and the download is logged. If the attachment is not found,
                        // the returned path stays "".
                        if (myItem.IdPDF > 0)
                        {
                            CLS_FileAttachInfo fileAttach = new CLS_FileAttachInfo();
                            fileAttach = new CLS_FileAttach().GetFileAttach(myItem.IdPDF, true);

                            if (fileAttach != null && fileAttach.Id > 0)
                            {
                                CLS_FileAccess.WriteFile(myFilePath, fileAttach.FileData);
                                XMLFilePath = myFilePath;
                                CLS_BitacoraBAL.PushBitacora("Descargas de PDF", string.Format("{0}{1}.pdf", myItem.Serie, myItem.Folio), "", 0, "Descarga OK", myItem.Origen, "");
                            }
                        }
                        else
                        {
                            CLS_ReportBAL ReportBal = new CLS_ReportBAL();
                            CLS_ReciboBAL ReciboBal = new CLS_ReciboBAL();
                            CLS_ReportInfo rptItem;
                            // Both sides are trimmed before an exact, case-sensitive comparison.
                            // Only "Recibos de Nómina" selects the payroll receipt report; every
                            // other origin uses the comprobante report.
                            if (String.Equals(myItem.Origen.Trim(),"Recibos de Nómina".Trim()))
                            {
                                rptItem = ReportBal.GetReport(ReportNamegRecibos);

                            }
                            else
                            {
                                rptItem = ReportBal.GetReport(ReportNamegComprobante);
                            }


                            // In automatic mode a missing report raises an exception, which is
                            // caught below, so the method returns null for this record.
                            if (rptItem == null && sendMailAuto)
                            {
                                throw new Exception("No se ha encontrado el reporte.");
                            }

                            // The .rpt file is located under the RPT folder of the current
                            // directory by report Id. The report receives the single record ID as
                            // a string in @gMaestraIds.
                            var path = ReportBal.GetRPTFilePath(Path.Combine(Environment.CurrentDirectory, "RPT"),
                                rptItem.Id);
                            var mydic = new Hashtable();
                            mydic.Add("@gMaestraIds", myItem.ID.ToString());
                            // The using block disposes the loaded report document once the PDF has
                            // been written to disk.
                            using (ReportDocument rpt = CLS_Report.LoadRPT(path, mydic, StringConnection))
                            {
                                rpt.ExportToDisk(ExportFormatType.PortableDocFormat, myFilePath);
                                XMLFilePath = myFilePath;
                            }
                        }
                        QRCodeBal.DeleteQRCode(99, myItem.ID);
                    }
                }
                return XMLFilePath;
            }
            catch (Exception ex)
            {
                if(!sendMailAuto)
                {
                    MessageBox.Show(string.Format("sendPDF: {0}",ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            return null;
            
        }

        /// <summary>
        /// Writes the XML of one record to the Temp folder as "&lt;uuid&gt;.xml" and returns the
        /// path. A masked RFC or an empty XML returns "", and any exception returns null.
        /// </summary>
        public string sendXML(object row, object RFC)
        {
            Cursor = Cursors.WaitCursor;
            try
            {
                string XMLFilePath = "";
                string myFilePath = "";
                string tempFolder = Path.GetFullPath(Path.Combine(Environment.CurrentDirectory, "Temp"));

                if (!string.IsNullOrEmpty(tempFolder))
                {
                    LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo myItem = null;
                    if (RFC.ToString() == "*****")
                    {
                        if (!sendMailAuto)
                        {
                            MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }
                    }
                    else
                    {
                        
                        string tmpXML = string.Empty;

                        // A non-empty row value loads the record through CLS_gMaestraSAT_BAL;
                        // otherwise CLS_gMaestraBAL is used.
                        if (!string.IsNullOrEmpty(row.ToString()))
                        {
                            var gMaestraSat_BAL = new CLS_gMaestraSAT_BAL();
                            myItem = gMaestraSat_BAL.GetEntityObjects(Convert.ToInt32(row));
                            // A standard UUID string is 36 characters long. Only a longer
                            // identifier replaces the record's XML with the text returned by
                            // GetGenericXML.
                            if (myItem.uuid.Length > 36) myItem.XML = gMaestraSat_BAL.GetGenericXML(myItem.uuid);
                        }
                        else
                        {
                            CLS_gMaestraBAL gMaestraBAL = new CLS_gMaestraBAL();
                            myItem = gMaestraBAL.GetEntityObjects(Convert.ToInt32(row));
                            if (myItem.uuid.Length > 36) myItem.XML = gMaestraBAL.GetGenericXML(myItem.uuid);
                        }



                        if (myItem != null)
                        {
                            tmpXML = string.IsNullOrEmpty(myItem.XML) ? string.Empty : myItem.XML;

                            // Removes whitespace that lies only between tags. For example, "</a>\n
                            // <b>" becomes "</a><b>". Whitespace inside text content is left as it
                            // is.
                            tmpXML = Regex.Replace(tmpXML, ">\\s+<", "><", RegexOptions.None);

                            string myFileName = string.Format("{0}.xml", myItem.uuid);
                            myFilePath = $"{tempFolder}\\{myFileName}";
                            Console.WriteLine(myFilePath);
                            if (!string.IsNullOrEmpty(tmpXML))
                            {
                                LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteTextFile(myFilePath, tmpXML);
                                XMLFilePath = myFilePath;
                                Console.WriteLine(XMLFilePath);
                            }
                        }
                        
                    }
                }
                return XMLFilePath;
            }
            catch (Exception ex)
            {
                if (!sendMailAuto)
                {
                    MessageBox.Show(string.Format("sendXML: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            return null;
        }

        #endregion
        /// <summary>
        /// Runs only while bEnableEvents is true. The configuration is read before loadActualDate,
        /// then the check-mark selection is attached to gridView1 and the origin list is built. The
        /// finally block sets the flag back to true, so the flag is true after load even though
        /// loadActualDate leaves it false.
        /// </summary>
        private void xANR110012_Load(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                try    
                {
                    bEnableEvents = false;
                    FormNameBarStaticItem.Caption = Name;
                    SetProgramMessage("Cargando información");

                    CLS_GeneralConfig_BAL GeneralConfigBAL = new CLS_GeneralConfig_BAL();
                    GeneralConfigInfo = GeneralConfigBAL.GetGeneralConfigInfo();

                    loadActualDate();

                    TempGridCheckMarkSelection = new GridCheckMarksSelection(gridView1);
                    LoadUserPermissions();
                }
                catch (Exception Err)
                {
                    MessageBox.Show(Err.Message + Environment.NewLine + Err.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    SetProgramMessage("");
                }
            }
        }

        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    ResumenradioGroup.SelectedIndex = 4;
                    if (!splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.ShowWaitForm();
                    }
                    splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                    splashScreenManager1.SetWaitFormDescription("Recuperando información de los comprobantes.");
                    // Lets pending window messages run so the wait form can paint before the
                    // stored procedure call blocks the UI thread.
                    Application.DoEvents();

                    
                    getData();
                }
                catch (Exception Err)
                {
                    MessageBox.Show(Err.Message + Environment.NewLine + Err.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Toggles the grid's find panel: it hides the panel when it is visible and shows it
        /// otherwise.
        /// </summary>
        private void SearchbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (gridView1.IsFindPanelVisible) gridView1.HideFindPanel();
            else gridView1.ShowFindPanel();
        }

        private void PrintPreviewbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            gridView1.ShowPrintPreview();
        }

        private void ExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(gridControl1);
        }

        /// <summary>
        /// Opens one report for all checked rows. Any masked row, or any row whose origin differs
        /// from the first one (ignoring case), stops the action with a warning. The report is
        /// chosen from the first row: a non-empty SAT status uses the SAT loader and the SAT report
        /// names, otherwise CLS_gMaestraBAL with "GetRecibos" or "GetComprobantes". A QR row is
        /// built only for the first record.
        /// </summary>
        private void RPTbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        string Origen = null;
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            DataRowView tmpDataRowView = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);
                            if(tmpDataRowView["RFC"].ToString() == "*****")
                            {
                                MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                // Returning inside the try block still runs the finally block, so
                                // the selection is cleared and events are re-enabled.
                                return;
                            }
                            if (string.IsNullOrEmpty(Origen))
                                Origen = tmpDataRowView["Origen"].ToString();
                            else if (string.Compare(Origen, tmpDataRowView["Origen"].ToString(), true) != 0)
                            {
                                MessageBox.Show("Unicamente debe seleccionar comprobantes del mismo origen.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                return;
                            }
                        }
                        CLS_ReportBAL ReportBal = new CLS_ReportBAL();
                        LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo myItem = null;

                        CLS_ReportInfo rptItem = null;
                        DataRowView firstDataRowView = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0);

                        if (!string.IsNullOrEmpty(firstDataRowView["EstatusSAT"].ToString()))
                        {
                            myItem = new CLS_gMaestraSAT_BAL().GetEntityObjects(Convert.ToInt32(firstDataRowView["IdgMaestra"]));
                            if (String.Equals(myItem.Origen.Trim(), "Recibos de Nómina".Trim()))
                            {
                                rptItem = ReportBal.GetReport(ReportNamegRecibos);
                            }
                            else
                            {
                                rptItem = ReportBal.GetReport(ReportNamegComprobante);
                            }
                        }
                        else
                        {
                            myItem = new CLS_gMaestraBAL().GetEntityObjects(Convert.ToInt32(firstDataRowView["IdgMaestra"]));
                            if (String.Equals(myItem.Origen.Trim(), "Recibos de Nómina".Trim()))
                            {
                                rptItem = ReportBal.GetReport("GetRecibos");
                            }
                            else
                            {
                                rptItem = ReportBal.GetReport("GetComprobantes");
                            }
                        }

                        
                        if (rptItem == null)
                        {
                            throw new Exception("No se ha encontrado el reporte.");
                        }

                        ArrayList arrayIdgMaestra = new ArrayList();
                        string myGMaestraIds = string.Empty;
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            DataRowView tmpDataRowView = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);
                            // Joins all checked IDs into one comma-separated string; for example,
                            // rows 12, 15 and 20 give "12,15,20". That string is then added as the
                            // single element of the list passed to PerformReport.
                            myGMaestraIds = string.IsNullOrEmpty(myGMaestraIds) ? tmpDataRowView["IdgMaestra"].ToString() : string.Format("{0},{1}", myGMaestraIds, tmpDataRowView["IdgMaestra"].ToString());
                        }
                        arrayIdgMaestra.Add(myGMaestraIds);
                        CLS_QRCodeBAL QRCodeBal = new CLS_QRCodeBAL();
                        LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo gComrobanteItem = new LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo();
                        gComrobanteItem = new CLS_gComproanteSAT_BAL().GetEntityObject(myItem.ID);
                        if (gComrobanteItem != null)
                        {
                            QRCodeBal.BuildAndInsertQRCode(99, myItem.ID, myItem.Total, myItem.TipoDeCambio,
                       myItem.VersionCFDI, gComrobanteItem.SelloCFD, myItem.RFCEmisor, myItem.RFCReceptor, myItem.uuid, 2);
                        }

                        var rep = new CLS_Report();
                        
                        try
                        {
                            rep.PerformReport(rptItem.Id, arrayIdgMaestra,0);
                        }
                        finally
                        {
                            // The inner finally removes the first record's QR row even when
                            // PerformReport throws.
                            QRCodeBal.DeleteQRCode(99, myItem.ID);
                        }
                    }

                }
                catch (Exception Err)
                {
                    MessageBox.Show(Err.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Opens the XML viewer dialog for the first checked row only; any other checked rows are
        /// ignored and then cleared. A non-empty SAT status loads the record through the SAT
        /// loader, otherwise through CLS_gMaestraBAL. Masked rows show a message instead.
        /// </summary>
        private void VewXmlbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo myItem = null;
                        DataRowView firstDataRowView = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0);

                        if (firstDataRowView["RFC"].ToString() != "*****")
                        {

                            if (!string.IsNullOrEmpty(firstDataRowView["EstatusSAT"].ToString()))
                            {
                                myItem = new CLS_gMaestraSAT_BAL().GetEntityObjects(Convert.ToInt32(firstDataRowView["IdgMaestra"]));
                            }
                            else
                            {
                                myItem = new CLS_gMaestraBAL().GetEntityObjects(Convert.ToInt32(firstDataRowView["IdgMaestra"]));
                            }

                            if (myItem != null)
                            {
                                using (var xANV100010 = new xANV100010() { gMaestraInfo = myItem })
                                {
                                    xANV100010.ShowDialog();
                                }
                            }
                        }
                        else
                        {
                            MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                }
                catch (Exception Err)
                {
                    MessageBox.Show(Err.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        private void gridView1_RowCellStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs e)
        {
        }

        /// <summary>
        /// Colors each data row to match the legend. An empty SAT status gives LightSkyBlue
        /// (company only), an empty company status gives SpringGreen (SAT only), and statuses that
        /// differ ignoring case give Silver. Any other row keeps the default appearance, matching
        /// the white swatch beside "Correctos".
        /// </summary>
        private void gridView1_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            try
            {
                // Negative row handles are group rows, which are left unstyled.
                if (e.RowHandle >= 0)
                {
                    // DBNull converts to "", so a null status counts as empty. Any exception in
                    // this handler is caught and ignored, leaving that row unstyled.
                    if (string.IsNullOrEmpty(gridView1.GetRowCellValue(e.RowHandle, this.EstatusSATgridColumn).ToString().Trim()))
                    {
                        e.Appearance.BackColor = Color.LightSkyBlue;
                    }
                    else if (string.IsNullOrEmpty(gridView1.GetRowCellValue(e.RowHandle, this.EstatusEmpresagridColumn).ToString().Trim()))
                    {
                        e.Appearance.BackColor = Color.SpringGreen;
                    }
                    else if (string.Compare(gridView1.GetRowCellValue(e.RowHandle, this.EstatusEmpresagridColumn).ToString(), gridView1.GetRowCellValue(e.RowHandle, this.EstatusSATgridColumn).ToString(), true) != 0)
                    {
                        e.Appearance.BackColor = Color.Silver;
                    }
                }
            }
            catch (Exception ){}
        }

        /// <summary>
        /// Saves the XML of every checked, unmasked row into a chosen folder; masked rows are
        /// skipped without a message. The file name comes from GetMaestraOutputFileName using the
        /// configured FormatOutputName, with ".xml" added. The loader is chosen by whether the SAT
        /// status is empty. The "Archivos descargados" message appears whenever rows were checked,
        /// even if no folder was chosen.
        /// </summary>
        private void XMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection.SelectedCount > 0)
                    {

                        FolderBrowserDialog myBrowser = new FolderBrowserDialog();
                        myBrowser.ShowDialog();

                        // Canceling the folder dialog leaves SelectedPath empty, so nothing is
                        // written.
                        if (!string.IsNullOrEmpty(myBrowser.SelectedPath))
                        {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo myItem = null;
                                DataRowView tmpDataRowView = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);
                                if (tmpDataRowView["RFC"].ToString() != "*****")
                                {
                                    string XMLFilePath = string.Empty;
                                    if (!string.IsNullOrEmpty(tmpDataRowView["EstatusSAT"].ToString()))
                                    {
                                        var gMaestraBAL = new CLS_gMaestraSAT_BAL();
                                        myItem = gMaestraBAL.GetEntityObjects(Convert.ToInt32(tmpDataRowView["IdgMaestra"]));
                                        XMLFilePath = gMaestraBAL.GetMaestraOutputFileName(myItem, GeneralConfigInfo.FormatOutputName);
                                    }
                                    else
                                    {
                                        var gMaestraBAL = new CLS_gMaestraBAL();
                                        myItem = gMaestraBAL.GetEntityObjects(Convert.ToInt32(tmpDataRowView["IdgMaestra"]));
                                        XMLFilePath = gMaestraBAL.GetMaestraOutputFileName(myItem, GeneralConfigInfo.FormatOutputName);
                                    }

                                    if (myItem != null)
                                    {

                                        // Whitespace between tags is removed before writing, the
                                        // same way sendXML does it. StreamWriter writes UTF-8 by
                                        // default.
                                        string tmpXML = myItem.XML.Trim();
                                        tmpXML = Regex.Replace(tmpXML, ">\\s+<", "><", RegexOptions.None);
                                        StreamWriter sw = new StreamWriter(Path.Combine(myBrowser.SelectedPath, string.Format("{0}.xml", XMLFilePath)));
                                        sw.Write(tmpXML);
                                        sw.Close();

                                        // Each saved file is logged with a "Serie-Folio.xml" label
                                        // and the record's origin.
                                        CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", myItem.Serie, myItem.Folio), "", 0, "Descarga OK", myItem.Origen, "");
                                    }
                                    
                                }
                            }
                        }
                        MessageBox.Show("Archivos descargados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
                catch (Exception Err)
                {
                    MessageBox.Show(Err.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        private void ResumenradioGroup_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (bEnableEvents)
            { 
                bEnableEvents = false;
                try
                {
                    Cursor = Cursors.WaitCursor;
                    SetProgramMessage("Guardando los datos modificados...");
                    var view = (DataView)gridView1.DataSource;

                    // This tests the row count of the underlying table, not the filtered rows, so
                    // switching filters still works when the current filter shows no rows.
                    if (view != null && view.Table.Rows.Count > 0)
                    {
                        if (!splashScreenManager1.IsSplashFormVisible)
                        {
                            splashScreenManager1.ShowWaitForm();
                        }
                        splashScreenManager1.SetWaitFormDescription("Filtrando los datos...");

                        switch (ResumenradioGroup.SelectedIndex)
                        {
                            case 0:
                                view.RowFilter = "EstatusSAT = EstatusEmpresa";
                                break;
                            case 1:
                                view.RowFilter = "EstatusEmpresa is null";
                                break;
                            case 2:
                                view.RowFilter = "EstatusSAT is null";
                                break;
                            case 3:
                                view.RowFilter = "EstatusEmpresa is not null and EstatusSAT is not null and EstatusEmpresa <> EstatusSAT";
                                break;
                            case 4:
                                view.RowFilter = "";
                                break;
                            default:
                                view.RowFilter = "";
                                break;
                        }
                    }
                }
                catch (Exception Err)
                {
                    MessageBox.Show(Err.Message + Environment.NewLine + Err.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                    SetProgramMessage("");
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                }
            }
        }

        /// <summary>
        /// Writes a PDF for each checked row into a chosen folder as "&lt;uuid&gt;.PDF" and shows
        /// "n de total" progress on the wait form. The first masked row shows a warning and stops
        /// the loop; files already written are kept. Every record is loaded through the SAT loader
        /// whatever its statuses, and a stored attachment is preferred over a report export. A
        /// missing report throws and ends the loop through the outer catch.
        /// </summary>
        private void DownloadPDFBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        FolderBrowserDialog myBrowser = new FolderBrowserDialog();
                        myBrowser.ShowDialog();

                        if (!string.IsNullOrEmpty(myBrowser.SelectedPath))
                        {
                            if (!splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.ShowWaitForm();
                                splashScreenManager1.SetWaitFormCaption("Exportando PDF");
                                splashScreenManager1.SetWaitFormDescription("...");
                            }
                            ReportDocument myNoticeDoc = new ReportDocument();

                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                splashScreenManager1.SetWaitFormDescription(string.Format("{0} de {1}", i + 1,
                                    TempGridCheckMarkSelection.SelectedCount));
                                DataRowView tmpDataRowView = (DataRowView) TempGridCheckMarkSelection.GetSelectedRow(i);
                                if (tmpDataRowView["RFC"].ToString() == "*****")
                                {
                                    MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.",
                                        "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    return;
                                }

                                
                                LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo myItem = null;
                                var gMaestraBAL = new CLS_gMaestraSAT_BAL();
                                splashScreenManager1.SetWaitFormDescription(string.Format("{0} de {1}", i + 1,
                                    TempGridCheckMarkSelection.SelectedCount));
                                myItem = gMaestraBAL.GetEntityObjects(Convert.ToInt32(tmpDataRowView["IdgMaestra"]));

                                string myFileName = string.Format("{0}.PDF", myItem.uuid);

                               
                                string XMLFilePath = Path.Combine(myBrowser.SelectedPath, myFileName);

                                CLS_QRCodeBAL QRCodeBal = new CLS_QRCodeBAL();
                                LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo gComrobanteItem = new CLS_gComproanteSAT_BAL().GetEntityObject(myItem.ID);
                                if (gComrobanteItem != null)
                                {
                                    QRCodeBal.BuildAndInsertQRCode(99, myItem.ID, myItem.Total, myItem.TipoDeCambio,
                            myItem.VersionCFDI, gComrobanteItem.SelloCFD, myItem.RFCEmisor, myItem.RFCReceptor, myItem.uuid, 2);
                                }

                                // A positive IdPDF means the stored attachment is copied
                                // unchanged. Otherwise the report for the record's origin is
                                // exported.
                                if (myItem.IdPDF > 0)
                                {
                                    CLS_FileAttachInfo fileAttach = new CLS_FileAttachInfo();
                                    fileAttach = new CLS_FileAttach().GetFileAttach(myItem.IdPDF, true);

                                    if (fileAttach != null && fileAttach.Id > 0)
                                    {
                                        CLS_FileAccess.WriteFile(XMLFilePath, fileAttach.FileData);
                                        CLS_BitacoraBAL.PushBitacora("Descargas de PDF", string.Format("{0}{1}.pdf", myItem.Serie, myItem.Folio), "", 0, "Descarga OK", myItem.Origen, "");
                                    }
                                }
                                else
                                {

                                    CLS_ReportBAL ReportBal = new CLS_ReportBAL();
                                    CLS_ReciboBAL ReciboBal = new CLS_ReciboBAL();
                                    CLS_ReportInfo rptItem;

                                    if (String.Equals(myItem.Origen.Trim(), "Recibos de Nómina".Trim()))
                                    {
                                        rptItem = ReportBal.GetReport("GetRecibosSAT");

                                    }
                                    else
                                    {
                                        rptItem = ReportBal.GetReport("GetComprobantesSAT");
                                    }

                                    if (rptItem == null)
                                    {
                                        throw new Exception("No se ha encontrado el reporte.");
                                    }

                                    var path = ReportBal.GetRPTFilePath(Path.Combine(Environment.CurrentDirectory, "RPT"),
                                        rptItem.Id);
                                    var mydic = new Hashtable();

                                    mydic.Add("@gMaestraIds", myItem.ID.ToString());
                                    // Unlike sendPDF, LoadRPT is called here without a connection
                                    // string.
                                    using (ReportDocument rpt = CLS_Report.LoadRPT(path, mydic))
                                    {
                                        rpt.ExportToDisk(ExportFormatType.PortableDocFormat, XMLFilePath);
                                    }
                                }
                                // Removes the QR row added for this record before the next checked
                                // row is processed.
                                QRCodeBal.DeleteQRCode(99, myItem.ID);

                            }
                            MessageBox.Show("Archivos descargados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("DownloadPDFbarButtonItem_ItemClick: {0}",ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                finally
                {
                    Cursor = Cursors.Default;
                    bEnableEvents = true;
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                }
            }
        }

        /// <summary>
        /// Mails the XML and PDF of supplier records that have no company status. It first reruns
        /// the search, keeps the "Proveedores" rows, takes one row per IdgMaestra, and keeps those
        /// with an empty company status. The addresses come from correos.xml, and in interactive
        /// mode they are shown in an editable dialog. Files are created in Temp, sent in batches of
        /// at most 450 attachments, and deleted after each batch is sent.
        /// </summary>
        private void SendEmailButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // PerformClick runs the search handler, which rebinds the grid and sets
                // bEnableEvents back to true in its finally block. That is why the flag test below
                // passes after a search.
                SearchSimpleButton.PerformClick();
                DataTable dt = (DataTable)gridControl1.DataSource;

                if (bEnableEvents && dt != null && dt.Rows.Count > 0)
                {
                    // correos.xml is resolved against the current directory, so its location
                    // depends on the process's working folder.
                    string xmlPath = Path.GetFullPath("correos.xml");

                    DataRow[] rows = dt.Select("Origen = 'Proveedores'");
                    if (rows != null && rows.Length != 0)
                    {
                        // CopyToDataTable keeps the schema of the original table, and dt is
                        // replaced by the supplier-only copy.
                        dt = rows.CopyToDataTable<DataRow>();
                    }
                    else
                    {
                        if (!sendMailAuto)
                        {
                            MessageBox.Show((string.Format("No se encontraron datos de proveedores para este mes", new object[0])));
                        }
                        return;
                    }

                    // Groups by IdgMaestra and keeps the first row of each group. Field<int>
                    // throws if IdgMaestra is null or not an int column.
                    var costumers = from o in dt.AsEnumerable()
                        group o by new { IdgMaestra = o.Field<int>("IdgMaestra") } into g
                        select new
                        {
                            IdgMaestra = g.First().Field<int>("IdgMaestra"),
                            RFC = g.First().Field<string>("RFC"),
                            EstatusEmpresa = g.First().Field<string>("EstatusEmpresa"),
                        };
                    DataTable dats = ConvertToDataTable(costumers);
                    
                    DataTable dtFect = SeleccionarFacturas(dats);
                    
                    
                    if (dtFect != null && dtFect.Rows.Count > 0)
                    {
                        string correoF = string.Empty;
                        ResultControl frm = new ResultControl();
                        if (!sendMailAuto)
                        {
                            // The dialog is filled with the stored list. The edited text replaces
                            // the stored list, both in the file and as recipients, only when it is
                            // not empty and its length differs from the stored text. An edit of
                            // the same length keeps the stored addresses.
                            correoF = Existe(xmlPath);
                            frm.texto.Text = correoF;
                            DevExpress.XtraEditors.XtraDialog.Show(frm, "Correos..", MessageBoxButtons.OK);
                            if (correoF.Length != frm.texto.Text.Length && frm.texto.Text != "")
                            {
                                GuardarCorreo(frm.texto.Text, xmlPath);
                                correoF = frm.texto.Text;
                            }
                        }
                        else
                        {
                            // In automatic mode, a missing or empty address file closes the form
                            // without sending anything.
                            correoF = Existe(xmlPath);
                            if (string.IsNullOrEmpty(correoF))
                            {
                                Close();
                                return;
                            }
                        }
                        Cursor = Cursors.WaitCursor;
                        bEnableEvents = false;
                        List<string> paths = new List<string>();


                        if (!splashScreenManager1.IsSplashFormVisible)
                        {
                            splashScreenManager1.ShowWaitForm();
                        }
                        
                        int i = 0;
                        foreach (DataRow r in dtFect.Rows)
                        {
                            LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo myItem = null;
                            myItem = new CLS_gMaestraSAT_BAL().GetEntityObjects(Convert.ToInt32(r["IdgMaestra"]));
                            splashScreenManager1.SetWaitFormCaption(string.Format("Descargando [{0} de {1}]", i + 1,dtFect.Rows.Count));
                            splashScreenManager1.SetWaitFormDescription(string.Format("[{0}]", myItem.uuid));
                            
                            // Both files are generated for each record. A null result from a
                            // failed generation is skipped, so that record simply has fewer
                            // attachments.
                            string xmlPathRes = sendXML(r["IdgMaestra"], r["RFC"]);
                            string xmlPathP = sendPDF(r["IdgMaestra"], r["RFC"]);
                            if (xmlPathRes != null)
                            {
                                paths.Add(xmlPathRes);
                            }
                            if (xmlPathP != null)
                            {
                                paths.Add(xmlPathP);
                            }
                            

                            i++;

                        }

                        // Batch size. With 1000 files the batches are 450, 450 and then 100,
                        // because the last pass finds fewer than 450 files left and sends all of
                        // them.
                        int days = 450;
                        while (paths != null && paths.Count != 0)
                        {

                            splashScreenManager1.SetWaitFormCaption(string.Format("Enviando...", new object[0]));
                            if (paths.Count < 450)
                                days = paths.Count;

                            CLS_ClientConfiguration clientBal = new CLS_ClientConfiguration();
                            CLS_EstuderConfigurationInfo config = clientBal.GetConfig();

                            List<string> listTo = new List<string>();
                            foreach (string item in correoF.Split(';'))
                            {
                                listTo.Add(item);
                            }
                            // SmtpLogin is used as both the login and the sender address. Each
                            // message carries the first "days" paths as attachments.
                            CLS_Email.SendEmailMessage(config.SmtpServer, config.SmtpPort, config.SmtpLogin,config.SmtpPass,
                                config.SmtpLogin, LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName, listTo, "Envío de XML y PDF",
                                "Comprobantes XML y PDF recibidos, encontrados solo en el SAT.", false, true, paths.GetRange(0, days), false);

                            //Delete local files
                            for (int j = 0; j < days; j++)
                            {
                                try
                                {
                                    if(File.Exists(paths[j])){
                                        File.Delete(paths[j]);
                                    }
                                }catch{}
                            }
                            // Removing the sent paths shrinks the list until it is empty, which
                            // ends the loop.
                            paths.RemoveRange(0, days);
                        }
                        if (splashScreenManager1.IsSplashFormVisible)
                        {
                            splashScreenManager1.CloseWaitForm();
                        }
                        if (!sendMailAuto)
                        {
                            MessageBox.Show("Archivos Enviados Correctamente.", "Información", MessageBoxButtons.OK,
                            MessageBoxIcon.Information);
                        }
                        else
                        {
                            // In automatic mode the form closes itself after sending.
                            Close();
                        }
                    }
                    
                }
                else
                {
                    if (!sendMailAuto)
                    {
                        MessageBox.Show((string.Format("No se enconftraron datos para este mes", new object[0])));
                    }
                }

            }
            catch (Exception ex)
            {
                if (!sendMailAuto)
                {
                    MessageBox.Show((string.Format("sendEmailButton: {0}", ex.Message)), "Error", MessageBoxButtons.OK,
                            MessageBoxIcon.Error);
                }
                
            }
            finally
            {
                // Resetting sendMailAuto here makes any later click behave interactively, with its
                // message boxes shown again.
                bEnableEvents = true;
                Cursor = Cursors.Default;
                //Restore sendMailAuto
                sendMailAuto = false;
            }

        }
    }
}
