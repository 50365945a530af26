/*
 * Runs a report of income receipts for a date range or a UUID and shows it in the grid. A search
 * goes through SearchsimpleButton_Click, then LoadData, which runs the stored procedure, and then
 * EliminarDuplicados, which folds each pair of rows that carry two taxes into one. The separate
 * taxes go into the shared detalles table, which becomes a child table joined on IdConcepto and
 * shown by the grid's "Impuestos" level. Every handler checks and resets the inherited
 * bEnableEvents flag so that a second event is ignored while one is still running.
 */
using System;
using System.Data;
using System.Windows.Forms;
using System.Collections;

using DevExpress.XtraEditors;
using DevExpress.XtraGrid;
using DevExpress.XtraBars;
using DevExpress.XtraSplashScreen;

using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;

namespace AuditaNET.Forms.EvveTra
{
    public partial class xANC600010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {

        /// <summary>
        /// Child table of per-tax rows. It is rebuilt only when the current result has rows with
        /// two taxes, and it is null otherwise.
        /// </summary>
        private DataTable detalles;
        /// <summary>
        /// Wait form, created on first use by MessageToSplash and disposed and cleared by
        /// CloseSplash.
        /// </summary>
        private SplashScreenManager splash;
        /// <summary>
        /// Creacion del Form
        /// </summary>
        public xANC600010()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Load Forms
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void xANC610010_Load(object sender, EventArgs e)
        {
            try
            {
                // The flag is cleared while the handler runs and set back in finally, even after
                // an exception.
                if (bEnableEvents == true)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;

                    //Info form
                    FormNameBarStaticItem.Caption = this.Name;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("xANC610010_Load: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }

        }

        /// <summary>
        /// Cargar Datos / Procedimientos Almacenados / FuncionesGenerales
        /// </summary>
        private void LoadData()
        {
            try
            {
                // The DateEdit values are sent as date-only strings, so any time of day is dropped
                // from the range sent to the stored procedure.
                var iniDate = Convert.ToDateTime(InitialdateEdit.DateTime);
                var endDate = Convert.ToDateTime(EnddateEdit.DateTime);

                Hashtable parameters = new Hashtable();

                parameters.Add("@FHAINI", iniDate.ToString("yyyy-MM-dd"));
                parameters.Add("@FHAFN", endDate.ToString("yyyy-MM-dd"));
                // The UUID is trimmed, so a field holding only spaces is sent as an empty string.
                parameters.Add("@UUIDSAT", UUIDtextEdit.Text.ToString().Trim());

                // A null result leaves the grid bound to whatever it showed before.
                DataTable _result = SqlHelper.GetTableFromStoredProcedure("SP_REPORT_INGRESOS_COMBUSTIBLES_1", parameters, CONFIG.SystemConnectionString, 999);

                if(_result!=null)
                {
                    // The wait form shown by the caller is reused here; only its caption and
                    // description change.
                    MessageToSplash("Cargando", "Revisando Impuestos.");
                    // Cleared so that a tax table from an earlier search is never joined to a new
                    // result with no two-tax rows.
                    detalles = null;
                    EliminarDuplicados(_result);

                    // detalles is non-null only if EliminarDuplicados found rows with
                    // NoImpuestos=2, so a result without them is bound as a flat table.
                    if (detalles != null)
                    {
                        DataSet dts = new DataSet();

                        _result.TableName = "ENC";
                        detalles.TableName = "DET";

                        dts.Tables.Add(_result);
                        dts.Tables.Add(detalles);

                        // The relation name must match the RelationName of the grid level that
                        // shows gridView2, or the detail view has no rows. DataRelation also needs
                        // both IdConcepto columns to share a type, which here is the decimal type
                        // set in crearTablaImpuestos.
                        dts.Relations.Add("Impuestos", dts.Tables["ENC"].Columns["IdConcepto"], dts.Tables["DET"].Columns["IdConcepto"]);
                        // Binding to the parent table, not to the DataSet, lets the grid reach the
                        // child rows through the "Impuestos" relation.
                        ReportgridControl.DataSource = dts.Tables[0];
                    }
                    else
                    {
                        ReportgridControl.DataSource = _result;
                    }
                }


            }
            catch (Exception ex)
            {
                // Only the message is kept, prefixed with the method name. The caller shows it in
                // a message box.
                throw new Exception(string.Format("LoadData: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Eliminar Duplicados cuando existan 2 impuestos
        /// </summary>
        /// <param name="dt"></param>
        private void EliminarDuplicados(DataTable dt)
        {
            try
            {
                // Each row with NoImpuestos=2 is expected next to its partner in the Select
                // result, and pairs are taken as indexes 0 and 1, 2 and 3, and so on. With 4 such
                // rows the loop runs for i=0 and i=2. With 3 rows it runs only for i=0, so the
                // third row is left unchanged and gets no detail rows.
                if (dt != null && dt.Rows.Count > 0)
                {
                    //Se Obtiene solo las que tienen 2 impuestos
                    DataRow[] dtrows = dt.Select("NoImpuestos=2");
                    //Si existen registros con 2 impuestos
                    if (dtrows != null && dtrows.Length > 0)
                    {
                        //Crear tabla para copiar los impuestos
                        crearTablaImpuestos();
                        //Eliminar Duplicados
                        for (int i = 0; i < dtrows.Length - 1; i = i + 2)
                        {
                            //Copiar Impuestos en una tabla separada
                            addRowDetails(dtrows[i], Convert.ToInt32(dtrows[i]["IdConcepto"]));
                            // Both detail rows take the first row's IdConcepto, so they hang under
                            // the row that is kept. The second row is later removed from dt, but
                            // the dtrows array still holds it, so indexing the array keeps
                            // working.
                            addRowDetails(dtrows[i + 1], Convert.ToInt32(dtrows[i]["IdConcepto"]));

                            //Realizar la Suma de los Impuestos en caso de que existan 2 en las 2 filas
                            dtrows[i]["ImporteIVA"] = Convert.ToDouble(dtrows[i]["ImporteIVA"]) + Convert.ToDouble(dtrows[i + 1]["ImporteIVA"]);
                            // The first row now carries the totals. For example, ImporteIVA values
                            // of 16 and 8 become 24, and the Tasa and BaseIva values are added in
                            // the same way.
                            dtrows[i]["Tasa"] = Convert.ToDouble(dtrows[i]["Tasa"]) + Convert.ToDouble(dtrows[i + 1]["Tasa"]);
                            dtrows[i]["Impuesto"] = "VARIOS";
                            dtrows[i]["BaseIva"] = Convert.ToDouble(dtrows[i]["BaseIva"]) + Convert.ToDouble(dtrows[i + 1]["BaseIva"]);

                            //Eliminar el segundo impuesto
                            dt.Rows.Remove(dtrows[i + 1]);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("EiminarDuplicados: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Crear Tabla de Impuestos
        /// </summary>
        private void crearTablaImpuestos()
        {
            try
            {
                // Replaces any earlier table. It must run before addRowDetails, which writes into
                // detalles.
                detalles = new DataTable();
                detalles.Columns.Add("Importe", typeof(Double));
                detalles.Columns.Add("TasaOCuota", typeof(Double));
                detalles.Columns.Add("Impuesto", typeof(String));
                detalles.Columns.Add("Base", typeof(Double));
                // Column order matters because addRowDetails fills the columns by position, 0 to
                // 4.
                detalles.Columns.Add("IdConcepto", typeof(decimal));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("crearTablaImpuestos: {0}", ex.Message));
            }

        }
        /// <summary>
        /// Agregar filas a la tabla de impuestos
        /// </summary>
        /// <param name="drow"></param>
        private void addRowDetails(DataRow drow, int relacion)
        {
            try
            {
                if (drow != null)
                {
                    // A null source row is skipped, so no detail row is added for it.
                    DataRow dr = detalles.NewRow();
                    dr.BeginEdit();
                    // Source column names are mapped to the child table's names: ImporteIVA
                    // becomes Importe, Tasa becomes TasaOCuota and BaseIva becomes Base.
                    dr[0] = drow["ImporteIVA"];
                    dr[1] = drow["Tasa"];
                    dr[2] = drow["Impuesto"];
                    dr[3] = drow["BaseIva"];
                    dr[4] = relacion;
                    dr.EndEdit();
                    detalles.Rows.Add(dr);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("addRowDetails: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Method for print message to splash
        /// Metodo para imprimir un mensaje en el splash
        /// </summary>
        /// <param name="_caption"></param>
        /// <param name="_description"></param>
        private void MessageToSplash(string _caption, string _description)
        {
            if (splash == null)
            {
                // Created once and reused across calls until CloseSplash clears it.
                splash = new SplashScreenManager(this, typeof(LORVAVEX.MINETRA.WinForms.WaitForm1), false, false);
            }

            // Showing is skipped when the form is already visible, so later calls only update its
            // text.
            if (!splash.IsSplashFormVisible)
            {
                splash.ShowWaitForm();
            }


            splash.SetWaitFormCaption(_caption);
            splash.SetWaitFormDescription(_description);

        }
        /// <summary>
        /// Method for Close Main Splash
        /// Metodo Para cerrar Splash
        /// </summary>
        private void CloseSplash()
        {
            // Disposing and clearing the manager makes the next MessageToSplash build a new one.
            if (splash != null)
            {
                if (splash.IsSplashFormVisible)
                {
                    splash.CloseWaitForm();
                }
                splash.Dispose();
                splash = null;
            }
        }

        /// <summary>
        /// Boton de Busqueda para generar reporte
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SearchsimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                if (bEnableEvents == true)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;

                    // A search needs a UUID, or else both dates. A single date without a UUID gets
                    // the prompt message instead.
                    if (String.IsNullOrEmpty(UUIDtextEdit.Text.Trim()) == false || (String.IsNullOrEmpty(InitialdateEdit.Text.Trim()) == false && String.IsNullOrEmpty(EnddateEdit.Text.Trim()) == false))
                    {
                        // The wait form is shown before the query so that LoadData can update its
                        // text.
                        MessageToSplash("Cargando", "Consultando base de datos.");
                        LoadData();
                    }
                    else
                    {
                        MessageBox.Show("Favor de agregar un rango de fechas o UUID para generar el reporte", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("SearchsimpleButton_Click: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
                // The wait form is closed in finally so that it does not stay open after a failed
                // query or an invalid-input message.
                CloseSplash();
            }
        }

        /// <summary>
        /// Descargar Excel
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ExcelbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents == true)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;

                    if (ReportgridControl != null)
                    {
                        // Exports whatever the grid currently shows, whether a parent result with
                        // tax details or a flat table.
                        CLS_Excel.ExportAndOpenExcelFile(ReportgridControl);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ExcelbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }
        private void SearchbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // Opens the grid's built-in find panel. This handler does not check bEnableEvents.
                gridView1.ShowFindPanel();
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("SearchbarButtonItem_ItemClick: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Liberar Recursos
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer's component container before the base form releases its own
            // resources.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
