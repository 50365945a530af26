' Lets the user pick an Excel workbook, loads rows whose seventh column is numeric into an
' in-memory table bound to the grid, and then turns that same workbook into saved operations.
' Import checks each row's client through two lookups keyed by the eighth column, and stops at the
' first failure. Process reads the workbook again, groups rows by their first column, builds one
' operation per group with detail lines, saves it under a series, and runs a statement against
' that book's header table. m_Tabla is shared by every step: it is built on load, bound to the
' grid, filled by import and cleared after processing. ProcessButton is enabled only after a whole
' file loads without a failed lookup.
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessLayer
Imports CFDLib
Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports System.Reflection.Emit
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer


Public NotInheritable Class ClientImportForm
    ''' <summary>
    ''' Rows shown in the grid, one per accepted spreadsheet row, tagged with the source path so the
    ''' same file is not loaded twice.
    ''' </summary>
    Dim m_Tabla As DataTable
    Dim m_Lista As List(Of CLS_OperacionInfo)
    Dim m_TableExcel As DataTable
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub ClientImportForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            ' CrearTabla must run before CargarArchivos, because binding and every later import
            ' use m_Tabla.
            Me.ProcessButton.Enabled = False
            CrearTabla()
            CargarArchivos()
            FormLauncher.ConfigurarFormulario(Me, ProcessButton)
        Catch ex As Exception
            MessageBox.Show("Error al Crear una Factura:" & ex.Message)
        End Try
    End Sub

    Private Sub ClientImportForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing is cancelled whenever the helper returns True for this form and its
        ' ProcessButton.
        e.Cancel = FormLauncher.PreguntarGuardarCambios(Me, ProcessButton)
    End Sub

    Private Sub ImportButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportButton.ItemClick
        Cursor = Cursors.WaitCursor
        ' Pumps pending messages so the wait cursor is painted before the file dialog opens.
        Application.DoEvents()
        Try
            AbrirArchivo()
            DataView.OptionsView.ShowGroupPanel = True
            ' Grouping needs a FechaCompra column in the view; if it is missing, the exception is
            ' reported by the handler below.
            DataView.Columns("FechaCompra").GroupIndex = 1
        Catch ex As Exception
            MessageBox.Show("Error al agrupar en el Reporte:" & ex.Message)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub ProcessButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ProcessButton.ItemClick
        Cursor = Cursors.WaitCursor
        Try
            ' Only the file named in the first grid row is processed, so each run handles one
            ' workbook.
            Dim dtTmp As DataTable = DataGrid.DataSource
            Dim Carpeta As String
            If Not dtTmp Is Nothing Then
                If dtTmp.Rows.Count > 0 Then
                    Carpeta = dtTmp.Rows(0).Item("FileName").ToString
                    ' Any exception from FacturarRegistros lands in the Catch, which skips
                    ' clearing the table and leaves the button enabled.
                    FacturarRegistros(Carpeta)
                    MessageBox.Show("La carga" & vbCrLf & "Fue Eliminada", "Llave", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The grid stays bound to the same table, so clearing it also empties the
                    ' grid.
                    m_Tabla.Clear()
                    ProcessButton.Enabled = False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error al Eliminar el archivo:" & ex.Message)
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

#Region " Métodos Privados & Funciones "
    Private Sub CargarArchivos()
        Try
            DataGrid.DataSource = m_Tabla
        Catch ex As Exception
            MessageBox.Show("Error durante la Carga" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub AbrirArchivo()
        Try
            Dim objDialog As New OpenFileDialog

            With objDialog
                .Filter = "Archivos de Excel |*.xls;*.xlsx"
                .Multiselect = False

                ' Each selected path is loaded only if m_Tabla has no row with that FileName yet.
                If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Dim strArchivos() As String = .FileNames
                    Dim strArchivo As String
                    Dim strFilter As String
                    Dim i As Integer

                    For i = 0 To strArchivos.Length - 1
                        strArchivo = strArchivos(i)
                        ' Doubling single quotes keeps the path valid inside the filter literal,
                        ' e.g. O'Brien.xls becomes [FileName]='O''Brien.xls'.
                        strFilter = String.Format("[{0}]='{1}'", "FileName", strArchivo.Replace("'", "''"))
                        If m_Tabla.Select(strFilter).Length = 0 Then
                            ProcesarArchivoExcel(strArchivo)
                        End If
                    Next
                End If

            End With

        Catch ex As Exception
            MessageBox.Show("Error durante el proceso de apertura del archivo:" & vbCrLf & ex.Message)
        End Try
    End Sub

    'Proceso
    Private Sub ProcesarArchivoExcel(ByVal Archivo As String)
        ' Reads the first sheet and adds one row to m_Tabla for each data row whose seventh column
        ' is numeric. Rows that fail a lookup are reported and processing stops. Rows already
        ' added stay in the table, and the button is disabled.
        Dim objDAO As New CLS_ClienteDAO
        Dim Row As DataRow = Nothing
        Dim objCli As CLS_ClienteInfo
        Dim DTS As DataSet
        Dim dtExcel As DataTable
        Dim RowExel As DataRow
        ' Counts every sheet row from 1, including skipped ones, so the number in the messages
        ' matches the row's position in the sheet.
        Dim i As Integer = 1
        Try
            DTS = LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.GetExcelData(Archivo)
            If Not DTS Is Nothing Then
                If DTS.Tables.Count > 0 Then
                    Dim dtt As DataTable = DTS.Tables(0)
                    dtExcel = dtt
                    For Each RowExel In dtExcel.Rows
                        ' Rows whose seventh column is not numeric, such as headers or blank
                        ' lines, are skipped silently.
                        If IsNumeric(RowExel(6)) Then
                            objCli = objDAO.GetClienteByRfc(RowExel(7).ToString.Trim)
                            If Not objCli Is Nothing Then
                                Row = m_Tabla.NewRow
                                Row("FileName") = Archivo
                                Row("NumeroCliente") = ValorCadena(RowExel(7).ToString)
                                Row("Nom_Cliente") = objCli.NombreComercial
                                ' Val reads only the leading number, so "12.5 MXN" gives 12.5 and
                                ' empty text gives 0.
                                Row("GridColumn6") = Val(ValorCadena(RowExel(10).ToString))
                                Row("Subtotal") = Val(ValorCadena(RowExel(13).ToString))
                                Row("GridColumn4") = Val(ValorCadena(RowExel(14).ToString))
                                Row("FechaCompra") = If(IsDBNull(RowExel(0)), DBNull.Value, ValorCadena(RowExel(0).ToString))
                                Row("Tax_ID_Number") = ValorCadena(RowExel(18).ToString)
                                Row("Total") = Val(ValorCadena(RowExel(20).ToString))
                                ' The row is added before the second lookup, so it stays in the
                                ' grid even when that lookup then stops the import.
                                m_Tabla.Rows.Add(Row)
                                Dim objBAL As New CLS_ClienteBAL

                                ' Second check, keyed by both the eighth and seventh columns. A
                                ' missing match ends the import like a missing client.
                                objCli = objBAL.GetClienteByRfc(RowExel(7), RowExel(6))
                                If objCli Is Nothing Then
                                    MessageBox.Show("La factura del  Registro " & CStr(i) & " Número de Documento" & RowExel(6) & " " & RowExel(7) & " No ha sido creada ", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Me.ProcessButton.Enabled = False
                                    Exit Sub
                                End If
                            Else
                                MessageBox.Show("La factura del  Registro " & CStr(i) & " Cliente con RFC " & RowExel(7) & " No Existe ", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Me.ProcessButton.Enabled = False
                                Exit Sub
                            End If
                        End If
                        i += 1
                    Next
                End If
            End If
            ' Reached only when no row stopped the loop, which is what allows processing.
            Me.ProcessButton.Enabled = True
        Catch ex As Exception
            If Row IsNot Nothing Then
                ' Builds the message from the last row created: its Numero plus one, followed by
                ' its third and fourth columns.
                MessageBox.Show("Error al Cargar el Archivo " & Val(Row(0).ToString) + 1 & " Fecha: " & Row(2).ToString & " Hora: " & Row(3).ToString & " " & ex.Message)
            Else
                MessageBox.Show("Error al Cargar el Archivo " & ex.Message)
            End If
            ' Any unexpected error closes the whole form, not just this import.
            Me.Close()
        End Try

    End Sub

    Private Sub CrearTabla()
        Try
            Dim dt As DataTable

            dt = New DataTable("Carga")
            Dim desk As DataColumn

            ' Starts at 0 and rises by one per added row. Nothing resets it when the table is
            ' cleared.
            desk = New DataColumn("Numero", GetType(Int32))
            desk.AutoIncrement = True
            dt.Columns.Add(desk)

            desk = New DataColumn("FileName", GetType(String))
            dt.Columns.Add(desk)

            desk = New DataColumn("NumeroCliente", GetType(String))
            dt.Columns.Add(desk)

            desk = New DataColumn("Nom_Cliente", GetType(String))
            dt.Columns.Add(desk)

            desk = New DataColumn("GridColumn6", GetType(String))
            dt.Columns.Add(desk)

            desk = New DataColumn("Subtotal", GetType(Double))
            dt.Columns.Add(desk)

            desk = New DataColumn("GridColumn4", GetType(Double))
            dt.Columns.Add(desk)

            desk = New DataColumn("FechaCompra", GetType(Double))
            dt.Columns.Add(desk)

            desk = New DataColumn("Tax_ID_Number", GetType(String))
            dt.Columns.Add(desk)

            desk = New DataColumn("Total", GetType(Double))
            dt.Columns.Add(desk)

            m_Tabla = dt
        Catch ex As Exception
            MessageBox.Show("Error al Crear la Tabla" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the workbook again instead of using m_Tabla, so the sheet must still exist and match
    ''' what was imported. Each exception is rethrown to the caller, and operations saved for
    ''' earlier groups remain saved.
    ''' </summary>
    Private Function FacturarRegistros(Archivo As String) As Integer
        Dim DTS As DataSet
        Dim dtExcel As DataTable = Nothing
        Dim objOpe As CLS_OperacionInfo
        Try
            DTS = LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.GetExcelData(Archivo)

            If Not DTS Is Nothing Then
                If DTS.Tables.Count > 0 Then
                    Dim dt As DataTable = DTS.Tables(0)
                    dtExcel = dt
                    ' Facturado marks rows already consumed by a group, so each group is invoiced
                    ' only once.
                    dtExcel.Columns.Add("Facturado", GetType(Int32))

                    If Not dtExcel.Columns.Contains("Archivo") Then
                        dtExcel.Columns.Add("Archivo", GetType(String))
                    End If
                End If

            End If
            For Each Renglon As DataRow In dtExcel.Rows
                Renglon("Facturado") = 0
                ' Archivo holds the trimmed first-column text and is the grouping key for the
                ' Select below.
                If dtExcel.Columns.Contains("Archivo") Then Renglon("Archivo") = Renglon(0).ToString.Trim
            Next

            For Each Renglon As DataRow In dtExcel.Rows
                If Renglon("Facturado") = 0 Then
                    If IsNumeric(Renglon(6)) Then
                        ' The key must convert to an integer; a value such as "A1" throws and ends
                        ' processing.
                        Dim Reg As Int32 = CInt(Renglon("Archivo"))
                        Dim Reng As DataRow()
                        ' Returns every row sharing the key, including the current one. For
                        ' first-column values 5, 5, 7 this produces two operations, the first with
                        ' two detail candidates.
                        Reng = dtExcel.Select(String.Format("Archivo='{0}'", Reg))
                        Dim objBal As New CLS_OperacionBAL

                        Try
                            objOpe = New CLS_OperacionInfo

                            objOpe.FechaFactura = Date.Now
                            ' Header fields come only from the first row of the group, with fixed
                            ' defaults where a cell is empty.
                            objOpe.FormaPago = IIf(Not IsDBNull(Reng(0)(3)), Reng(0)(3).ToString, "Pago en Relacion al Movimientos Contables")
                            objOpe.CondicionesPago = IIf(Not IsDBNull(Reng(0)(4)), Reng(0)(4).ToString, "Contado")
                            objOpe.MetodoPago = IIf(Not IsDBNull(Reng(0)(5)), Reng(0)(5).ToString, "Transferencia Bancaria")
                            objOpe.MotivoDescuento = String.Empty
                            objOpe.Moneda = IIf(Not IsDBNull(Reng(0)(8)), Reng(0)(8).ToString, "Pesos")
                            objOpe.Paridad = IIf(Not IsDBNull(Reng(0)(9)), Reng(0)(9).ToString, "0")
                            objOpe.NumeroOrden = "0"
                            objOpe.NumeroRemision = "0"

                            Dim Objser As New CLS_ClienteBAL
                            objOpe.Receptor = Objser.GetClienteByRfcNum_Doc(Reng(0)(7), Reng(0)(6))

                            Dim ObjSuc As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SucursalBAL
                            objOpe.Sucursal = ObjSuc.GetSucursal(Reng(0)(2))

                            If objOpe.Sucursal Is Nothing Then
                                MessageBox.Show("La Sucursal:" & Reng(0)(2) & " No Existe.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                ' Throwing after the message stops the whole run; nothing is saved
                                ' for this group.
                                Throw New Exception
                            End If

                            objOpe.Subtotal = IIf(Not IsDBNull(Reng(0)(10)), Reng(0)(10).ToString, "0")
                            objOpe.DescuentoImporte = IIf(Not IsDBNull(Reng(0)(11)), Reng(0)(11).ToString, "0")
                            objOpe.TasaIva = IIf(Not IsDBNull(Reng(0)(12)), Reng(0)(12).ToString, "0")
                            objOpe.TotalIva = IIf(Not IsDBNull(Reng(0)(13)), Reng(0)(13).ToString, "0")
                            objOpe.TotalImporte = IIf(Not IsDBNull(Reng(0)(14)), Reng(0)(14).ToString, "0")

                            For Each Rng As DataRow In Reng
                                Dim obje As New CLS_OperacionDetalleInfo
                                obje.Cantidad = IIf(Not IsDBNull(Rng(15)), Rng(15).ToString, "0")
                                obje.Unidades = IIf(Not IsDBNull(Rng(16)), Rng(16).ToString, "0")
                                obje.Identificacion = IIf(Not IsDBNull(Rng(17)), Rng(17).ToString, "0")
                                obje.Descripcion = IIf(Not IsDBNull(Rng(18)), Rng(18).ToString, "Descripcion")
                                obje.ValorUnitario = IIf(Not IsDBNull(Rng(19)), Rng(19).ToString, "0")
                                obje.Importe = IIf(Not IsDBNull(Rng(20)), Rng(20).ToString, "0")

                                ' Lines with zero or negative quantity are left out of the detail,
                                ' but they are still marked Facturado below.
                                If obje.Cantidad > 0 Then
                                    objOpe.Detalle.Add(obje)
                                End If
                                ' Marking every row of the group makes the outer loop skip the
                                ' group's later rows.
                                Rng("Facturado") = 1
                            Next

                        Catch ex As Exception
                            Throw ex
                        End Try
                        Dim objBALBook As New CLS_SerieBAL
                        ' The series code comes from the second column and defaults to "A" when
                        ' the cell is empty.
                        Dim serie As CLS_SerieInfo = objBALBook.GetSeriesBySerie(IIf(Not IsDBNull(Reng(0)(1)), Reng(0)(1).ToString, "A"))
                        If serie Is Nothing Then
                            MessageBox.Show("La Serie:" & Reng(0)(1) & " No Existe.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Throw New Exception
                        End If

                        ' Save returns the new operation id, which is used in the statement that
                        ' follows.
                        Dim OpeId As Int32 = New CLS_OperacionBAL().Save(serie, objOpe)
                        ' The target table name comes from the header table of the book linked to
                        ' the series.
                        Dim TableProd As String = New CLS_Book().GetBook(serie.BookId).HeaderTableName

                        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET {1}- {2}", TableProd, "0", OpeId), LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
                    End If

                End If

            Next
        Catch ex As Exception
            Throw ex
        End Try


    End Function

    ''' <summary>
    ''' Returns text with the same value as its input. The result has no declared type, so callers
    ''' receive an Object.
    ''' </summary>
    Private Function ValorCadena(cadena As String)
        If cadena IsNot String.Empty Then
            ValorCadena = cadena
        Else
            ValorCadena = String.Empty
        End If
    End Function

#End Region

End Class
