' Shows attached-file records in a grid and lets the user preview, export, search, add, edit and
' delete them. Set gMaestraId before the form loads: LoadData shows only that master's records
' when the id is positive, and all records otherwise. Add and edit open AttachFilesForm as a modal
' dialog with the same id. Every add, edit or delete ends by calling LoadData, so the grid is
' re-queried rather than patched in place.
Imports DevExpress.Utils.Menu

Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Common.Classes

Namespace Forms
Public Class xSYSALIX150010
    ''' <summary>
    ''' Master id that both filters the grid and is passed on to AttachFilesForm; zero or negative
    ''' means no filter.
    ''' </summary>
    Private m_gMaestraId As Integer

    Public Property gMaestraId() As Integer
        Get
            Return m_gMaestraId
        End Get
        Set(ByVal value As Integer)
            m_gMaestraId = value
        End Set
    End Property

#Region "Form events"

    ''' <summary>
    ''' Both flags are cleared while loading and restored in Finally, even on failure, so a nested
    ''' Load cannot run LoadData again.
    ''' </summary>
    Private Sub xSYSALIX150010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Me.bStart Then
            Me.bStart = False
            If Me.bEnableEvents Then
                Me.bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Try
                    LoadData()

                    FormNameBarStaticItem.Caption = Me.Name
                    SetProgramMessage("Obteniendo información...")
                Catch ex As Exception
                    ' LoadData rethrows its errors, so a failed first query ends up in this
                    ' message box rather than closing the form.
                    MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    Me.bStart = True
                    Me.bEnableEvents = True
                    Me.Cursor = Cursors.Default
                    SetProgramMessage("")
                End Try
            End If
        End If
    End Sub
#End Region
#Region "Search, add, edit and delete button events"

    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        GridControl1.ShowPrintPreview()
    End Sub

    Private Sub Export2ExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles Export2ExcelBarButtonItem.ItemClick
        CLS_Excel.ExportAndOpenExcelFile(GridControl1)
    End Sub

    ''' <summary>
    ''' Toggles the grid's find panel, so one button both shows and hides it.
    ''' </summary>
    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        If GridView1.IsFindPanelVisible Then
            GridView1.HideFindPanel()
        Else
            GridView1.ShowFindPanel()
        End If
    End Sub

    Private Sub AddBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddBarButtonItem.ItemClick

        Try
            ' Without FilesAttachedInfo the dialog gets no existing row, and the grid reloads
            ' after it closes whatever the dialog result.
            Using editForm = New AttachFilesForm()
                editForm.gMaestraId = m_gMaestraId
                editForm.ShowDialog()
                LoadData()
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message(), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub EditBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditBarButtonItem.ItemClick

        Try
            ' Skips when there is no focused row or its Id is not positive. The comparison uses
            ' the cell value as an Object.
            If GridView1.GetFocusedRow() IsNot Nothing AndAlso (GridView1.GetFocusedRowCellValue(IdGridColumn) > 0) Then
                Using editForm = New AttachFilesForm()
                    editForm.gMaestraId = m_gMaestraId
                    ' CType throws if the focused row is not a CLS_FilesAttechedInfo; the Catch
                    ' below shows that as a message.
                    editForm.FilesAttachedInfo = CType(GridView1.GetFocusedRow(), CLS_FilesAttechedInfo)
                    editForm.ShowDialog()
                    LoadData()
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message(), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    Private Sub DeleteBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DeleteBarButtonItem.ItemClick

        Try
            If GridView1.GetFocusedRow() IsNot Nothing AndAlso (GridView1.GetFocusedRowCellValue(IdGridColumn) > 0) Then
                If MessageBox.Show("Consifrma que desea eliminar el registro seleccionado?", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    Dim oCLS_FilesAttachedBAL = New CLS_FilesAttachedBAL()
                    Dim oCLS_FileAttach = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach()
                    ' TryCast gives Nothing for another row type, and then nothing is deleted.
                    Dim oCLS_FilesAttechedInfo As CLS_FilesAttechedInfo = TryCast(GridView1.GetFocusedRow(), CLS_FilesAttechedInfo)
                    If oCLS_FilesAttechedInfo IsNot Nothing Then
                        ' The record is deleted before its uploaded file, so if the file delete
                        ' throws, the record is already gone when the message appears.
                        oCLS_FilesAttachedBAL.Delete(oCLS_FilesAttechedInfo.Id)
                        oCLS_FileAttach.Delete(oCLS_FilesAttechedInfo.FileUploadedId)
                        LoadData()
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message(), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#End Region

#Region "Database helper functions"

    ''' <summary>
    ''' Replaces the grid's DataSource on each call; errors go back to the calling handler, which
    ''' reports them.
    ''' </summary>
    Private Sub LoadData()
        Try
            Dim oCLS_FilesAttachedBAL = New CLS_FilesAttachedBAL()
            If m_gMaestraId > 0 Then
                GridControl1.DataSource = oCLS_FilesAttachedBAL.GetEntityObjectsBygMaestraId(m_gMaestraId)
            Else
                GridControl1.DataSource = oCLS_FilesAttachedBAL.GetEntityObjects()
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region


End Class
End Namespace
