/*
 * Lists a fixed set of SQL Server indexes for one of two book configurations, shows whether each
 * one exists, and builds or drops the ones checked in the grid. On load, LoadSettingsSatellite
 * picks the book and business object from CurrentSatellite. LoadNamesDefaultIndex then fills
 * dtIndex with one row per index, and LoadDefaultIndex queries sysindexes to fill the existence
 * column before binding the grid. The ribbon buttons confirm the checked rows and pass
 * BuildBarHilo or DropBarHilo, wrapped in a new Thread, to Callback.RunMethod. Those workers
 * report through Callback.FireEvent with a StepCustom code, and CallBack_GralCallBack applies each
 * code to the form, so the workers write to dtIndex only through that handler.
 */
using System;
using System.Data;
#region [MINETRA]
using LORVAVEX.MINETRA.CoreFoundation;
using LORVAVEX.MINETRA.Satelites.Guardata.Core;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.Pagos;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.Satelites;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using DevExpress.XtraGrid.Views.Grid;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.BackgroundTask;
#endregion
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraSplashScreen;
using DevExpress.XtraBars.Ribbon;
using System.Threading;

namespace AuditaNET.Forms.Utilerias
{
    public partial class xANU200010 : eBookGeneralRibbonForm
    {
        #region Global Variables

        /// <summary>
        /// Chooses the configuration that LoadSettingsSatellite applies; if it is never set, it
        /// keeps the enum default of 0, which is SatelliteType.Guardata.
        /// </summary>
        public SatelliteType CurrentSatellite { get; set; }
        /// <summary>
        /// Filled by LoadSettingsSatellite and read by LoadNamesDefaultIndex, so it must be set
        /// before the index rows are built.
        /// </summary>
        public GeneralSettings CurrentSettings { get; set; }

        /// <summary>
        /// Tracks the checked grid rows; both workers read the rows by position through
        /// GetSelectedRow, from 0 up to SelectedCount - 1.
        /// </summary>
        GridCheckBoxRowSelector TempGridCheckMarkSelection;
        /// <summary>
        /// One row per known index, with columns matching the grid column FieldNames; it stays null
        /// until LoadNamesDefaultIndex creates it.
        /// </summary>
        private DataTable dtIndex;
        private SplashScreenManager splashScreenManager1;
        /// <summary>
        /// Created at the end of a successful load; if loading throws before that point, it stays
        /// null and the form is closed.
        /// </summary>
        private CLS_BackgroundCallBack Callback;
        private CTRL_LoadingSplash LoadingSplash;
        #endregion

        #region CTOR
        public xANU200010()
        {
            InitializeComponent();
        }
        #endregion

        #region Structs

        /// <summary>
        /// Groups the per-configuration values so that the rest of the form reads them without
        /// branching on CurrentSatellite.
        /// </summary>
        public struct GeneralSettings
        {
            public string SatelliteName;
            public string BookName;
            /// <summary>
            /// Holds either a CLS_gMaestraBAL or a CLS_gMaestraSAT_BAL; its gMaestraDAL.BookName
            /// and Build* methods supply the first four index rows.
            /// </summary>
            public CLS_gMaestraBAL gMaestraBAL;
        }

        #endregion

        #region Enums

        public enum SatelliteType
        {
            Guardata = 0,
            /// <summary>
            /// Takes the value 1 implicitly, following Guardata = 0.
            /// </summary>
            AuditaNET
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Carga settings dependiendo del satélite seleccionado
        /// </summary>
        private void LoadSettingsSatellite()
        {
            // The two checks are independent, and at most one of them matches a given value. A
            // value outside the enum leaves gMaestraBAL null, so LoadNamesDefaultIndex throws and
            // the load handler closes the form.
            if (this.CurrentSatellite == SatelliteType.Guardata)
            {
                this.Text = "Utilería de índices de Guardata";
                IndexGridView.ViewCaption = "Índices Default [Guardata]";

                CurrentSettings = new GeneralSettings
                {
                    SatelliteName = "GUARDATA",
                    BookName = "gMaestra",
                    gMaestraBAL = new CLS_gMaestraBAL(),
                };
            }

            if (this.CurrentSatellite == SatelliteType.AuditaNET)
            {
                this.Text = "Utilería de índices de AuditaNET";
                IndexGridView.ViewCaption = "Índices Default [AuditaNET]";

                CurrentSettings = new GeneralSettings
                {
                    SatelliteName = "AUDITANET",
                    BookName = "gMaestraSAT",
                    gMaestraBAL = new CLS_gMaestraSAT_BAL(),
                };
            }
        }

        /// <summary>
        /// nombre de los indices
        /// </summary>
        private void LoadNamesDefaultIndex()
        {
            #region Tablas
            // Derives the header table name from the configured book. For the header table T, the
            // first row is named idx_T_AnioMesOrigen.
            string tableName = Functions.GetHeaderTableName(CurrentSettings.gMaestraBAL.gMaestraDAL.BookName);
            var globalBL = new CLS_gComprobanteSAT_DAL();
            // Calls BookName.ToString() here because the value is passed to GetHeaderTableName as
            // a string.
            string tableNamegComprobantes = Functions.GetHeaderTableName(globalBL.BookName.ToString());

            var complementos = new CLS_ComplementosPagosSATDAL();
            string tableNamecomplementoPagos = Functions.GetHeaderTableName(complementos.BookName2);
            string tableNamecomplementoDoctoRel = Functions.GetHeaderTableName(complementos.BookName3);
            #endregion
            // The columns are created only once, but every call appends eight more rows, so
            // calling this method twice would list each index twice.
            if (this.dtIndex == null)
            {
                this.dtIndex = new DataTable();
                // Column names must match the FieldName values of the grid columns, or the grid
                // shows those columns empty.
                this.dtIndex.Columns.Add(new DataColumn { ColumnName = "BookNameIndex", DataType = typeof(string) });
                this.dtIndex.Columns.Add(new DataColumn { ColumnName = "NameIndex", DataType = typeof(string) });
                this.dtIndex.Columns.Add(new DataColumn { ColumnName = "TableNameIndex", DataType = typeof(string) });
                this.dtIndex.Columns.Add(new DataColumn { ColumnName = "SQLIndex", DataType = typeof(string) });
                this.dtIndex.Columns.Add(new DataColumn { ColumnName = "ExistsIndex", DataType = typeof(string) });
            }

            // Each row holds book, index name, table, CREATE statement and an existence flag that
            // starts at "NO" until LoadDefaultIndex or the worker refresh replaces it.
            this.dtIndex.Rows.Add(CurrentSettings.gMaestraBAL.gMaestraDAL.BookName,
                string.Format("idx_{0}_AnioMesOrigen", tableName), tableName, CurrentSettings.gMaestraBAL.BuidQueryAnioMesOrigenIndex(), "NO");
            this.dtIndex.Rows.Add(CurrentSettings.gMaestraBAL.gMaestraDAL.BookName,
                string.Format("idx_{0}_ResumenAnual", tableName), tableName, CurrentSettings.gMaestraBAL.BuildQueryResumenAnualIndex(), "NO");
            this.dtIndex.Rows.Add(CurrentSettings.gMaestraBAL.gMaestraDAL.BookName,
                string.Format("idx_{0}_ComprobantesImportados", tableName), tableName, CurrentSettings.gMaestraBAL.BuildQueryComprobantesImportadosIndex(), "NO");
            this.dtIndex.Rows.Add(CurrentSettings.gMaestraBAL.gMaestraDAL.BookName,
                string.Format("idx_{0}_ComprobantesConPago", tableName), tableName, CurrentSettings.gMaestraBAL.BuildQueryComprobantesConPagoIndex(), "NO");
            // The _dta_index_ names use the book name, not the table name. A book B gives
            // _dta_index_B_RPT_AN_USO_CFDI_COMMON, while the table column still holds the header
            // table.
            this.dtIndex.Rows.Add(globalBL.BookName.ToString(),
                string.Format("_dta_index_{0}_{1}", globalBL.BookName.ToString(), "RPT_AN_USO_CFDI_COMMON"), tableNamegComprobantes, new CLS_Reports_BAL().BuildIndexgComprobante(), "NO");
            this.dtIndex.Rows.Add(CurrentSettings.gMaestraBAL.gMaestraDAL.BookName,
                string.Format("_dta_index_{0}_{1}", CurrentSettings.gMaestraBAL.gMaestraDAL.BookName,"RPT_AN_USO_CFDI_COMMON"),
                tableName, new CLS_Reports_BAL().BuildIndexgMaestra(), "NO");

            // The two payment-complement rows use the second and third book names, each paired
            // with its own header table.
            this.dtIndex.Rows.Add(complementos.BookName2,
                string.Format("_dta_index_{0}_{1}", complementos.BookName2, "RPT_AN_CFDI_PARCIALIDADES"), tableNamecomplementoPagos, new CLS_Reports_BAL().BuildIndexComplementoPago(), "NO");
            this.dtIndex.Rows.Add(complementos.BookName3,
                string.Format("_dta_index_{0}_{1}", complementos.BookName3, "RPT_AN_CFDI_PARCIALIDADES"), tableNamecomplementoDoctoRel, new CLS_Reports_BAL().BuildIndexComplementoPagoDoctoRel(), "NO");
        }

        /// <summary>
        /// Carga los índices default de la tabla
        /// </summary>
        private void LoadDefaultIndex()
        {     
            // Does nothing when the rows were never built, which leaves the grid unbound.
            if (this.dtIndex == null)
                return;

            foreach (DataRow row in this.dtIndex.Rows)
            {
                // Runs one query per row and reads the single 'SI' or 'NO' cell it returns. Single
                // quotes in the name are doubled, so O'X is matched as the literal 'O''X'.
                row["ExistsIndex"] = SqlHelper.ExecuteDatatable(string.Format("IF EXISTS (SELECT name FROM sysindexes WHERE name = '{0}') BEGIN SELECT 'SI' END ELSE BEGIN SELECT 'NO' END", row["NameIndex"].ToString().Replace("'", "''")), CONFIG.CONN_STRING_BOOK).Rows[0][0].ToString();
            }

            this.IndexGridControl.DataSource = this.dtIndex;
            // The grid groups by book name, so groups are expanded to show the rows without a
            // click.
            IndexGridView.ExpandAllGroups();
        }

        #endregion

        #region Eventos
        private void xANU200010_Load(object sender, EventArgs e)
        {
            // The bEnableEvents guard stops the handler from running while another handler or a
            // worker has disabled events. The finally block turns it back on even when loading
            // fails.
            if (this.bEnableEvents)
            {
                try
                {
                    this.FormNameBarStaticItem.Caption = this.Name;
                    bEnableEvents = false;
                    Cursor.Current = Cursors.WaitCursor;
                    splashScreenManager1 = new SplashScreenManager(this, typeof(WaitForm1), false, false);

                    // The selector must exist before the grid is bound, so that the check column
                    // is attached to IndexGridView.
                    this.TempGridCheckMarkSelection = new GridCheckBoxRowSelector(this.IndexGridView);
                    // Order matters: settings come first, then the rows are built from them, then
                    // their existence is queried.
                    this.LoadSettingsSatellite();
                    this.LoadNamesDefaultIndex();
                    this.LoadDefaultIndex();

                    this.Callback = new CLS_BackgroundCallBack();
                    // Every StepCustom event raised by the workers reaches the form through this
                    // handler.
                    this.Callback.GralCallBack += this.CallBack_GralCallBack;
                    this.LoadingSplash = new CTRL_LoadingSplash(this);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("xANU200010_Load:{0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    // Any failure while building or querying the rows closes the form, after the
                    // exception message is shown.
                    this.Close();
                }
                finally
                {
                    this.bEnableEvents = true;
                    Cursor.Current = Cursors.Default;
                }
            }
        }

        private void BuildBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                try
                {
                    // An empty selection is reported by throwing, so the message appears through
                    // the catch below and no thread is started.
                    if (TempGridCheckMarkSelection.SelectedCount == 0)
                        throw new Exception("No se ha seleccionado ningún índice para construir.");

                    if (MessageBox.Show("¿Realmente desea construir los índices seleccionados?", "Confirmación", MessageBoxButtons.YesNo, MessageBoxIcon.Information) != DialogResult.Yes)
                        return;

                    // The worker runs off the UI thread, and the splash and grid refresh are
                    // driven by the events it fires.
                    this.Callback.RunMethod(new Thread(BuildBarHilo));
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
        }

        private void DropBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                try
                {
                    // Uses the same empty-selection rule as the build button, with a drop-specific
                    // message.
                    if (TempGridCheckMarkSelection.SelectedCount == 0)
                        throw new Exception("No se ha seleccionado ningún índice para eliminar.");

                    if (MessageBox.Show("¿Realmente desea eliminar los índices seleccionados?", "Confirmación", MessageBoxButtons.YesNo, MessageBoxIcon.Information) != DialogResult.Yes)
                        return;

                    DataTable dt = this.dtIndex;

                    // The table is passed to the lambda through the local dt.
                    this.Callback.RunMethod(new Thread(() => DropBarHilo(dt)));
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
        }
        #endregion

        #region CALLBACK

        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                // StepCustom selects the action, and any other code is ignored. For one run the
                // workers raise SHOWLOADING, one MESSAGE per checked row, one UPDATEROW per table
                // row, FINISHED or ERROR, and then HIDELOADING last.
                switch (e.Response.StepCustom)
                {
                    case "ERROR":
                        {
                            // Shows MssgError, which the worker fills when it reports a
                            // failure.
                            MessageBox.Show(string.Format("El proceso terminó con errores {0}", e.Response.MssgError), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                        }
                        break;
                    case "SHOWLOADING":
                        {
                            // Turning events off makes the ribbon buttons and the load handler
                            // ignore clicks until HIDELOADING turns them back on.
                            this.bEnableEvents = false;
                            this.LoadingSplash.SetProgressValue(0);
                            this.LoadingSplash.Show("Espere un momento", "Procesando...");
                        }
                        break;
                    case "HIDELOADING":
                        {
                            // HIDELOADING comes from the workers' finally blocks, so events are
                            // re-enabled after both success and error.
                            this.LoadingSplash.Hide();
                            this.bEnableEvents = true;
                        }
                        break;
                    case "UPDATEROW":
                        {
                            // Obj carries the dtIndex row to update, and an object that is not a
                            // DataRow is skipped.
                            DataRow dr = e.Response.Obj as DataRow;

                            if (dr == null)
                                break;
                            // StrValue is the 'SI' or 'NO' result of the existence query that the
                            // worker ran.
                            dr["ExistsIndex"] = e.Response.StrValue;
                        
                        }
                        break;
                    case "MESSAGE":
                        {
                            // Displays MssgDet, which progress events fill with the
                            // progress text.
                            base.SetProgramMessage(e.Response.MssgDet);
                        }
                        break;

                    case "FINISHED":
                        {
                            // Rebinding and expanding repeats what LoadDefaultIndex does after
                            // load, and the checks are cleared so that the next run starts empty.
                            this.IndexGridControl.DataSource = this.dtIndex;
                            IndexGridView.ExpandAllGroups();
                            this.TempGridCheckMarkSelection.ClearSelection();

                            this.bEnableEvents = true;
                            this.Cursor = Cursors.Default;
                            MessageBox.Show("Proceso finalizado correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                // Any failure inside a step is rethrown as a new exception whose message is
                // prefixed with the handler name.
                throw new Exception(string.Format("CallBack_GralCallBack:{0}", ex.Message));
            }
        }

        private void BuildBarHilo()
        {
            try
            {
                // Shows the splash and disables events before any statement runs.
                this.Callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWLOADING"
                });

                // SelectedCount is read again on each pass. With 3 rows checked, the second pass
                // reports "Construyendo índice 2 de 3".
                for (int selectedCount = 0; selectedCount < TempGridCheckMarkSelection.SelectedCount; selectedCount++)
                {
                    this.Callback.FireEvent(new CLS_BackgroundResponseInfo 
                    {
                        StepCustom = "MESSAGE",
                        MssgDet = string.Format("Construyendo índice {0} de {1}", (selectedCount + 1).ToString(), TempGridCheckMarkSelection.SelectedCount)
                     });
                    
                    Application.DoEvents();
                    try
                    {
                        // Runs the row's stored CREATE statement with 900 as the last argument. A
                        // failing statement is ignored and the loop moves to the next row, so the
                        // real outcome shows only in the refreshed existence column.
                        SqlHelper.ExecuteNonQuery((TempGridCheckMarkSelection.GetSelectedRow(selectedCount) as DataRowView)["SQLIndex"].ToString(), CONFIG.CONN_STRING_BOOK, 900);
                    }
                    catch
                    {
                    }
                }

                // Re-queries every row, not only the checked ones, and sends each result back as
                // an UPDATEROW event.
                this.LoadDefaultIndexThreat();

                this.Callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "FINISHED"
                });
            }
            catch (Exception ex)
            {
                // An error outside the per-row try, such as a failed refresh query, ends the run
                // with ERROR instead of FINISHED.
                this.Callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "ERROR",
                    MssgError = string.Format("ConstruirHilo: {0}", ex.Message)
                });
            }
            finally
            {
                // Always fires, even after ERROR, so the splash is hidden and events come back on.
                this.Callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "HIDELOADING"
                });
            }
        }

        private void DropBarHilo(DataTable dtIndex)
        {
            try
            {
                this.Callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWLOADING"
                });

                for (int selectedCount = 0; selectedCount < TempGridCheckMarkSelection.SelectedCount; selectedCount++)
                {
                    this.Callback.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "MESSAGE",
                        MssgDet = string.Format("Eliminando índice {0} de {1}", (selectedCount + 1).ToString(), TempGridCheckMarkSelection.SelectedCount)
                    });

                    Application.DoEvents();
                    try
                    {
                        DataRowView dr = TempGridCheckMarkSelection.GetSelectedRow(selectedCount) as DataRowView;
                        string IndexName = dr["NameIndex"].ToString();
                        string TableName = dr["TableNameIndex"].ToString();

                        // The index is dropped only when sysindexes has it, so a missing index is
                        // skipped without error. The name is escaped twice: single quotes are
                        // doubled in the literal, and ] is doubled inside the brackets, so a]b
                        // becomes [a]]b]. The table name is inserted unchanged.
                        SqlHelper.ExecuteNonQuery(string.Format("IF EXISTS (SELECT name FROM sysindexes WHERE name = '{0}') DROP INDEX [{1}] ON {2};", IndexName.Replace("'", "''"), IndexName.Replace("]", "]]"), TableName), CONFIG.CONN_STRING_BOOK, 900);
                    }
                    catch
                    {
                    }
                }

                // Uses the same refresh as the build worker, so a dropped index flips to 'NO'
                // through UPDATEROW.
                this.LoadDefaultIndexThreat();

                this.Callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "FINISHED"
                });
            }
            catch (Exception ex)
            {
                this.Callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "ERROR",
                    MssgError = string.Format("DropBarHilo: {0}", ex.Message)
                });
            }
            finally
            {
                this.Callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "HIDELOADING"
                });
            }
        }

        /// <summary>
        /// Carga los índices default de la tabla
        /// </summary>
        private void LoadDefaultIndexThreat()
        {
            // Works like LoadDefaultIndex but never writes to the row itself; each result is sent
            // to CallBack_GralCallBack, which writes it.
            if (this.dtIndex == null)
                return;

            foreach (DataRow row in this.dtIndex.Rows)
            {
                // Uses the same quote-doubled existence query as LoadDefaultIndex, and reads the
                // single 'SI' or 'NO' cell.
                string ExistsIndex = SqlHelper.ExecuteDatatable(string.Format("IF EXISTS (SELECT name FROM sysindexes WHERE name = '{0}') BEGIN SELECT 'SI' END ELSE BEGIN SELECT 'NO' END", row["NameIndex"].ToString().Replace("'", "''")), CONFIG.CONN_STRING_BOOK).Rows[0][0].ToString();

                // Passes the row itself so that the handler can update that exact row in dtIndex.
                this.Callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "UPDATEROW",
                   Obj = row,
                   StrValue = ExistsIndex
                });
            }
        }


        #endregion

    }
}
