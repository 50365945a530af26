' Imports the rows of an .xls sheet into an in-memory table shown in a grid, checking each row's
' client against the database, then turns the same sheet into saved invoice operations. Load
' builds the table and binds it to the grid before anything else, so CreateTable has to run before
' CargarDatos and before either button is used. ImportarDatos picks a file and skips it if its
' path is already in the table. ImportData fills rows and enables the generate button unless a
' client lookup fails or an exception occurs. The generate button takes the first row's file path,
' rereads that file in GenerarOperaciones, saves one operation per group of rows and then empties
' the grid table.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.BusinessLayer


Public NotInheritable Class ExcelImportForm
    Inherits eBookGeneralRibbonForm
    Private DtDetalles As DataTable
    Private Listado As List(Of CLS_OperacionInfo)
    ''' <summary>
    ''' The grid's only data table: CreateTable creates it, CargarDatos binds it once, ImportData
    ''' adds rows to it and generation clears it, so putting a new table here would leave the grid
    ''' showing the old one.
    ''' </summary>
    Private dt As DataTable

#Region "Método Constructor de la Clase"
    '''<summary>
    ''' 
    ''' Método Constructor de la Clase
    ''' 
    '''</summary>
    ''' 
#End Region
    Public Sub New()

        MyBase.New()
        InitializeComponent()
    End Sub

#Region "Eventos del Formulario"
    '''<summary>
    ''' 
    ''' Evento Load del Formulario
    ''' 
    '''</summary>
    ''' <param name="sender">Control que disparó el Evento</param>
    ''' <param name="e">Argumentos</param>
    ''' 
#End Region
    Private Sub ExcelImportForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'Disable Button
            BtnGenerarXML.Enabled = False

            ' CreateTable must run first, because CargarDatos binds whatever dt holds and the
            ' import code calls dt.Select and dt.NewRow on it.
            CreateTable()
            CargarDatos()
            FormLauncher.LoadGridLayout(Me, GridView1)
        Catch ex As Exception
            MessageBox.Show("Error al cargar información  " + ex.Message)
        End Try
    End Sub

    Private Sub ExcelImportForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        FormLauncher.SaveGridLayout(Me, GridView1)
    End Sub

#Region "Evento Click Boton Importar"
    '''<summary>
    ''' 
    ''' Evento Click del Botón Importar
    ''' 
    '''</summary>
    ''' <param name="sender">Control que disparó el Evento</param>
    ''' <param name="e">Argumentos</param>
    ''' 
#End Region
    Private Sub BtnImportar_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BtnImportar.ItemClick
        Me.Cursor = Cursors.WaitCursor
        ' Lets the wait cursor paint before the file dialog and the import block the UI thread.
        Application.DoEvents()
        Try
            ImportarDatos()
            GridView1.OptionsView.ShowGroupPanel = True
            ' Runs after every import attempt, even a cancelled or failed one, because
            ' ImportarDatos and ImportData catch their own errors.
            GridView1.Columns("Folio").GroupIndex = 1
        Catch ex As Exception
            MessageBox.Show("Error al cargar archivo Excel  " + ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub BtnGenerarXML_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles BtnGenerarXML.ItemClick
        Dim Tabla As DataTable
        Dim Pendiente As String
        Me.Cursor = Cursors.WaitCursor
        Try
            ' DataSource is the dt bound in CargarDatos, so Tabla holds every imported row,
            ' possibly from several files.
            Tabla = Grid.DataSource
            If Not Tabla Is Nothing Then
                If Tabla.Rows.Count > 0 Then
                    ' Only the first row's file path is passed on, while the clear below empties
                    ' the rows of every file.
                    Pendiente = Tabla.Rows(0).Item("ImportadoDesde").ToString
                    ' GenerarOperaciones rereads the file from disk rather than using the grid
                    ' rows, so the file must still exist; errors thrown there reach the catch
                    ' below and leave dt and the button unchanged.
                    GenerarOperaciones(Pendiente)
                    MessageBox.Show("El archivo cambio al estado [Pendiente] y no se podrá seguir operando hasta que se envie o se cancele.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The grid's table is emptied, still bound for the next import, and the button stays
                    ' off until a file is imported again.
                    dt.Clear()
                    BtnGenerarXML.Enabled = False
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Error al Guardar Factura de ingreso." & ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub CargarDatos()
        Try
            Grid.DataSource = dt
        Catch ex As Exception
            MessageBox.Show("Error al importar la información de AeInventory" & ex.Message)
        End Try
    End Sub

    Private Sub ImportarDatos()
        Dim archivos() As String
        Dim indice As Integer
        Dim ofd As OpenFileDialog

        Try
            ofd = New OpenFileDialog
            ofd.Filter = "XLS Files|*.xls"
            ofd.Multiselect = False

            If ofd.ShowDialog = DialogResult.OK Then
                ' Multiselect is off, so FileNames holds a single path and the loop runs once.
                archivos = ofd.FileNames
                For indice = 0 To archivos.Length - 1
                    Dim Origen As String = archivos(indice)
                    Dim filtro As String
                    ' Matches any row whose stored path contains this path. Quotes are doubled so
                    ' a path with an apostrophe stays inside the string literal. A match skips the
                    ' file without any message.
                    filtro = String.Format("[{0}] LIKE '%{1}%'", "ImportadoDesde", Origen.Replace("'", "''"))
                    If dt.Select(filtro).Length = 0 Then
                        ImportData(Origen)
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("Error seleccionar archivo excel " + ex.Message)
        End Try
    End Sub

    Private Sub ImportData(ByVal File As String)
        Dim ClienteDao As New CLS_ClienteDAO
        Dim Cliente As CLS_ClienteInfo = Nothing
        Dim DtGrid As DataRow = Nothing
        Dim DtExcel As DataTable
        Dim indice As Integer = 1
        Dim DSL As DataSet = Nothing
        Dim Dtr As DataRow

        Try

            ' Only the first table is read; a Nothing result or one with no tables adds no rows
            ' but still reaches the enable step below.
            DSL = CLS_Excel.GetExcelData(File)

            If Not DSL Is Nothing Then
                If DSL.Tables.Count > 0 Then
                    DtExcel = DSL.Tables(0)

                    For Each DtRow As DataRow In DtExcel.Rows

                        Dtr = DtRow
                        ' Only rows whose column 6 is numeric are imported; other rows are skipped
                        ' but still counted in indice, so the row number in messages counts every
                        ' data row from 1.
                        If IsNumeric(Dtr.Item(6)) Then
                            ' The first lookup uses only the trimmed RFC in column 7 and supplies
                            ' NombreReceptor.
                            Cliente = ClienteDao.GetClienteByRfc(Dtr.Item(7).ToString.Trim)
                            If Not Cliente Is Nothing Then

                                DtGrid = dt.NewRow

                                DtGrid.Item("ImportadoDesde") = File
                                DtGrid.Item("Rfc") = ValidaCampo(Dtr.Item(7).ToString)
                                DtGrid.Item("NombreReceptor") = Cliente.NombreComercial
                                ' Val reads the leading number of the text as a Double and gives 0
                                ' for empty text, so "16" becomes 16 and "" becomes 0.
                                DtGrid.Item("TasaIva") = Val(ValidaCampo(Dtr.Item(10).ToString))
                                DtGrid.Item("TotalIva") = Val(ValidaCampo(Dtr.Item(13).ToString))
                                DtGrid.Item("Subtotal") = Val(ValidaCampo(Dtr.Item(14).ToString))
                                ' Empty cells stay DBNull. The column is Double, so folio text
                                ' that is not a number fails conversion here, and the catch then
                                ' closes the form.
                                DtGrid.Item("Folio") = If(IsDBNull(Dtr.Item(0)), DBNull.Value, ValidaCampo(Dtr.Item(0).ToString))
                                DtGrid.Item("UUID") = ValidaCampo(Dtr.Item(18).ToString)
                                DtGrid.Item("Total") = Val(ValidaCampo(Dtr.Item(20).ToString))
                                ' The row is added before the second check, so a row that fails
                                ' that check stays in the grid.
                                dt.Rows.Add(DtGrid)

                                Dim ClienteBAL As New CLS_ClienteBAL

                                ' The second lookup needs the RFC and the document number in
                                ' column 6 to match together.
                                Cliente = ClienteBAL.GetClienteByRfcNum_Doc(Dtr.Item(7), Dtr.Item(6))

                                If Cliente Is Nothing Then
                                    MessageBox.Show("Fila " & indice & ":No se encontró Cliente con Número de Documento - " & Dtr.Item(6) & " ,con RFC - " & Dtr.Item(7) & "  en BD Minetra.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    BtnGenerarXML.Enabled = False
                                    ' Stops at the first failing row, leaving the earlier rows in
                                    ' dt; since this file's path is now in dt, choosing the same
                                    ' file again is skipped by the filter in ImportarDatos.
                                    Exit Sub
                                End If

                            Else
                                MessageBox.Show("Fila " & indice & ":No se encontró Cliente con RFC - " & Dtr.Item(7) & "  en BD Minetra.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                BtnGenerarXML.Enabled = False
                                Exit Sub
                            End If
                        End If

                        indice = indice + 1

                    Next

                End If
            End If

            ' Reached when the loop finishes or the sheet had no table.
            BtnGenerarXML.Enabled = True

        Catch ex As Exception

            ' With no row built yet, only the exception text is shown; in both cases the form then
            ' closes.
            If DtGrid Is Nothing Then
                MessageBox.Show("Error al Importar Excel " & ex.Message)
            Else
                MessageBox.Show("Error al Importar Excel, fila " & (Val(DtGrid.Item(0).ToString) + 1) & ", Folio " & DtGrid.Item(2).ToString & ", UUID " & DtGrid.Item(3).ToString & " " & ex.Message)
            End If
            Close()
        End Try

    End Sub

    Private Sub CreateTable()
        Try

            ' This local table shadows the field until the assignment at the end.
            Dim dt As New DataTable("DtExcel")
            Dim dc As DataColumn
            dc = New DataColumn("ID", GetType(System.Int32))
            ' Uses the default seed of 0 and step of 1, so rows get IDs 0, 1, 2 in the order they
            ' are added.
            dc.AutoIncrement = True
            dt.Columns.Add(dc)

            dc = New DataColumn("ImportadoDesde", GetType(System.String))
            dt.Columns.Add(dc)
            dc = New DataColumn("Rfc", GetType(System.String))
            dt.Columns.Add(dc)
            dc = New DataColumn("NombreReceptor", GetType(System.String))
            dt.Columns.Add(dc)
            dc = New DataColumn("Pais", GetType(System.String))
            dt.Columns.Add(dc)
            dc = New DataColumn("TotalIva", GetType(System.Double))
            dt.Columns.Add(dc)
            dc = New DataColumn("Subtotal", GetType(System.Double))
            dt.Columns.Add(dc)
            ' Folio is Double, so the grid groups folios in numeric order.
            dc = New DataColumn("Folio", GetType(System.Double))
            dt.Columns.Add(dc)
            dc = New DataColumn("UUID", GetType(System.String))
            dt.Columns.Add(dc)
            dc = New DataColumn("Total", GetType(System.Double))
            dt.Columns.Add(dc)
            dc = New DataColumn("TasaIva", GetType(System.Double))
            dt.Columns.Add(dc)
            ' The field is set only after every column is added, so a failure above leaves it
            ' Nothing and later Select calls on it would throw.
            Me.dt = dt
        Catch ex As Exception

            MessageBox.Show("Error al crear la Tabla" + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rereads the sheet and saves one operation for each group of rows that share their column 0
    ''' value. Header fields come from the group's first row and detail lines from every row in the
    ''' group. Each saved invoice's header row then gets Estatus '0'.
    ''' </summary>
    Private Function GenerarOperaciones(ByVal Archivo As String) As Integer
        Dim Renglones() As DataRow
        Dim Operacion As CLS_OperacionInfo
        Dim DSL As DataSet
        Dim IdOperacion As Integer
        Dim Resultado As Integer
        Dim Tabla As DataTable = Nothing

        Try
            DSL = CLS_Excel.GetExcelData(Archivo)
            If Not DSL Is Nothing Then
                If DSL.Tables.Count > 0 Then
                    Tabla = DSL.Tables(0)
                    ' Procesado marks rows already used by a group; a sheet that already has a
                    ' column with this name makes this Add throw.
                    Tabla.Columns.Add("Procesado", GetType(Integer))
                    If Not Tabla.Columns.Contains("IdOperacion") Then
                        Tabla.Columns.Add("IdOperacion", GetType(String))
                    End If
                End If
            End If

            ' If the file gave no table, Tabla is Nothing and this loop throws; the caller reports
            ' the error.
            For Each Fila As DataRow In Tabla.Rows
                Fila("Procesado") = 0
                If Tabla.Columns.Contains("IdOperacion") Then
                    ' Overwrites IdOperacion with the trimmed text of column 0 on every row, even
                    ' if the sheet had its own column of that name.
                    Fila("IdOperacion") = Fila(0).ToString.Trim
                End If
            Next

            For Each Fila As DataRow In Tabla.Rows
                If Fila("Procesado") = 0 Then
                    ' The sheet needs a column named Id; without it this line throws.
                    If IsNumeric(Fila("Id")) Then
                        IdOperacion = CInt(Fila("IdOperacion"))
                        ' Rows whose column 0 reads 5, 5 and 6 form the groups {5, 5} and {6}. The
                        ' select compares text, so column 0 must hold the integer's plain form
                        ' ("5", not "05") or Renglones comes back empty and Renglones(0) throws.
                        Renglones = Tabla.Select(String.Format("IdOperacion = '{0}'", IdOperacion))
                        Dim OperacionBAL As New CLS_OperacionBAL
                        Dim Detalle As CLS_OperacionDetalleInfo
                        Dim Serie As CLS_SerieInfo
                        Dim ClienteBAL As CLS_ClienteBAL
                        Dim IdFactura As Integer
                        Dim TablaEncabezado As String

                        Try
                            Operacion = New CLS_OperacionInfo
                            Operacion.FechaFactura = DateTime.Now
                            ' Header values come from the group's first row, with the fixed text
                            ' used when a cell is empty.
                            Operacion.FormaPago = IIf(Not IsDBNull(Renglones(0)(3)), Renglones(0)(3).ToString, "PAGO EN UNA SOLA EXHIBICION")
                            Operacion.CondicionesPago = IIf(Not IsDBNull(Renglones(0)(4)), Renglones(0)(4).ToString, "CONTADO")
                            Operacion.MetodoPago = IIf(Not IsDBNull(Renglones(0)(5)), Renglones(0)(5).ToString, "NO IDENTIFICADO")
                            Operacion.MotivoDescuento = String.Empty
                            Operacion.Moneda = IIf(Not IsDBNull(Renglones(0)(8)), Renglones(0)(8).ToString, "MXN")
                            Operacion.Paridad = IIf(Not IsDBNull(Renglones(0)(9)), Renglones(0)(9).ToString, "0")
                            Operacion.NumeroOrden = "0"
                            Operacion.NumeroRemision = "0"
                            ClienteBAL = New CLS_ClienteBAL
                            ' CStr needs non-empty cells in columns 7 and 6.
                            Operacion.Receptor = ClienteBAL.GetClienteByRfcNum_Doc(CStr(Renglones(0)(7)), CStr(Renglones(0)(6)))
                            Dim SucursalBAL As New CLS_SucursalBAL
                            Operacion.Sucursal = SucursalBAL.GetSucursal(CInt(Renglones(0)(2)))
                            If Operacion.Sucursal Is Nothing Then
                                MessageBox.Show("No existe la sucursal " & Renglones(0)(2) & " registrada.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                ' After its own message this throws, so the caller shows a second
                                ' error message as well.
                                Throw New Exception
                            End If
                            Operacion.Subtotal = IIf(Not IsDBNull(Renglones(0)(10)), Renglones(0)(10).ToString, "0")
                            Operacion.DescuentoImporte = IIf(Not IsDBNull(Renglones(0)(11)), Renglones(0)(11).ToString, "0")
                            Operacion.TasaIva = IIf(Not IsDBNull(Renglones(0)(12)), Renglones(0)(12).ToString, "0")
                            Operacion.TotalIva = IIf(Not IsDBNull(Renglones(0)(13)), Renglones(0)(13).ToString, "0")
                            Operacion.TotalImporte = IIf(Not IsDBNull(Renglones(0)(14)), Renglones(0)(14).ToString, "0")

                            For Each Renglon As DataRow In Renglones
                                Detalle = New CLS_OperacionDetalleInfo
                                Detalle.Cantidad = IIf(Not IsDBNull(Renglon(15)), Renglon(15).ToString, "0")
                                Detalle.Unidades = IIf(Not IsDBNull(Renglon(16)), Renglon(16).ToString, "0")
                                Detalle.Identificacion = IIf(Not IsDBNull(Renglon(17)), Renglon(17).ToString, "0")
                                Detalle.Descripcion = IIf(Not IsDBNull(Renglon(18)), Renglon(18).ToString, "SIN DESCRIPCION")
                                Detalle.ValorUnitario = IIf(Not IsDBNull(Renglon(19)), Renglon(19).ToString, "0")
                                Detalle.Importe = IIf(Not IsDBNull(Renglon(20)), Renglon(20).ToString, "0")
                                ' Only lines with a positive quantity become details, yet every
                                ' row is marked processed below so no later pass starts a new
                                ' group from it.
                                If Detalle.Cantidad > 0 Then
                                    Operacion.Detalle.Add(Detalle)
                                End If
                                Renglon("Procesado") = 1
                            Next

                            If Tabla.Columns.Contains("Pago") Then
                                Operacion.Pago = Renglones(0)("Pago").ToString.Trim
                            End If
                            If Tabla.Columns.Contains("NumeroControl") Then
                                Operacion.NumeroControl = Renglones(0)("NumeroControl").ToString.Trim
                            End If
                            If Tabla.Columns.Contains("Observaciones5") Then
                                Operacion.Observaciones5 = Renglones(0)("Observaciones5").ToString.Trim
                            End If
                            If Tabla.Columns.Contains("Observaciones10") Then
                                Operacion.Observaciones10 = Renglones(0)("Observaciones10").ToString.Trim
                                ' When Observaciones10 exists, ExtraNumerico10 must also exist and
                                ' hold decimal text, or CDec throws.
                                Operacion.ExtraNumerico10 = CDec(Renglones(0)("ExtraNumerico10").ToString.Trim)
                            End If
                        Catch ex As Exception
                            Throw ex
                        End Try

                        ' The series name comes from column 1 and defaults to "A" when the cell is
                        ' empty.
                        Serie = New CLS_SerieBAL().GetSeriesBySerie(IIf(Not IsDBNull(Renglones(0)(1)), Renglones(0)(1).ToString, "A"))
                        If Serie Is Nothing Then
                            MessageBox.Show("No existe la serie " & Renglones(0)(1) & " registrada.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Throw New Exception
                        End If
                        ' Save returns the new invoice's Id, which the update below uses.
                        IdFactura = New CLS_OperacionBAL().Save(Serie, Operacion)
                        TablaEncabezado = New CLS_Book().GetBook(Serie.BookId).HeaderTableName
                        ' Each group is saved and updated before the next one starts, with no
                        ' transaction here, so a later failure leaves the earlier groups saved.
                        SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET Estatus = '{1}' WHERE Id = {2}", TablaEncabezado, "0", IdFactura), CONFIG.SystemConnectionString)
                    End If
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try
        Return Resultado
    End Function

    Private Function ValidaCampo(ByVal Valor As String) As Object
        ' Either branch returns text equal to Valor, so callers get their string back with the
        ' same content.
        If Valor IsNot String.Empty Then
            Return Valor
        Else
            Return String.Empty
        End If
    End Function

End Class
