' Lists the classification groupings in a tree and lets the user add, edit, delete, assign print
' formats to, or configure reports for the focused grouping. Focusing a node stores its record in
' m_SelectedAgrupation, and every toolbar handler reads that field to decide what to act on.
' Records flagged IsDefault are refused for edit, delete and print format by throwing an exception
' that the handler's own Catch shows as a message. After each change dialog or delete,
' LoadAgrupaciones rebinds the tree from a fresh list so it shows the stored state.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Forms

Namespace Forms
Public Class ClassificationSettingsForm
    ''' <summary>
    ''' Holds the record behind the focused tree node; it stays Nothing until a node is focused, and
    ''' each action handler does nothing in that case.
    ''' </summary>
    Private m_SelectedAgrupation As CLS_AgrupacionesInfo

    Private Sub ClassificationSettingsForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' bStart and bEnableEvents act as guards: both are cleared while loading so reentrant load
        ' or guarded handlers are skipped, and the Finally sets both back to True even when
        ' loading fails.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Try

                    FormNameBarStaticItem.Caption = Me.Name
                    SetProgramMessage("")
                    LoadAgrupaciones()
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    bStart = True
                    bEnableEvents = True
                    SetProgramMessage("")
                End Try
            End If
        End If
    End Sub

    Private Sub ExpandBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExpandBarButtonItem.ItemClick
        TreeList1.ExpandAll()
    End Sub

    Private Sub CollapseBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CollapseBarButtonItem.ItemClick
        TreeList1.CollapseAll()
    End Sub
    Private Sub AddBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddBarButtonItem.ItemClick
        ' With no selection the new grouping starts with empty Origen and TipoComprobante;
        ' otherwise it inherits both from the focused grouping.
        Dim Origen As String = ""
        Dim TipoComprobante As String = ""
        If m_SelectedAgrupation IsNot Nothing Then
            Origen = m_SelectedAgrupation.Origen
            TipoComprobante = m_SelectedAgrupation.TipoComprobante
        End If
        Using f As New ClassificationSettingsForm2
            f.Origen = Origen
            f.TipoComprobante = TipoComprobante
            f.ShowDialog()
        End Using
        ' Reloads regardless of how the dialog was closed, so a cancelled dialog still triggers a
        ' rebind.
        LoadAgrupaciones()
    End Sub

    Private Sub EditBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditBarButtonItem.ItemClick
        Try
            If m_SelectedAgrupation IsNot Nothing Then
                ' Default records are rejected by throwing here, which the Catch below turns into
                ' an information box rather than an error.
                If Not m_SelectedAgrupation.IsDefault Then
                    Using xf As New ClassificationSettingsForm2
                        xf.AgrupacionInfo = m_SelectedAgrupation
                        xf.ShowDialog()
                    End Using
                    LoadAgrupaciones()
                Else
                    Throw New Exception("No puede modificar este registro.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub DeleteBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles DeleteBarButtonItem.ItemClick
        Try
            ' Id > 0 limits deletion to groupings with a positive Id.
            If m_SelectedAgrupation IsNot Nothing AndAlso m_SelectedAgrupation.Id > 0 Then
                If Not m_SelectedAgrupation.IsDefault Then
                    If MessageBox.Show("Confirma que desea elimar la clasificación seleccionada?", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                        ' Kept in a local so the reset, reload and log below use the deleted
                        ' record even if the reload changes the selection field.
                        Dim deletedAgrupation As CLS_AgrupacionesInfo = m_SelectedAgrupation
                        Dim balAgrupaciones As New CLS_AgrupacionesBAL
                        Dim nRes As Integer = balAgrupaciones.Delete(deletedAgrupation.Id)
                        ' Follow-up steps run only when Delete reports affected rows; a result of
                        ' 0 leaves the tree and log untouched without telling the user.
                        If nRes > 0 Then
                            Dim balgMaestra As New CLS_gMaestraBAL
                            ' Clears the grouping reference for records that pointed at the
                            ' deleted Id, so they are not left tied to a grouping that no longer
                            ' exists.
                            balgMaestra.resetAgrupacionByIdAgrupacion(deletedAgrupation.Id)
                            LoadAgrupaciones()
                            CLS_BitacoraBAL.PushBitacora("Eliminar agrupación", deletedAgrupation.Nombre, "", 0, "Eliminado OK",
                                                                            deletedAgrupation.Origen, "")
                        End If
                    End If
                Else
                    Throw New Exception("Esta clasificación no se puede eliminar.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub TreeList1_FocusedNodeChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles TreeList1.FocusedNodeChanged
        ' Casts the focused node's data record to the grouping type; every toolbar handler relies
        ' on this field being current.
        m_SelectedAgrupation = DirectCast(TreeList1.GetDataRecordByNode(e.Node), CLS_AgrupacionesInfo)
    End Sub


    Private Sub PrintFormatBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintFormatBarButtonItem.ItemClick
        Try

            If m_SelectedAgrupation IsNot Nothing Then
                If Not m_SelectedAgrupation.IsDefault Then
                    Using f As New PrintFormatAssignForm
                        ' The assignment form takes a list, so the single selection is wrapped in
                        ' a one-item list.
                        Dim Agrupaciones As New List(Of CLS_AgrupacionesInfo)
                        Agrupaciones.Add(m_SelectedAgrupation)
                        f.AgrupacionesInfo = Agrupaciones
                        f.ShowDialog()
                    End Using
                Else
                    Throw New Exception("Solo puede adjuntarles formato a las clasificaciones de 3er nivel")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub ProcessBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ProcessBarButtonItem.ItemClick
        ' Ignores clicks while another guarded operation is running; the flag is restored in
        ' Finally even if the dialog throws.
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Cursor = Cursors.WaitCursor
                If m_SelectedAgrupation IsNot Nothing Then
                    Using f As New ReportGroupConfigForm
                        f.AgrupacionId = m_SelectedAgrupation.Id
                        f.GroupName = m_SelectedAgrupation.Nombre
                        ' Opened with this form as owner, passing only the grouping's Id and name.
                        f.ShowDialog(Me)
                    End Using
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ProcessBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub LoadAgrupaciones()
        Dim bAgrupaciones As New CLS_AgrupacionesBAL
        ' Fetches all groupings and replaces the tree's data source with the new list, then fits
        ' column widths and expands every node.
        Dim Agrupaciones As List(Of CLS_AgrupacionesInfo) = bAgrupaciones.GetEntityObjects
        TreeList1.DataSource = Agrupaciones
        TreeList1.BestFitColumns()
        TreeList1.ExpandAll()

    End Sub

End Class
End Namespace
