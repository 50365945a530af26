/*
 * Exports the rows of a SQL query to an .xlsx workbook in batches. GetData streams the reader into
 * a DataTable whose columns mirror the result schema. It fills derived amount, status, payment and
 * tax columns per row from the row itself, from quoted attribute text inside its XMLSAT value and
 * from a separate tax table, then hands each full batch to Process. Process creates the workbook
 * on the first write, appends later batches to the current sheet, and adds a new sheet once its
 * row counter reaches one million; ChangesData renames tax columns and drops source-only columns
 * just before each write. The fields ResultsData, NameSheet and LastRow carry the batch and sheet
 * position between these calls, so the calls depend on running in sequence on the same instance.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using Ionic.Zip;
using System.Xml.Linq;
using System.Xml.XPath;
using System.Xml.Serialization;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Spreadsheet;
using LORVAVEX.LOGICO;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Holds the current batch table and the sheet position between GetData, Process and the
    /// helpers; AutoFilter and prueba work apart from that state.
    /// </summary>
    public class DataXml_BAL
    {

        //Inicio Inicializadores
        private DataTable ResultsData;
        /// <summary>
        /// Row index used when appending to the current sheet, and the counter checked against
        /// 1,000,000 to start a new one; the append path recomputes it from the sheet's row count,
        /// the new-sheet path resets it to 0, and the create path leaves it unchanged.
        /// </summary>
        private uint LastRow;
        /// <summary>
        /// Name of the sheet that later batches append to, set to Sheet on creation and to Sheet
        /// plus the new SheetId when a sheet is added; it lives only in memory, so appends depend
        /// on an earlier Process call on this instance.
        /// </summary>
        private string NameSheet;
        /// <summary>
        /// Batch size, not a per-sheet limit: GetData writes the buffered rows each time this many
        /// have been read. A value of 0 or less never matches the counter, which is at least 1 when
        /// compared, so every row goes out in the final write.
        /// </summary>
        public int RowsPerSheet { get; set; }
        //Fin iniciadores
        public DataXml_BAL()
        {
        }

        /// <summary>
        /// Runs queryString and writes its rows to FileNameExcel; firstTime true makes the first
        /// write create the file, false makes it open an existing one. Impuesto, when it has rows,
        /// supplies per-Id tax amounts and the names for the tax columns. The result set must
        /// include every column the loop reads or writes by name, or the row fails and the error is
        /// rethrown.
        /// </summary>
        public void GetData(string Conexion, string queryString, bool firstTime, DataTable Impuesto, string FileNameExcel)
        {
            try
            {
                using (SqlConnection Conn = new SqlConnection(Conexion))
                {
                    SqlCommand command1 = new SqlCommand(queryString, Conn);
                    Conn.Open();
                    // A CommandTimeout of 0 makes the command wait without a time limit.
                    command1.CommandTimeout = 0;
                    SqlDataReader Results = command1.ExecuteReader();
                    Int32 i = 0;
                    // Each row of the schema table describes one result column in reader order,
                    // giving its name, CLR type and constraints.
                    DataTable SchemaTable = Results.GetSchemaTable();
                    // Create a new DataTable.
                    ResultsData = new DataTable();
                    // Keeps the columns in reader order so the copy loop below can index values by
                    // ordinal.
                    List<DataColumn> Columns = new List<DataColumn>();
                    // Noting to do if schema table is null.
                    if (SchemaTable != null)
                    {
                        // Set the properties of the new DataTable to match 
                        //the columns in the existing, schema DataTable.
                        foreach (DataRow Row in SchemaTable.Rows)
                        {
                            string Name = Convert.ToString(Row["ColumnName"]);
                            DataColumn Column = new DataColumn(Name, (Type)Row["DataType"]);
                            // Copying Unique, AllowDBNull and AutoIncrement makes the DataTable
                            // apply the source's column rules to the rows added below.
                            Column.Unique = (bool)Row["IsUnique"];
                            Column.AllowDBNull = (bool)Row["AllowDBNull"];
                            Column.AutoIncrement = (bool)Row["IsAutoIncrement"];
                            Columns.Add(Column);
                            ResultsData.Columns.Add(Column);
                        }
                    }
                    // Each reader row becomes one DataRow; i counts the rows buffered in the
                    // current batch.
                    while (Results.Read())
                    {
                        DataRow XmlData = ResultsData.NewRow();
                        for (int j = 0; j < Columns.Count; j++)
                        {
                            // Values are copied by ordinal, matching the column order taken from
                            // the schema.
                            object Cel = Results[j];
                            XmlData[j] = Cel;
                        }

                        // ImporteBase is Subtotal minus Descuento, each null treated as 0:
                        // Subtotal 1000 and Descuento 50 give 950, and a null Descuento gives
                        // 1000. This line and those below overwrite columns the query must already
                        // return.
                        XmlData["ImporteBase"] = Convert.ToDouble(XmlData["Subtotal"] != DBNull.Value ? XmlData["Subtotal"] : 0) - Convert.ToDouble(XmlData["Descuento"] != DBNull.Value ? XmlData["Descuento"] : 0);
                        XmlData["Total Impuestos Trasladados"] = !string.IsNullOrWhiteSpace(getvalue(XmlData["XMLSAT"].ToString(), "TotalImpuestosTrasladados=")) ? Convert.ToDouble(getvalue(XmlData["XMLSAT"].ToString(), "TotalImpuestosTrasladados=")) : 0;
                        XmlData["Total Impuestos Retenidos"] = !string.IsNullOrWhiteSpace(getvalue(XmlData["XMLSAT"].ToString(), "TotalImpuestosRetenidos=")) ? Convert.ToDouble(getvalue(XmlData["XMLSAT"].ToString(), "TotalImpuestosRetenidos=")) : 0;
                        // A non-blank Estatus Sat from the query is kept; otherwise Cancelada
                        // decides, false giving VIGENTE and true giving CANCELADO.
                        XmlData["Estatus Sat"] = !string.IsNullOrWhiteSpace(XmlData["Estatus Sat"].ToString()) ? XmlData["Estatus Sat"] : (Convert.ToBoolean(XmlData["Cancelada"]) == false) ? "VIGENTE" : "CANCELADO";
                        // Version text 3.3 selects the MetodoPago and FormaPago attributes, and
                        // any other version the MetodoDePago and FormaDePago spellings; an absent
                        // attribute yields an empty string.
                        XmlData["Método De Pago"] = XmlData["Versión"].ToString() == "3.3" ? getvalue(XmlData["XMLSAT"].ToString(), "MetodoPago=") : getvalue(XmlData["XMLSAT"].ToString(), "MetodoDePago=");
                        XmlData["Forma de Pago"] = XmlData["Versión"].ToString() == "3.3" ? getvalue(XmlData["XMLSAT"].ToString(), "FormaPago=") : getvalue(XmlData["XMLSAT"].ToString(), "FormaDePago=");
                        XmlData["Condiciones de Pago"] = getvalue(XmlData["XMLSAT"].ToString(), "CondicionesDePago=");

                        // Id must convert to Int32; it keys the tax lookup below.
                        Int32 id = Convert.ToInt32(XmlData["Id"]);
                        if (Impuesto != null && Impuesto.Rows.Count > 0)
                        {
                            // Every tax row for this Id is used. Each of the IEPS, IVA and ISH
                            // columns gets the sum of the amounts whose IMPUESTO matches it.
                            DataRow[] drs = Impuesto.Select(string.Format("ID={0}", id));
                            // Amounts with a null IMPORTE are skipped and the IMPUESTO match
                            // ignores case, so an Id with no matching tax rows gets 0 in all three
                            // columns.
                            XmlData["IEPS"] = drs.Where(dr => dr["IMPORTE"] != DBNull.Value && dr["IMPUESTO"].ToString().ToUpper() == "IEPS").Sum(dr => Convert.ToDouble(dr["IMPORTE"]));
                            XmlData["IVA"] = drs.Where(dr => dr["IMPORTE"] != DBNull.Value && dr["IMPUESTO"].ToString().ToUpper() == "IVA").Sum(dr => Convert.ToDouble(dr["IMPORTE"]));
                            XmlData["ISH"] = drs.Where(dr => dr["IMPORTE"] != DBNull.Value && dr["IMPUESTO"].ToString().ToUpper() == "ISH").Sum(dr => Convert.ToDouble(dr["IMPORTE"]));
                        }

                        ResultsData.Rows.Add(XmlData);
                        i++;
                        // With RowsPerSheet 1000 and 2500 rows, writes happen after rows 1000 and
                        // 2000, and the last 500 go through the block after the loop.
                        if (i == RowsPerSheet)
                        {
                            i = 0;
                            // ChangesData removes columns and renames tax columns on the batch
                            // table, so later rows are buffered in a fresh table with the original
                            // columns, and the tax table is passed as a copy so it stays intact.
                            DataTable Pending = ResultsData.Clone();
                            ChangesData(Impuesto != null ? Impuesto.Copy() : null);
                            // Only the first batch may create the file; later batches add to it.
                            Process(firstTime, FileNameExcel);
                            firstTime = false;
                            ResultsData.Clear();
                            ResultsData = Pending;
                        }
                    }
                    // Writes the rows left after the last full batch. When the row count is an
                    // exact multiple of RowsPerSheet, nothing remains and this is skipped; with no
                    // rows at all, no file is created or opened.
                    if (ResultsData.Rows.Count > 0)
                    {
                        ChangesData(Impuesto);
                        Process(firstTime, FileNameExcel);
                        ResultsData.Clear();
                    }

                    Results.Close();
                    Conn.Close();
                    Conn.Dispose();
                }
            }
            catch (Exception Ex)
            {
                // Only the message is kept, prefixed with the method name, so nested failures read
                // like GetData:Process:RowsHeaderAndDetail:ValueCell: followed by the original
                // text.
                throw new Exception(string.Format("GetData:{0}", Ex.Message));
            }
            finally
            {
                // Runs on success and on failure, releasing whichever table ResultsData last
                // pointed to.
                ClearData(ResultsData);
            }
        }


        /// <summary>
        /// Writes ResultsData to FileNameExcel in one of three ways: create the workbook with a
        /// single sheet, add a new sheet once LastRow has reached 1,000,000, or append to the sheet
        /// named NameSheet. Each path opens and closes the package in its own using block, so the
        /// file is closed between batches.
        /// </summary>
        private void Process(bool firstTime, string FileNameExcel)
        {
            try
            {
                if (firstTime)
                {
                    NameSheet = "Sheet";
                    // Create a spreadsheet document by supplying the filepath.
                    // By default, AutoSave = true, Editable = true, and Type = xlsx.
                    using (SpreadsheetDocument spreadsheetDocument = SpreadsheetDocument.Create(FileNameExcel, SpreadsheetDocumentType.Workbook))
                    {
                        // Add a WorkbookPart to the document.
                        WorkbookPart workbookpart = spreadsheetDocument.AddWorkbookPart();
                        workbookpart.Workbook = new Workbook();

                        // Add a WorksheetPart to the WorkbookPart.
                        WorksheetPart worksheetPart = workbookpart.AddNewPart<WorksheetPart>();
                        worksheetPart.Worksheet = new Worksheet();

                        // Add Stylesheet.
                        WorkbookStylesPart stylesheetPart = workbookpart.AddNewPart<WorkbookStylesPart>();
                        // The stylesheet supplies the formats at StyleIndex 1 and 2 that TypeCell
                        // and the header row use.
                        stylesheetPart.Stylesheet = GenerateStylesheet();

                        stylesheetPart.Stylesheet.Save();

                        // Add Sheets to the Workbook.
                        Sheets sheets = spreadsheetDocument.WorkbookPart.Workbook.AppendChild<Sheets>(new Sheets());

                        // Append a new worksheet and associate it with the workbook.
                        Sheet sheet = new Sheet()
                        {
                            Id = spreadsheetDocument.WorkbookPart.GetIdOfPart(worksheetPart),
                            SheetId = 1,
                            Name = NameSheet
                        };
                        sheets.Append(sheet);
                        spreadsheetDocument.WorkbookPart.Workbook.Save();

                        // One Column entry per DataTable column, with Min and Max both equal to
                        // that column's 1-based position, so each column gets width 30; the third
                        // column, for instance, gets Min 3 and Max 3.
                        Columns columns = new Columns();
                        UInt32 c = 0;
                        UInt32 t = 0;
                        foreach (DataColumn column in ResultsData.Columns)
                        {
                            c++;
                            t++;
                            columns.AppendChild(new Column { Min = c, Max = t, Width = 30, CustomWidth = true });
                        }

                        // Columns is appended before SheetData because the worksheet schema
                        // requires cols to precede sheetData.
                        worksheetPart.Worksheet.AppendChild(columns);
                        SheetData sheetData = worksheetPart.Worksheet.AppendChild(new SheetData());

                        // Create Headers and The Data.
                        RowsHeaderAndDetail(sheetData);

                        worksheetPart.Worksheet.Save();
                        spreadsheetDocument.Dispose();
                    }
                }
                else
                {
                    // LastRow holds the next row index from the previous append, so the switch
                    // happens on the batch after a sheet passes the threshold. With RowsPerSheet
                    // 100000, the first sheet takes the creating batch plus nine appends, the
                    // ninth leaving LastRow at 1,000,002, and the next batch opens Sheet2.
                    if (LastRow >= 1000000)
                    {
                        using (SpreadsheetDocument spreadsheetDocument = SpreadsheetDocument.Open(FileNameExcel, true))
                        {
                            WorksheetPart NewWorksheetPart = spreadsheetDocument.WorkbookPart.AddNewPart<WorksheetPart>();
                            NewWorksheetPart.Worksheet = new Worksheet(new SheetData());

                            // A fresh worksheet holds only an empty SheetData, so this lookup
                            // finds no Columns and a new element is built.
                            Columns columns = NewWorksheetPart.Worksheet.GetFirstChild<Columns>();
                            if (columns == null)
                            {
                                columns = new Columns();
                            }
                            UInt32 c = 0;
                            UInt32 t = 0;
                            foreach (DataColumn column in ResultsData.Columns)
                            {
                                c++;
                                t++;
                                columns.AppendChild(new Column { Min = c, Max = t, Width = 30, CustomWidth = true });
                            }
                            // InsertAt index 0 puts cols ahead of sheetData, the order the
                            // worksheet schema requires.
                            NewWorksheetPart.Worksheet.InsertAt(columns, 0);

                            Sheets sheets = spreadsheetDocument.WorkbookPart.Workbook.GetFirstChild<Sheets>();
                            string relationshipId = spreadsheetDocument.WorkbookPart.GetIdOfPart(NewWorksheetPart);

                            // Get a unique ID for the new worksheet.
                            uint sheetId = 1;

                            // The new SheetId is one more than the highest existing one: ids 1 and
                            // 2 give 3 and the name Sheet3. With no sheets it stays 1.
                            if (sheets.Elements<Sheet>().Count() > 0)
                            {
                                sheetId = sheets.Elements<Sheet>().Select(s => s.SheetId.Value).Max() + 1;
                            }

                            NameSheet = "Sheet" + sheetId;

                            // Append the new worksheet and associate it with the workbook.
                            Sheet __sheet = new Sheet()
                            {
                                Id = relationshipId,
                                SheetId = sheetId,
                                Name = NameSheet
                            };

                            sheets.Append(__sheet);

                            // Create Headers and The Data.
                            SheetData Data = NewWorksheetPart.Worksheet.GetFirstChild<SheetData>();
                            // The new sheet starts with its own header row, written by the same
                            // routine as the first sheet.
                            RowsHeaderAndDetail(Data);

                            spreadsheetDocument.Dispose();
                        }
                        // Resetting LastRow lets the following batches append to this sheet, with
                        // the append path then deriving the index from its row count.
                        LastRow = 0;
                    }
                    else
                    {
                        using (SpreadsheetDocument spreadsheetDocument = SpreadsheetDocument.Open(FileNameExcel, true))
                        {
                            //Continue current sheet.
                            IEnumerable<Sheet> sheets = spreadsheetDocument.WorkbookPart.Workbook.GetFirstChild<Sheets>().Elements<Sheet>().Where(s => s.Name == NameSheet);
                            // The batch is written only when a sheet named NameSheet exists;
                            // otherwise the file is left as it was.
                            if (sheets.Count() > 0)
                            {
                                string relationshipId = sheets.First().Id.Value;
                                WorksheetPart NewNextworksheetPart = (WorksheetPart)spreadsheetDocument.WorkbookPart.GetPartById(relationshipId);
                                Worksheet worksheet = (spreadsheetDocument.WorkbookPart.GetPartById(relationshipId) as WorksheetPart).Worksheet;
                                // The row count includes the header, so a sheet with a header and
                                // 500 data rows counts 501 rows, and the first new row gets
                                // RowIndex 502.
                                LastRow = Convert.ToUInt32(worksheet.GetFirstChild<SheetData>().Elements<Row>().Count())+1;

                                SheetData NewNextSheetData = NewNextworksheetPart.Worksheet.GetFirstChild<SheetData>();

                                foreach (DataRow custRow in this.ResultsData.Rows)
                                {
                                    Row row = new Row() { RowIndex = LastRow };
                                    foreach (DataColumn custCol in this.ResultsData.Columns)
                                    {
                                        Cell cell = TypeCell(custRow, custCol);
                                        row.AppendChild(cell);
                                    }
                                    // InsertBefore with a null reference appends the row at the
                                    // end of SheetData.
                                    NewNextSheetData.InsertBefore(row, null);
                                    LastRow++;
                                }
                            }


                            spreadsheetDocument.Dispose();
                        }
                    }
                }
                // Passing null only triggers the garbage collection in ClearData.
                ClearData(null);
            }
            catch (Exception Ex)
            {
                throw new Exception(string.Format("Process:{0}", Ex.Message));
            }
        }

        /// <summary>
        /// Appends a header row of column names in style 2, then one row per DataRow in style 1.
        /// The rows carry no explicit RowIndex, so their position follows their order in SheetData.
        /// </summary>
        private void RowsHeaderAndDetail(SheetData Data)
        {
            try
            {
                Row headerRow = new Row();

                foreach (DataColumn custCol in this.ResultsData.Columns)
                {
                    Cell newCell = new Cell()
                    {
                            DataType = CellValues.String,
                            CellValue = new CellValue(custCol.ColumnName),
                            StyleIndex = 2
                    };
                    headerRow.AppendChild(newCell);
                }

                Data.AppendChild(headerRow);

                foreach (DataRow custRow in this.ResultsData.Rows)
                {
                    Row row = new Row();
                    foreach (DataColumn custCol in this.ResultsData.Columns)
                    {
                        Cell cell = TypeCell(custRow, custCol);
                        row.AppendChild(cell);
                    }
                    Data.AppendChild(row);
                }
            }
            catch(Exception Ex)
            {
                throw new Exception(string.Format("RowsHeaderAndDetail:{0}", Ex.Message));
            }
        }

        /// <summary>
        /// Builds one cell for the given row and column; StyleIndex 1 refers to the bordered data
        /// format at that position in GenerateStylesheet.
        /// </summary>
        private Cell TypeCell(DataRow row, DataColumn Col)
        {
            try
            {
                Cell newCell;

                // The cell type follows the column's CLR type. Double, Decimal and Int32 null
                // values become 0, a null Boolean becomes false, and all other types are written
                // as text from ToString.
                switch (Type.GetTypeCode(Col.DataType))
                {
                    case TypeCode.Double:
                        newCell = new Cell()
                        {
                            DataType = CellValues.Number,
                            CellValue = new CellValue(Convert.ToDouble(row[Col] != DBNull.Value ? row[Col] : 0)),
                            StyleIndex = 1
                        };
                        break;
                    case TypeCode.Decimal:
                        newCell = new Cell()
                        {
                            DataType = CellValues.Number,
                            CellValue = new CellValue(row[Col] != DBNull.Value ? Convert.ToDecimal(row[Col]) : decimal.Zero),
                            StyleIndex = 1
                        };
                        break;
                    case TypeCode.Int32:
                        newCell = new Cell()
                        {
                            DataType = CellValues.Number,
                            CellValue = new CellValue(row[Col] != DBNull.Value ? Convert.ToInt32(row[Col]) : 0),
                            StyleIndex = 1
                        };
                        break;
                    case TypeCode.Boolean:
                        newCell = new Cell()
                        {
                            DataType = CellValues.Boolean,
                            CellValue = new CellValue(row[Col] != DBNull.Value && Convert.ToBoolean(row[Col])),
                            StyleIndex = 1
                        };
                        break;
                    // A DBNull value becomes an empty string, and dates and other values use
                    // ToString with the current culture.
                    default:
                        newCell = new Cell()
                        {
                            DataType = CellValues.String,
                            CellValue = new CellValue(row[Col].ToString()),
                            StyleIndex = 1
                        };
                        break;
                }

                return newCell;
            }
            catch (Exception Ex)
            {
                // The prefix differs from the method name, so errors from here start with
                // ValueCell:.
                throw new Exception(string.Format("ValueCell:{0}", Ex.Message));
            }
        }

        /// <summary>
        /// Builds a small stylesheet whose list positions are the StyleIndex values used elsewhere.
        /// Format 1 is the data style, with font 0, no fill and the thin border; format 2 is the
        /// header style, with the bold coloured font, the solid fill and the same border.
        /// </summary>
        private Stylesheet GenerateStylesheet()
        {
            Stylesheet styleSheet = null;

            Fonts fonts = new Fonts(
                new Font(// Index 0 - default
                    new FontSize() { Val = 10 }

                ),
                new Font(// Index 1 - header
                         new FontSize() { Val = 10 },
                    new Bold(),
                    new Color() { Rgb = "FFFEFF" }

                ));

            Fills fills = new Fills(
                    new Fill(new PatternFill() { PatternType = PatternValues.None }), // Index 0 - default
                    new Fill(new PatternFill() { PatternType = PatternValues.Gray125 }), // Index 1 - default
                    new Fill(new PatternFill(new ForegroundColor { Rgb = new HexBinaryValue() { Value = "237CF6" } })
                        { PatternType = PatternValues.Solid }) // Index 2 - header
                );

            Borders borders = new Borders(
                new Border(), // index 0 default
                new Border( // index 1 black border
                    new LeftBorder(new Color() { Auto = true }
                    ) { Style = BorderStyleValues.Thin },
                    new RightBorder(new Color() { Auto = true }
                    ) { Style = BorderStyleValues.Thin },
                    new TopBorder(new Color() { Auto = true }
                    ) { Style = BorderStyleValues.Thin },
                    new BottomBorder(new Color() { Auto = true }
                    ) { Style = BorderStyleValues.Thin },
                    new DiagonalBorder()
                )
            );
            CellFormats cellFormats = new CellFormats(
                //index0
                new CellFormat(), // default
                //index 1
                new CellFormat {
                    FontId = 0,
                    FillId = 0,
                    BorderId = 1,
                    ApplyBorder = true
                },
                //index 2
                new DocumentFormat.OpenXml.Spreadsheet.CellFormat {//header
                    FontId = 1,
                    FillId = 2,
                    BorderId = 1,
                    ApplyFill = true
                }
            );

            styleSheet = new Stylesheet(fonts, fills, borders, cellFormats);
            return styleSheet;
        }

        /// <summary>
        /// Reshapes ResultsData just before a write by renaming the IEPS, IVA and ISH columns to
        /// the distinct IMP values of Impuesto, then removing FechaIniSAT, FechaUltSAT and XMLSAT.
        /// Because it looks columns up by their original names, it can run only once per batch
        /// table, and a missing column to rename or remove makes it throw.
        /// </summary>
        private void ChangesData(DataTable Impuesto)
        {
            DataTable Temp = new DataTable();
            try
            {
                if (Impuesto != null && Impuesto.Rows.Count > 0)
                {
                    // ToTable(true, "IMP") keeps one row per distinct IMP value in order of first
                    // appearance: values A, B, A, C give A, B, C. IEPS then becomes A, IVA becomes
                    // B and ISH becomes C, and any fourth distinct value is ignored.
                    Temp = Impuesto.DefaultView.ToTable(true, "IMP");
                    DataRow[] Results1 = Temp.Select();
                    if (Results1.Length != 0)
                        ResultsData.Columns["IEPS"].ColumnName = Results1[0].ItemArray[0].ToString();
                    if (Results1.Length > 1)
                        ResultsData.Columns["IVA"].ColumnName = Results1[1].ItemArray[0].ToString();
                    if (Results1.Length > 2)
                        ResultsData.Columns["ISH"].ColumnName = Results1[2].ItemArray[0].ToString();
                }
                ResultsData.Columns.Remove("FechaIniSAT");
                ResultsData.Columns.Remove("FechaUltSAT");
                ResultsData.Columns.Remove("XMLSAT");

                // AcceptChanges marks the batch rows as unchanged before they are written.
                ResultsData.AcceptChanges();
            }
            catch (Exception Ex)
            {
                throw new Exception(string.Format("UpdateNameColumnImp:{0}", Ex.Message));
            }
            finally
            {
                // This clears and disposes the Impuesto table it is given: GetData passes a copy
                // for each full batch, and the caller's own table only for the last rows.
                ClearData(Impuesto);
                // Temp is released on every path, including when a rename or removal throws.
                ClearData(Temp);
            }
        }

        /// <summary>
        /// Returns the text between the first pair of double quotes after the first
        /// case-insensitive match of param, or an empty string when xml is null or blank or param
        /// is absent. Because the search is a plain substring match, a param that ends another
        /// attribute name also matches there; for example, Total= matches inside SubTotal=.
        /// </summary>
        private string getvalue(string xml, string param)
        {
            if (xml == null || xml.Trim() == "") return "";

            // The position found in the upper-cased copy is then used on the original string.
            int pos = xml.ToUpper().IndexOf(param.ToUpper());
            if (pos < 0) return "";

            string val = xml.Substring(pos);
            // pos2 is the offset just past the first quote after the match, and pos3 is the
            // value's length. For TotalImpuestosTrasladados="16.08", the value starts after the
            // quote and pos3 is 5, which returns 16.08.
            int pos2 = val.IndexOf("\"") + 1;
            val = val.Substring(pos2);
            int pos3 = val.IndexOf("\"");
            return xml.Substring(pos + pos2, pos3);
        }

        /// <summary>
        /// Empties and disposes dt, disposing each column first, then forces a full garbage
        /// collection. This runs even when dt is null, so a null argument triggers only the
        /// collection. Setting dt to null changes only the local parameter, so the caller's
        /// reference still points at the disposed table.
        /// </summary>
        private void ClearData(DataTable dt)
        {
            if (dt != null)
            {
                dt.Rows.Clear();
                foreach (DataColumn Col in dt.Columns)
                {
                    Col.Dispose();
                }
                dt.Columns.Clear();
                dt.Dispose();
                dt = null;
            }
            GC.Collect();
        }
        #region Metodo de Prueba para agregar nueva hoja sin Open XML
        /// <summary>
        /// Returns the last child of the worksheet whose type is SheetData or one of the listed
        /// elements after it, or null when none is present. AutoFilter inserts its element after
        /// this one, where the worksheet schema places autoFilter.
        /// </summary>
        public static OpenXmlElement GetPreceedingElement(WorksheetPart worksheetPart)
        {
            //
            // This is a list of sheetData and of elements that come after it
            // in the schema for the worksheet. A new element is inserted
            // after the last child of the worksheet that is of one of these types.
            //
            List<Type> ordering = new List<Type>()
        {
            typeof(SheetData),
            typeof(SheetCalculationProperties),
            typeof(SheetProtection),
            typeof(ProtectedRanges),
            typeof(Scenarios)};

            // Get the last child element whose type is in the ordering list.
            OpenXmlElement preceedingElement = null;
            // Scanning in reverse makes the first match the last such child.
            foreach (var item in worksheetPart.Worksheet.ChildElements.Reverse())
            {
                if (ordering.Contains(item.GetType()))
                {
                    preceedingElement = item;
                    break;
                }
            }

            return preceedingElement;
        }

        /// <summary>
        /// Adds an AutoFilter over A1:AD1 to every sheet of the workbook. That range covers a
        /// header row of 30 columns, A through AD. It opens an existing file, so the workbook must
        /// already be written.
        /// </summary>
        public void AutoFilter(string FileNameExcel)
        {
            using (SpreadsheetDocument spreadsheetDocument = SpreadsheetDocument.Open(FileNameExcel, true))
            {

                // Get all added sheets
                Sheets sheets = null;
                WorkbookPart wbPart = spreadsheetDocument.WorkbookPart;
                sheets = wbPart.Workbook.Sheets;
                if (sheets.Count() > 0)
                {
                    foreach (Sheet item in sheets)
                    {
                        //Search for the new sheet.
                        IEnumerable<Sheet> sheets1 = spreadsheetDocument.WorkbookPart.Workbook.GetFirstChild<Sheets>().Elements<Sheet>().Where(s => s.Name == item.Name);
                        string relationshipId = sheets1.First().Id.Value;
                        WorksheetPart worksheetPart = (WorksheetPart)spreadsheetDocument.WorkbookPart.GetPartById(relationshipId);
                        // The reference is fixed, so the filter covers columns A to AD whatever
                        // the sheet's column count.
                        AutoFilter autoFilter1 = new AutoFilter() { Reference = "A1:AD1" };
                        OpenXmlElement preceedingElement = GetPreceedingElement(worksheetPart);
                        worksheetPart.Worksheet.InsertAfter(autoFilter1, preceedingElement);
                    }
                }
                spreadsheetDocument.Dispose();
                ClearData(null);
            }
        }
        #endregion

        /// <summary>
        /// Builds an in-memory table with the GetColumns names as string columns and 25,000 rows
        /// with the same values from CreateFakeRow.
        /// </summary>
        private DataTable prueba()
        {
            DataTable dt = new DataTable();
            foreach (string Col in GetColumns())
            {
                dt.Columns.Add(Col);
            }

            for (int i = 0; i < 25000; i++)
            {
                DataRow dr = CreateFakeRow(dt);
                dt.Rows.Add(dr);
            }

            return dt;
        }
        /// <summary>
        /// Returns a new row of dt, not yet added, with every GetColumns field set to fixed
        /// strings. dt must have all those columns, and a null dt throws.
        /// </summary>
        private DataRow CreateFakeRow(DataTable dt)
        {
            if (dt == null)throw new Exception("No se recibió la tabla para agregar crear una nueva fila.");
            DataRow dr = dt.NewRow();
            dr["Id"]="3249894";
            dr["Origen"]       ="Proveedores";
            dr["TipoComprobante"] = "egreso";
            dr["Serie"] = "";
            dr["Folio"] = "1604720132";
            dr["FechaEmision"] = "06/01/2020 12:00:23 a. m.";
            dr["FechaTimbrado"] = "01/01/2021 12:00:43 a. m.";
            dr["RFCEmisor"] = "AAA010101AAA";
            dr["RazonSocialEmisor"] = "PROVEEDOR EJEMPLO S DE RL DE CV";
            dr["RFCReceptor"] = "XAXX010101000";
            dr["RazonSocialReceptor"] = "CLIENTE EJEMPLO SA DE CV";
            dr["UUID"] = "127d1be5-0cbc-4378-85d4-e4e56a5f08db";
            dr["Subtotal"] = "11249.87";
            dr["Descuento"] = "0";
            dr["ImporteBase"] = "11250";
            dr["+IEPS(0.06%)"] = "0";
            dr["+IEPS(0.08%)"] = "0";
            dr["+IEPS(0.25%)"] = "0";
            dr["TotalImpuestosTrasladados"] = "900";
            dr["TotalImpuestosRetenidos"] = "0";
            dr["Total"] = "12149.86";
            dr["Moneda"] = "MXN";
            dr["TipoCambio"] = "1";
            dr["EstatusSat"] = "VIGENTE";
            dr["FechaIniSAT"] = "";
            dr["FechaUltSAT"] = "";
            dr["MetodoDePago"] = "PUE";
            dr["FormaDePago"] = "99";
            dr["CondicionesDePago"] = "Contado";
            dr["Version"] = "3.3";

            return dr;

        }

        /// <summary>
        /// Lists the 30 column names that prueba creates and CreateFakeRow fills.
        /// </summary>
        private string[] GetColumns()
        {
            string[] Columns =
            {
                "Id",
"Origen",
"TipoComprobante",
"Serie",
"Folio",
"FechaEmision",
"FechaTimbrado",
"RFCEmisor",
"RazonSocialEmisor",
"RFCReceptor",
"RazonSocialReceptor",
"UUID",
"Subtotal",
"Descuento",
"ImporteBase",
"+IEPS(0.06%)",
"+IEPS(0.08%)",
"+IEPS(0.25%)",
"TotalImpuestosTrasladados",
"TotalImpuestosRetenidos",
"Total",
"Moneda",
"TipoCambio",
"EstatusSat",
"FechaIniSAT",
"FechaUltSAT",
"MetodoDePago",
"FormaDePago",
"CondicionesDePago",
"Version"
            };
            return Columns;
        }
        /// <summary>
        /// True when the sheet's Name equals NameSheet, the same test Process applies when looking
        /// for the sheet to continue.
        /// </summary>
        private bool gv(Sheet s)
        {
            return s.Name == NameSheet;
        }

    }
}
