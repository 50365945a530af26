' Shows the stored import failures in a grid and lets the user discard the selected ones. The Load
' handler builds the in-memory SourceTable and binds it to the grid, so it must run before Shown.
' Shown fills that table from CLS_gImportFail_BAL.GetAll behind a wait form. The delete button
' removes each selected record through the same BAL, then drops from SourceTable only the rows
' whose delete reported affected rows.
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports DevExpress.XtraSplashScreen
Imports DevExpress.XtraBars

Namespace Forms
Public Class ImportErrorsForm

    '==========================================================================================================================================
    Private SourceTable As DataTable

    '--------------------------------------------------------------------------------------------------------------------------
    Private Sub ImportErrorsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.FormNameBarStaticItem.Caption = Me.Name
            ' Runs here so SourceTable exists and is bound before the Shown handler clears and
            ' fills it.
            CreateSourceTable()
        Catch ex As Exception
            MessageBox.Show(String.Format("ImportErrorsForm_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
    Private Sub ImportErrorsForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Using sm As New SplashScreenManager(Me, GetType(WaitForm1), False, True)
            Try
                sm.ShowWaitForm()
                sm.SetWaitFormCaption("Espere un momento")
                sm.SetWaitFormDescription("Cargando registros...")
                ' Clearing first means a refill never duplicates rows already in the table.
                SourceTable.Rows.Clear()
                Dim BAL As New CLS_gImportFail_BAL
                Dim tbl As DataTable = BAL.GetAll()
                For Each dr As DataRow In tbl.Rows
                    Dim newDr As DataRow = SourceTable.NewRow
                    ' The text goes into the Integer Id column; a value that does not convert
                    ' throws, and the Catch then clears every row loaded so far.
                    newDr("Id") = dr("NUM_DOC").ToString
                    newDr("UUID") = dr("UUID").ToString
                    newDr("Folio") = dr("Folio").ToString
                    newDr("Serie") = dr("Serie").ToString
                    ' Mensaje packs RFC, date, origin, type and text separated by '|', mapped by
                    ' position: 'R|D|O|T|M' fills all five columns. A sixth part, as from a '|'
                    ' inside the text, is dropped. Fewer than five parts leaves all five columns
                    ' empty, but the row is still added.
                    Dim msgArray As String() = dr("Mensaje").ToString.Split("|"c)
                    If msgArray.Length >= 5 Then
                        newDr("RFC") = msgArray(0)
                        ' The string is converted to the Date column here, and a value that does
                        ' not parse leaves Fecha empty.
                        Dim fecha As Date
                        If Date.TryParse(msgArray(1), fecha) Then
                            newDr("Fecha") = fecha
                        End If
                        newDr("Origen") = msgArray(2)
                        newDr("Tipo") = msgArray(3)
                        newDr("Mensaje") = msgArray(4)
                    End If
                    SourceTable.Rows.Add(newDr)
                Next
                FailsGridView.BestFitColumns()
            Catch ex As Exception
                ' The wait form is closed before the message box so the message is not shown while
                ' it is still up; Finally only closes it again if it is still visible.
                SourceTable.Rows.Clear()
                If sm.IsSplashFormVisible Then
                    sm.CloseWaitForm()
                End If
                MessageBox.Show(String.Format("ImportErrorsForm_Shown: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                If sm.IsSplashFormVisible Then
                    sm.CloseWaitForm()
                End If
            End Try
        End Using
    End Sub

    Private Sub EliminarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles EliminarBarButtonItem.ItemClick
        ' bEnableEvents blocks re-entry while a delete runs; Finally restores it, including on the
        ' early Exit Sub when nothing is selected.
        If bEnableEvents Then
            bEnableEvents = False
            Using sm As New SplashScreenManager(Me, GetType(WaitForm1), False, True)
                Try
                    'Datos seleccionados
                    Dim LS_Items As New List(Of Integer)
                    For Each mRow As Integer In FailsGridView.GetSelectedRows
                        ' Group rows are skipped so that GetRow below only receives data row
                        ' handles.
                        If Not FailsGridView.IsGroupRow(mRow) Then
                            LS_Items.Add(mRow)
                        End If
                    Next
                    If Not LS_Items.Count > 0 Then
                        MessageBox.Show("No se ha seleccionado ningún registro.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    'Eliminar
                    If MessageBox.Show("¿Descartar los errores seleccionados?", "Eliminar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        sm.ShowWaitForm()
                        sm.SetWaitFormCaption("Espere un momento")
                        sm.SetWaitFormDescription("Borrando registros...")
                        Dim BAL As New CLS_gImportFail_BAL
                        Dim List As String = String.Empty
                        For Each id As Integer In LS_Items
                            Dim DtrV As DataRowView = CType(FailsGridView.GetRow(id), DataRowView)
                            ' Rows are removed from SourceTable only after this loop, so the saved
                            ' row handles still point at the same grid rows while each record is
                            ' deleted. A record whose Delete affects no rows stays in the grid.
                            Dim sFilas As Integer = BAL.Delete(CInt(DtrV.Row.Item("Id")), Nothing)
                            If sFilas > 0 Then
                                If Not String.IsNullOrWhiteSpace(List) Then
                                    List += ","
                                End If
                                ' Builds a quoted, comma-separated list such as '5','9' from the
                                ' Ids that were deleted.
                                List += String.Format("'{0}'", DtrV.Row.Item("Id"))
                            End If
                        Next

                        If Not String.IsNullOrWhiteSpace(List) Then
                            ' With that list the filter reads Id in ('5','9') and matches the rows
                            ' deleted through the BAL.
                            Dim filas As DataRow() = SourceTable.Select(String.Format("Id in ({0})", List))
                            If filas IsNot Nothing AndAlso filas.Length > 0 Then
                                For Each fila As DataRow In filas
                                    ' Deleting the rows from the bound table takes them out of the
                                    ' grid without reloading from the BAL.
                                    fila.Delete()
                                Next
                            End If
                        End If

                    End If
                Catch ex As Exception
                    If sm.IsSplashFormVisible Then
                        sm.CloseWaitForm()
                    End If
                    MessageBox.Show(String.Format("ImportErrorsForm_Shown: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Finally
                    If sm.IsSplashFormVisible Then
                        sm.CloseWaitForm()
                    End If
                    bEnableEvents = True
                End Try
            End Using
        End If
    End Sub

    '--------------------------------------------------------------------------------------------------------------------------
    Private Sub CreateSourceTable()
        'Si existe, destruirlo
        If SourceTable IsNot Nothing Then
            ' A previous table is disposed before a new one replaces it and is bound to the grid.
            SourceTable.Dispose()
        End If

        'Nuevo
        SourceTable = New DataTable
        SourceTable.Columns.Add("Id", GetType(Integer))
        SourceTable.Columns.Add("Fecha", GetType(Date))
        SourceTable.Columns.Add("RFC", GetType(String))
        SourceTable.Columns.Add("Origen", GetType(String))
        SourceTable.Columns.Add("Tipo", GetType(String))
        SourceTable.Columns.Add("Folio", GetType(String))
        SourceTable.Columns.Add("Serie", GetType(String))
        SourceTable.Columns.Add("UUID", GetType(String))
        SourceTable.Columns.Add("Mensaje", GetType(String))

        'Vincular
        FailsGridControl.DataSource = SourceTable
    End Sub
    '--------------------------------------------------------------------------------------------------------------------------

End Class
End Namespace
