' Lets a user preview an Excel workbook of orders in a grid and then turn it into saved invoices.
' On load the form reads the header table name of book CWFAC01, builds the empty preview table
' dtDatos and binds it to the grid. The Procesar button picks one file, and LeerExcel checks the
' client and product of each row whose column 6 is numeric while filling dtDatos; the Leer button
' is enabled only when the whole sheet passes. The Leer button then re-reads that file in
' Facturar, groups its rows by order number and saves one invoice per group, clearing the preview
' afterwards.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Public NotInheritable Class InvoiceImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Preview rows built by LeerExcel and shown in GridControl1. Facturar re-reads the workbook
    ''' instead, so this table only decides which file is invoiced and whether Leer is enabled.
    ''' </summary>
    Private dtDatos As DataTable
    Private olstOperacionInfo As List(Of CLS_OperacionInfo)
    Private dtTiposCambioLocal As DataTable

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Header table name of book CWFAC01. When it is empty the form never builds its table, and
    ''' Facturar uses it to filter CATALOGO_POLIZAS by concept.
    ''' </summary>
    Private v_TableName As String = String.Empty

    ''' <summary>
    ''' Stops before CrearTabla when no header table is configured, leaving dtDatos and the grid
    ''' data source unset. Leer starts disabled so invoicing can't begin until LeerExcel has
    ''' accepted a whole sheet. The saved layout is applied after binding so it finds the columns of
    ''' dtDatos.
    ''' </summary>
    Private Sub tbEXCEL_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim olstCMC As CLS_Book = New CLS_Book()
            Dim olstBook = New CLS_BookInfo()
            Dim oBookInfo As CLS_BookInfo = olstCMC.GetBook("CWFAC01")
            If oBookInfo IsNot Nothing Then
                v_TableName = oBookInfo.HeaderTableName
            End If
            If String.IsNullOrEmpty(v_TableName) Then
                MessageBox.Show("No ha sido configurada la tabla de Encabezado, favor de comunicarse con su Administrador")
                Exit Sub
            End If
            LeerBarButtonItem.Enabled = False
            CrearTabla()
            ProcesarTabla()
            FormLauncher.LoadGridLayout(Me, GridView1)
        Catch ex As Exception
            MessageBox.Show("Sucedi&oacute; el siguiente error " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Persists the layout that Load restored, including the NumeroOrden grouping, for the next
    ''' opening.
    ''' </summary>
    Private Sub tbEXCEL_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Call FormLauncher.SaveGridLayout(Me, GridView1)
    End Sub

    Private Sub LeerExcelSimpleBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ProcesarBarButtonItem.ItemClick
        Cursor = Cursors.WaitCursor
        ' Lets the wait cursor paint before the file dialog and the Excel read block the UI
        ' thread.
        Application.DoEvents()
        Try
            ProcesasExcel()
            GridView1.OptionsView.ShowGroupPanel = True
            ' Groups the preview by order so the rows that Facturar will merge into one invoice
            ' appear together; the name must match the column created in CrearTabla.
            GridView1.Columns("NumeroOrden").GroupIndex = 1
        Catch ex As Exception
            MessageBox.Show("Sucedi&oacute; el siguiente error " + ex.Message)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Only the file of the first preview row is invoiced; with Multiselect off each Procesar pass
    ''' adds at most one file. If Facturar throws, dtDatos is not cleared and Leer stays enabled,
    ''' while invoices already saved for earlier orders remain.
    ''' </summary>
    Private Sub BarButtonItem1_ItemClick(sender As Object, e As ItemClickEventArgs) Handles LeerBarButtonItem.ItemClick
        Cursor = Cursors.WaitCursor
        Try
            Dim dt As DataTable = CType(GridControl1.DataSource, DataTable)
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    Dim myFile = dt.Rows(0).Item("Archivo").ToString
                    Facturar(myFile)
                    MessageBox.Show("Se terminó de facturar", "Facturación Masiva", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    dtDatos.Clear()
                    LeerBarButtonItem.Enabled = False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Sucedi&oacute; el siguiente error " + ex.Message)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Defines the preview schema. ID auto-increments from 0, which LeerExcel's error message turns
    ''' into a 1-based row number. The DataTable converts assigned values to each column's type, so
    ''' Sucursal stores the text of a number and NumeroOrden needs numeric text.
    ''' </summary>
    Private Sub CrearTabla()
        Try
            Dim dt As DataTable = New DataTable("ArchivoExcel")
            Dim column As DataColumn = New DataColumn("ID", GetType(System.Int32))
            column.AutoIncrement = True
            dt.Columns.Add(column)
            column = New DataColumn("Archivo", GetType(System.String))
            dt.Columns.Add(column)
            column = New DataColumn("RFC", GetType(System.String))
            dt.Columns.Add(column)
            column = New DataColumn("Cliente", GetType(System.String))
            dt.Columns.Add(column)
            column = New DataColumn("Sucursal", GetType(System.String))
            dt.Columns.Add(column)
            column = New DataColumn("Moneda", GetType(System.Double))
            dt.Columns.Add(column)
            column = New DataColumn("Paridad", GetType(System.Double))
            dt.Columns.Add(column)
            column = New DataColumn("NumeroOrden", GetType(System.Double))
            dt.Columns.Add(column)
            column = New DataColumn("OperacionCRM", GetType(System.String))
            dt.Columns.Add(column)
            column = New DataColumn("Importe", GetType(System.Double))
            dt.Columns.Add(column)
            dtDatos = dt
        Catch ex As Exception
            MessageBox.Show("Sucedi&oacute; el" & ex.Message)
        End Try
    End Sub

    Private Sub ProcesarTabla()
        Try
            GridControl1.DataSource = dtDatos
        Catch ex As Exception
            MessageBox.Show("Sucedi&oacute; el " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Multiselect is off, so files holds at most one path; the loop still skips a path already
    ''' present in the Archivo column so a file is never previewed twice. Cancelling the dialog
    ''' leaves the preview unchanged.
    ''' </summary>
    Private Sub ProcesasExcel()
        Try
            Dim openFile As OpenFileDialog = New OpenFileDialog()
            openFile.Filter = "Archivos Excel |*.xlsx|all files|*.*"
            openFile.Multiselect = False
            If openFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim files() As String = openFile.FileNames
                For i As Integer = 0 To files.Length - 1
                    ' Doubling single quotes keeps a path containing an apostrophe a valid string
                    ' literal inside the Select filter.
                    Dim strExpr As String = String.Format("{0} = '{1}'", "Archivo", files(i).Replace("'", "''"))
                    If dtDatos.Select(strExpr).Length = 0 Then
                        LeerExcel(files(i))
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("Sucedi&oacute; el " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills dtDatos from the first sheet and decides whether invoicing is allowed. Rows whose
    ''' column 6 is not numeric are skipped but still counted in intCountRow, so message row numbers
    ''' are 1-based positions in the sheet's data table. Each accepted row needs a client found by
    ''' the RFC in column 7 and then a match of RFC plus column 6. The first failure shows a
    ''' message, disables Leer and returns, keeping the rows already added.
    ''' </summary>
    Private Sub LeerExcel(ByVal File As String)
        Dim objRow As DataRow = Nothing
        Dim objEx As CLS_ClienteDAO = New CLS_ClienteDAO()
        Dim intCountRow As Integer = 1
        Try
            Dim ds As DataSet = CLS_Excel.GetExcelData(File)
            If ds IsNot Nothing Then
                If ds.Tables.Count > 0 Then
                    For Each objRowDs As DataRow In ds.Tables(0).Rows
                        If IsNumeric(objRowDs.Item(6)) Then
                            Dim cliente = objEx.GetClienteByRfc(objRowDs.Item(7).ToString().Trim())
                            If cliente IsNot Nothing Then
                                objRow = dtDatos.NewRow
                                objRow.Item("Archivo") = File
                                objRow.Item("RFC") = ValorTexto(objRowDs.Item(7).ToString)
                                objRow.Item("Cliente") = cliente.NombreComercial
                                ' Val reads the leading number of the text and gives 0 for empty
                                ' or non-numeric text, e.g. "12abc" becomes 12.
                                objRow.Item("Sucursal") = Val(ValorTexto(objRowDs.Item(10).ToString))
                                objRow.Item("Moneda") = Val(ValorTexto(objRowDs.Item(13).ToString))
                                objRow.Item("Paridad") = Val(ValorTexto(objRowDs.Item(14).ToString))
                                ' Empty order cells stay DBNull; other text is converted to Double
                                ' by the column, so non-numeric text throws and reaches the Catch
                                ' below.
                                objRow.Item("NumeroOrden") = If(IsDBNull(objRowDs.Item(0)), DBNull.Value, ValorTexto(objRowDs.Item(0).ToString))
                                objRow.Item("OperacionCRM") = ValorTexto(objRowDs.Item(18).ToString)
                                objRow.Item("Importe") = Val(ValorTexto(objRowDs.Item(20).ToString))
                                dtDatos.Rows.Add(objRow)
                                Dim oProducto As CLS_ClienteBAL = New CLS_ClienteBAL()
                                ' This second lookup runs after the row was added, so when it
                                ' fails the failing row stays in the preview.
                                cliente = oProducto.GetClienteByRfc(objRowDs.Item(7).ToString().Trim(), objRowDs.Item(6))
                                If cliente Is Nothing Then
                                    MessageBox.Show("No sé encontro en la Fila " & intCountRow & " el concepto para homologarlo con Numero de Parte " & objRowDs.Item(6) & " y con la Marca " & objRowDs.Item(7) & ".", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Me.LeerBarButtonItem.Enabled = False
                                    Exit Sub
                                End If
                            Else
                                MessageBox.Show("No sé encontro en la Fila " & intCountRow & " el cliente con RFC " & objRowDs.Item(7) & ".", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Me.LeerBarButtonItem.Enabled = False
                                Exit Sub
                            End If
                        End If
                        intCountRow += 1
                    Next
                End If
            End If
            ' Reached only when every numeric row passed both lookups, or when the workbook yields
            ' no table or no rows.
            Me.LeerBarButtonItem.Enabled = True
        Catch ex As Exception
            ' objRow is the last row created, so its auto ID plus one gives its 1-based preview
            ' position, followed by its RFC and client name; the form then closes, discarding the
            ' preview.
            If objRow IsNot Nothing Then
                MessageBox.Show("Los valores que no pudo leer fueron en la fila " & Val(objRow.Item(0).ToString()) + 1 & " el RFC del cliente, el n&uacute;mero de Parte y la Marca: " & objRow.Item(2).ToString() & "," & objRow.Item(3).ToString() & ". Sucedi&oacute; el siguiente error " & ex.Message)
            Else
                MessageBox.Show("Sucedi&oacute; el siguiente error " & ex.Message)
            End If
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Invoices one file by reading it again from disk. Each row is tagged with ID 0 and an
    ''' Operacion key from its trimmed column 0. The second loop takes each untagged row with a
    ''' numeric key, builds one invoice from all rows sharing that key, marks them ID 1 and saves
    ''' it, so later rows of that order are skipped. Any error ends the whole run with earlier
    ''' orders already saved.
    ''' </summary>
    Private Function Facturar(ByVal File As String) As Integer
        Dim arrDetalles() As DataRow = Nothing
        Try
            Dim ds As DataSet = CLS_Excel.GetExcelData(File)
            Dim dtServicio As DataTable = Nothing
            If ds IsNot Nothing Then
                If ds.Tables.Count > 0 Then
                    dtServicio = ds.Tables(0)
                    dtServicio.Columns.Add("ID", GetType(System.Int32))
                    ' An existing Operacion column is kept, but the loop below overwrites its
                    ' values with column 0.
                    If dtServicio.Columns.Contains("Operacion") = False Then
                        dtServicio.Columns.Add("Operacion", GetType(System.String))
                    End If
                End If
            End If
            For Each drAdd As DataRow In dtServicio.Rows
                drAdd.Item("ID") = 0
                If dtServicio.Columns.Contains("Operacion") Then
                    drAdd.Item("Operacion") = drAdd.Item(0).ToString().Trim()
                End If
            Next
            For Each objRowDs As DataRow In dtServicio.Rows
                If objRowDs.Item("ID") = 0 Then
                    Dim NumOrden As Integer
                    If IsNumeric(objRowDs.Item("Operacion")) Then
                        NumOrden = objRowDs.Item("Operacion")
                        ' The filter compares text, so order 15 collects only rows whose trimmed
                        ' first cell reads exactly 15.
                        arrDetalles = dtServicio.Select(String.Format("Operacion = '{0}'", NumOrden))
                        Dim Factura As CLS_OperacionBAL = New CLS_OperacionBAL()
                        ' Progress caption; DoEvents repaints it while the loop keeps the UI
                        ' thread busy.
                        UserNameBarStaticItem.Caption = "Se factur&oacute; la orden " + NumOrden.ToString()
                        Application.DoEvents()
                        Dim OperacionInfo As CLS_OperacionInfo
                        Dim strIVA As Double
                        Try
                            OperacionInfo = New CLS_OperacionInfo()
                            OperacionInfo.FechaFactura = Date.Now
                            ' Header fields come from the first row of the group; the remaining
                            ' rows only contribute detail lines.
                            OperacionInfo.FormaPago = IIf(Not IsDBNull(arrDetalles(0).Item(3)), arrDetalles(0).Item(3).ToString(), "")
                            OperacionInfo.CondicionesPago = IIf(Not IsDBNull(arrDetalles(0).Item(4)), arrDetalles(0).Item(4).ToString(), String.Empty)
                            OperacionInfo.MetodoPago = IIf(Not IsDBNull(arrDetalles(0).Item(5)), arrDetalles(0).Item(5).ToString(), "")
                            OperacionInfo.UsoCFDI = ""
                            OperacionInfo.MotivoDescuento = String.Empty
                            OperacionInfo.Moneda = IIf(Not IsDBNull(arrDetalles(0).Item(8)), arrDetalles(0).Item(8).ToString(), "PESOS")
                            OperacionInfo.Paridad = IIf(Not IsDBNull(arrDetalles(0).Item(9)), arrDetalles(0).Item(9).ToString(), "")
                            ' strIVA holds the same column-9 value as Paridad and scales every
                            ' amount below: with column 9 at 20 and 100 in column 10, Subtotal
                            ' becomes 2000 while ExtraNumerico6 keeps 100.
                            strIVA = IIf(Not IsDBNull(arrDetalles(0).Item(9)), arrDetalles(0).Item(9).ToString(), "")
                            OperacionInfo.NumeroOrden = ""
                            OperacionInfo.NumeroRemision = ""
                            Dim oClienteBAL As CLS_ClienteBAL = New CLS_ClienteBAL()
                            OperacionInfo.Receptor = oClienteBAL.GetClienteByRfcNum_Doc(arrDetalles(0).Item(7).ToString().Trim(), arrDetalles(0).Item(6))

                            Dim SucursalBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SucursalBAL
                            OperacionInfo.Sucursal = SucursalBAL.GetSucursal(arrDetalles(0).Item(2))
                            ' A missing branch shows a message and throws, so the button handler
                            ' reports the error again and nothing is saved for this order.
                            If OperacionInfo.Sucursal Is Nothing Then
                                MessageBox.Show("No existe la sucursal llave: " & arrDetalles(0).Item(2) & ", consulte al Administrador.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Throw New Exception
                            End If

                            OperacionInfo.Subtotal = IIf(Not IsDBNull(arrDetalles(0).Item(10)), arrDetalles(0).Item(10).ToString(), "") * strIVA
                            OperacionInfo.DescuentoImporte = IIf(Not IsDBNull(arrDetalles(0).Item(11)), arrDetalles(0).Item(11).ToString(), "") * strIVA
                            OperacionInfo.TasaIva = IIf(Not IsDBNull(arrDetalles(0).Item(12)), arrDetalles(0).Item(12).ToString(), "")
                            OperacionInfo.TotalIva = IIf(Not IsDBNull(arrDetalles(0).Item(13)), arrDetalles(0).Item(13).ToString(), "") * strIVA
                            OperacionInfo.TotalImporte = IIf(Not IsDBNull(arrDetalles(0).Item(14)), arrDetalles(0).Item(14).ToString(), "") * strIVA
                            ' The ExtraNumerico fields keep the sheet's unscaled subtotal, VAT and
                            ' total.
                            OperacionInfo.ExtraNumerico6 = IIf(Not IsDBNull(arrDetalles(0).Item(10)), arrDetalles(0).Item(10).ToString(), "")
                            OperacionInfo.ExtraNumerico1 = IIf(Not IsDBNull(arrDetalles(0).Item(13)), arrDetalles(0).Item(13).ToString(), "") 'IVA
                            OperacionInfo.ExtraNumerico4 = IIf(Not IsDBNull(arrDetalles(0).Item(14)), arrDetalles(0).Item(14).ToString(), "")

                            For Each Detalle As DataRow In arrDetalles
                                ' Each row of the group becomes one detail line. VAT is fixed at
                                ' 16 percent of the scaled Importe, read back from the property
                                ' already set in this initializer: with 50 in column 20 and 20 in
                                ' column 9, Importe is 1000, IvaImporte 160 and the unscaled
                                ' ExtraNumerico3 is 8.
                                Dim oDetalle As New CLS_OperacionDetalleInfo With _
                            {
                                .Cantidad = IIf(Not IsDBNull(Detalle.Item(15)), Detalle.Item(15).ToString(), ""),
                                    .Unidades = IIf(Not IsDBNull(Detalle.Item(16)), Detalle.Item(16).ToString(), ""),
                                    .Identificacion = IIf(Not IsDBNull(Detalle.Item(17)), Detalle.Item(17).ToString(), ""),
                                    .Descripcion = IIf(Not IsDBNull(Detalle.Item(18)), Detalle.Item(18).ToString(), String.Empty),
                                    .ValorUnitario = IIf(Not IsDBNull(Detalle.Item(19)), Detalle.Item(19).ToString(), "") * strIVA,
                                    .Importe = IIf(Not IsDBNull(Detalle.Item(20)), Detalle.Item(20).ToString(), "") * strIVA,
                                    .CuentaPredial = IIf(Not IsDBNull(Detalle.Item(21)), Detalle.Item(21).ToString(), String.Empty),
                                    .IvaPorciento = 16,
                                    .IvaImporte = Convert.ToDouble(.Importe) * 0.16,
                                    .ExtraNumerico1 = IIf(Not IsDBNull(Detalle.Item(19)), Detalle.Item(19).ToString(), ""),
                                    .ExtraNumerico2 = IIf(Not IsDBNull(Detalle.Item(20)), Detalle.Item(20).ToString(), ""),
                                    .ExtraNumerico3 = IIf(Not IsDBNull(Detalle.Item(20)), Detalle.Item(20).ToString(), "") * 0.16
                                }
                                ' Looks up the catalogue by header table name and the part number
                                ' in Identificacion, doubling quotes in both. The first match
                                ' supplies the product/service key, unit key, long description and
                                ' notes; a miss leaves them unset.
                                Dim dtCC As DataTable = SqlHelper.ExecuteDatatable(" SELECT * FROM CATALOGO_POLIZAS WHERE DESC_POLIZAS_CONC ='" + v_TableName.Replace("'", "''") + "' AND PROD_POLIZAS_PARTE = '" + oDetalle.Identificacion.Trim().Replace("'", "''") + "'", [GLOBAL].CONFIG.SystemConnectionString)
                                If dtCC IsNot Nothing Then
                                    If dtCC.Rows.Count > 0 Then
                                        oDetalle.ClaveProdServ = dtCC.Rows(0).Item("PROD_POLIZAS_SERVICE").ToString().Trim
                                        oDetalle.ClaveUnidad = dtCC.Rows(0).Item("PROD_POLIZAS_UNIDAD").ToString().Trim
                                        oDetalle.DescripcionLarga = dtCC.Rows(0).Item("DESC_POLIZAS").ToString().Trim
                                        oDetalle.Observaciones = dtCC.Rows(0).Item("OBS_POLIZAS").ToString().Trim
                                    End If
                                End If
                                ' Lines with zero or negative quantity are left off the invoice
                                ' but are still marked processed below.
                                If oDetalle.Cantidad > 0 Then
                                    OperacionInfo.Detalle.Add(oDetalle)
                                End If

                                ' Marking every row of the group keeps the outer loop from
                                ' invoicing the same order again.
                                Detalle.Item("ID") = 1
                            Next
                        Catch ex As Exception
                            Throw ex
                        End Try
                        'Recuperamos la serie 
                        Dim SerieBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
                        ' The series key comes from column 1 of the group's first row; a missing
                        ' series aborts the run like a missing branch.
                        Dim Serie = SerieBAL.GetSeriesBySerie(IIf(Not IsDBNull(arrDetalles(0).Item(1)), arrDetalles(0).Item(1).ToString(), ""))
                        If Serie Is Nothing Then
                            MessageBox.Show("No existe la serie llave: " & arrDetalles(0).Item(1) & ", consulte al Administrador.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Throw New Exception
                        End If
                        Dim oOperacionBAL As New CLS_OperacionBAL()
                        ' Saved per order before the next group is built; nothing in this method
                        ' rolls it back if a later order fails.
                        oOperacionBAL.Save(Serie, OperacionInfo)
                    End If
                End If
            Next objRowDs
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' IsNot compares references, and either branch returns a value equal to s, so the text passes
    ''' through unchanged; with no As clause the result is typed Object.
    ''' </summary>
    Private Function ValorTexto(ByVal s As String)
        If s IsNot String.Empty Then Return s Else Return String.Empty
    End Function
End Class
