' Applies progress messages from a background task to this form and decides whether the form may
' close while that task's thread is running. HandleResponse switches on each response's step code
' to update state shared with the rest of the form: the result table bound to the grid, the flat
' file list, the files grouped by key, and the start and end times. LoadListICs resets that state
' at the start of a run, and clear resets it again at the end. When DoEvents is true, rows are
' written to row 0 and the form closes itself at the end. MatchesDateRange tests a file's creation
' time against the two date editors.
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraTreeList.Nodes
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.bc
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Extractos
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinTools
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.Controls
Imports System.IO

Partial Public NotInheritable Class AutoImportForm
    Inherits eBookGeneralRibbonForm

    Private Sub HandleResponse(ThreadName As Object, br As CLS_BackgroundResponse)
        Try
            ' Any exception from a case is shown in a warning box instead of being thrown back to
            ' the caller.
            Select Case br.Response.StepCustom
                Case BackProcessMethods.getDTArepo
                    ' The With block adds nothing; the field is replaced by the task's table, then
                    ' bound to the grid.
                    With _resultTable
                        Dim tmp As DataTable = CType(br.Response.Obj, DataTable)
                        _resultTable = tmp
                    End With
                    GridAsientos.DataSource = _resultTable
                Case BackProcessMethods.clear
                    _endTime = DateTime.Now
                    bEnableEvents = True
                    SetProgramMessage(br.Response.MssgGral)
                    _filesByGroup = New Dictionary(Of String, List(Of FileInfo))
                    _fileList = New List(Of FileInfo)
                    ' With DoEvents set, the form closes and disposes itself once the run is
                    ' finished.
                    If Me.DoEvents Then
                        Me.Close()
                        Me.Dispose()
                    End If
                Case BackProcessMethods.LoadXMLs
                    _fileList.AddRange(CType(br.Response.Obj, IEnumerable(Of FileInfo)))
                Case BackProcessMethods.getRootFolders
                    ' Files are grouped by the message text, and a key's list is created the first
                    ' time that key appears.
                    If Not _filesByGroup.ContainsKey(br.Response.MssgGral) Then
                        Dim NewList As New List(Of FileInfo)
                        NewList.Add(CType(br.Response.Obj, FileInfo))
                        _filesByGroup.Add(br.Response.MssgGral, NewList)
                    Else
                        _filesByGroup(br.Response.MssgGral).Add(CType(br.Response.Obj, FileInfo))
                    End If
                Case BackProcessMethods.getRootFoldersReady
                    ' This replaces any groups built by getRootFolders with the task's complete
                    ' dictionary.
                    _filesByGroup = CType(br.Response.Obj, Dictionary(Of String, List(Of FileInfo)))
                Case BackProcessMethods.getCFDIRows
                    Dim r As DataRow = CType(br.Response.Obj, DataRow)
                    ' With DoEvents set and a row already present, row 0 is overwritten, so the
                    ' table keeps a single row; otherwise the values are appended as a new row.
                    ' AcceptChanges then marks every row unchanged.
                    If _resultTable.Rows.Count > 0 AndAlso Me.DoEvents Then
                        _resultTable.Rows(0).ItemArray = r.ItemArray
                    Else
                        _resultTable.Rows.Add(r.ItemArray)
                    End If
                    _resultTable.AcceptChanges()
                Case BackProcessMethods.CFDICheck
                    ' The target row is 0 when DoEvents is set; otherwise the task supplies the
                    ' row index in IntValue.
                    Dim curRowCFDI As Integer = IIf(Me.DoEvents, 0, br.Response.IntValue)
                    _resultTable.Rows(curRowCFDI).Item(idCFDI) = br.Response.StrValue
                    _resultTable.Rows(curRowCFDI).Item(IdReportePath) = br.Response.MssgGral
                    _resultTable.AcceptChanges()
                Case BackProcessMethods.ExcelReportGeneralFields
                    Dim curRow As Integer = IIf(Me.DoEvents, 0, br.Response.IntValue)
                    GridAsientosView.FocusedRowHandle = curRow
                Case BackProcessMethods.showWaitingScreen
                    _loadingSplash.SetCaption(br.Response.MssgGral)
                    _loadingSplash.SetDescription(br.Response.MssgDet)
                Case BackProcessMethods.showWaitingScreen2
                    _loadingSplash.Show("Exportando a Excel", "Espere un momento")
                Case BackProcessMethods.hideWaitingScreen
                    _loadingSplash.Hide()
                Case BackProcessMethods.SetProgramMessage
                    Me.Text = br.Response.MssgGral
                Case BackProcessMethods.ExportErrorFlow
                    AppendLogEntry(br.Response.MssgError, br.Response.MssgGral)
                Case BackProcessMethods.ExportToExcel
                    _endTime = DateTime.Now
                Case BackProcessMethods.ExportToExcelLogic
                    _endTime = DateTime.Now
                Case BackProcessMethods.LoadListICs
                    ' Marks the start of a run: events are suspended and both file collections
                    ' start empty until clear restores them.
                    bEnableEvents = False
                    _startTime = DateTime.Now
                    _filesByGroup = New Dictionary(Of String, List(Of FileInfo))
                    _fileList = New List(Of FileInfo)
            End Select
        Catch ex As Exception
            MessageBox.Show(String.Format("Ocurrió el siguiente error:  {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub HandleFormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The user is asked only while the worker thread is alive and DoEvents is false;
            ' answering No cancels the close. Any exception is ignored, and the close goes ahead
            ' with whatever Cancel already holds.
            If _backgroundCallback.ThreadToRun.IsAlive Then
                If Not Me.DoEvents Then
                    If MessageBox.Show("Si cierras el proceso se detendrá. ¿Estás seguro?", "Error",
                                       MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        e.Cancel = False
                    Else
                        e.Cancel = True
                    End If
                Else
                    e.Cancel = False
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The start is inclusive and the end is exclusive at the end value plus one day, so an end of
    ''' day 7 at midnight admits files created before day 8. An empty start sets no lower bound, and
    ''' an empty end admits only files created before now.
    ''' </summary>
    Private Function MatchesDateRange(file As FileInfo) As Boolean
        Return file.CreationTime >= IIf(deFechaInicial.EditValue IsNot Nothing, deFechaInicial.DateTime, DateTime.MinValue) AndAlso
            file.CreationTime < IIf(deFechaFinal.EditValue IsNot Nothing, deFechaFinal.DateTime.AddDays(1), DateTime.Now)
    End Function

End Class
