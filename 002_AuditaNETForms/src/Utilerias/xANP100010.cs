/*
 * Converts bank statement workbooks, each laid out as a per-bank template, into one common
 * movement layout and saves the result as an .xls file. A run reloads the exchange-rate sheet into
 * dtTipoCambio, reads every sheet of the chosen input file into a DataTable of text cells with
 * getexcelGetExcelData, and hands the set to ValidCampos, which picks a cleaner by the selected
 * bank or, for MULTIBANCO, by each sheet's own header. Each cleaner finds the template's label
 * row, copies the rows under it into a fixed set of columns and passes them to SetFormato, which
 * builds the common columns and, for sheets flagged as dollars, adds exchange-rate columns looked
 * up in dtTipoCambio. Save2ExcelFile then writes one worksheet per resulting table. dtTipoCambio
 * is the only state these steps share, so cargarTipodeCambio has to run before any SetFormato
 * call.
 */
using System;
using System.Data;
using System.IO;
using System.Windows.Forms;
using DevExpress.XtraBars;
using LORVAVEX.MINETRA;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using static LORVAVEX.EVRERA.Funciones;
using ClosedXML.Excel;
using SpreadsheetGear;
using System.Linq;
using LORVAVEX.EVRERA.BusinessLayer;
using System.Runtime.InteropServices;
using Microsoft.Win32.SafeHandles;
using AuditaNET.Properties;

namespace AuditaNET.Forms.Utilerias
{
    public partial class xANP100010 : eBookGeneralRibbonForm
    {
        string FileName = "";
        string strDirectorioDeSalida = "";
        #region Variables
        //Variables para temporizar barra de Progreso
        private CLS_BackgroundCallBack Callback;

        /// <summary>
        /// Objeto para ejecución de tareas mientras se carga un formulario
        /// </summary>
        CTRL_LoadingSplash LoadingSplash;

        CLS_ComplementosPagosSATBAL ComplementoProductoBAL;

        /// <summary>
        /// Exchange-rate rows from the first sheet of TipoDeCambio.xlsx. SetFormato filters it on a
        /// FECHA column and reads the rate from the second column. Every value is text, because
        /// getexcelGetExcelData creates untyped columns and stores each cell through ToString.
        /// </summary>
        DataTable dtTipoCambio;

        #endregion

        #region Métodos

        public xANP100010()
        {
            // Builds the controls, including the bank list whose first item Load selects and the
            // Click handlers of the two path editors.
            InitializeComponent();
        }

        /// <summary>
        /// valida los campos de las plantillas de los bancos a considerar.
        /// </summary>
        /// <param name="Banco"></param>
        /// <param name="dsComprobantes"></param>
        void ValidCampos(string Banco, DataSet dsComprobantes)
        {
            // Runs the cleaner for the selected bank on every sheet and saves what the cleaners
            // produce. The name is compared after ToUpper and Trim, so case and outer spaces in
            // the combo text do not matter. A name outside the four cases runs no cleaner, and the
            // saved workbook then gets no tables from this run. Any exception from a cleaner, such
            // as a template that names another bank, jumps to the outer catch, so nothing is saved
            // and the caller never sees the error.
            try
            {
                // Collects one converted table per cleaned sheet; each cleaner appends to it the
                // table SetFormato returns.
                DataSet dsComprobantes2 = new DataSet();

                switch (Banco.ToUpper().Trim())
                {
                    case "BANAMEX":
                        foreach (DataTable dt in dsComprobantes.Tables)
                        {
                            CleanBanamex(ref dsComprobantes2, dt);
                        }
                       break;
                    case "BBVA BANCOMER":
                        foreach (DataTable dt in dsComprobantes.Tables)
                        {
                            CleanBBVABancomer(ref dsComprobantes2, dt); 
                        }
                      break;

                    case "HSBC":
                        foreach (DataTable dt in dsComprobantes.Tables)
                        {
                            CleanHSBC(ref dsComprobantes2, dt);
                        }
                       break;
                    case "MULTIBANCO":
                        // Each sheet picks its own cleaner from the name of its third column,
                        // which getexcelGetExcelData took from the third header cell of the
                        // sheet's first row. A workbook can therefore mix banks, one per sheet.
                        foreach (DataTable dt in dsComprobantes.Tables)
                        {
                            string banco="";
                            bool bEncontro = false;
                            // Counts columns to stop at the third; a sheet with fewer than three
                            // columns leaves banco empty.
                            int i = 0;
                            foreach (DataColumn dc in dt.Columns)
                            {
                                i++;
                                if (i == 3)
                                {
                                    banco = dc.ToString().ToUpper();
                                    bEncontro = true;
                                    break;
                                }
                                if (bEncontro)
                                {
                                    break;
                                }
                            }
                            // The shorter alias is accepted here as well as the full name. Header
                            // text that matches no case runs no cleaner, and that sheet is dropped
                            // without a message. This includes an empty banco, or a blank header
                            // that DataColumnCollection renamed to a default ColumnN name.
                            switch (banco.ToUpper().Trim())
                            {
                                case "BANAMEX":
                                    CleanBanamex(ref dsComprobantes2, dt);
                                    break;
                                case "BBVA":
                                case "BBVA BANCOMER":
                                    CleanBBVABancomer(ref dsComprobantes2, dt);
                                    break;

                                case "HSBC":
                                    CleanHSBC(ref dsComprobantes2, dt);
                                    break;
                            }
                        }
                        break;
                    default:
                        break;

                }

                try
                {

                // The output name is the last backslash-separated part of the input path, cut at
                // its first dot. For example, an input ending in \edo.cta.xlsx gives edo, saved as
                // edo_Procesado plus the .xls extension that Save2ExcelFile adds.
                string directorio = DirectorioDeEntradabuttonEdit.Text;
                string[] splitFile;
                splitFile = directorio.Split('\\');
                string fileName = splitFile[splitFile.Length-1].Split('.')[0];

                Save2ExcelFile(dsComprobantes2, DirectorioDeSalidabuttonEdit.Text, fileName + "_Procesado");
                // Shown once the save returns; Save2ExcelFile rethrows write errors, which land in
                // the catch below instead.
                MessageBox.Show("Proceso finalizado.");
                }
                catch(Exception ex)
                {
                    // Reports save failures; the outer catch reports cleaner failures with the
                    // same prefix.
                    MessageBox.Show(string.Format("ValidCampos:{0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ValidCampos:{0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Cargar archivos de excel
        /// </summary>
        /// <param name="FileName">Nombre del archivo</param>
        /// <returns></returns>
        private DataSet getexcelGetExcelData(string FileName)
        {
            // Reads each worksheet into a DataTable named after the sheet, inside a DataSet named
            // after the file. A first pass over all rows finds the leftmost and rightmost column
            // number that holds a cell. A second pass turns the first row into column names and
            // every later row into a data row over that same span, so ragged rows still line up.
            // For example, cells spread over columns C to H give primerCol 3, lastCol 8 and six
            // columns.
            try
            {
                using (var excelWorkbook = new XLWorkbook(FileName))
                {
                    // ClosedXML numbers worksheets from 1, so the loop runs from 1 to the count
                    // inclusive.
                    int TablasCount = excelWorkbook.Worksheets.Count();

                    DataSet ds = new DataSet(Path.GetFileName(FileName));

                    for (int i = 1; i <= TablasCount; i++)
                    {
                        var nonEmptyDataRows = excelWorkbook.Worksheet(i);//obtenemos cada hoja del libro (1,2,3...)
                        bool Header = true;

                        //Buscamos el total de columnas
                        int primerCol = 0;
                        int lastCol = 0;
                        DataTable dt = new DataTable(nonEmptyDataRows.Name);

                        foreach (var rangeRow in nonEmptyDataRows.Rows())
                        {
                            foreach (var cell in rangeRow.Cells())
                            {
                                // A primerCol of 0 means no cell has been seen yet; a sheet
                                // without cells keeps both bounds at 0.
                                if (primerCol == 0 || cell.Address.ColumnNumber < primerCol)
                                {   
                                    //Asignamos el número de columna inicial
                                    primerCol = cell.Address.ColumnNumber;
                                }

                                if (cell.Address.ColumnNumber > lastCol)
                                {
                                    //Asignamos el número de columna final si fuese necesario
                                    lastCol = cell.Address.ColumnNumber;
                                }
                            }
                        }
                        //Crear columnas
                        foreach (var rangeRow in nonEmptyDataRows.Rows())//obtenemos todas las filas de la hoja
                        {
                            // The first row that Rows() yields becomes the header, whatever its
                            // content.
                            if (Header)
                            {
                                // DataColumnCollection.Add gives an empty header text a default
                                // name such as Column1, and the cleaners rely on those default
                                // names. A repeated header text throws DuplicateNameException,
                                // which the catch below turns into a plain exception.
                                foreach (var cell in rangeRow.Cells(primerCol, lastCol))
                                {
                                    dt.Columns.Add(cell.Value.ToString());
                                }
                                Header = false;
                            }
                            else
                            {

                                // Appends a blank row and fills it by position j, so cell k of the
                                // span lands in column k; every value is stored as the text of the
                                // cell value.
                                dt.Rows.Add();
                                int j = 0;
                                foreach (var cell in rangeRow.Cells(primerCol, lastCol))//obtenemos todas las celdas, A1,B1 y asi....
                                {
                                    dt.Rows[dt.Rows.Count - 1][j] = cell.Value.ToString();
                                    j++;
                                }
                            }
                        }
                        //Añadimos tabla(sheet a DataSet)
                        ds.Tables.Add(dt);
                    }

                    excelWorkbook.Dispose();
                    return ds;
                }
            }
            catch (Exception ex)
            {
                // Wraps any error with this prefix; only the message is kept, not the inner
                // exception.
                throw new Exception(string.Format("CLS_Excel.GetExcelDataXLSX: {0}", ex.Message));
            }
        }

        /// <summary>
        /// del dataTable multiplico lo que vale cada registro del dóllar para activar pasarlo a mexicanos los minutros.
        /// </summary>
        /// <param name="dtComprobantes"></param>
        /// <returns></returns>
        DataTable SetFormato(DataTable dtComprobantes, string BancoName, bool MONEDADOLARES)
        {
            // Turns one cleaned table into the common layout of eleven columns, with one output
            // row per input row, and returns it without touching any DataSet. Amount and balance
            // columns are doubles parsed from the cleaned text with the current culture, so a
            // non-numeric amount raises FormatException and ends the whole run. Dates are parsed
            // the same way and written with two-digit years. The branch is chosen by the bank text
            // the cleaner read from the sheet header.
            try
            {
                DataTable dtcomprobantesConvertidos = new DataTable();
                var NumCuenta = "";
                // The table is named from the first row's account number, for example bank text,
                // CTA and 0012 for account 0012, and Save2ExcelFile uses that as the sheet name.
                // An empty input leaves the name unset, so DataSet.Tables.Add later assigns it a
                // default TableN name.
                if(dtComprobantes.Rows.Count > 0)
                {
                    NumCuenta = dtComprobantes.Rows[0]["NUMERO DE CUENTA"].ToString();
                    dtcomprobantesConvertidos.TableName = BancoName +" CTA "+ NumCuenta;
                }
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("Banco", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("Cuenta", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("Fecha Operación", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("Descripción", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("Fecha Valor", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("Depósito", System.Type.GetType("System.Double")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("Retiro", System.Type.GetType("System.Double")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("Saldo", System.Type.GetType("System.Double")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("Referencia", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("Movimiento", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("Referencia 2", System.Type.GetType("System.String")));

                // Separate running counters number withdrawals R1, R2 and deposits D1, D2 within
                // this table. For input rows deposit, withdrawal, deposit, the references are D1,
                // R1, D2.
                int indexD = 1;
                int indexR = 1;
                // Matched as given after Trim, so case counts; the cleaners pass the header text
                // uppercased, which fits these labels. An unmatched name returns the eleven
                // columns with no rows.
                switch (BancoName.Trim())
                {
                    case "BANAMEX":
                        // The TC column exists only for sheets whose fifth header cell read SI,
                        // and it receives the looked-up rate.
                        if (MONEDADOLARES)
                        {
                             dtcomprobantesConvertidos.Columns.Add(new DataColumn("TC", System.Type.GetType("System.Double")));
                        }
                        foreach (DataRow dr in dtComprobantes.Rows)
                        {
                            double dCOntValor=0;
                            // In this branch the rate is looked up only for dollar sheets, and
                            // dtTipoCambio must already be loaded. The date goes through a
                            // dd/MM/yyyy string and back through Convert.ToDateTime, which drops
                            // the time of day. The filter then compares dtTipoCambio's FECHA text
                            // with that DateTime's default ToString in the current culture, so a
                            // match needs exactly that text in the exchange sheet. With no match
                            // the rate falls back to 1.
                            if (MONEDADOLARES)
                            {
                                 //obtengo el tipo de cambio de la fecha del movimiento bancario.
                              var fecha =Convert.ToDateTime(dr["FECHA"].ToString()).ToString("dd/MM/yyyy");
                              var dttcambio = dtTipoCambio.Select("FECHA='"+Convert.ToDateTime(fecha).ToString()+"'");
                              if(dttcambio.Length>0)
                              {
                                   dCOntValor = Convert.ToDouble(dttcambio[0].ItemArray[1]);
                              }
                              else
                              {
                                  dCOntValor = 1;
                              }
                            }

                            DataRow drnew = dtcomprobantesConvertidos.NewRow();
                            // A row with both amounts filled runs both blocks: the deposit block
                            // comes second, overwrites Referencia, Movimiento and Referencia 2,
                            // and zeroes Retiro, while both counters still advance. A row with
                            // neither amount keeps Retiro, Depósito and Saldo empty and Movimiento
                            // blank, but is added all the same.
                            if (!string.IsNullOrWhiteSpace(dr["RETIROS"].ToString()))
                            {
                                drnew["Retiro"] = Convert.ToDouble(dr["RETIROS"].ToString());
                                drnew["Referencia"] = string.Format("R{0}", indexR);
                                drnew["Movimiento"] = "R";
                                drnew["Referencia 2"] = "R_" + dr["DESCRIPCIÓN"].ToString();
                                drnew["Saldo"] = Convert.ToDouble(dr["SALDO"].ToString());
                                drnew["Depósito"] = Convert.ToDouble("0");
                                indexR++;
                            }

                            if (!string.IsNullOrWhiteSpace(dr["DEPÓSITOS"].ToString()))
                            {
                                drnew["Depósito"] = Convert.ToDouble(dr["DEPÓSITOS"].ToString());
                                drnew["Referencia"] = string.Format("D{0}", indexD);
                                drnew["Movimiento"] = "D";
                                drnew["Referencia 2"] = "D_" + dr["DESCRIPCIÓN"].ToString();
                                drnew["Saldo"] = Convert.ToDouble(dr["SALDO"].ToString());
                                drnew["Retiro"] = Convert.ToDouble("0");
                                indexD++;
                            }
                            drnew["Banco"] = BancoName;
                            drnew["Cuenta"] = NumCuenta;
                            // Both dates come from the single FECHA column, the only date this
                            // template's cleaner extracts.
                            drnew["Fecha Operación"] = Convert.ToDateTime(dr["FECHA"].ToString()).ToString("dd/MM/yy");
                            drnew["Descripción"] = dr["DESCRIPCIÓN"].ToString();
                            drnew["Fecha Valor"] = Convert.ToDateTime(dr["FECHA"].ToString()).ToString("dd/MM/yy");
                            if (MONEDADOLARES)
                            {
                                drnew["TC"] = dCOntValor;
                            }
                            dtcomprobantesConvertidos.Rows.Add(drnew);
                        }
                        break;
                    case "BBVA":
                    case "BBVA BANCOMER":
                        // The two MN columns are declared as strings, so the products assigned to
                        // them below are stored as text. The other two added here hold the
                        // reference copy and the rate.
                        if (MONEDADOLARES)
                        {
                            dtcomprobantesConvertidos.Columns.Add(new DataColumn("Referencia 3", System.Type.GetType("System.String")));
                            dtcomprobantesConvertidos.Columns.Add(new DataColumn("TC", System.Type.GetType("System.Double")));
                            dtcomprobantesConvertidos.Columns.Add(new DataColumn("Depósito MN", System.Type.GetType("System.String")));
                            dtcomprobantesConvertidos.Columns.Add(new DataColumn("Retiro MN", System.Type.GetType("System.String")));
                        }
                        foreach (DataRow dr in dtComprobantes.Rows)
                        {
                            // Here the rate is looked up for every row, dollar sheet or not, by
                            // the same date-text match as above with 1 as the fallback. It is used
                            // only when MONEDADOLARES is set.
                            double dCOntValor = 0;
                           
                                //obtengo el tipo de cambio de la fecha del movimiento bancario.
                              var fecha =Convert.ToDateTime(dr["FECHAOPERACIÓN"].ToString()).ToString("dd/MM/yyyy");
                              
                              var dttcambio = dtTipoCambio.Select("FECHA='"+Convert.ToDateTime(fecha).ToString()+"'");
                              if(dttcambio.Length>0)
                              {
                                   dCOntValor = Convert.ToDouble(dttcambio[0].ItemArray[1]);
                              }
                              else
                              {
                                  dCOntValor = 1;
                              }
                            

                            DataRow drnew = dtcomprobantesConvertidos.NewRow();
                            // CARGOABONO 1 makes a withdrawal and 2 a deposit, compared as exact
                            // text. Any other value leaves both amounts empty and Movimiento
                            // blank, yet the row is still added. Saldo is set to 0 in both blocks.
                            // For a dollar sheet, an IMPORTE of 100.5 with a rate of 17.2 gives
                            // Retiro MN 1728.6.
                            if (!string.IsNullOrWhiteSpace(dr["CARGOABONO"].ToString()) && dr["CARGOABONO"].ToString()=="1")
                            {
                                drnew["Retiro"] = Convert.ToDouble(dr["IMPORTE"].ToString());
                                drnew["Referencia"] = string.Format("R{0}", indexR);
                                drnew["Movimiento"] = "R";
                                drnew["Referencia 2"] = "R_" + dr["CONCEPTO"].ToString() + " " + dr["REFERENCIA"].ToString() + " " + dr["REFERENCIAAMPLIADA"].ToString();
                                drnew["Saldo"] = Convert.ToDouble("0");
                                drnew["Depósito"] = Convert.ToDouble("0");

                                if (MONEDADOLARES)
                                {
                                    drnew["Referencia 3"] = "R_" + dr["CONCEPTO"].ToString() + " " + dr["REFERENCIA"].ToString() + " " + dr["REFERENCIAAMPLIADA"].ToString();
                                    drnew["Retiro MN"] = Convert.ToDouble(dr["IMPORTE"].ToString()) * dCOntValor;
                                    drnew["Depósito MN"] = Convert.ToDouble("0");
                                }

                                indexR++;
                            }

                            if (!string.IsNullOrWhiteSpace(dr["CARGOABONO"].ToString()) && dr["CARGOABONO"].ToString() == "2")
                            {
                                drnew["Depósito"] = Convert.ToDouble(dr["IMPORTE"].ToString());
                                drnew["Referencia"] = string.Format("D{0}", indexD);
                                drnew["Movimiento"] = "D";
                                drnew["Referencia 2"] = "D_" + dr["CONCEPTO"].ToString() + " " + dr["REFERENCIA"].ToString() + " " + dr["REFERENCIAAMPLIADA"].ToString();
                                drnew["Saldo"] = Convert.ToDouble("0");
                                drnew["Retiro"] = Convert.ToDouble("0");

                                if (MONEDADOLARES)
                                {
                                    drnew["Referencia 3"] = "D_" + dr["CONCEPTO"].ToString() + " " + dr["REFERENCIA"].ToString() + " " + dr["REFERENCIAAMPLIADA"].ToString();
                                    drnew["Depósito MN"] = Convert.ToDouble(dr["IMPORTE"].ToString()) * dCOntValor;
                                    drnew["Retiro MN"] = Convert.ToDouble("0");
                                }

                                indexD++;
                            }
                            drnew["Banco"] = BancoName;
                            drnew["Cuenta"] = NumCuenta;
                            drnew["Fecha Operación"] = Convert.ToDateTime(dr["FECHAOPERACIÓN"].ToString()).ToString("dd/MM/yy");
                            // The three text parts are joined with single spaces, so empty parts
                            // leave doubled or trailing spaces.
                            drnew["Descripción"] = dr["CONCEPTO"].ToString() + " " + dr["REFERENCIA"].ToString() + " " + dr["REFERENCIAAMPLIADA"].ToString();
                            drnew["Fecha Valor"] = Convert.ToDateTime(dr["FECHAVALOR"].ToString()).ToString("dd/MM/yy");
                            if(MONEDADOLARES)
                            {
                                drnew["TC"] = dCOntValor;
                            }
                            dtcomprobantesConvertidos.Rows.Add(drnew);
                        }
                        break;
                    case "HSBC":
                        if (MONEDADOLARES)
                        {
                            dtcomprobantesConvertidos.Columns.Add(new DataColumn("TC", System.Type.GetType("System.Double")));
                        }
                        // As in the branch above, the rate is looked up for every row, here from
                        // FECHA CONTABLE, and used only for dollar sheets.
                        foreach (DataRow dr in dtComprobantes.Rows)
                        {
                            double dCOntValor = 0;
                           
                              //obtengo el tipo de cambio de la fecha del movimiento bancario.
                              var fecha =Convert.ToDateTime(dr["FECHA CONTABLE"].ToString()).ToString("dd/MM/yyyy");
                              
                              var dttcambio = dtTipoCambio.Select("FECHA='"+Convert.ToDateTime(fecha).ToString()+"'");
                              if(dttcambio.Length>0)
                              {
                                   dCOntValor = Convert.ToDouble(dttcambio[0].ItemArray[1]);
                              }
                              else
                              {
                                  dCOntValor = 1;
                              }
                            

                            DataRow drnew = dtcomprobantesConvertidos.NewRow();
                            // When both amounts are filled, both blocks run and the deposit block
                            // takes the references and zeroes Retiro, as in the first branch.
                            if (!string.IsNullOrWhiteSpace(dr["IMPORTE CARGADO"].ToString()))
                            {
                                drnew["Retiro"] = Convert.ToDouble(dr["IMPORTE CARGADO"].ToString());
                                drnew["Referencia"] = string.Format("R{0}", indexR);
                                drnew["Movimiento"] = "R";
                                drnew["Referencia 2"] = "R_" + dr["NARRATIVA"].ToString() + " " + dr["REFERENCIA DE CLIENTE"].ToString();
                                drnew["Depósito"] = Convert.ToDouble("0");
                                indexR++;
                            }

                            if (!string.IsNullOrWhiteSpace(dr["IMPORTE ABONADO"].ToString()))
                            {
                                drnew["Depósito"] = Convert.ToDouble(dr["IMPORTE ABONADO"].ToString());
                                drnew["Referencia"] = string.Format("D{0}", indexD);
                                drnew["Movimiento"] = "D";
                                drnew["Referencia 2"] = "D_" + dr["NARRATIVA"].ToString() + " " + dr["REFERENCIA DE CLIENTE"].ToString();
                                drnew["Retiro"] = Convert.ToDouble("0");
                                indexD++;
                            }
                            drnew["Banco"] = BancoName;
                            drnew["Cuenta"] = NumCuenta;
                            // Fecha Operación comes from FECHA CONTABLE and Fecha Valor from FECHA
                            // VALOR.
                            drnew["Fecha Operación"] = Convert.ToDateTime(dr["FECHA CONTABLE"].ToString()).ToString("dd/MM/yy");
                            drnew["Descripción"] = dr["NARRATIVA"].ToString() + " " + dr["REFERENCIA DE CLIENTE"].ToString();
                            drnew["Fecha Valor"] = Convert.ToDateTime(dr["FECHA VALOR"].ToString()).ToString("dd/MM/yy");
                            // Saldo is converted without the blank check the amounts get, so an
                            // empty SALDO text raises FormatException and stops the run.
                            drnew["Saldo"] = Convert.ToDouble(dr["SALDO"]);
                            if(MONEDADOLARES)
                            {
                                drnew["TC"] = dCOntValor;
                            }
                            dtcomprobantesConvertidos.Rows.Add(drnew);
                        }
                        break;
                    default:
                        break;
                }
                return dtcomprobantesConvertidos;
            }
            catch (Exception ex)
            {
                // Rethrows with the message only, so the original exception type and stack are not
                // carried.
                throw new Exception(ex.Message);
            }
        }

        public static bool Save2ExcelFile(DataSet dsXls, string path, string fileName)
        {
            // Writes each table of the DataSet to its own worksheet in DataSet order and saves the
            // workbook as path plus file name plus .xls. It returns false without writing when the
            // DataSet, path or name is null or the name is blank, and true after the save. Errors
            // are written to the console and rethrown.
            try
            {
                if (dsXls != null && (path != null) && (fileName != null && fileName.Trim() != ""))
                {
                    IWorkbook book = Factory.GetWorkbook();
                    int i = 0;
                    foreach (DataTable dt in dsXls.Tables)
                    {
                        // The first table goes to the sheet the new workbook already has at index
                        // 0, and each later table adds one, so sheet i holds table i.
                        if (i > 0)
                        {
                            book.Worksheets.Add();
                        }
                        IWorksheet sheet = book.Worksheets[i];
                        // Copies the column names as the first row and every value as text because
                        // of AllText, so the numbers from SetFormato arrive as text cells.
                        sheet.Cells["A1"].CopyFromDataTable(dt, SpreadsheetGear.Data.SetDataFlags.AllText);
                        sheet.UsedRange.Columns.AutoFit();
                        // The sheet takes the table name, such as the bank-and-account name
                        // SetFormato built.
                        sheet.Name = dt.TableName;
                        i++;
                    }

                    // FileFormat.Excel8 is the Excel 97-2003 binary format, which matches the .xls
                    // extension. mod_path_ is applied to the folder before the name is appended.
                    string fullPath = mod_path_(path) + fileName + ".xls";
                    book.SaveAs(fullPath, FileFormat.Excel8);
                    book.Close();
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("save2ExcelFile: {0}", ex.ToString()));
                throw ex;
            }
        }

        void CleanBanamex(ref DataSet dsComprobantes2, DataTable dtComprobantes)
        {
            // Extracts the rows of this bank's template into FECHA, DESCRIPCIÓN, DEPÓSITOS,
            // RETIROS, SALDO and NUMERO DE CUENTA. Column names come from the sheet's first row:
            // the third must read the bank, and a fifth reading SI marks a dollar sheet. The name
            // right after one reading CUENTA is taken as the account number. Cell values are then
            // scanned for the five labels; after that, cells in columns one to five are copied by
            // position into the first five target columns.
            try
            {
                bool ctaEncontrada = false;
                bool fechaEncontrada = false;
                bool descripcionEncontrada = false;
                bool depositosencontrada = false;
                bool retirosencontrada = false;
                bool saldoencontrada = false;
                string numctacol = "";
                string BancoStr = "";
                bool MONEDADOLARES = false;

                DataTable dtcomprobantesConvertidos = new DataTable();

                dtcomprobantesConvertidos.TableName = dtComprobantes.TableName;

                dtcomprobantesConvertidos.Columns.Add(new DataColumn("FECHA", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("DESCRIPCIÓN", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("DEPÓSITOS", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("RETIROS", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("SALDO", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("NUMERO DE CUENTA", System.Type.GetType("System.String")));

                // indexrow limits the header-name checks to the first row; the column names are
                // the same on every row.
                var indexrow = 0;
                foreach (DataRow dr in dtComprobantes.Rows)
                {
                    indexrow++;
                    int i = 0;
                    int indexcol = 0;
                    bool encontroinform = false;
                    DataRow drnew = dtcomprobantesConvertidos.NewRow();
                    foreach (DataColumn dc in dtComprobantes.Columns)
                    {
                        i++;
                        // Compares the third column name with the bank this cleaner handles and
                        // raises the mismatch message when they differ.
                        if(indexrow==1 && i==3)
                        {
                            BancoStr = dc.ToString().ToUpper();
                            if(BancoStr != "BANAMEX")
                            {
                                throw new Exception("El banco seleccionado no corresponde al banco en la plantilla.");
                            }
                        }

                        if (indexrow == 1 && i == 5)
                        {
                            if (dc.ToString().ToUpper() == "SI")
                            {
                                MONEDADOLARES = true;
                            }
                            else
                            {
                                MONEDADOLARES = false;
                            }
                        }

                        // Takes the name of the column after the one reading CUENTA; for header
                        // cells Cuenta and 0012 the account is 0012. The lookup stops once
                        // numctacol has a value.
                        if(ctaEncontrada)
                        {
                            numctacol = dc.ToString();
                            ctaEncontrada = false;
                        }

                        if (dc.ToString().ToUpper() == "CUENTA" && string.IsNullOrWhiteSpace(numctacol))
                        {
                            ctaEncontrada = true;
                        }

                        // The five label flags stay set across rows, so the labels may sit in one
                        // row or be spread over several. A data cell whose text equals a label is
                        // treated as a label and is not copied.
                        if (dr[dc].ToString().ToUpper() == "FECHA")
                        {
                            fechaEncontrada = true;
                        }
                        else if (dr[dc].ToString().ToUpper() == "DESCRIPCIÓN")
                        {
                            descripcionEncontrada = true;
                        }
                        else if (dr[dc].ToString().ToUpper() == "DEPÓSITOS")
                        {
                            depositosencontrada = true;
                        }
                        else if (dr[dc].ToString().ToUpper() == "RETIROS")
                        {
                            retirosencontrada = true;
                        }
                        else if (dr[dc].ToString().ToUpper() == "SALDO")
                        {
                            saldoencontrada = true;
                        }
                        else
                        {
                            // Values are copied only once every label has been seen. Any non-label
                            // cell counts, blank ones included, so every row the reader produced
                            // under the label row is copied. SetFormato then needs a FECHA it can
                            // parse in each of them.
                            if (fechaEncontrada && descripcionEncontrada && depositosencontrada && retirosencontrada && saldoencontrada)
                            {
                                // Source column i goes to target column i-1, so column 2 fills
                                // DESCRIPCIÓN; columns after the fifth are ignored.
                                if (i <= 5)
                                {
                                    drnew[i - 1] = dr[dc].ToString();
                                    encontroinform = true;
                                    indexcol++;
                                }
                                // The account number fills the sixth target column once column
                                // five is reached on a row that had copied data.
                                if(i == 5 && encontroinform)
                                {
                                    drnew[i] = numctacol;
                                }
                            }
                        }
                    }
                    if (encontroinform)
                    {
                        dtcomprobantesConvertidos.Rows.Add(drnew);
                    }
                }

                // Raised when any label never appeared, even if rows were present, so a template
                // without its label row fails here.
                if (!fechaEncontrada || !descripcionEncontrada || !depositosencontrada || !retirosencontrada || !saldoencontrada)
                {
                    throw new Exception("No se encuentra uno de los campos requeridos. Verifique el ejemplo.");
                }

                // BancoStr is the uppercased third column name; SetFormato uses it to pick its
                // branch and to name the table.
                dsComprobantes2.Tables.Add(SetFormato(dtcomprobantesConvertidos, BancoStr, MONEDADOLARES));
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        void CleanBBVABancomer(ref DataSet dsComprobantes2, DataTable dtComprobantes)
        {
            // Runs the same scan as the first cleaner on this bank's template, with nine required
            // labels such as SUCURSAL, IMPORTE and CARGO (1)/ ABONO (2). The third column name may
            // be the full name or the shorter alias. Once all nine labels are seen, data cells
            // from the first twelve columns are copied in order into consecutive target columns,
            // skipping columns named MONEDA DOLARES, COLUMN3 or COLUMN5. The account number goes
            // into the next slot when column twelve is reached.
            try
            {
                bool ctaEncontrada = false;
                bool fechaEncontrada = false;
                bool fechaValorEncontrada = false;
                bool codigoLegendaEncontrada = false;
                bool cargoAbonoEncontrada = false;
                bool importeEncontrada = false;
                bool conceptoEncontrada = false;
                bool referenciaEncontrada = false;
                bool referenciaAmpliadaEncontrada = false;
                bool sucursalEncontrada = false;
                string numctacol = "";
                string BancoStr = "";
                bool MONEDADOLARES = false;

                DataTable dtcomprobantesConvertidos = new DataTable();

                dtcomprobantesConvertidos.TableName = dtComprobantes.TableName;

                dtcomprobantesConvertidos.Columns.Add(new DataColumn("SUCURSAL", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("FECHAOPERACIÓN", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("FECHAVALOR", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("CÓDIGOLEYENDA", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("CARGOABONO", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("IMPORTE", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("CONCEPTO", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("REFERENCIA", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("REFERENCIAAMPLIADA", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("NUMERO DE CUENTA", System.Type.GetType("System.String")));

                var indexrow = 0;
                foreach (DataRow dr in dtComprobantes.Rows)
                {
                    indexrow++;
                    int i = 0;
                    int indexcol = 0;
                    bool encontroinform = false;
                    DataRow drnew = dtcomprobantesConvertidos.NewRow();
                    foreach (DataColumn dc in dtComprobantes.Columns)
                    {
                        i++;
                        if (indexrow == 1 && i == 3)
                        {
                            BancoStr = dc.ToString().ToUpper();
                            if (BancoStr != "BBVA BANCOMER" && BancoStr != "BBVA")
                            {
                                throw new Exception("El banco seleccionado no corresponde al banco en la plantilla.");
                            }
                        }

                        if (indexrow == 1 && i == 5)
                        {
                            if (dc.ToString().ToUpper() == "SI")
                            {
                                MONEDADOLARES = true;
                            }
                            else
                            {
                                MONEDADOLARES = false;
                            }
                        }

                        if (ctaEncontrada)
                        {
                            numctacol = dc.ToString();
                            ctaEncontrada = false;
                        }

                        if (dc.ToString().ToUpper() == "CUENTA" && string.IsNullOrWhiteSpace(numctacol))
                        {
                            ctaEncontrada = true;
                        }

                        // Labels are compared after ToUpper, so they must match these texts,
                        // spaces and accents included; the target columns use the same names
                        // without spaces.
                        if (dr[dc].ToString().ToUpper() == "SUCURSAL")
                        {
                            sucursalEncontrada = true;
                        }
                        else if (dr[dc].ToString().ToUpper() == "FECHA OPERACIÓN")
                        {
                            fechaEncontrada = true;
                        }
                        else if (dr[dc].ToString().ToUpper() == "FECHA VALOR")
                        {
                            fechaValorEncontrada = true;
                        }
                        else if (dr[dc].ToString().ToUpper() == "CÓDIGO LEYENDA")
                        {
                            codigoLegendaEncontrada = true;
                        }
                        else if (dr[dc].ToString().ToUpper() == "CARGO (1)/ ABONO (2)")
                        {
                            cargoAbonoEncontrada = true;
                        }
                        else if (dr[dc].ToString().ToUpper() == "IMPORTE")
                        {
                            importeEncontrada = true;
                        }
                        else if (dr[dc].ToString().ToUpper() == "CONCEPTO")
                        {
                            conceptoEncontrada = true;
                        }
                        else if (dr[dc].ToString().ToUpper() == "REFERENCIA")
                        {
                            referenciaEncontrada = true;
                        }
                        else if (dr[dc].ToString().ToUpper() == "REFERENCIA AMPLIADA")
                        {
                            referenciaAmpliadaEncontrada = true;
                        }
                        else
                        {
                            if (sucursalEncontrada && fechaEncontrada && fechaValorEncontrada && codigoLegendaEncontrada && cargoAbonoEncontrada && importeEncontrada && conceptoEncontrada && referenciaEncontrada && referenciaAmpliadaEncontrada)
                            {

                                // Stops reading the row after the twelfth column. When three of
                                // the first twelve columns carry skipped names, the other nine
                                // fill SUCURSAL through REFERENCIAAMPLIADA, and the account lands
                                // at index 9, NUMERO DE CUENTA.
                                if (i > 12)
                                {
                                    break;
                                }
                                else
                                {
                                    if (dc.ToString().ToUpper() != "MONEDA DOLARES" && dc.ToString().ToUpper() != "COLUMN3" && dc.ToString().ToUpper() != "COLUMN5")
                                    {
                                        drnew[indexcol] = dr[dc].ToString();
                                        encontroinform = true;
                                        indexcol++;
                                    }

                                    if (i == 12 && encontroinform)
                                    {
                                        drnew[indexcol] = numctacol;
                                    }
                                }
                            }
                        }
                    }
                    if (encontroinform)
                    {
                        dtcomprobantesConvertidos.Rows.Add(drnew);
                    }
                }

                // As in the first cleaner, every label must have appeared somewhere in the sheet,
                // or the run stops with this message.
                if (!sucursalEncontrada || !fechaEncontrada || !fechaValorEncontrada || !codigoLegendaEncontrada || !cargoAbonoEncontrada || !importeEncontrada || !conceptoEncontrada || !referenciaEncontrada || !referenciaAmpliadaEncontrada)
                {
                    throw new Exception("No se encuentra uno de los campos requeridos. Verifique el ejemplo.");
                }

                // BancoStr here is either accepted spelling, and SetFormato has a case for each.
                dsComprobantes2.Tables.Add(SetFormato(dtcomprobantesConvertidos, BancoStr, MONEDADOLARES));
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        void CleanHSBC(ref DataSet dsComprobantes2, DataTable dtComprobantes)
        {
            // Cleans the third template, which has eight labels. The account is one of them, found
            // as a NÚMERO DE CUENTA label cell, so no CUENTA lookup in the names is needed. After
            // all labels are seen, only cells in columns named NÚMERO DE CUENTA or one of the
            // listed default ColumnN names are copied, in sheet order, into consecutive target
            // columns. The order of those columns in the sheet therefore decides which field, from
            // NUMERO DE CUENTA through FECHA CONTABLE, each value fills.
            try
            {
                bool ctaEncontrada = false;
                bool fechaValorEncontrada = false;
                bool fechaContableEncontrada = false;
                bool narrativaEncontrada = false;
                bool refClienteEncontrada = false;
                bool impAbonadoEncontrada = false;
                bool impCargadoEncontrada = false;
                bool saldoEncontrada = false;
                string BancoStr = "";
                bool MONEDADOLARES = false;

                DataTable dtcomprobantesConvertidos = new DataTable();

                dtcomprobantesConvertidos.TableName = dtComprobantes.TableName;

                dtcomprobantesConvertidos.Columns.Add(new DataColumn("NUMERO DE CUENTA", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("NARRATIVA", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("REFERENCIA DE CLIENTE", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("FECHA VALOR", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("IMPORTE ABONADO", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("IMPORTE CARGADO", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("SALDO", System.Type.GetType("System.String")));
                dtcomprobantesConvertidos.Columns.Add(new DataColumn("FECHA CONTABLE", System.Type.GetType("System.String")));

                var indexrow = 0;
                foreach (DataRow dr in dtComprobantes.Rows)
                {
                    indexrow++;
                    int i = 0;
                    int indexcol = 0;
                    bool encontroinform = false;
                    DataRow drnew = dtcomprobantesConvertidos.NewRow();
                    foreach (DataColumn dc in dtComprobantes.Columns)
                    {
                        i++;
                        if (indexrow == 1 && i == 3)
                        {
                            BancoStr = dc.ToString().ToUpper();
                            if(BancoStr != "HSBC")
                            {
                                throw new Exception("El banco seleccionado no corresponde al banco en la plantilla.");
                            }
                        }
                        if (indexrow == 1 && i == 5)
                        {
                            if (dc.ToString().ToUpper() == "SI")
                            {
                                MONEDADOLARES = true;
                            }
                            else
                            {
                                MONEDADOLARES = false;
                            }
                        }

                        // The label chain also gates the copy: a cell matching any label is never
                        // copied. The copy branch runs only for non-label cells once all eight
                        // flags are set.
                        if (dr[dc].ToString().ToUpper() == "NÚMERO DE CUENTA")
                        {
                            ctaEncontrada = true;
                        }
                        else if (dr[dc].ToString().ToUpper() == "FECHA VALOR")
                        {
                            fechaValorEncontrada = true;
                        }
                        else if (dr[dc].ToString().ToUpper() == "FECHA CONTABLE")
                        {
                            fechaContableEncontrada = true;
                        }
                        else if (dr[dc].ToString().ToUpper() == "NARRATIVA")
                        {
                            narrativaEncontrada = true;
                        }
                        else if (dr[dc].ToString().ToUpper() == "REFERENCIA DE CLIENTE")
                        {
                            refClienteEncontrada = true;
                        }
                        else if (dr[dc].ToString().ToUpper() == "IMPORTE ABONADO")
                        {
                            impAbonadoEncontrada = true;
                        }
                        else if (dr[dc].ToString().ToUpper() == "IMPORTE CARGADO")
                        {
                            impCargadoEncontrada = true;
                        }
                        else if (dr[dc].ToString().ToUpper() == "SALDO")
                        {
                            saldoEncontrada = true;
                        }
                        else if (ctaEncontrada && fechaValorEncontrada && fechaContableEncontrada && narrativaEncontrada && refClienteEncontrada && impAbonadoEncontrada && impCargadoEncontrada && saldoEncontrada)
                        {
                            if (dc.ToString().ToUpper() == "NÚMERO DE CUENTA"
                            || dc.ToString().ToUpper() == "COLUMN14"
                            || dc.ToString().ToUpper() == "COLUMN15"
                            || dc.ToString().ToUpper() == "COLUMN17"
                            || dc.ToString().ToUpper() == "COLUMN18"
                            || dc.ToString().ToUpper() == "COLUMN19"
                            || dc.ToString().ToUpper() == "COLUMN20"
                            || dc.ToString().ToUpper() == "COLUMN22")
                            {
                                drnew[indexcol] = dr[dc].ToString();
                                encontroinform = true;
                                indexcol++;
                            }
                        }
                    }
                    if (encontroinform)
                    {
                        dtcomprobantesConvertidos.Rows.Add(drnew);
                    }
                }

                // As in the other cleaners, a missing label anywhere in the sheet stops the run.
                if (!ctaEncontrada || !fechaValorEncontrada || !fechaContableEncontrada || !narrativaEncontrada || !refClienteEncontrada || !impAbonadoEncontrada || !impCargadoEncontrada || !saldoEncontrada)
                {
                    throw new Exception("No se encuentra uno de los campos requeridos. Verifique el ejemplo.");
                }

                dsComprobantes2.Tables.Add(SetFormato(dtcomprobantesConvertidos, BancoStr, MONEDADOLARES));
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Este metodo cargara la tabla de  tipo de cambio
        /// </summary>
        void cargarTipodeCambio()
        {
               // Looks for TipoDeCambio.xlsx in the process's current directory, which need not be
               // the program folder where DirectorioDeEntrada opens its dialog. Only the first
               // sheet is kept, and it replaces any earlier table. A missing file throws: Load
               // answers that by closing the form, and the process button by showing a message.
               string currentDir = System.Environment.CurrentDirectory;
               string txtPath = System.IO.Path.Combine(currentDir, "TipoDeCambio.xlsx");
               
               if (System.IO.File.Exists(txtPath)) 
               {
                   var ds = getexcelGetExcelData(txtPath);
                   if (ds.Tables[0] != null)
                   {
                       dtTipoCambio = ds.Tables[0];
                   }
               }
               else
               {
                   throw new Exception("No se encuentra el archivo TipoDeCambio.xlsx  en la ruta " + currentDir);
               }
        }
        #endregion

        #region Eventos
        private void xANP100010_Load(object sender, EventArgs e)
        {
            // bEnableEvents is cleared for the duration and set back in finally, so the handlers
            // here that test it do nothing while loading. A failure, such as a missing exchange
            // file, shows the error and closes the form.
            if (bEnableEvents)
            {
                try
                {
                    FormNameBarStaticItem.Caption = this.Name;

                    bEnableEvents = false;
                    Cursor.Current = Cursors.WaitCursor;

                    LoadingSplash = new CTRL_LoadingSplash(this);
                    // Starts with the first bank of the list, so ValidCampos and the template
                    // button have a name to match.
                    BancocomboBoxEdit.SelectedIndex = 0;

                    cargarTipodeCambio();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("xANP100010_Load:{0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor.Current = Cursors.Default;
                }
            }
        }

        private void BuildBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Checks both paths, reloads the exchange sheet, reads the input workbook and runs the
            // conversion. ValidCampos shows its own messages, so this catch only receives errors
            // from loading the two workbooks.
            if (bEnableEvents)
            {
                try
                {
                    if(string.IsNullOrWhiteSpace(DirectorioDeEntradabuttonEdit.Text))
                    {
                        MessageBox.Show("Seleccione un Archivo.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }
                    if(string.IsNullOrWhiteSpace(DirectorioDeSalidabuttonEdit.Text))
                    {
                        MessageBox.Show("Seleccione La ruta de salida del archivo.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }
                    
                    // Reloading here picks up any change made to the exchange file since the form
                    // loaded.
                    cargarTipodeCambio();

                    // The editor holds the full file path picked in DirectorioDeEntrada, not a
                    // folder.
                    DataSet dsComprobantes = getexcelGetExcelData(DirectorioDeEntradabuttonEdit.Text);

                    ValidCampos(BancocomboBoxEdit.Text,dsComprobantes);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("BuildBarButtonItem_ItemClick:{0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor.Current = Cursors.Default;
                }
            }
        }
        
 
        
        private void DirectorioDeEntrada(object sender, EventArgs e)
        {
            // Wired to the editor's Click, so clicking anywhere in it opens the dialog. No file
            // filter is set, so the chosen file still has to be a workbook ClosedXML can open.
            if (bEnableEvents)
            {
                try
                {
                    using (OpenFileDialog openFileDialog = new OpenFileDialog())
                    {
                        openFileDialog.Title = "Open File Dialog";
                        openFileDialog.InitialDirectory = Application.StartupPath;
                        if (openFileDialog.ShowDialog() == DialogResult.OK)
                        {
                            DirectorioDeEntradabuttonEdit.Text = openFileDialog.FileName;
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("DirectorioDeEntrada:{0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor.Current = Cursors.Default;
                }
            }
        }
        private void DirectorioDeSalida(object sender, EventArgs e)
        {
            // The dialog result is not checked. A fresh dialog starts with an empty SelectedPath,
            // so cancelling leaves the text as it was, while choosing a folder replaces it.
            if (bEnableEvents)
            {
                try
                {
                    FolderBrowserDialog FBD = new FolderBrowserDialog();
                    FBD.ShowDialog();

                    if (!string.IsNullOrWhiteSpace(FBD.SelectedPath))
                    {
                      
                      DirectorioDeSalidabuttonEdit.Text = FBD.SelectedPath;
                    }
                    FBD.Dispose();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("DirectorioDeSalida:{0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor.Current = Cursors.Default;
                }
            }
        }

        private void VerEjemplosimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                // Writes the embedded template of the selected bank to a TMP folder under the
                // current directory, created if missing, then hands the file to
                // CLS_Excel.OpenExcelFile. Because fileName is empty, the name is an underscore, a
                // fourteen-digit timestamp and .xlsx. That keeps copies from separate clicks apart
                // unless they fall in the same second.
                try
                {
                    var fileName = "";
                    var path = Path.Combine(Environment.CurrentDirectory, "TMP");
                    string sFileName = string.Format("{0}_{1}.xlsx", fileName, DateTime.Now.ToString("yyyyMMddHHmmss"));
                    string descargafileName = Path.Combine(path, sFileName);
                    if (!Directory.Exists(path))
                        Directory.CreateDirectory(path);

                    byte[] fileContent = null;

                    switch(BancocomboBoxEdit.Text.ToUpper().Trim())
                    {
                        case "BANAMEX":
                            fileContent = Resources.PlantillaBanamex;
                         break;
                        case "BBVA BANCOMER":
                           fileContent = Resources.PlantillaBBVA;
                         break;
                        case "HSBC":
                            fileContent = Resources.PlantillaHSBC;
                         break;
                        case "MULTIBANCO":
                            fileContent = Resources.PlantillaMultibanco;
                            break;
                    }

                    CLS_FileAccess.WriteFile(descargafileName, fileContent);

                    CLS_Excel.OpenExcelFile(descargafileName);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("VerEjemplosimpleButton_Click:{0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor.Current = Cursors.Default;
                }
            }
        }

        private void RibbonControl_Click(object sender, EventArgs e)
        {

        }

        private void TipoDeCambiosimpleButton_Click(object sender, EventArgs e)
        {
            // Hands the same file cargarTipodeCambio reads to CLS_Excel.OpenExcelFile. Unlike that
            // method, a missing file here only shows a message, and this handler does not test
            // bEnableEvents.
            string currentDir = System.Environment.CurrentDirectory;
            string txtPath = System.IO.Path.Combine(currentDir, "TipoDeCambio.xlsx");
            if (System.IO.File.Exists(txtPath)) 
            {
                CLS_Excel.OpenExcelFile(txtPath);
            }
            else
            {
                MessageBox.Show("No se encuentra el archivo TipoDeCambio.xlsx en la ruta "+currentDir);
            }
        }
        #endregion
    }
}
