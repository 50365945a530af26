/*
 * Edits the per-license project configuration kept in EmpresasProyectosConfig.xml in the current
 * directory, showing the projects in a check-box grid where a checked row means active. On load, a
 * worker thread reads that file into the Proyecto table and sends the license and the rows back
 * through CallBack, and the handler re-checks the rows marked Active. The search button instead
 * asks CLS_LicenseServiceProxy for the projects of the typed license and replaces Proyecto. Saving
 * rebuilds the whole file from the grid rows, taking the database fields from Proyecto. Splash,
 * cursor, license and grid updates go through CallBack_GralCallBack, keyed on StepCustom, and the
 * overwrite flag records which of the two Proyecto layouts is current.
 */
namespace AuditaNET.Forms.Dalnolio
{
    using System;
    using System.Data;
    using System.Xml;
    using System.Linq;
    using System.Windows.Forms;
    using System.IO;
    using System.Collections.Generic;
    using System.Text;
    using System.Threading;
    using LORVAVEX.MINETRA.WinForms;
    using DevExpress.XtraEditors.Controls;
    using LORVAVEX.EVRERA;
    using LORVAVEX.EVRERA.BackgroundTask;
    using LORVAVEX.EVRERA.Controls;
    using DevExpress.XtraBars;
    using System.Text.RegularExpressions;
    using System.Xml.Linq;
    using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
    using DevExpress.XtraGrid.Columns;

    public partial class xANC740010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region Private Declarations

        /// <summary>
        /// Rows behind the grid, and the source of the database fields written on save. Its layout
        /// depends on how it was filled: seven columns with Active at index 2 from the file, or six
        /// columns without Active from the service.
        /// </summary>
        private DataTable Proyecto = new DataTable();
        
        private DataTable Proyectos = new DataTable();

        public bool valorChange = false;

        private LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack CallBack;
        private LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash LoadingSplash;
        /// <summary>
        /// True once LoadInitConfig has begun reading the file, false after a service search.
        /// GenerarXML and the SHOWPROYECTOS handler both branch on it to pick the Proyecto layout.
        /// </summary>
        private bool overwrite;

        #endregion

        #region Constructores

        public xANC740010()
        {
            InitializeComponent();
            // The window is a fixed dialog that can be neither maximized nor minimized.
            this.MaximizeBox = false;
            this.MinimizeBox = false;
        }
        #endregion

        #region Eventos

        private void xANC740010_Load(object sender, EventArgs e)
        {
            this.Text = "Configuración Estatus de Proyectos";
            this.FormNameBarStaticItem.Caption = "xANC740010";

            // The callback and splash must exist before the worker starts, because LoadInitConfig
            // fires BEGIN and SHOWSPLASH through CallBack and the handler shows LoadingSplash.
            this.CallBack = new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack();
            this.CallBack.GralCallBack += CallBack_GralCallBack;

            this.LoadingSplash = new LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash(this);

            // When the file is missing, LoadInitConfig fires nothing itself, so only the FINISHED
            // below reaches the handler.
            Thread _Thread1 = new Thread(delegate ()
            {
                LoadInitConfig();
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
            });

            CallBack.RunMethod(_Thread1);
            // FINISHED is fired by the worker thread once the load has finished.
        }

        private void SaveButton_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // This is the same folder and file name that LoadInitConfig reads, so whatever is
            // saved here is what the next load picks up.
            string Path = $@"{Environment.CurrentDirectory}\";
            var xmlDoc = new XmlDocument();

            // GenerarXML returns an empty string when anything inside it throws, so in that case
            // nothing is written and the old file stays.
            string texto = GenerarXML();
            if (string.IsNullOrEmpty(texto))
            {
                MessageBox.Show("No se pudo generar la configuracion", "Guardar", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // Strips whitespace between tags, which drops the newlines GenerarXML inserts and
            // leaves the file on one line. Attribute text isn't touched, because escaping removed
            // any > or < from it.
            texto = Regex.Replace(texto, @">\s+<", "><");

            // The file is rewritten in full on every save.
            StreamWriter s = new StreamWriter(System.IO.Path.Combine(Path, "EmpresasProyectosConfig.xml"));
            // StreamWriter opened by path uses UTF-8, which matches the encoding named in the XML
            // declaration.
            s.Write(texto);
            s.Close();

            MessageBox.Show("Datos Guardados", "Guardar", MessageBoxButtons.OK);
        }

        private void SearchButton_Click(object sender, EventArgs e)
        {
            // BEGIN disables events, shows the wait cursor and opens the splash; the worker's
            // FINISHED reverses all three.
            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });
            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Buscando Proyectos" });

            Thread _Thread1 = new Thread(delegate ()
            {
                LoadProjectFromLORVAVEX();
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
            });

            CallBack.RunMethod(_Thread1);
        }

        #endregion

        #region Metodos

        /// <summary>
        /// Builds one Empresa element holding the typed license, with one Sucursal element per grid
        /// data row. Active is 1 when the row is checked and 0 when it isn't. It runs on the UI
        /// thread from the save handler and wraps the work in BEGIN/SHOWSPLASH, with FINISHED in
        /// finally, so the splash closes even when an exception makes it return an empty string.
        /// </summary>
        public string GenerarXML()
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Guardando Configuracion" });
                StringBuilder Result = new StringBuilder();

                Result.AppendFormat("<?xml version=\"1.0\" encoding=\"UTF-8\"?>{0}", Environment.NewLine);
                Result.AppendFormat("<Empresas>{0}", Environment.NewLine);
                // When EditValue is null, ToString throws; the catch then turns that into an empty
                // result.
                Result.AppendFormat("<Empresa Licencia=\"{0}\">", LicenciaTextEdit.EditValue.ToString());
                DevExpress.XtraGrid.Views.Base.ColumnView columnView = this.ProyectosGridControl.MainView as DevExpress.XtraGrid.Views.Base.ColumnView;
                DevExpress.XtraGrid.Columns.GridColumn columnID = columnView.Columns["ProjectId"];
                DevExpress.XtraGrid.Columns.GridColumn NombreProyecto = columnView.Columns["NombreProyecto"];
                // Rows are walked by handle from 0 to DataRowCount - 1, and the display text of
                // ProjectId is the key used to look the row up in Proyecto.
                int rowcount = columnView.DataRowCount;
                if (rowcount > 0)
                {
                    for (int i = 0; i < rowcount; i++)
                    {
                        string id_proyecto = columnView.GetRowCellDisplayText(i, columnID);
                        string ProyectoNombre = columnView.GetRowCellDisplayText(i, NombreProyecto);

                        // Proyecto's columns were added without a type, so they hold strings and
                        // Field<string> compares directly with the display text. With no match,
                        // the four database fields stay empty; with several matches, the last one
                        // wins.
                        var res = from fila in Proyecto.AsEnumerable()
                                  where fila.Field<string>("ProjectId") == id_proyecto
                                  select fila;
                        string EbookBD = string.Empty;
                        string UserBD = string.Empty;
                        string EstuderBD = string.Empty;
                        string ClaveProyecto = string.Empty;

                        foreach (var item in res)
                        {
                            // A row from the file is [ProjectId, NombreProyecto, Active, EBookBD,
                            // UserBD, EstuderBD, ClaveProyecto], so EBookBD sits at item[3]. A row
                            // from the service has no Active column, so EBookBD sits at item[2].
                            // Both branches read the same four fields from their own layout.
                            if(!overwrite)
                            {
                                EbookBD = item[2].ToString();
                                UserBD = item[3].ToString();
                                EstuderBD = item[4].ToString();
                                ClaveProyecto = item[5].ToString();
                            }
                            else
                            {
                                EbookBD = item[3].ToString();
                                UserBD = item[4].ToString();
                                EstuderBD = item[5].ToString();
                                ClaveProyecto = item[6].ToString();
                            }

                    }

                        // With CheckBoxRowSelect, IsRowSelected reports the row's check box; that
                        // state alone decides between "1" and "0". SecurityElement.Escape replaces
                        // &, <, >, quotes and apostrophes so each value stays inside its quoted
                        // attribute.
                        if (columnView.IsRowSelected(i))
                        {
                            Result.AppendFormat("<Sucursal Id=\"{0}\" Proyecto=\"{1}\" Active=\"{2}\" EbookDatabase=\"{3}\" UserDatabase=\"{4}\" EstuderDatabase=\"{5}\" CveProyecto=\"{6}\" />{7}", System.Security.SecurityElement.Escape(id_proyecto), System.Security.SecurityElement.Escape(ProyectoNombre), "1", System.Security.SecurityElement.Escape(EbookBD), System.Security.SecurityElement.Escape(UserBD), System.Security.SecurityElement.Escape(EstuderBD), System.Security.SecurityElement.Escape(ClaveProyecto), Environment.NewLine);
                        }
                        else
                        {
                            Result.AppendFormat("<Sucursal Id=\"{0}\" Proyecto=\"{1}\" Active=\"{2}\" EbookDatabase=\"{3}\" UserDatabase=\"{4}\" EstuderDatabase=\"{5}\" CveProyecto=\"{6}\" />{7}", System.Security.SecurityElement.Escape(id_proyecto), System.Security.SecurityElement.Escape(ProyectoNombre), "0", System.Security.SecurityElement.Escape(EbookBD), System.Security.SecurityElement.Escape(UserBD), System.Security.SecurityElement.Escape(EstuderBD), System.Security.SecurityElement.Escape(ClaveProyecto), Environment.NewLine);
                        }
    
                    }     
                }
                // These strings have no placeholder, so Environment.NewLine is ignored and the
                // closing tags follow with no line break.
                Result.AppendFormat($"</Empresa>", Environment.NewLine);
                Result.AppendFormat($"</Empresas>", Environment.NewLine);

                return Result.ToString();
            }
            catch
            {
                return string.Empty;
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
            }
        }

        /// <summary>
        /// Runs on the load worker thread. It reads the saved file into Proyecto and hands the
        /// license to the UI through GETLICENCIA and a display copy of the rows through
        /// SHOWPROYECTOS.
        /// </summary>
        public void LoadInitConfig()
        {
            string Path = $@"{Environment.CurrentDirectory}\";


            Path = System.IO.Path.Combine(Path, "EmpresasProyectosConfig.xml");
            // A file that is present but not well formed makes XDocument.Parse throw; the error is
            // reported and loading stops.
            if (File.Exists(Path) && Path.ToUpper().Contains(".XML"))
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Espere", MssgDet = "Cargando Configuracion Inicial" });
                // Marks the seven-column file layout, for GenerarXML and for the row re-checking
                // in the SHOWPROYECTOS handler.
                overwrite = true;
                XDocument Doc;
                try
                {
                    Doc = XDocument.Parse(File.ReadAllText(Path));
                }
                catch (XmlException ex)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = $"LoadInitConfig: {ex.Message}" });
                    return;
                }

                // Takes every Sucursal element anywhere under the root, in document order; a
                // missing attribute casts to null.
                var Sucursales = from f in Doc.Root.Descendants("Sucursal")
                                 select new
                                 {
                                     Id = (string)f.Attribute("Id"),
                                     Proyecto = (string)f.Attribute("Proyecto"),
                                     Active = (string)f.Attribute("Active"),
                                     ClaveProyecto = (string)f.Attribute("CveProyecto"),
                                     EstuderBD = (string)f.Attribute("EstuderDatabase"),
                                     PasswordBD = (string)f.Attribute("UserDatabase"),
                                     EBookBD = (string)f.Attribute("EbookDatabase"),
                                 };


                var Licencia = from f in Doc.Root.Descendants("Empresa")
                               select new
                               {
                                   license = (string)f.Attribute("Licencia"),
                               };
                // With several Empresa elements the last license wins; with none, the field is set
                // to an empty string.
                var licencia = "";
               foreach (var item in Licencia)
                {
                    licencia = item.license;
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "GETLICENCIA", Obj = licencia });
                // The columns go onto the table created with the form, so this relies on running
                // only once, because adding an existing column name throws.
                Proyecto.Columns.Add("ProjectId");
                Proyecto.Columns.Add("NombreProyecto");
                Proyecto.Columns.Add("Active");
                Proyecto.Columns.Add("EBookBD");
                Proyecto.Columns.Add("UserBD");
                Proyecto.Columns.Add("EstuderBD");
                Proyecto.Columns.Add("ClaveProyecto");
                foreach (var seg in Sucursales)
                {
                    DataRow row = Proyecto.NewRow();
                    row["ProjectId"] = seg.Id;
                    row["NombreProyecto"] = seg.Proyecto;
                    row["Active"] = seg.Active;
                    row["EBookBD"] = seg.EBookBD;
                    row["UserBD"] = seg.PasswordBD;
                    row["EstuderBD"] = seg.EstuderBD;
                    row["ClaveProyecto"] = seg.ClaveProyecto;
                    Proyecto.Rows.Add(row);

                }

                FillTable(Proyecto);
            }
        }

        /// <summary>
        /// The grid gets a copy without column 2 (Active). Proyecto itself keeps Active, both for
        /// the re-checking in the SHOWPROYECTOS handler and because GenerarXML expects that layout
        /// while overwrite is true.
        /// </summary>
        public void FillTable(DataTable Proyecto)
        {
            DataTable Temporal = Proyecto.Copy();
            Temporal.TableName = "Temporal";
            Temporal.Columns.Remove(Temporal.Columns[2]);
            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWPROYECTOS", Obj = Temporal });

        }

        /// <summary>
        /// Runs on the search worker thread. It replaces Proyecto with the six-column service
        /// layout and clears overwrite before the call, so later saves read the shifted indices and
        /// no rows get re-checked.
        /// </summary>
        public void LoadProjectFromLORVAVEX()
        {
            List<LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo> Projects = new List<LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo>();
            CLS_LicenseServiceProxy proxy = new CLS_LicenseServiceProxy();
            proxy.ActiveService = LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy.eActiveService.StandBye;

            Proyecto = new DataTable();
            overwrite = false;
            Proyecto.Columns.Add("ProjectId");
            Proyecto.Columns.Add("NombreProyecto");
            Proyecto.Columns.Add("EBookBD");
            Proyecto.Columns.Add("UserBD");
            Proyecto.Columns.Add("EstuderBD");
            Proyecto.Columns.Add("ClaveProyecto");

            // The typed license text is passed as it is. A null or empty list is reported as a
            // wrong license, and the grid keeps its previous data source while Proyecto is already
            // the new empty table.
            Projects = proxy.GetProjects(LicenciaTextEdit.Text);

            if (Projects != null && Projects.Count > 0)
            {
                foreach (LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo dr in Projects)
                {
                    DataRow newrow = Proyecto.NewRow();
                    // Cells are filled by position, in the order the columns were added above.
                    newrow[0] = dr.Id;
                    newrow[1] = dr.ConfigurationName;
                    newrow[2] = dr.EbookDatabase;
                    newrow[3] = dr.PasswordDatabase;
                    newrow[4] = dr.EstuderDatabase;
                    newrow[5] = dr.ProjectKey;
                    Proyecto.Rows.Add(newrow);
                }

                // Unlike rows loaded from the file, this table goes to the grid as it is, since it
                // has no Active column to remove.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWPROYECTOS", Obj = Proyecto });

            }
            else
            {
                MessageBox.Show("Esta Licencia no es correcta");
            }
        }

        /// <summary>
        /// Binds the table and fits the column widths, then fires FINISHED from finally so the
        /// splash closes after binding, whether or not binding throws.
        /// </summary>
        private void ShowProjects(DataTable dt)
        {
            try
            {
                this.ProyectosGridControl.DataSource = dt;
                this.ProyectosGridView.BestFitColumns();
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = $"MostrarFormulario: {ex.Message}" });
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
            }
        }
        #endregion

        #region Callback's

        /// <summary>
        /// Dispatches on StepCustom, and a value not listed here does nothing. Any exception inside
        /// a case is shown in a message box instead of propagating.
        /// </summary>
        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    case "BEGIN":
                        bEnableEvents = false;
                        this.Cursor = Cursors.WaitCursor;
                        this.LoadingSplash.Show();
                        break;

                    case "SHOWSPLASH":
                        this.LoadingSplash.SetCaption(e.Response.MssgGral);
                        this.LoadingSplash.SetDescription(e.Response.MssgDet);
                        break;

                    case "GETLICENCIA":
                        string licen = (string)e.Response.Obj;
                        LicenciaTextEdit.EditValue = licen;
                        break;

                    case "SHOWPROYECTOS":
                        DataTable proyecto = (DataTable)e.Response.Obj;

                        ShowProjects(proyecto);
                        // Only data loaded from the file has an Active column. Rows are checked by
                        // position, which relies on the grid showing the copied rows in the same
                        // order as this.Proyecto; for example, a third Sucursal with Active="1"
                        // checks row handle 2.
                        if (overwrite)
                        {
                            var rowHandle = 0;
                            foreach (DataRow drcons in this.Proyecto.Rows)
                            {
                                // An Active value that isn't a whole number, including an empty
                                // one, makes Convert.ToInt16 throw. The catch below reports it,
                                // and the later rows stay unchecked.
                                if (Convert.ToInt16(drcons["Active"].ToString()) == 1)
                                {
                                    this.ProyectosGridView.SelectRow(rowHandle);
                                }
                                rowHandle++;
                            }
                        
                        }
                        
                        break;

                    // ERROR hides the splash and re-enables events but leaves the cursor as it is.
                    // In this form every ERROR is followed by a FINISHED, which restores the
                    // cursor.
                    case "ERROR":
                        bEnableEvents = true;
                        this.LoadingSplash.Hide();
                        MessageBox.Show(e.Response.MssgError, "Error", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        break;
                    case "FINISHED":
                        bEnableEvents = true;
                        this.Cursor = Cursors.Default;
                        this.LoadingSplash.Hide();
                        // None of the FINISHED events fired in this form carry MssgGral, so for
                        // them this box never appears.
                        if (!String.IsNullOrWhiteSpace(e.Response.MssgGral))
                        {
                            MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show($"CallBack_GralCallBack: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

        }
        #endregion

    }
}
