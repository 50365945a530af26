' Moves tabular data between DataTable/DataSet objects and spreadsheet or text files. The
' Save2ExcelFile overloads for a single table narrow from a folder plus name, to a full path, to
' the one overload that writes a sheet with SpreadsheetGear; a DataSet overload writes one sheet
' per table. Reading goes the other way: GetExcelDataSet tries the SpreadsheetGear reader and
' falls back to the ClosedXML reader, and GetDataOfExcel reads through the DevExpress spreadsheet.
' The ODBC-based CSV readers first write a Schema.ini into the CSV's own folder and only then
' query that folder through the text driver, so each call overwrites any Schema.ini already there.
' GetCSVFile69New and GetCSVFile69NewLocal parse the text themselves, taking columns from the
' DataSet tables or from the file's header line.
Imports System.IO
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraGrid
Imports System.Data.Odbc
Imports DevExpress.XtraGrid.Views.Grid
Imports SpreadsheetGear
Imports System.Drawing
Imports DevExpress.Utils
Imports System.Security
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraPrinting
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports ClosedXML.Excel
Imports Ionic
Imports System.Runtime

Namespace BusinessLayer
    ''' <summary>
    ''' Holds no fields; every member is Shared, and the only thing calls share is files on disk,
    ''' such as the Schema.ini written beside a CSV.
    ''' </summary>
    Public Class CLS_Excel

#Region "Save2ExcelFile"
        ''' <summary>
        ''' Genera un archivo excel con los datos de la DataTable suministrada como parámetro.
        ''' </summary>
        ''' <param name="dt">DataTable a exportar a Excel.</param>
        ''' <param name="Path">Path del archivo a generar.</param>
        ''' <param name="FileName">Nombre del archivo a generar.</param>
        ''' <returns>Entero con el resultado de la operación.</returns>
        Public Shared Function Save2ExcelFile(dt As DataTable, Path As String, FileName As String) As Integer
            Try
                ' Needs a DataTable, a non-null Path and a non-blank FileName. Otherwise the
                ' function falls off its end and so returns 0, the same value the write path
                ' returns on success.
                If (Not dt Is Nothing AndAlso Not Path Is Nothing AndAlso Not FileName Is Nothing AndAlso FileName.Trim() <> String.Empty) Then
                    ' Nothing is inserted between the Funciones.mod_path_ result and the name, so
                    ' any separator must come from that helper. ".xlsx" is always appended, which
                    ' makes the final overload choose the OpenXML format; for example FileName
                    ' "ventas" becomes the helper's path followed by "ventas.xlsx".
                    Dim FullFileName As String = Funciones.mod_path_(Path) & FileName & ".xlsx"
                    Return CLS_Excel.Save2ExcelFile(dt, FullFileName)
                End If
            Catch ex As Exception
                ' Logs the whole exception with a timestamp, then rethrows it to the caller.
                Console.WriteLine(String.Format("{0:yyyy-MM-dd HH:mm:ss}: {1}", DateTime.Now, ex))
                Throw ex
            End Try
        End Function

        ''' <summary>
        '''  Genera un archivo excel con los datos de la DataTable suministrada como parámetro. 
        ''' </summary>
        ''' <param name="dt">DataTable a exportar a Excel.</param>
        ''' <param name="FullFileName">Nombre del archivo con camino completo.</param>
        ''' <returns>Entero con el resultado de la operación.</returns>
        Public Shared Function Save2ExcelFile(dt As DataTable, FullFileName As String) As Integer
            Try
                ' A missing table or an empty path skips the write, and the function returns 0 by
                ' falling off its end.
                If Not dt Is Nothing AndAlso Not String.IsNullOrEmpty(FullFileName) Then
                    ' Passes AllText False, so cells keep the DataTable's value types instead of
                    ' being written as text.
                    Return CLS_Excel.Save2ExcelFile(dt, FullFileName, False)
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("{0:yyyy-MM-dd HH:mm:ss}: {1}", DateTime.Now, ex))
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Genera un archivo excel con los datos de la DataTable suministrada como parámetro.
        ''' </summary>
        ''' <param name="dt">DataTable a exportar a Excel.</param>
        ''' <param name="FullFileName">Nombre del archivo con camino completo.</param>
        ''' <param name="AllText">Fornace todo el contenido de las celdas como string</param>
        ''' <returns>Entero con el resultado de la operación.</returns>
        Public Shared Function Save2ExcelFile(dt As DataTable, FullFileName As String, AllText As Boolean) As Integer
            Try
                If (Not dt Is Nothing AndAlso Not String.IsNullOrEmpty(FullFileName)) Then
                    Dim workbook As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook()
                    ' Looks the sheet up by the name "Hoja1", so the write depends on the new
                    ' workbook containing a sheet of that name.
                    Dim worksheet As SpreadsheetGear.IWorksheet = workbook.Worksheets("Hoja1")
                    Dim cells As SpreadsheetGear.IRange = worksheet.Cells("A1")
                    ' AllText writes every value as text; None lets numbers and dates stay typed
                    ' in the sheet.
                    If AllText Then
                        cells.CopyFromDataTable(dt, SpreadsheetGear.Data.SetDataFlags.AllText)
                    Else
                        cells.CopyFromDataTable(dt, SpreadsheetGear.Data.SetDataFlags.None)
                    End If
                    ' Any existing file is removed before saving. A file that is locked, for
                    ' example because it is open in Excel, makes this delete throw before anything
                    ' is written.
                    If File.Exists(FullFileName) Then File.Delete(FullFileName)
                    ' Autofit runs after the copy, so the widths match the headers and data that
                    ' were just written.
                    worksheet.UsedRange.Columns.AutoFit()

                    ' The format comes from the extension, compared without regard to case:
                    ' "a.XLSX" is saved as OpenXML, while "a.xls" or any other extension, even
                    ' "a.csv", is saved in the binary Excel8 format.
                    workbook.SaveAs(FullFileName, If(FullFileName.EndsWith(".xlsx", StringComparison.OrdinalIgnoreCase), SpreadsheetGear.FileFormat.OpenXMLWorkbook, SpreadsheetGear.FileFormat.Excel8))
                    workbook.Close()
                    ' 0 means the file was written; every failure is rethrown rather than returned
                    ' as a code.
                    Return 0
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("{0:yyyy-MM-dd HH:mm:ss}: {1}", DateTime.Now, ex))
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Guarda una o varias tablas en un xlsx generado con SpreadsheetGear.
        ''' </summary>
        ''' <param name="dsXls">Tabla(s) a exportar</param>
        ''' <param name="path">Carpeta donde guardarlo</param>
        ''' <param name="fileName">Nombre del archivo</param>
        ''' <remarks>Cada tabla va en una hoja nueva con el nombre de la tabla</remarks>
        Public Shared Function Save2ExcelFile(dsXls As DataSet, path As String, fileName As String) As Boolean
            Try
                ' Returns False, not an exception, when the DataSet, path or name is missing or
                ' the name is blank.
                If (Not dsXls Is Nothing AndAlso Not path Is Nothing AndAlso Not fileName Is Nothing AndAlso fileName.Trim() <> String.Empty) Then
                    Dim workbook As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook()

                    Dim index As Integer = 0

                    ' A DataSet with no tables still reaches SaveAs and produces a workbook
                    ' holding only the default sheet.
                    For Each dt As DataTable In dsXls.Tables
                        ' The new workbook already has one sheet, which the first table uses; each
                        ' later table adds a sheet and then expects to find it at position index.
                        If index <> 0 Then workbook.Worksheets.Add()

                        Dim sheet As SpreadsheetGear.IWorksheet = workbook.Worksheets(index)
                        sheet.Cells("A1").CopyFromDataTable(dt, SpreadsheetGear.Data.SetDataFlags.None)
                        sheet.UsedRange.Columns.AutoFit()
                        ' Sheets are named after TableName, so table names must be usable as sheet
                        ' names and distinct within the DataSet.
                        sheet.Name = dt.TableName

                        index += 1
                    Next

                    ' The name is built as in the first overload, but the format here is always
                    ' OpenXML, and no existing file is deleted before SaveAs.
                    Dim fullFile As String = Funciones.mod_path_(path) & fileName & ".xlsx"
                    workbook.SaveAs(fullFile, SpreadsheetGear.FileFormat.OpenXMLWorkbook)
                    workbook.Close()

                    Return True
                End If

                Return False
            Catch ex As Exception
                Console.WriteLine(String.Format("{0:yyyy-MM-dd HH:mm:ss}: {1}", DateTime.Now, ex))
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Abre un archivo excel que ha sido generado.
        ''' </summary>
        ''' <param name="FileFullName">Path del archivo a abrir.</param>
        ''' <returns>Entero con el resultado de la operación.</returns>
        Public Shared Function OpenExcelFile(FileFullName As String) As Integer
            Dim p As New Process()
            Try
                Dim path As String = FileFullName
                ' InStrRev gives the 1-based position of the last backslash, so Substring keeps
                ' the folder with its trailing slash: "C:\out\a.xlsx" has its last "\" at 7 and
                ' yields "C:\out\". A path with no backslash yields an empty working directory.
                Dim PathWK As String = path.Substring(0, InStrRev(path, "\"))

                ' The document path itself is started instead of an executable, so the program
                ' registered for the file's extension opens it.
                Dim pinfo As New ProcessStartInfo(FileFullName)
                pinfo.WorkingDirectory = PathWK
                pinfo.Arguments = String.Empty
                p.StartInfo = pinfo
                p.Start()
            Catch ex As Exception
                Console.WriteLine(String.Format("yyyy-MM-dd HH:mm:ss", ex.Message))
                Throw ex
            End Try
        End Function

#End Region

#Region "GetExcelData"

        ''' <summary>
        ''' Guarda datos de grid en excel
        ''' </summary>
        ''' <param name="FileName">Nombre del archivo</param>
        ''' <param name="DataView">Propiedades de columna de Grid Master</param>
        ''' <param name="DataViewDetail">Propiedades de columna de Grid Detalle</param>
        ''' <param name="GridC">Grid master</param>
        ''' <param name="AutoSize">Si se necesita ajustar el espacio</param>
        Public Shared Function ExportToExcel(FileName As String, DataView As GridView, DataViewDetail As GridView,
                       GridC As GridControl, AutoSize As Boolean) As Object
            Try
                ' The master view always comes from GridC.DefaultView; whatever view was passed in
                ' as DataView is replaced by it before any option is set.
                Dim vistaGrid As GridView = GridC.DefaultView
                DataView = vistaGrid
                DataView.OptionsPrint.PrintFooter = False
                DataView.OptionsPrint.UsePrintStyles = False
                DataView.OptionsPrint.AutoWidth = False
                ' Expanding all details and groups and printing details makes the WYSIWYG export
                ' include master-detail and grouped rows, not only what is expanded on screen.
                DataView.OptionsPrint.ExpandAllDetails = True
                DataView.OptionsPrint.ExpandAllGroups = True
                DataView.OptionsPrint.PrintDetails = True
                DataView.OptionsBehavior.AutoPopulateColumns = True
                ' Column auto width is switched off so the BestFit widths below stay in effect
                ' during the export; both views switch it back on after the file is written.
                DataView.OptionsView.ColumnAutoWidth = False
                ' Count minus one makes the loop cover every column, and a view with no columns
                ' skips it.
                Dim columnCount As Integer = DataView.Columns.Count - 1
                For c = 0 To columnCount
                    DataView.Columns(c).BestFit()
                Next
                DataView.BorderStyle = BorderStyles.Flat

                ' The detail view is used directly, so DataViewDetail must not be Nothing; it
                ' receives the same print and width settings as the master view.
                DataViewDetail.OptionsPrint.PrintFooter = False
                DataViewDetail.OptionsPrint.UsePrintStyles = False
                DataViewDetail.OptionsPrint.AutoWidth = False
                DataViewDetail.OptionsPrint.ExpandAllDetails = True
                DataViewDetail.OptionsPrint.ExpandAllGroups = True
                DataViewDetail.OptionsPrint.PrintDetails = True
                DataViewDetail.OptionsBehavior.AutoPopulateColumns = True
                DataViewDetail.OptionsView.ColumnAutoWidth = False
                Dim columnCountDetail As Integer = DataViewDetail.Columns.Count - 1
                For c = 0 To columnCountDetail
                    DataViewDetail.Columns(c).BestFit()
                Next
                DataViewDetail.BorderStyle = BorderStyles.Flat

                ' Text mode exports cell values as their displayed text, and SingleFile keeps all
                ' of the output in one workbook.
                Dim options As New DevExpress.XtraPrinting.XlsxExportOptionsEx(TextExportMode.Text) With {
                    .ExportType = DevExpress.Export.ExportType.WYSIWYG,
                    .ExportMode = XlsxExportMode.SingleFile,
                    .SuppressMaxRowsWarning = True
                }
                Dim fi As New FileInfo(FileName)
                Dim ext As String = fi.Extension
                ' The extension check is case-sensitive, so only a lowercase ".xlsx" goes to the
                ' XLSX export; ".XLSX" or ".xls" takes the XLS branch.
                If ext = ".xlsx" Then
                    DataView.ExportToXlsx(FileName, options)
                Else
                    Dim optionsxls As New DevExpress.XtraPrinting.XlsExportOptionsEx With {
                        .ExportType = DevExpress.Export.ExportType.WYSIWYG
                    }
                    DataView.ExportToXls(FileName, optionsxls)
                End If

                ' Restores automatic column width for on-screen use after BestFit was applied for
                ' the export.
                DataView.OptionsView.ColumnAutoWidth = True

                DataViewDetail.OptionsView.ColumnAutoWidth = True
                ' Opens the exported file with its associated application and then shows a
                ' confirmation box, so this must run on a UI thread.
                Process.Start(FileName)
                MessageBox.Show("The operation was successful ", "Success", MessageBoxButtons.OK)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Retorna un DataSet con las tablas y datos existentes en un fichero de excel.
        ''' </summary>
        ''' <param name="FileName">Path+Nombre de fichero excel</param>
        ''' <returns>DataSet</returns>
        ''' <remarks>
        ''' Cada hoja del excel es una tabla del DataSet.
        ''' </remarks>
        Public Shared Function GetExcelData(FileName As String) As DataSet
            Try
                ' Every sheet becomes a table read as formatted text with no column types, so
                ' every column holds strings exactly as they are displayed in Excel.
                Return SpreadsheetGear.Factory.GetWorkbook(FileName).GetDataSet(SpreadsheetGear.Data.GetDataFlags.FormattedText Or SpreadsheetGear.Data.GetDataFlags.NoColumnTypes)
            Catch ex As Exception
                ' Only the message of the original error is carried into the new exception.
                Dim nex As New Exception(String.Format("Error al leer datos de fichero excel. Detalles: {0}", ex.Message))
                Console.WriteLine(nex.Message)
                Throw nex
            End Try
        End Function

        ''' <summary>
        ''' Retorna un DataSet con las tablas y datos existentes en un fichero de excel. Version de activación diferida compatible con ficheros Excel 2007
        ''' </summary>
        ''' <param name="FileName">Path+Nombre de fichero excel</param>
        ''' <returns>DataSet</returns>
        ''' <remarks>
        ''' Cada hoja del excel es una tabla del DataSet.
        ''' </remarks>
        Public Shared Function GetExcelDataXLSX(FileName As String) As DataSet
            Try
                ' ClosedXML opens only OpenXML workbooks, which is why GetExcelDataSet tries this
                ' reader second.
                Using wb As XLWorkbook = New XLWorkbook(FileName)
                    Dim iSheetCount As Integer = wb.Worksheets.Count
                    ' The DataSet is named after the file name without its folder.
                    Dim ds As New DataSet(System.IO.Path.GetFileName(FileName))
                    ' ClosedXML numbers worksheets from 1, so the loop runs from 1 through the
                    ' count.
                    For i As Integer = 1 To iSheetCount
                        Dim ws As IXLWorksheet = wb.Worksheet(i)
                        Dim firstRow As Boolean = True
                        Dim firstColNum As Integer = 0
                        Dim lastRowNum As Integer = 0

                        Dim dt As DataTable = New DataTable(ws.Name)
                        ' The first pass finds the column span. firstColNum takes the column of
                        ' the first cell visited, and lastRowNum (which holds a column number
                        ' despite its name) takes the highest column seen; with headers in B1:D1
                        ' and data reaching E, the span is 2 to 5.
                        For Each row As IXLRow In ws.Rows()
                            For Each cell As IXLCell In row.Cells()
                                ' firstColNum is set only once, from the first cell visited; a
                                ' later row that starts further left does not lower it.
                                If firstColNum = 0 Then
                                    firstColNum = cell.Address.ColumnNumber
                                End If

                                If cell.Address.ColumnNumber > lastRowNum Then
                                    lastRowNum = cell.Address.ColumnNumber
                                End If
                            Next
                        Next

                        For Each row As IXLRow In ws.Rows()
                            If firstRow Then
                                ' The first row's values over the span become column names, so the
                                ' header and data rows line up by position; two identical header
                                ' texts make Columns.Add throw.
                                For Each cell As IXLCell In row.Cells(firstColNum, lastRowNum)
                                    dt.Columns.Add(cell.Value.ToString)
                                Next
                                firstRow = False
                            Else
                                ' An empty row is added first and then filled in place by
                                ' position, with iColPos running from 0 across the same span that
                                ' the header used.
                                dt.Rows.Add()
                                Dim iColPos As Integer = 0
                                For Each cell As IXLCell In row.Cells(firstColNum, lastRowNum)
                                    dt.Rows(dt.Rows.Count - 1).Item(iColPos) = cell.Value.ToString
                                    iColPos += 1
                                Next
                            End If
                        Next
                        ds.Tables.Add(dt)
                    Next
                    wb.Dispose()
                    Return ds
                End Using
            Catch ex As Exception
                Dim nex As New Exception(String.Format("Error al leer datos de fichero excel. Detalles: {0}", ex.Message))
                Console.WriteLine(nex.Message)
                Throw nex
            End Try
        End Function

        ''' <summary>
        ''' Obtiene Dataset de Excel de múltiples hojas, XLS/XLSX
        ''' </summary>
        ''' <param name="FileName">Path+Nombre de fichero excel</param>
        Public Shared Function GetExcelDataSet(FileName As String) As DataSet
            Dim dsExcel As DataSet
            Try
                Try
                    ' SpreadsheetGear is tried first; any failure, such as an unsupported format,
                    ' falls through to the ClosedXML reader.
                    dsExcel = CLS_Excel.GetExcelData(FileName)
                    Return dsExcel
                Catch ex As Exception
                    Try
                        dsExcel = CLS_Excel.GetExcelDataXLSX(FileName)
                        Return dsExcel
                    Catch ex2 As Exception
                        ' When both readers fail, both messages are combined into one exception,
                        ' which the outer handler wraps again with its own prefix.
                        Throw New Exception(String.Format("Mensaje 1: {0} - Mensaje 2: {1} - Mensaje 3: {2} ", ex.Message, ex2.Message, "Archivo no permitido!"))
                    End Try
                End Try
            Catch ex As Exception
                Dim _nex As New Exception(String.Format("Error al leer datos de fichero excel. Detalles: {0}", ex.Message))
                Console.WriteLine(_nex.Message)
                Throw _nex
            End Try

        End Function
#End Region

#Region "GetCSVFileData"
        ''' <summary>
        ''' Obtiene la información de un archivo csv. 
        ''' Poder leer un archivo csv, éste debe seguir unas reglas básicas:
        '''   1. La primera línea del archivo debe contener el nombre de las columnas del archivo (sin símbolos extraños ni espacios),
        '''   2. En ningún dato del archivo pueden existir comas (lo cual es bastante habitual en campos numéricos).
        ''' </summary>
        ''' <param name="CSVFilePath">String con el path completo del csv</param>
        ''' <returns>DataTable con los datos del csv</returns>
        Public Shared Function GetCSVFileData(CSVFilePath As String) As DataTable
            Dim dt As DataTable = Nothing
            Dim cn As OdbcConnection = Nothing
            Dim da As OdbcDataAdapter = Nothing
            Try
                ' The Schema.ini must be written before the connection opens, because the text
                ' driver reads it from the folder that Dbq names.
                CreateSchemaIniFile(CSVFilePath)
                Dim fi As New FileInfo(CSVFilePath)
                Dim dtCSVData As DataTable = Nothing
                ' Dbq points at the folder, and each file in it is exposed as a table.
                cn = New OdbcConnection("Driver={Microsoft Text Driver (*.txt; *.csv)}; Dbq=" & fi.Directory.FullName & ";Extensions=asc,csv,tab,txt;Persist Security Info=True")
                cn.Open()
                ' The file name is quoted in brackets, and any "]" is doubled so that a name such
                ' as "a]b.csv" remains one identifier.
                da = New OdbcDataAdapter(String.Format("SELECT * FROM [{0}]", fi.Name.Replace("]", "]]")), cn)
                ' The table name is the file name with its extension text removed wherever it
                ' occurs, so "datos.csv" becomes "datos".
                dtCSVData = New DataTable(fi.Name.Replace(fi.Extension, String.Empty))
                da.Fill(dtCSVData)
                cn.Close()
                Return dtCSVData
            Catch ex As Exception
                Dim nex As New Exception(String.Format("Error al leer datos del archivo csv. Detalles: {0}", ex.Message))
                Console.WriteLine(nex.Message)
                Throw nex
            Finally
                ' Runs on success and on failure alike; the connection is closed only if it is
                ' still open, and the connection and adapter are then disposed.
                If Not cn Is Nothing AndAlso cn.State = ConnectionState.Open Then
                    cn.Close()
                End If
                If Not cn Is Nothing Then
                    cn.Dispose()
                End If
                If Not da Is Nothing Then
                    da.Dispose()
                End If
            End Try
        End Function
        ''' <summary>
        ''' Crea el archivo de esquema para procesar fields
        ''' </summary>
        ''' <param name="csvFilePath">Ruta del archivo Schema.ini</param>
        ''' <remarks>Pongo valor por defecto para todos los campos pues no los usamos.</remarks>
        Private Shared Sub CreateSchemaIniFile(csvFilePath As String)
            Try
                'Si va con 69 hay que crear temporal, en caso de reutilización debe validarse si el caso es ese.
                Dim csvFileInfo As FileInfo = New FileInfo(csvFilePath)
                ' FileMode.Create overwrites any Schema.ini already in the folder, so only the
                ' section for this CSV remains in it.
                Using fs As FileStream = New FileStream(System.IO.Path.Combine(csvFileInfo.Directory.FullName, "Schema.ini"), FileMode.Create, FileAccess.Write)
                    Using sw As StreamWriter = New StreamWriter(fs)
                        ' The section header must match the CSV's file name for the driver to
                        ' apply these settings to that file.
                        sw.WriteLine(String.Format("[{0}]", csvFileInfo.Name))
                        ' The settings declare a header line, an ANSI character set and comma
                        ' delimiting, and give the first column as Text under the name uno.
                        sw.WriteLine("ColNameHeader=True")
                        sw.WriteLine("CharacterSet=ANSI")
                        sw.WriteLine("Format=Delimited(,)")
                        sw.WriteLine("Col1=uno Text")
                        sw.Close()
                    End Using
                    fs.Close()
                End Using
            Catch ex As Exception
                Dim nex As New Exception(String.Format("creando archivo schema.ini para importar datos del archivo csv. Detalles: {0}", ex.Message))
                Console.WriteLine(nex.Message)
                Throw nex
            End Try
        End Sub
        ''' <summary>
        ''' Follows the same flow as GetCSVFileData, but the Schema.ini also lists columns taken
        ''' from the FORMULARIO rows of the catalog's CC.
        ''' </summary>
        Public Shared Function GetCSVFileData69(CSVFilePath As String, ds As DataSet, Catalogo As String, A69 As String) As DataTable
            Dim dt As DataTable = Nothing
            Dim cn As OdbcConnection = Nothing
            Dim da As OdbcDataAdapter = Nothing
            Try
                'Si va con 69 hay que crear temporal, en caso de reutilización debe validarse si el caso es ese.
                CreateSchemaIniFile69(CSVFilePath, ds, Catalogo, A69)
                ' From here on the steps match GetCSVFileData: query the folder through the text
                ' driver and fill a table named after the file.
                Dim fi As New FileInfo(CSVFilePath)
                Dim dtCSVData As DataTable = Nothing
                cn = New OdbcConnection("Driver={Microsoft Text Driver (*.txt; *.csv)}; Dbq=" & fi.Directory.FullName & ";Extensions=asc,csv,tab,txt;Persist Security Info=True")
                cn.Open()
                da = New OdbcDataAdapter(String.Format("SELECT * FROM [{0}]", fi.Name.Replace("]", "]]")), cn)
                dtCSVData = New DataTable(fi.Name.Replace(fi.Extension, String.Empty))
                da.Fill(dtCSVData)
                cn.Close()
                Return dtCSVData
            Catch ex As Exception
                Dim nex As New Exception(String.Format("Error al leer datos del archivo csv. Detalles: {0}", ex.Message))
                Console.WriteLine(nex.Message)
                Throw nex
            Finally
                If Not cn Is Nothing AndAlso cn.State = ConnectionState.Open Then
                    cn.Close()
                End If
                If Not cn Is Nothing Then
                    cn.Dispose()
                End If
                If Not da Is Nothing Then
                    da.Dispose()
                End If
            End Try
        End Function
        ''' <summary>
        ''' Crea el archivo de esquema para procesar fields
        ''' </summary>
        ''' <param name="csvFilePath">Ruta del archivo Schema.ini</param>
        ''' <remarks>Pongo valor por defecto para todos los campos pues no los usamos.</remarks>
        Private Shared Sub CreateSchemaIniFile69(csvFilePath As String, ds As DataSet, Catalogo As String, A69 As String)
            Try
                'Si va con 69 hay que crear temporal, en caso de reutilización debe validarse si el caso es ese.
                Dim csvFileInfo As FileInfo = New FileInfo(csvFilePath)
                ' cc stays 0 when the catalog cannot be resolved, and in that case no extra Col
                ' entries are written.
                Dim cc As Integer = 0
                Using fs As FileStream = New FileStream(System.IO.Path.Combine(csvFileInfo.Directory.FullName, "Schema.ini"), FileMode.Create, FileAccess.Write)
                    Using sw As StreamWriter = New StreamWriter(fs)
                        sw.WriteLine(String.Format("[{0}]", csvFileInfo.Name))
                        sw.WriteLine("ColNameHeader=True")
                        sw.WriteLine("CharacterSet=ANSI")
                        sw.WriteLine("Format=Delimited(,)")
                        sw.WriteLine("Col1=uno Text")

                        ' The SERIES table is read before ds is checked, so ds must be non-null
                        ' and contain SERIES. Catalogo is placed inside a quoted filter literal,
                        ' so it must not contain a single quote.
                        Dim drSeries() As DataRow = ds.Tables("SERIES").Select(String.Format("CATALOGO='{0}'", Catalogo))
                        If drSeries.Length > 0 Then
                            If Not ds Is Nothing AndAlso ds.Tables.Contains("CATALOGOS") AndAlso ds.Tables("CATALOGOS").Rows.Count > 0 Then
                                ' CC is taken from the first CATALOGOS row whose CATALOGO matches
                                ' the series. If no row matches, the index (0) throws, and the
                                ' handler wraps the error.
                                cc = Convert.ToInt32(ds.Tables("CATALOGOS").Select(String.Format("CATALOGO='{0}'", drSeries(0)("CATALOGO")))(0)("CC"))
                                If Not ds Is Nothing AndAlso ds.Tables.Contains("FORMULARIO") AndAlso ds.Tables("FORMULARIO").Rows.Count > 0 Then
                                    ' One Col entry is written per FORMULARIO row with that CC.
                                    ' For example, three matching rows give Col1 to Col3 as CiTxT,
                                    ' and A69 "SI" adds Col4; the loop's Col1 follows the Col1
                                    ' line written earlier.
                                    Dim drf() As DataRow = ds.Tables("FORMULARIO").Select(String.Format("CC={0}", cc))
                                    For i As Integer = 1 To drf.Length
                                        sw.WriteLine(String.Format("Col{0}=CiTxT", i))
                                    Next
                                    ' The comparison is exact and case-sensitive, so only "SI"
                                    ' adds the extra column.
                                    If A69 = "SI" Then
                                        sw.WriteLine(String.Format("Col{0}=CiTxT", drf.Length + 1))
                                    End If
                                End If
                            End If
                        End If

                        sw.Close()
                    End Using
                    fs.Close()
                End Using
            Catch ex As Exception
                Dim nex As New Exception(String.Format("creando archivo schema.ini para importar datos del archivo csv. Detalles: {0}", ex.Message))
                Console.WriteLine(nex.Message)
                Throw nex
            End Try
        End Sub


        ''' <summary>
        ''' Same flow as GetCSVFileData, except that the Schema.ini lists one column for each
        ''' FORMULARIO row, with no catalog filtering.
        ''' </summary>
        Public Shared Function GetCSVFileData69Local(CSVFilePath As String, ds As DataSet) As DataTable
            Dim dt As DataTable = Nothing
            Dim cn As OdbcConnection = Nothing
            Dim da As OdbcDataAdapter = Nothing
            Try
                'Si va con 69 hay que crear temporal, en caso de reutilización debe validarse si el caso es ese.
                CreateSchemaIniFile69Local(CSVFilePath, ds)
                Dim fi As New FileInfo(CSVFilePath)
                Dim dtCSVData As DataTable = Nothing
                cn = New OdbcConnection("Driver={Microsoft Text Driver (*.txt; *.csv)}; Dbq=" & fi.Directory.FullName & ";Extensions=asc,csv,tab,txt;Persist Security Info=True")
                cn.Open()
                da = New OdbcDataAdapter(String.Format("SELECT * FROM [{0}]", fi.Name.Replace("]", "]]")), cn)
                dtCSVData = New DataTable(fi.Name.Replace(fi.Extension, String.Empty))
                da.Fill(dtCSVData)
                cn.Close()
                Return dtCSVData
            Catch ex As Exception
                Dim nex As New Exception(String.Format("Error al leer datos del archivo csv. Detalles: {0}", ex.Message))
                Console.WriteLine(nex.Message)
                Throw nex
            Finally
                If Not cn Is Nothing AndAlso cn.State = ConnectionState.Open Then
                    cn.Close()
                End If
                If Not cn Is Nothing Then
                    cn.Dispose()
                End If
                If Not da Is Nothing Then
                    da.Dispose()
                End If
            End Try
        End Function
        ''' <summary>
        ''' Crea el archivo de esquema para procesar fields
        ''' </summary>
        ''' <param name="csvFilePath">Ruta del archivo Schema.ini</param>
        ''' <remarks>Pongo valor por defecto para todos los campos pues no los usamos.</remarks>
        Private Shared Sub CreateSchemaIniFile69Local(csvFilePath As String, ds As DataSet)
            Try
                'Si va con 69 hay que crear temporal, en caso de reutilización debe validarse si el caso es ese.
                Dim csvFileInfo As FileInfo = New FileInfo(csvFilePath)
                Using fs As FileStream = New FileStream(System.IO.Path.Combine(csvFileInfo.Directory.FullName, "Schema.ini"), FileMode.Create, FileAccess.Write)
                    Using sw As StreamWriter = New StreamWriter(fs)
                        sw.WriteLine(String.Format("[{0}]", csvFileInfo.Name))
                        sw.WriteLine("ColNameHeader=True")
                        sw.WriteLine("CharacterSet=ANSI")
                        sw.WriteLine("Format=Delimited(,)")
                        sw.WriteLine("Col1=uno Text")

                        ' ds must contain FORMULARIO. With zero rows only the fixed header lines
                        ' are written; with five rows, Col1 to Col5 follow them.
                        For cont As Integer = 1 To ds.Tables("FORMULARIO").Rows.Count
                            sw.WriteLine(String.Format("Col{0}=CiTxT", cont))
                        Next

                        sw.Close()
                    End Using
                    fs.Close()
                End Using
            Catch ex As Exception
                Dim nex As New Exception(String.Format("creando archivo schema.ini para importar datos del archivo csv. Detalles: {0}", ex.Message))
                Console.WriteLine(nex.Message)
                Throw nex
            End Try
        End Sub

        ''' <summary>
        ''' Builds the columns from the DataSet tables, then parses the CSV by hand: it removes tabs
        ''' from the file, skips down to a marker line, pads with empty rows and splits each
        ''' remaining line on commas.
        ''' </summary>
        Public Shared Function GetCSVFile69New(CSVFilePath As String, ds As DataSet, Catalogo As String, A69 As String) As DataTable
            Dim dt As DataTable
            Dim cc As Integer
            Dim nf As Integer
            Dim sr As StreamReader = Nothing

            Try
                dt = New DataTable()

                nf = 0
                cc = 0
                ' ds must contain SERIES. If no row matches Catalogo, no columns are built, and
                ' each data line then adds an empty row.
                Dim drSerie() As DataRow = ds.Tables("SERIES").Select(String.Format("CATALOGO='{0}'", Catalogo))

                Dim drr As DataRow

                If drSerie.Length > 0 Then
                    ' A copy of FORMULARIO is used so that the deletions below do not alter the
                    ' caller's DataSet.
                    Dim otb As DataTable = ds.Tables("FORMULARIO").Copy()
                    If Not (ds Is Nothing) Then
                        If ds.Tables.Contains("CATALOGOS") AndAlso ds.Tables("CATALOGOS").Rows.Count > 0 Then
                            If Not (ds Is Nothing) Then
                                ' cc and nf come from the first SITUACION row for the catalog;
                                ' when SITUACION is missing or empty, both stay 0.
                                If ds.Tables.Contains("SITUACION") AndAlso ds.Tables("SITUACION").Rows.Count > 0 Then
                                    Dim drSituacion() As DataRow = ds.Tables("SITUACION").Select(String.Format("CATALOGO='{0}'", drSerie(0)("CATALOGO")))
                                    cc = Convert.ToInt32(drSituacion(0)("CC"))
                                    nf = Convert.ToInt32(drSituacion(0)("NF"))
                                End If
                            End If

                            ' Walks backwards so that deleting a row does not shift the rows still
                            ' to visit. A row is kept only when its CC text equals the series
                            ' CATALOGO and its NSE is not "TE".
                            For i As Integer = otb.Rows.Count - 1 To 0 Step -1
                                drr = otb.Rows(i)
                                If drr("CC").ToString() <> drSerie(0)("CATALOGO") Or drr("NSE").ToString() = "TE" Then
                                    drr.Delete()
                                End If
                            Next
                            ' AcceptChanges removes the deleted rows physically, so the loop over
                            ' otb.Rows below sees only the kept rows.
                            otb.AcceptChanges()

                            'ordena por NSE
                            Dim otb1 As DataTable = ds.Tables("FORMULARIO").Clone()

                            ' NSE is replaced by an Int32 column so the sort is numeric: "10"
                            ' comes after "9" instead of between "1" and "2".
                            otb1.Columns.Remove(otb1.Columns("NSE"))
                            otb1.Columns.Add("NSE", System.Type.GetType("System.Int32"))

                            Dim newRow As DataRow

                            For Each formRow As DataRow In otb.Rows()
                                newRow = otb1.NewRow()
                                formRow("NSE") = Convert.ToInt32(formRow("NSE"))
                                newRow = formRow
                                ' ImportRow copies values by column name into otb1, where NSE is
                                ' now an integer.
                                otb1.ImportRow(newRow)
                            Next
                            otb1.DefaultView.Sort = "NSE"
                            ' ToTable materializes the sorted view, so otb1 holds its rows in NSE
                            ' order.
                            otb1 = otb1.DefaultView.ToTable()

                            If otb1 IsNot Nothing AndAlso otb1.Rows.Count > 0 Then
                                Dim dra As DataRow() = otb1.[Select]("VISIBLE <> 'N'")
                                ' cc-1 placeholder columns come before the field columns; cc = 3
                                ' adds campo_1 and campo_2, and cc of 0 or 1 adds none.
                                If cc > 1 Then
                                    For i As Integer = 1 To cc - 1
                                        dt.Columns.Add(String.Format("campo_{0}", i))
                                    Next
                                End If
                                For Each visibleRow As DataRow In dra
                                    ' Only visible rows whose TR is "TE" or empty become columns,
                                    ' named by P12, in NSE order; two rows with the same P12 make
                                    ' Columns.Add throw.
                                    If visibleRow("TR").ToString() = "TE" Or visibleRow("TR").ToString() = String.Empty Then
                                        dt.Columns.Add(visibleRow("P12").ToString())
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If

                'LEER DESDE AQUI
                sr = New StreamReader(CSVFilePath, Encoding.Default)
                ' Removes every tab and writes the text back to the same path, so the caller's CSV
                ' file is changed on disk before parsing starts.
                Dim csvore As String = Regex.Replace(sr.ReadToEnd(), "\t", String.Empty)
                sr.Close()
                sr.Dispose()
                File.WriteAllText(CSVFilePath, csvore, Encoding.Default)

                sr = New StreamReader(CSVFilePath, Encoding.Default)
                Dim vacio As Boolean = False
                ' Skips lines up to and including the first one containing "CLASIFICACIÓN:". If
                ' the marker is missing, ReadLine returns Nothing at the end of the file, and
                ' calling ToString on it throws; the handler then wraps that error.
                While vacio = False
                    If sr.ReadLine().ToString().Contains("CLASIFICACIÓN:") Then
                        vacio = True
                    End If
                End While

                'ESTO ES SOLO PARA RELLENAR LAS FILAS
                If nf > 1 Then

                    For j As Integer = 1 To nf
                        Dim newRow As DataRow = dt.NewRow()
                        dt.Rows.Add(newRow)
                    Next
                End If
                While Not sr.EndOfStream
                    ' The split is a plain comma split with no quote handling, so a value that
                    ' contains a comma spreads over two columns.
                    Dim rows() As String = Regex.Split(sr.ReadLine(), ",")
                    Dim newRow As DataRow = dt.NewRow()
                    For i As Integer = 0 To dt.Columns.Count - 1
                        ' A line with exactly as many fields as columns is copied whole. Otherwise
                        ' only the first fields that fit are copied: with five columns, "a,b,c"
                        ' fills three and leaves two DBNull, and a seven-field line drops its last
                        ' two.
                        If rows.Length = dt.Columns.Count Then
                            newRow(i) = rows(i)
                        Else
                            If i <= rows.Length - 1 Then newRow(i) = rows(i)
                        End If
                    Next

                    ' Every line adds a row, including blank ones.
                    dt.Rows.Add(newRow)
                End While

                sr.Close()
                sr.Dispose()


                Return dt
            Catch ex As Exception
                Dim nex As New Exception([String].Format("Error al leer datos del archivo csv. Detalles: {0}", ex.Message))
                Console.WriteLine(nex.Message)
                Throw nex
            Finally
                ' Disposes the reader again if an exception occurred before the explicit close.
                If Not sr Is Nothing Then sr.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Reads a pipe-delimited file whose first line names the columns; double quotes are
        ''' removed from the header names only, not from the data.
        ''' </summary>
        Public Shared Function GetCSVFile69NewLocal(CSVFilePath As String) As DataTable
            Dim dt As DataTable
            Dim sr As StreamReader = Nothing

            Try
                dt = New DataTable()

                sr = New StreamReader(CSVFilePath, Encoding.Default)
                ' An empty file makes ReadLine return Nothing, so Split throws, and the handler
                ' wraps that error.
                Dim headers() As String = sr.ReadLine().Split("|"c)
                For Each column As String In headers
                    dt.Columns.Add(column.Replace("""", String.Empty))
                Next

                While Not sr.EndOfStream
                    ' Fields are placed by position under the same rule as GetCSVFile69New: extra
                    ' fields are dropped and missing ones are left DBNull.
                    Dim rows() As String = sr.ReadLine().Split("|"c)
                    Dim newRow As DataRow = dt.NewRow()
                    For i As Integer = 0 To dt.Columns.Count - 1
                        If rows.Length = dt.Columns.Count Then
                            newRow(i) = rows(i)
                        Else
                            If i <= rows.Length - 1 Then newRow(i) = rows(i)
                        End If
                    Next
                    dt.Rows.Add(newRow)
                End While

                sr.Close()
                sr.Dispose()


                Return dt
            Catch ex As Exception
                Dim nex As New Exception([String].Format("Error al leer datos del archivo csv. Detalles: {0}", ex.Message))
                Console.WriteLine(nex.Message)
                Throw nex
            Finally
                If Not sr Is Nothing Then sr.Dispose()
            End Try
        End Function


        Public Shared Function GetDataOfExcel(FileName As String)
            Dim dsExcel As New System.Data.DataSet
            Dim excelWorkbook As DevExpress.Spreadsheet.Workbook = Nothing
            Try
                excelWorkbook = New DevExpress.Spreadsheet.Workbook()
                ' FileShare.ReadWrite lets the file be read while another program holds it open
                ' for writing.
                Using stream As FileStream = New FileStream(FileName, System.IO.FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    ' The stream is always loaded as Xlsx, whatever the file's extension.
                    excelWorkbook.LoadDocument(stream, DevExpress.Spreadsheet.DocumentFormat.Xlsx)
                    For i = 0 To excelWorkbook.Worksheets.Count - 1
                        ' LastUsedIndex is zero-based, so both loops run inclusive up to it.
                        Dim lastRowIndex = excelWorkbook.Worksheets(i).Rows.LastUsedIndex
                        Dim lastColumnIndex = excelWorkbook.Worksheets(i).Columns.LastUsedIndex
                        Dim dt As DataTable
                        dt = New DataTable(excelWorkbook.Worksheets(i).Name)
                        Dim columnName As String = String.Empty
                        For iColums = 0 To lastColumnIndex
                            ' Header names come from row 0. TextValue is Nothing for a cell that
                            ' holds no text, so such a column is named "columna_N"; a number in
                            ' the third column's header gives "columna_2".
                            columnName = excelWorkbook.Worksheets(i).Columns(iColums).Item(0).Value.TextValue
                            dt.Columns.Add(IIf(Not columnName Is Nothing, columnName, String.Format("columna_{0}", iColums)))
                        Next
                        ' Data starts at row 1, so the header row is never added as data.
                        For iRows = 1 To lastRowIndex
                            Dim prototype As DataRow
                            prototype = dt.NewRow()
                            For vCols = 0 To lastColumnIndex
                                prototype(vCols) = excelWorkbook.Worksheets(i).Columns(vCols).Item(iRows).Value
                            Next
                            dt.Rows.Add(prototype)
                        Next
                        dsExcel.Tables.Add(dt)
                    Next
                    ' The return happens inside Using and Try, so the stream is closed and the
                    ' Finally block disposes the workbook before the caller receives the DataSet.
                    Return dsExcel
                End Using

            Catch ex As Exception
                Throw New Exception(String.Format("Error al leer datos del archivo Exel. Detalles: {0}", ex.Message))
            Finally
                excelWorkbook.Dispose()
            End Try

        End Function
#End Region

#Region "ExportReportToExcelToTable"
        ''' <summary>
        ''' Writes a report's rows to a workbook as one Excel table and returns the workbook's full name. The workbook
        ''' stands in Config.DirectoryName (created when missing) and is named after Config.FileName, the company's RFC,
        ''' the filter text and the period that the parameters named by ParameterNameStartDate/EndDate hold; an existing
        ''' file of that name is replaced. Progress goes to CallBack when one is given. No rows write no file.
        ''' </summary>
        Public Shared Function ExportReportToExcelToTable(CallBack As BackgroundTask.CLS_BackgroundCallBack, Config As CLS_ConfigExportExcel, Data As DataTable) As String
            If Config Is Nothing Then Throw New ArgumentNullException(NameOf(Config))
            ' Nothing or an empty table returns an empty string without creating a folder or a
            ' file.
            If Data Is Nothing OrElse Data.Rows.Count = 0 Then Return String.Empty

            Dim nameParts As New List(Of String)
            ' The name parts are joined with "_": for example "Ventas", a filter "Norte" and a
            ' period "Q1" give "Ventas_Norte_Q1". A blank FileName falls back to "Reporte", and
            ' blank RFC or filter parts are left out.
            nameParts.Add(If(String.IsNullOrWhiteSpace(Config.FileName), "Reporte", Config.FileName.Trim()))
            If Not String.IsNullOrWhiteSpace(Config.RFCCompany) Then nameParts.Add(Config.RFCCompany.Trim())
            If Not String.IsNullOrWhiteSpace(Config.TextFilter) Then nameParts.Add(Config.TextFilter.Trim())
            Dim period As String = PeriodText(Config, Config.ParameterNameStartDate)
            Dim periodEnd As String = PeriodText(Config, Config.ParameterNameEndDate)
            ' Both bounds present and different give "start-end", and equal bounds appear once.
            ' When only the end is present, the next line uses it, and when neither is present no
            ' period part is added.
            If period <> String.Empty AndAlso periodEnd <> String.Empty AndAlso periodEnd <> period Then period &= "-" & periodEnd
            If period = String.Empty Then period = periodEnd
            If period <> String.Empty Then nameParts.Add(period)
            Dim name As String = String.Join("_", nameParts)
            ' Characters that a file name cannot contain become "-", so a filter "Norte/Sur" is
            ' written as "Norte-Sur".
            For Each c As Char In Path.GetInvalidFileNameChars()
                name = name.Replace(c, "-"c)
            Next

            ' A blank DirectoryName writes into the process's current directory.
            Dim folder As String = If(String.IsNullOrWhiteSpace(Config.DirectoryName), Directory.GetCurrentDirectory(), Config.DirectoryName)
            If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
            Dim fullName As String = Path.Combine(folder, name & ".xlsx")

            ' Progress is reported only when a callback is given, using the custom step
            ' "PROGRESS2".
            If CallBack IsNot Nothing Then CallBack.FireEvent(New BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS2", .StrValue = "Guardando información en disco"})
            Using workbook As New XLWorkbook()
                Dim sheetName As String = If(String.IsNullOrWhiteSpace(Config.TextFilter), "Reporte", Config.TextFilter.Trim())
                ' These are the characters Excel forbids in sheet names; the next line enforces
                ' Excel's 31-character limit on sheet names.
                For Each c As Char In New Char() {":"c, "\"c, "/"c, "?"c, "*"c, "["c, "]"c}
                    sheetName = sheetName.Replace(c, "-"c)
                Next
                If sheetName.Length > 31 Then sheetName = sheetName.Substring(0, 31)
                Dim sheet As IXLWorksheet = workbook.Worksheets.Add(sheetName)
                ' Inserts the rows as an Excel table named "Reporte", with the column names
                ' written as the header row.
                sheet.Cell(1, 1).InsertTable(Data, "Reporte", True)
                sheet.Columns().AdjustToContents()
                ' Any file with the same name is deleted before saving, so the result always
                ' replaces it.
                If File.Exists(fullName) Then File.Delete(fullName)
                workbook.SaveAs(fullName)
            End Using
            Return fullName
        End Function

        ''' <summary>The date that the named parameter holds, as yyyyMMdd, or its text; empty when it holds none.</summary>
        Private Shared Function PeriodText(Config As CLS_ConfigExportExcel, ParameterName As String) As String
            ' Checking ContainsKey first means a missing parameter yields an empty string instead
            ' of a lookup error.
            If Config.Parameters Is Nothing OrElse String.IsNullOrEmpty(ParameterName) OrElse Not Config.Parameters.ContainsKey(ParameterName) Then Return String.Empty
            Dim value As Object = Config.Parameters(ParameterName)
            If value Is Nothing OrElse value Is DBNull.Value Then Return String.Empty
            ' A Date is formatted as yyyyMMdd so it contains no separators in the file name; any
            ' other value uses its ToString text.
            If TypeOf value Is Date Then Return CDate(value).ToString("yyyyMMdd")
            Return value.ToString()
        End Function
#End Region
    End Class

End Namespace
