/*
 * Lets the user query the import log by date range, status and CFDI type, shows the results in a
 * grid and exports them to Excel. The Load handler presets the last seven days, fills the status
 * and type lookups from a DataSet that crearDataSet builds anew on every call, and binds an empty
 * template table. The search button requires both lookups to hold a value, passes the dates and
 * both ids to GetConsultarBitacora and copies the returned items into a table through GetConsult.
 * The clear button restores the dates and the empty template and resets both lookups.
 */
using CrystalDecisions.Shared;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using System.Net.Mail;
using System.Net.Mime;
using CrystalDecisions.CrystalReports.Engine;
using System.Data.SqlClient;
using System.IO;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraExport;
using DevExpress.XtraPrinting;
using System.Diagnostics;

namespace AuditaNET.Forms.Paper
{
    public partial class xANP100013 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region variables

        /// <summary>
        /// Ids of the chosen status and type, refreshed on each search; Estatus receives the same
        /// value as IdStatus.
        /// </summary>
        int IdStatus = 0;
        int IdTipo = 0;
        int Estatus = 0;
        #endregion

        #region Form Load
        public xANP100013()
        {
            InitializeComponent();
        }
        #endregion

        #region Eventos
        private void xANP100013_Load(object sender, EventArgs e)
        {
            // The default range runs from seven days back to today.
            startDateEdit.DateTime = DateTime.Today.AddDays(-7);
            finishDateEdit.DateTime = DateTime.Today;
            CompanyTextEdit.Text = gSucursal.Descripcion;
            StatusTextEdit.Text = "TODOS";
            TipoTextEdit.Text = "AMBOS";
            gridViewBitacora.OptionsView.ColumnAutoWidth = false;
            // Each crearDataSet call builds a new DataSet, so the grid, the status lookup and the
            // type lookup are bound to tables from three separate sets.
            DataTable miTabla1 = crearDataSet().Tables["Bitacora"];
            gridControlBitacora.DataSource = miTabla1;
            DataTable Status = crearDataSet().Tables["Status"];
            lookUpEditStatus.Properties.DataSource = Status;
            lookUpEditStatus.Properties.DisplayMember = "Descripcion";
            lookUpEditStatus.Properties.ValueMember = "Id";
            // The Id column gets width 0, while ValueMember still makes the selected row's Id the
            // EditValue.
            lookUpEditStatus.Properties.Columns.AddRange(new LookUpColumnInfo[] { new LookUpColumnInfo("Id", 0), new LookUpColumnInfo("Descripcion", "Descripcion", 100) });
            DataTable TipoCfdi = crearDataSet().Tables["TipoCfdi"];
            lookUpEditTipo.Properties.DataSource = TipoCfdi;
            lookUpEditTipo.Properties.DisplayMember = "Descripcion";
            lookUpEditTipo.Properties.ValueMember = "Id";
            lookUpEditTipo.Properties.Columns.AddRange(new LookUpColumnInfo[] { new LookUpColumnInfo("Id", 0), new LookUpColumnInfo("Descripcion", "Descripcion", 100) });
        }

        private void simpleButtonBuscar_Click(object sender, EventArgs e)
        {
            gridViewBitacora.Columns.Clear();
            gridControlBitacora.DataSource = null;
            if (lookUpEditStatus.EditValue == null || lookUpEditStatus.EditValue.ToString() == "")
            {
                MessageBox.Show("Debe Seleccionar el Tipo de Status ", "Reportes", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            if (lookUpEditTipo.EditValue == null || lookUpEditTipo.EditValue.ToString() == "")
            {
                MessageBox.Show("Debe Seleccionar el Tipo de Comprobante ", "Reportes", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            CLS_PaperReporteBitacora_BAL biwtacoraBAL = new CLS_PaperReporteBitacora_BAL();
            List<CLS_PaperReporteBitacora_Info> Arreglo = new List<CLS_PaperReporteBitacora_Info>();
            // EditValue is the Id of the chosen row; Convert.ToInt32 turns it into the integer ids
            // the query takes.
            Estatus = Convert.ToInt32(lookUpEditStatus.EditValue);
            IdStatus = Convert.ToInt32(lookUpEditStatus.EditValue);
            
            IdTipo = Convert.ToInt32(lookUpEditTipo.EditValue);
            
            // The date range and both ids go to the business layer, and the returned list replaces
            // the grid's source through GetConsult.
            Arreglo = biwtacoraBAL.GetConsultarBitacora(startDateEdit.DateTime, finishDateEdit.DateTime,IdStatus, IdTipo);
            gridControlBitacora.DataSource = GetConsult(Arreglo);
        }

        private void simpleButtonLimpiar_Click(object sender, EventArgs e)
        {
            gridViewBitacora.Columns.Clear();
            gridControlBitacora.DataSource = null;
            startDateEdit.DateTime = DateTime.Today.AddDays(-7);
            finishDateEdit.DateTime = DateTime.Today;
            lookUpEditStatus.EditValue = 0;
            lookUpEditTipo.EditValue = 0;
            
            DataTable miTabla1 = crearDataSet().Tables["Bitacora"];
            gridControlBitacora.DataSource = miTabla1;
            // Setting 0 and then an empty string leaves the status lookup empty, so the next
            // search asks for a status again; the type lookup keeps 0 (AMBOS).
            lookUpEditStatus.EditValue = "";
            lookUpEditStatus.EditValue = "";
            
        }


        #endregion

        #region Funciones

        /// <summary>
        /// Builds the table structures and then fills the Status and TipoCfdi lookup rows, in that
        /// order, since the fill methods need the tables to exist.
        /// </summary>
        private DataSet crearDataSet()
        {
            DataSet dataSet = DataSetBitacora();
            CargarDatosStatus(dataSet);
            CargarDatosTipoCFDI(dataSet);

            return dataSet;
        }

        private void CargarDatosStatus(DataSet MiDataSet)
        {
            var fila = MiDataSet.Tables["Status"].NewRow();
             fila = MiDataSet.Tables["Status"].NewRow();
            fila["Id"] = 0;
            fila["Descripcion"] = "TODOS";
            MiDataSet.Tables["Status"].Rows.Add(fila);
            fila = MiDataSet.Tables["Status"].NewRow();
            fila["Id"] = 1;
            fila["Descripcion"] = "COMPLEMENTOS";
            MiDataSet.Tables["Status"].Rows.Add(fila);
            fila = MiDataSet.Tables["Status"].NewRow();
            fila["Id"] = 2;
            fila["Descripcion"] = "CFDI";
            MiDataSet.Tables["Status"].Rows.Add(fila);
        }

        /// <summary>
        /// Type ids: 1 INGRESO, 2 EGRESO, 0 AMBOS, listed in that order in the lookup.
        /// </summary>
        private void CargarDatosTipoCFDI(DataSet MiDataSet)
        {
            var fila = MiDataSet.Tables["TipoCfdi"].NewRow();
            fila = MiDataSet.Tables["TipoCfdi"].NewRow();
            fila["Id"] = 1;
            fila["Descripcion"] = "INGRESO";
            MiDataSet.Tables["TipoCfdi"].Rows.Add(fila);
            fila = MiDataSet.Tables["TipoCfdi"].NewRow();
            fila["Id"] = 2;
            fila["Descripcion"] = "EGRESO";
            MiDataSet.Tables["TipoCfdi"].Rows.Add(fila);
            fila = MiDataSet.Tables["TipoCfdi"].NewRow();
            fila["Id"] = 0;
            fila["Descripcion"] = "AMBOS";
            MiDataSet.Tables["TipoCfdi"].Rows.Add(fila);
        }



        /// <summary>
        /// Column names are the display headers; the Bitacora table is the empty template shown
        /// before any search.
        /// </summary>
        private DataSet DataSetBitacora()
        {

            #region  Estructura de tablas
            DataSet dataSetBitacora = new DataSet("ConBitacora");

            DataTable Bitacora = dataSetBitacora.Tables.Add("Bitacora");
            Bitacora.Columns.Add("Id", System.Type.GetType("System.Int32"));
            Bitacora.Columns.Add("Folio", System.Type.GetType("System.String"));
            Bitacora.Columns.Add("Estatus", System.Type.GetType("System.String"));
            Bitacora.Columns.Add("Proveedor", System.Type.GetType("System.String"));
            Bitacora.Columns.Add("PO", System.Type.GetType("System.String"));
            Bitacora.Columns.Add("TOTAL", System.Type.GetType("System.Decimal"));
            Bitacora.Columns.Add("MONEDA", System.Type.GetType("System.String"));
            Bitacora.Columns.Add("Folio Fiscal", System.Type.GetType("System.String"));
            Bitacora.Columns.Add("Location", System.Type.GetType("System.String"));
            Bitacora.Columns.Add("FECHA REC", System.Type.GetType("System.String"));
            Bitacora.Columns.Add("Estatus Stage", System.Type.GetType("System.String"));
            Bitacora.Columns.Add("Estatus 3way", System.Type.GetType("System.String"));
            Bitacora.Columns.Add("Estatus SAP", System.Type.GetType("System.String"));
            Bitacora.Columns.Add("Estatus separacion", System.Type.GetType("System.String"));
            Bitacora.Columns.Add("Sap Doc Num", System.Type.GetType("System.String"));
            Bitacora.Columns.Add("Fecha", System.Type.GetType("System.String"));
            Bitacora.Columns.Add("Tipo", System.Type.GetType("System.String"));

            DataTable Status = dataSetBitacora.Tables.Add("Status");
            Status.Columns.Add("Id", System.Type.GetType("System.Int32"));
            Status.Columns.Add("Descripcion", System.Type.GetType("System.String"));

            DataTable TiposCfdi = dataSetBitacora.Tables.Add("TipoCfdi");
            TiposCfdi.Columns.Add("Id", System.Type.GetType("System.Int32"));
            TiposCfdi.Columns.Add("Descripcion", System.Type.GetType("System.String"));

            DataTable EnvioCorreo = dataSetBitacora.Tables.Add("EnvioCorreo");
            EnvioCorreo.Columns.Add("Id", System.Type.GetType("System.Int32"));
            EnvioCorreo.Columns.Add("Descripcion", System.Type.GetType("System.String"));

            #endregion
            return dataSetBitacora;
        }

        /// <summary>
        /// Copies each result item into a row; Rows.Add is positional, so the argument order must
        /// follow the column order above, e.g. Total lands in the sixth column, typed decimal.
        /// </summary>
        DataTable GetConsult(List<CLS_PaperReporteBitacora_Info> Arreglo)
        {
            #region Estructura tableDatos
            DataTable TableDatos = new DataTable();

            TableDatos.Columns.Add("Id", System.Type.GetType("System.Int32"));
            TableDatos.Columns.Add("Folio", System.Type.GetType("System.String"));
            TableDatos.Columns.Add("Estatus", System.Type.GetType("System.String"));
            TableDatos.Columns.Add("Proveedor", System.Type.GetType("System.String"));
            TableDatos.Columns.Add("PO", System.Type.GetType("System.String"));
            TableDatos.Columns.Add("Total", System.Type.GetType("System.Decimal"));
            TableDatos.Columns.Add("Moneda", System.Type.GetType("System.String"));
            TableDatos.Columns.Add("Folio Fiscal", System.Type.GetType("System.String"));
            TableDatos.Columns.Add("Location", System.Type.GetType("System.String"));
            TableDatos.Columns.Add("FECHA REC", System.Type.GetType("System.String"));
            TableDatos.Columns.Add("Estatus Stage", System.Type.GetType("System.String"));
            TableDatos.Columns.Add("Estatus 3way", System.Type.GetType("System.String"));
            TableDatos.Columns.Add("Estatus SAP", System.Type.GetType("System.String"));
            TableDatos.Columns.Add("Estatus separacion", System.Type.GetType("System.String"));
            TableDatos.Columns.Add("Sap Doc Num", System.Type.GetType("System.String"));
            TableDatos.Columns.Add("Fecha", System.Type.GetType("System.String"));
            TableDatos.Columns.Add("Tipo", System.Type.GetType("System.String"));
            #endregion

            #region Llenado tablaDatos
            foreach (CLS_PaperReporteBitacora_Info Arreglo1 in Arreglo)
            {
                TableDatos.Rows.Add
                    (
                    Arreglo1.Id,
                    Arreglo1.Folio,
                    Arreglo1.Estatus,
                    Arreglo1.Proveedor,
                    Arreglo1.PO,
                    Arreglo1.Total,
                    Arreglo1.Moneda,
                    Arreglo1.FolioFiscal,
                    Arreglo1.Location,
                    Arreglo1.FechaRec,
                    Arreglo1.EstatusStage,
                    Arreglo1.Estatus3way,
                    Arreglo1.EstatusSap,
                    Arreglo1.EstatusSeparacion,
                    Arreglo1.SapDocNum,
                    Arreglo1.Fecha,
                    Arreglo1.Tipo
                    );
            }
            #endregion
            return TableDatos;
        }


        /// <summary>
        /// Exports the grid view by extension, opens the file and confirms, following the same
        /// steps as the import form's export.
        /// </summary>
        private void ExportToExceltoPdf(string FileName)
        {
            // The extension is not lower-cased, so only lower-case extensions match a case; a name
            // like A.XLSX falls to default and nothing is written.
            string FileExtenshion = new FileInfo(FileName).Extension;


            gridViewBitacora.OptionsPrint.PrintFooter = false;
            gridViewBitacora.OptionsPrint.UsePrintStyles = false;
            gridViewBitacora.OptionsPrint.AutoWidth = false;

            gridViewBitacora.OptionsPrint.ExpandAllDetails = true;
            gridViewBitacora.OptionsPrint.ExpandAllGroups = true;
            gridViewBitacora.OptionsBehavior.AutoPopulateColumns = true;
            gridViewBitacora.BestFitColumns();

            XlsxExportOptions options = new XlsxExportOptions(TextExportMode.Text);
            options.ExportMode = XlsxExportMode.SingleFile;

            switch (FileExtenshion)
            {

                case ".xls":

                    gridViewBitacora.ExportToXls(FileName);
                    break;
                case ".xlsx":

                    gridViewBitacora.ExportToXlsx(FileName, options);
                    break;
                case ".pdf":

                    gridViewBitacora.ExportToPdf(FileName);
                    break;

                // With no export written, the existence check reports a failure unless the file
                // was already there.
                default:
                    break;
            }

            if (File.Exists(FileName))
            {
                try
                {
                    Process.Start(FileName);
                }
                catch
                {
                    MessageBox.Show("El archivo no se pudo abrir." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }

            else
            {
                MessageBox.Show("El archivo no se pudo guardar." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK);
        }

        #endregion

        /// <summary>
        /// Offers .xls and .xlsx only; cancelling the dialog exports nothing.
        /// </summary>
        private void exportarExcel_Click(object sender, EventArgs e)
        {

            using (SaveFileDialog dialog = new SaveFileDialog())
            {
                dialog.Filter = "Excel (2003)(.xls)|*.xls|Excel (2010) (.xlsx)|*.xlsx";
                if (dialog.ShowDialog() != System.Windows.Forms.DialogResult.Cancel)
                    ExportToExceltoPdf(dialog.FileName);
            }

        }
    }
}
