/*
 * Reads a SQL query's rows, enriches each one with amounts and attributes pulled from its XMLSAT
 * text and with tax totals from a separate tax table, and writes the rows to an Excel workbook
 * with the Open XML SDK. GetData streams the reader into a DataTable in chunks of RowsPerSheet
 * rows. For each chunk it calls ChangesData to rename the tax columns and drop the source columns,
 * then calls Process to write the chunk. The first chunk creates the file and each later chunk
 * appends to it, so the calls must run in that order. LastRow and NameSheet carry the current
 * sheet and its next free row from one Process call to the next.
 */
using System;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataAccessLayer;
using System.Data;
using System.IO;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using System.Linq;
using System.Data.SqlClient;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Holds per-export state in instance fields, so one instance runs one export at a time.
    /// </summary>
    public class DataXml_BAL
    {
        public DataXml_BAL()
        {
        }


        #region PROPIEDADES

        /// <summary>
        /// A chunk is written once its row count equals this value. With 0 or a negative value that
        /// count is never reached, because it is at least 1 when compared, so all rows go out in
        /// one final chunk.
        /// </summary>
        public int RowsPerSheet { get; set; }

        /// <summary>
        /// The current chunk's rows. GetData replaces it with a fresh clone after each full chunk,
        /// and ChangesData changes its columns before each write.
        /// </summary>
        private DataTable ResultsData;
        /// <summary>
        /// The next free row of the current sheet, counting the header. Process reads it to decide
        /// whether a chunk still fits.
        /// </summary>
        private uint LastRow;
        /// <summary>
        /// The name of the sheet that later chunks append to. It is set to "Sheet" when the file is
        /// created and to "Sheet" plus the sheet id when a new sheet is added.
        /// </summary>
        private string NameSheet;

        #endregion

        /// <summary>
        /// The query must return every column read by name below (Id, Subtotal, Descuento, XMLSAT,
        /// Versión, Cancelada, Estatus Sat, the tax columns IEPS, IVA and ISH, and FechaIniSAT and
        /// FechaUltSAT for ChangesData). A missing one makes the call throw. Impuesto, when given,
        /// needs the columns ID, IMPORTE, IMPUESTO and IMP.
        /// </summary>
        public void GetData(string Conexion, string queryString, bool firstTime,DataTable Impuesto, string FileNameExcel)
        {
            try
            {
                using (SqlConnection connection = new SqlConnection(Conexion))
                {
                    SqlCommand command = new SqlCommand(queryString, connection);

                    connection.Open();
                    // A timeout of 0 lets the command run with no time limit. It is set before
                    // ExecuteReader, so it applies to this query.
                    command.CommandTimeout = 0;
                    SqlDataReader reader = command.ExecuteReader();
                     int registros = 0;

                    #region Create and Clone Columns in DataTable
                    // The schema table has one row per result column, in reader order, so column i
                    // of ResultsData matches reader[i].
                    DataTable schemaTable = reader.GetSchemaTable();
                    ResultsData = new DataTable();
                    List<DataColumn> columns = new List<DataColumn>();
                    #region castmos de tipo de dato del resultado, se efectuara busqueda en las columnas
                    if (schemaTable != null)
                    {
                        foreach (DataRow item in schemaTable.Rows)
                        {                           
                            var NamesCampo = Convert.ToString(item["ColumnName"]);
                                var dt = new DataColumn(NamesCampo, (Type)item["DataType"]);
                                // Copying IsUnique gives the table a unique constraint, so a
                                // duplicate value in such a column makes Rows.Add throw.
                                dt.Unique = (bool)item["IsUnique"];
                                dt.AllowDBNull = (bool)item["AllowDBNull"];
                                dt.AutoIncrement = (bool)item["IsAutoIncrement"];
                                columns.Add(dt);
                                ResultsData.Columns.Add(dt);                           
                           
                        }
                    }
                    #endregion
                    #endregion

                    // Rows are read one at a time and buffered only until a chunk is full, so
                    // memory holds at most one chunk.
                    while (reader.Read())
                    {
                        #region Fill the data in DataTable
                        DataRow dataRow = ResultsData.NewRow();
                        // Values are copied by position, which relies on the column list having
                        // the same order as the reader.
                        for (int i = 0; i < columns.Count; i++)
                        {
                            object var = reader[i];
                            dataRow[i] = var;
                        }
                        // A null Subtotal or Descuento counts as 0. For example, Subtotal 1000 and
                        // Descuento 150 give ImporteBase 850.
                        dataRow["ImporteBase"] = Convert.ToDouble(dataRow["Subtotal"] != DBNull.Value ? dataRow["Subtotal"] : 0) - Convert.ToDouble(dataRow["Descuento"] != DBNull.Value ? dataRow["Descuento"] : 0);


                        // getvalue returns "" when the attribute is absent, and that case becomes
                        // 0. Otherwise the quoted text is parsed as a number, so a non-numeric
                        // value throws.
                        dataRow["Total Impuestos Trasladados"] = !string.IsNullOrWhiteSpace(getvalue(dataRow["XMLSAT"].ToString(), "TotalImpuestosTrasladados=")) ? Convert.ToDouble(getvalue(dataRow["XMLSAT"].ToString(), "TotalImpuestosTrasladados=")) : 0;
                        dataRow["Total Impuestos Retenidos"] = !string.IsNullOrWhiteSpace(getvalue(dataRow["XMLSAT"].ToString(), "TotalImpuestosRetenidos=")) ? Convert.ToDouble(getvalue(dataRow["XMLSAT"].ToString(), "TotalImpuestosRetenidos=")) : 0;
                        // A non-blank status from the query is kept. A blank one is derived from
                        // Cancelada: false gives "VIGENTE" and true gives "CANCELADO".
                        dataRow["Estatus Sat"] = !string.IsNullOrWhiteSpace(dataRow["Estatus Sat"].ToString()) ? dataRow["Estatus Sat"] : (Convert.ToBoolean(dataRow["Cancelada"]) == false ? "VIGENTE" : "CANCELADO");
                        // Version "3.3" XML names the attributes MetodoPago and FormaPago, and any
                        // other version is searched for MetodoDePago and FormaDePago. A missing
                        // attribute leaves "".
                        dataRow["Método De Pago"] = dataRow["Versión"].ToString() == "3.3" ? getvalue(dataRow["XMLSAT"].ToString(), "MetodoPago=") : getvalue(dataRow["XMLSAT"].ToString(), "MetodoDePago=");
                        dataRow["Forma de Pago"] = dataRow["Versión"].ToString() == "3.3" ? getvalue(dataRow["XMLSAT"].ToString(), "FormaPago=") : getvalue(dataRow["XMLSAT"].ToString(), "FormaDePago=");
                        dataRow["Condiciones de Pago"] = getvalue(dataRow["XMLSAT"].ToString(), "CondicionesDePago=");
                        #region SI EXISTEN LOS IMPUESTOS SE MEZCLA
                        // The invoice Id is the key for the filter "ID=<Id>" on the tax table
                        // below.
                        int Idfactura = Convert.ToInt32(dataRow["Id"]);

                        if (Impuesto != null && Impuesto.Rows.Count > 0)
                        {
                            // Every tax row found for this invoice Id is used. Each of the three
                            // tax columns gets the sum of the amounts whose IMPUESTO matches the
                            // column, so an invoice with several taxes fills each of them.
                            DataRow[] rowsImpuestos = Impuesto.Select(string.Format("ID={0}", Idfactura));
                            dataRow["IEPS"] = rowsImpuestos.Where(r => r["IMPORTE"] != DBNull.Value && r["IMPUESTO"].ToString().ToUpper() == "IEPS").Sum(r => Convert.ToDouble(r["IMPORTE"]));
                            dataRow["IVA"] = rowsImpuestos.Where(r => r["IMPORTE"] != DBNull.Value && r["IMPUESTO"].ToString().ToUpper() == "IVA").Sum(r => Convert.ToDouble(r["IMPORTE"]));
                            dataRow["ISH"] = rowsImpuestos.Where(r => r["IMPORTE"] != DBNull.Value && r["IMPUESTO"].ToString().ToUpper() == "ISH").Sum(r => Convert.ToDouble(r["IMPORTE"]));

                        }

                        #endregion
                        ResultsData.Rows.Add(dataRow);
                        #endregion
                        
                        // The counter holds the number of rows in the current chunk. For example,
                        // RowsPerSheet 1000 and 2500 rows give writes of 1000, 1000 and then 500
                        // after the loop.
                        registros++;

                        if (registros == RowsPerSheet)
                        {
                            registros = 0;
                            #region Changes to DATA (COLUMN NAMES, MAP TO IMPUESTOS, CLEAN ROWS,ETC)
                            // ChangesData renames and drops columns on the chunk table, so later
                            // rows are buffered in a fresh table with the original columns, and the
                            // tax table is passed as a copy so it stays intact.
                            DataTable pending = ResultsData.Clone();
                            ChangesData(Impuesto != null ? Impuesto.Copy() : null);
                            #endregion
                            //procesamos el resultado y lo guardamos como excel.
                            // Only the first chunk may create the file; later chunks add to it.
                            Process(firstTime, FileNameExcel);
                            firstTime = false;
                            // The old chunk table is emptied before the field switches to the
                            // clone that was created before ChangesData altered the columns.
                            ResultsData.Clear();
                            ResultsData = pending;
                        }                        
                    }

                    // The rows left over from the last partial chunk are written here. A result
                    // that is an exact multiple of RowsPerSheet leaves nothing. An empty result
                    // with firstTime true creates no file at all.
                    if (ResultsData.Rows.Count > 0)
                    {
                        #region Changes to DATA (COLUMN NAMES, MAP TO IMPUESTOS, CLEAN ROWS,ETC)
                        // This last call passes the caller's tax table itself, and ChangesData
                        // empties and disposes it in its finally block.
                        ChangesData(Impuesto);
                        #endregion
                        //procesamos el resultado y lo guardamos como excel.
                        Process(firstTime, FileNameExcel);
                        ResultsData.Clear();
                    }

                    reader.Close();
                    connection.Close();
                    connection.Dispose();
                }

            }
            catch (Exception ex)
            {
                // The new exception carries only the original message, prefixed with the method
                // name. The other methods use the same pattern with their own prefixes.
                throw new Exception(string.Format("GetData:{0}", ex.Message));
            }
            finally
            {
                // This runs on success and on failure, and it empties and disposes whatever table
                // ResultsData holds at that point.
                ClearData(ResultsData);
            }
        }


        /// <summary>
        /// Writes the buffered rows to the workbook. A first call creates the file with a header
        /// and the data. Later calls append to the sheet named NameSheet, or start a new sheet when
        /// the rows would take LastRow past 1000000, which stays under Excel's limit of 1048576 rows per sheet.
        /// </summary>
        private void Process(bool firstTime, string FileNameExcel)
        {
            try
            {
                //primera vez, se crea documento
                if (firstTime)
                {
                    // The first sheet gets this fixed name and SheetId 1. Sheets added later are
                    // named "Sheet" plus their id, for example "Sheet2".
                    NameSheet = "Sheet";
             
                    using (SpreadsheetDocument spreadsheetDocument = SpreadsheetDocument.Create(FileNameExcel, SpreadsheetDocumentType.Workbook))
                    {
                        
                        #region Cracion de documento de Excel y Worksheets
                        WorkbookPart workbookPart = spreadsheetDocument.AddWorkbookPart();
                        workbookPart.Workbook = new Workbook();

                        WorksheetPart worksheetPart = workbookPart.AddNewPart<WorksheetPart>();
                        worksheetPart.Worksheet = new Worksheet();

                        //Format Sheet
                        WorkbookStylesPart wbsp = workbookPart.AddNewPart<WorkbookStylesPart>();
                        // GenerateStylesheet supplies the style indexes used by the cells: 1 for
                        // data cells and 2 for header cells.
                        wbsp.Stylesheet = GenerateStylesheet();
                        wbsp.Stylesheet.Save();

                        Sheets sheets = workbookPart.Workbook.AppendChild(new Sheets());
                        // The Sheet entry links the workbook to the worksheet part through the
                        // relationship id of that part.
                        Sheet sheet = new Sheet() { Id = workbookPart.GetIdOfPart(worksheetPart), SheetId = 1, Name = NameSheet };
                        sheets.Append(sheet);
                        workbookPart.Workbook.Save();
                       
                        Columns columns = new Columns();

                        // Each column gets its own Column entry, where Min equals Max, running
                        // from 1 to the column count, with a fixed width of 30.
                        uint min = 0;
                        uint max = 0;
                        foreach (DataColumn col in ResultsData.Columns)
                        {
                            min++;
                            max++;

                            Column column = new Column { Min = min, Max = max, Width = 30, CustomWidth = true };
                            columns.AppendChild(column);
                        } 

                        // The Columns element is added before SheetData, as the worksheet schema
                        // requires cols to come before sheetData.
                        worksheetPart.Worksheet.AppendChild(columns);
                        
                        SheetData Data=worksheetPart.Worksheet.AppendChild(new SheetData()); 
                        
                        // Row 1 holds the header and the data rows follow. For example, 500 rows
                        // fill rows 2 to 501, so LastRow becomes 502.
                        RowsHeaderAndDetail(Data);
                        
                        #endregion
                        
                        // Next free row after the header and the data rows.
                        LastRow = (uint)ResultsData.Rows.Count + 2;
                        worksheetPart.Worksheet.Save();
                        spreadsheetDocument.Dispose();
                    }
                }
                else
                {
                    // LastRow is the next free row of the current sheet, so a new sheet is started
                    // when this chunk would push it past the limit.
                    if (LastRow + (uint)ResultsData.Rows.Count > 1000000)
                    {
                  
                        // For example, LastRow 999502 plus a chunk of 1000 gives 1000502, which is
                        // over the limit, so the chunk starts a new sheet with its own header.
                        using (SpreadsheetDocument spreadsheetDocument = SpreadsheetDocument.Open(FileNameExcel, true))
                        {

                            // Add a new worksheet part to the workbook.
                            WorksheetPart newWorksheetPart = spreadsheetDocument.WorkbookPart.AddNewPart<WorksheetPart>();
                            // The new worksheet holds only SheetData, so the Columns lookup below
                            // finds nothing and a new Columns element is built.
                            newWorksheetPart.Worksheet = new Worksheet(new SheetData());

                            //Get Columns
                            Columns columns = newWorksheetPart.Worksheet.GetFirstChild<Columns>();
                            if (columns == null)
                            {
                                columns = new Columns();
                            }

                            #region or each every new sheet we need to add headers
                            uint min = 0;
                            uint max = 0;
                            foreach (DataColumn col in ResultsData.Columns)
                            {
                                min++;
                                max++;

                                Column column = new Column { Min = min, Max = max, Width = 30, CustomWidth = true };
                                columns.AppendChild(column);
                            }
                            #endregion

                            // Inserting at index 0 puts Columns ahead of SheetData, keeping the
                            // schema order.
                            newWorksheetPart.Worksheet.InsertAt(columns, 0);

                            Sheets sheets = spreadsheetDocument.WorkbookPart.Workbook.GetFirstChild<Sheets>();

                            string relationshipId = spreadsheetDocument.WorkbookPart.GetIdOfPart(newWorksheetPart);

                            //Crear el nombre de la nueva hoja
                            uint sheetId = 1;
                            if (sheets.Elements<Sheet>().Count() > 0)
                            {
                                // The new id is one past the highest existing SheetId, so after
                                // "Sheet" (id 1) the next sheet is "Sheet2".
                                sheetId = sheets.Elements<Sheet>().Select(s => s.SheetId.Value).Max() + 1;
                            }
                            // NameSheet now points at the new sheet, so later appends go there.
                            NameSheet = "Sheet" + sheetId.ToString();
                            Sheet sheet = new Sheet() { Id = relationshipId, SheetId = sheetId, Name = NameSheet };
                            sheets.Append(sheet);
                            
                            // Get the sheetData cell table.
                            SheetData Data = newWorksheetPart.Worksheet.GetFirstChild<SheetData>();


                            // The header and rows are appended without RowIndex values, so Excel
                            // numbers them in order from row 1.
                            RowsHeaderAndDetail(Data);

                            spreadsheetDocument.Dispose();
                        }

                        // LastRow points past the rows just written; the next call appends to the sheet just created.
                        LastRow = (uint)ResultsData.Rows.Count + 2;
                    }
                    else
                    {
                        // This is the append path. It reopens the file for editing and finds the
                        // sheet by the NameSheet of the previous call.
                        using (SpreadsheetDocument mySpreadsheet = SpreadsheetDocument.Open(FileNameExcel, true))
                        {
                            //Obtenemos la informacion del WorkBook
                            Sheets sheets = mySpreadsheet.WorkbookPart.Workbook.GetFirstChild<Sheets>();

                            //Seleccionar la hoja dependiendo  de donde nos quedamos en la ultima hoja.
                            IEnumerable<Sheet> matchingSheets = sheets.Elements<Sheet>().Where(s => (string)s.Name == NameSheet);

                            if (matchingSheets.Count() > 0)
                            {
                                Sheet sheet = matchingSheets.First();

                                //Buscar en el WorkBook la hoja dependiendo de donde nos quedamos al insertar la ultima linea
                                string relationshipId = sheet.Id.Value;
                                WorksheetPart worksheetPart = (WorksheetPart)mySpreadsheet.WorkbookPart.GetPartById(relationshipId);
                                Worksheet workSheet = ((WorksheetPart)mySpreadsheet.WorkbookPart.GetPartById(relationshipId)).Worksheet;

                                //Obtener la siguiente linea para insertar la informacion.
                                uint LastRow1 = Convert.ToUInt32((((SheetData)workSheet.GetFirstChild<SheetData>()).Elements<Row>()).Count()) + 1;
                                LastRow = LastRow1;
                                //Obtener la tabla de la celdas.
                                SheetData Data = worksheetPart.Worksheet.GetFirstChild<SheetData>();
                                
                                // Each appended row gets an explicit RowIndex from LastRow, which
                                // goes up by one per row.
                                foreach (DataRow dr in ResultsData.Rows)
                                {
                                    // Insert a new row in data table
                                    Row newRow = new Row() { RowIndex = LastRow };

                                    #region Foreach column in data
                                    // The cells are written in ResultsData column order, the same
                                    // order as the header written when the sheet was created.
                                    foreach (DataColumn col in ResultsData.Columns)
                                    {
                                        Cell cell = TypeCell(dr, col);
                                        newRow.AppendChild(cell);
                                    }
                                    #endregion                            

                                    // Insert the row in data table
                                    Data.InsertBefore(newRow, null);
                                    // Increase ROW																			
                                    LastRow++;
                                }
                            }

                            // Close Excel Document
                            mySpreadsheet.Close();
                        }
                    }
                }

                // Passing null skips the table cleanup and only forces a garbage collection after
                // each write.
                ClearData(null);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Process:{0}", ex.Message));
            }
        }

        /// <summary>
        /// Appends one header row with the column names, then one row per DataRow. The Process call
        /// that creates a file or a sheet uses it. Because the header comes from the current column
        /// names, it shows the names as they stand after ChangesData renamed them.
        /// </summary>
        private void RowsHeaderAndDetail(SheetData Data)
        {
            try
            {             
                Row headerRow = new Row();

                foreach (DataColumn item in ResultsData.Columns)
                {
                    Cell cell = new Cell();                            
                    cell.DataType = CellValues.String;
                    cell.CellValue=new CellValue(item.ColumnName);
                    // Style index 2 is the header format: bold white font, solid blue fill and
                    // thin border.
                    cell.StyleIndex =2;    
		            Cell cell2 = cell;
                    headerRow.AppendChild(cell2);
                }

                Data.AppendChild(headerRow); 

                foreach(DataRow row in ResultsData.Rows)
			    {
                    // These rows have no RowIndex, which works because they are appended in order
                    // to a sheet that starts empty.
                    Row newRow = new Row(); 

				    foreach (DataColumn item in ResultsData.Columns)
				    {
                        //creamos las celdas mediante la validacion del tipo de dato de la columna.
                        Cell cell = TypeCell(row,item);
                        newRow.AppendChild(cell);
				    }

                    Data.AppendChild(newRow);
			    }               
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("RowsHeaderAndDetail:{0}", ex.Message));
            }
        }
               

        /// <summary>
        /// Builds one cell according to the column's CLR type. A null Double, Decimal or Int32
        /// value is written as 0. A null Boolean value is written as false. All other types are written as text.
        /// </summary>
        private Cell TypeCell(DataRow row,DataColumn Col)
        {
            try
            {
                Cell cell;

                // The choice follows the DataColumn's CLR type, which came from the reader schema.
                // Types with no case, such as DateTime or Int64, fall to the text branch.
                switch (Type.GetTypeCode(Col.DataType))
                {                     
                    case TypeCode.Double:
                        cell = new Cell()
                        {
                            DataType = CellValues.Number,
                            CellValue = new CellValue(Convert.ToDouble(row[Col] != DBNull.Value ? row[Col] : 0)),
                            StyleIndex = 1
                        };
                        break;
                    case TypeCode.Decimal:
                        cell = new Cell()
                        {
                            DataType = CellValues.Number,
                            CellValue = new CellValue(row[Col] != DBNull.Value ? Convert.ToDecimal(row[Col]) : 0),
                            StyleIndex = 1
                        };
                        break;                      
                    case TypeCode.Int32:
                        cell = new Cell()
                        {
                            DataType = CellValues.Number,
                            CellValue = new CellValue(row[Col] != DBNull.Value ? Convert.ToInt32(row[Col]) : 0),
                            StyleIndex = 1
                        };
                        break;
                    case TypeCode.Boolean:
                        cell = new Cell()
                        {
                            DataType = CellValues.Boolean,
                            CellValue = new CellValue(row[Col] != DBNull.Value && Convert.ToBoolean(row[Col])),
                            StyleIndex = 1
                        };
                        break;
                    default:
                        // DBNull.ToString gives an empty string, so a null value of any other type
                        // becomes an empty text cell.
                        cell = new Cell()
                        {
                            DataType = CellValues.String,
                            CellValue = new CellValue(row[Col].ToString()),
                            StyleIndex = 1
                        };
                        break;
                }

                return cell;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ValueCell:{0}", ex.Message));
            }
        }

        /// <summary>
        /// Builds the stylesheet written into a new workbook. Cell StyleIndex values point into
        /// CellFormats, and each format points into the fonts, fills and borders by their position
        /// in their lists.
        /// </summary>
        private Stylesheet GenerateStylesheet()
        {
            Stylesheet stylesheet = new Stylesheet(
                new Fonts(
                   new Font(                                                               // Index 0 - default
                        new FontSize() { Val = 10 }

                        ),
                    new Font(                                                               // Index 1 - header
                        new FontSize() { Val = 10 },
                        new Bold(),
                        new Color() { Rgb = "FFFEFF" }
                        )
                ),
                new Fills(
                    new Fill(                                                           // Index 0 - default
                        new PatternFill() { PatternType = PatternValues.None }
                        ),
                    new Fill(                                                           // Index 1 - default
                        new PatternFill() { PatternType = PatternValues.Gray125 }
                        ),
                    new Fill(                                                           // Index 2 - header
                        new PatternFill(new ForegroundColor { Rgb = "237CF6" })
                        { 
                            // The fill needs a Solid pattern type, or the foreground colour is not
                            // painted. The two fills before it are the None and Gray125 entries
                            // that Excel reserves at indexes 0 and 1.
                            PatternType = PatternValues.Solid 
                        }
                        )
                ),
                new Borders(
                    new Border(),                                                       // Index 0 - default
                    new Border(                                                         // Index 1 - thin
                        new LeftBorder(
                            new Color() { Auto = true }
                        )
                        {
                            Style = BorderStyleValues.Thin
                        },
                        new RightBorder(
                            new Color() { Auto = true }
                        )
                        {
                            Style = BorderStyleValues.Thin
                        },
                        new TopBorder(
                            new Color() { Auto = true }
                        )
                        {
                            Style = BorderStyleValues.Thin
                        },
                        new BottomBorder(
                            new Color() { Auto = true }
                        )
                        {
                            Style = BorderStyleValues.Thin
                        }
                        ,
                        new DiagonalBorder()
                        )
                ),
                new CellFormats(
                    new CellFormat(),                                                   // Index 0 - default
                    new CellFormat() { FontId = 0, FillId = 0, BorderId = 1,ApplyBorder=true }, // Index 1 - default
                    new CellFormat() { FontId = 1, FillId = 2, BorderId = 1,ApplyFill=true }// Index 2 - header
                )
            );       

            // CellFormats order matters: TypeCell uses index 1 and the header uses index 2.
            return stylesheet;
        }

        /// <summary>
        /// Renames the IEPS, IVA and ISH columns of ResultsData to the distinct IMP values of the
        /// tax table, then drops FechaIniSAT, FechaUltSAT and XMLSAT so they are not written.
        /// XMLSAT is dropped only here, after GetData has read every attribute from it.
        /// </summary>
        private void ChangesData(DataTable Impuesto)
        {
            DataTable colsImpuestos = new DataTable();

            try
            {
                #region UPDATE COLUMN NAMES
                if ( Impuesto != null && Impuesto.Rows.Count > 0)
                {                  
                    // ToTable(true, ...) keeps only distinct IMP values, in order of first
                    // appearance.
                    colsImpuestos = Impuesto.DefaultView.ToTable(true, new string[] {"IMP" });
                   DataRow[] result = colsImpuestos.Select();
                   if (result.Length != 0)
                   {
                       // The renaming goes by position, not by matching names. The first distinct
                       // IMP value names the IEPS column, the second names IVA and the third names
                       // ISH, and any further values are ignored.
                       ResultsData.Columns["IEPS"].ColumnName = result[0].ItemArray[0].ToString();
                   }
                     if (result.Length > 1)
                     {
                         ResultsData.Columns["IVA"].ColumnName = result[1].ItemArray[0].ToString();
                     }
                     if (result.Length > 2)
                     {
                         ResultsData.Columns["ISH"].ColumnName =  result[2].ItemArray[0].ToString();
                     }
                }
                #endregion
                // Remove throws when a column is missing, so the query must return all three
                // columns.
                ResultsData.Columns.Remove("FechaIniSAT");
                ResultsData.Columns.Remove("FechaUltSAT");
                ResultsData.Columns.Remove("XMLSAT");
                ResultsData.AcceptChanges();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("UpdateNameColumnImp:{0}", ex.Message));
            }
            finally
            {
                // This disposes the tax table it is given; GetData passes a copy for each full
                // chunk.
                ClearData(Impuesto);
                ClearData(colsImpuestos);
            }
        }

        /// <summary>
        /// Returns the text between the first pair of double quotes that follows the first match of
        /// param, matched without regard to case, or "" for empty XML or no match. For example,
        /// with MetodoPago="PUE" and param "MetodoPago=", the quote is at offset 11, so start is
        /// 12, length is 3, and "PUE" is returned.
        /// </summary>
        private string getvalue(string xml, string param)
        {
            if (xml == null || xml.Trim() == "")
            {
                return "";
            }

            // The search uses upper-case copies so any letter case in the XML matches, and the
            // positions found are then applied to the original string.
            int position = xml.ToUpper().IndexOf(param.ToUpper());

            if (position < 0)
            {
                return "";
            }

            string fromParam = xml.Substring(position);
            int start = (fromParam.IndexOf("\"") + 1);

            string rest = fromParam.Substring(start);
            int length = rest.IndexOf("\"");

            // The substring is taken from the original XML, so the value keeps its own case.
            return xml.Substring(position + start, length);
        }

        /// <summary>
        /// Empties a table's rows, disposes and removes its columns, and then disposes the table.
        /// It always forces a garbage collection, even when dt is null.
        /// </summary>
        private void ClearData(DataTable dt)
        {
            if (dt != null)
            {
                dt.Rows.Clear();
                foreach (DataColumn dc in dt.Columns)
                    dc.Dispose();
                dt.Columns.Clear();
                dt.Dispose();
                // Only the local parameter is set to null, so the caller's variable still refers
                // to the emptied table.
                dt = null;
            }

            GC.Collect();
        }

        #region Metodos Extras no necesarios.

        /// <summary>
        /// Scans the worksheet's children from the end and returns the last one of the listed
        /// types, or null if there is none. The worksheets written here always contain SheetData,
        /// so for them a match is always found.
        /// </summary>
        public static OpenXmlElement GetPreceedingElement(WorksheetPart worksheetPart)
        {
            // Worksheet child element types after which the AutoFilter may be inserted
            List<Type> orderedTypes = new List<Type>()
            {
                typeof(Scenarios),
                typeof(ProtectedRanges),
                typeof(SheetProtection),
                typeof(SheetCalculationProperties),
                typeof(SheetData)
            };

            OpenXmlElement preceedingElement = null;

            // Loop through each element in reverse order until an element is found that precedes Autofilter
            // We insert after that element.
            foreach (OpenXmlElement elem in worksheetPart.Worksheet.ChildElements.Reverse())
            {
                // The match uses the exact runtime type, so only elements of these five types
                // count.
                if (orderedTypes.Contains(elem.GetType()))
                {
                    //insert after this element
                    preceedingElement = elem;

                    break;
                }
            }

            // May return null if there is no preceding element
            return preceedingElement;
        }

        /// <summary>
        /// Adds an AutoFilter to every sheet of a finished workbook, so it must run after GetData
        /// has closed the file.
        /// </summary>
        public void AutoFilter(string FileNameExcel)
        {
            using (SpreadsheetDocument spreadsheetDocument = SpreadsheetDocument.Open(FileNameExcel, true))
            {
                Sheets sheets = null;
                  sheets=spreadsheetDocument.WorkbookPart.Workbook.Sheets;

                if (sheets.Count() > 0)
                {
                    foreach (Sheet item in sheets)
                    {
                        //nombre de la hoja
                        string relationshipId = spreadsheetDocument.WorkbookPart.Workbook.GetFirstChild<Sheets>().Elements<Sheet>().Where(s => s.Name == item.Name).First().Id.Value;

                        //hoja de trabajo
                        WorksheetPart worksheetPart = (WorksheetPart)spreadsheetDocument.WorkbookPart.GetPartById(relationshipId);

                        //AGREGAMOS LA PARTE DEL FILTRO
                        AutoFilter autoFilter = new AutoFilter() { Reference = "A1:AD1" };
                        // AutoFilter comes after sheetData, sheetCalcPr, sheetProtection,
                        // protectedRanges and scenarios in the worksheet schema, so it is placed
                        // after the last of them that is present.
                        var refChildNode = GetPreceedingElement(worksheetPart);
                        // The filter always spans A1:AD1, the header row of a fixed 30 columns,
                        // whatever the sheet's real column count is.
                        worksheetPart.Worksheet.InsertAfter(autoFilter, refChildNode);

                    }
                }

                spreadsheetDocument.Dispose();
                ClearData(null);
             }
         }

        #endregion
    }
}
