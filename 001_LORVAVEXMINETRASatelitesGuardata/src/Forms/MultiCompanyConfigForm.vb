' Edits the multi-company configuration, a list pairing each company RFC with a project Id. Load
' reads the stored list into the grid and fills the project picker from the license projects. Add
' opens an entry panel, Ok checks the entry and appends it to the in-memory list, and Remove
' deletes one selected row from that list. Save rewrites the whole stored configuration from the
' list and closes the form. The bEnableEvents flag keeps handlers from re-entering, and Save
' relies on the BAL field that Load creates.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout

Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Namespace Forms
Public Class MultiCompanyConfigForm
    ''' <summary>
    ''' Created in Load and used by GuardarConfiguracionMultiempresa, so saving requires Load to
    ''' have run first.
    ''' </summary>
    Public ConfigMultiempresaBAL As CLS_gConfigMultiempresa_BAL = Nothing
    Private Sub xSYSALIX320110_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Loading proceeds only when bStart is already True on entry; Finally clears it, so a
        ' second Load returns early, and events are switched on only after loading.
        If Not bStart Then Return
        bStart = True
        Me.Cursor = Cursors.WaitCursor
        Try
            'Se imprime en la parte superior derecha el nombre del método y el formulario actual
            FormNameBarStaticItem.Caption = Me.Name
            ConfigMultiempresaBAL = New CLS_gConfigMultiempresa_BAL
            ProjectsGridControl.DataSource = CargarConfiguracionMultiempresa()
            LoadProjectsFromLicense()
            ' The entry panel starts collapsed; EnableControls expands it and DisableControls
            ' collapses it again.
            SplitContainerControl1.CollapsePanel = SplitCollapsePanel.Panel2
            SplitContainerControl1.Collapsed = True
            DisableControls()
        Catch ex As Exception
            MessageBox.Show($"xSYSALIX320110_Load: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            Me.Cursor = Cursors.Default
            bStart = False
            bEnableEvents = True
        End Try
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick

        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Events are briefly re-enabled so handlers triggered by moving focus to the ribbon
            ' can run before the grid list is read and saved.
            bEnableEvents = True
            RibbonControl.Focus()
            bEnableEvents = False
            ' If the grid source is not a List, Nothing is passed, the save throws, and the catch
            ' shows the error with the form left open.
            GuardarConfiguracionMultiempresa(TryCast(ProjectsGridControl.DataSource, List(Of CLS_gConfigMultiempresa_Info)))
            MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        Catch ex As Exception
            MessageBox.Show($"SaveBarButtonItem_ItemClick: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            ' Runs on success and failure alike, clearing any program message.
            Me.SetProgramMessage(String.Empty)
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    Private Sub AddProjectSimpleButton_Click(sender As Object, e As EventArgs) Handles AddProjectSimpleButton.Click
        EnableControls()
    End Sub

    Private Sub RemoveProjectSimpleButton_Click(sender As Object, e As EventArgs) Handles RemoveProjectSimpleButton.Click
        If Not bEnableEvents Then Return
        bEnableEvents = False
        Try
            ' Only the first non-group selected row is handled because of Exit For, so a multi-row
            ' selection still removes at most one project per click.
            For Each rowIndex As System.Int32 In ProjectsGridView.GetSelectedRows
                If ProjectsGridView.IsGroupRow(rowIndex) = False Then
                    Dim entity = TryCast(ProjectsGridView.GetRow(rowIndex), CLS_gConfigMultiempresa_Info)
                    If MessageBox.Show($"¿Realmente desea eliminar este proyecto [{entity.RFC} - {entity.IdProject}] de la configuración?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        ' The row leaves the bound list only; the stored configuration changes
                        ' only when Save is clicked.
                        ProjectsGridView.DeleteRow(rowIndex)
                    End If
                    Exit For
                End If
            Next
        Catch ex As Exception
            MessageBox.Show("Error en RemoveProjectSimpleButton_Click:" & ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    Private Sub OkSimpleButton_Click(sender As Object, e As EventArgs) Handles OkSimpleButton.Click

        If Not bEnableEvents Then Return
        bEnableEvents = False
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Exit Try jumps straight to Finally, which restores the cursor and re-enables events.
            If String.IsNullOrEmpty(RFCTextEdit.Text) Then
                MessageBox.Show("Falta capturar RFC", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Try
            End If

            ' EditValue is Nothing until a project is picked; a picked value is the numeric Id
            ' from the lookup table.
            If String.IsNullOrEmpty(IdProjectLookUpEdit.EditValue) OrElse IsNumeric(IdProjectLookUpEdit.EditValue) = False Then
                MessageBox.Show("Falta capturar IdProyecto", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Try
            End If
            'Verificación de unicidad
            Dim listasource = TryCast(ProjectsGridControl.DataSource, List(Of CLS_gConfigMultiempresa_Info))

            ' Both the project Id and the RFC must be unique in the list, so each appears in at
            ' most one pairing.
            If Not listasource.Find(Function(x) x.IdProject = CInt(IdProjectLookUpEdit.EditValue)) Is Nothing Then
                MessageBox.Show($"El IdProyecto [{IdProjectLookUpEdit.EditValue}] ya está en uso", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Try
            End If
            If Not listasource.Find(Function(x) x.RFC = RFCTextEdit.Text) Is Nothing Then
                MessageBox.Show($"La empresa [{RFCTextEdit.Text}] ya está en uso", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Try
            End If
            ' RazonSocial takes the lookup display text, which is the project ConfigurationName.
            listasource.Add(New CLS_gConfigMultiempresa_Info With {.RFC = RFCTextEdit.Text, .IdProject = IdProjectLookUpEdit.EditValue, .RazonSocial = IdProjectLookUpEdit.Text})
            ' A plain List raises no change notifications, so the grid must be told to reload it.
            ProjectsGridControl.RefreshDataSource()
            DisableControls()
        Catch ex As Exception
            MessageBox.Show("OkSimpleButton_Click:" & ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try

    End Sub

    Private Sub CancelSimpleButton_Click(sender As Object, e As EventArgs) Handles CancelSimpleButton.Click
        If Not bEnableEvents Then Return
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            DisableControls()
        Catch ex As Exception
            MessageBox.Show("Error en CancelSimpleButton_Click:" & ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try

    End Sub

    Private Sub RFCTextEdit_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles RFCTextEdit.Validating
        Dim textedit = TryCast(sender, TextEdit)

        ' An empty RFC passes here; OkSimpleButton_Click rejects it instead.
        If String.IsNullOrEmpty(textedit.Text) Then
            Exit Sub
        End If

        Dim validation As String = String.Empty

        ' The regex alone would also accept 9 or 10 characters without the trailing three, so this
        ' length test forces that suffix to be present.
        If textedit.Text.Length <> 12 AndAlso textedit.Text.Length <> 13 Then
            validation = "Debe escribir un RFC válido. Ejemplo: XAXX010101000"
        End If

        ' Uppercase only: 3 or 4 letters or ampersands, 6 digits, then 3 letters or digits.
        ' XAXX010101000 gives 4 + 6 + 3 = 13 characters and a three-letter form gives 12;
        ' lowercase input fails.
        Dim regex As String = "^[A-Z&]{3,4}(\d{6})(([A-Z0-9]){3})?$"

        Dim matched As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(textedit.Text, regex)

        If matched.Success = False Then
            validation = "Debe escribir un RFC válido. Ejemplo: XAXX010101000"
        End If

        If String.IsNullOrEmpty(validation) = False Then
            ' Cancelling keeps focus in the editor until the RFC is fixed or cleared.
            e.Cancel = True
            MessageBox.Show(validation, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    ''' <summary>
    ''' Browse mode: inputs are locked and cleared, and the list buttons come back on.
    ''' </summary>
    Private Sub DisableControls()

        RFCTextEdit.Enabled = False
        IdProjectLookUpEdit.Enabled = False
        RFCTextEdit.Text = String.Empty
        IdProjectLookUpEdit.EditValue = Nothing
        SplitContainerControl1.Collapsed = True
        AddProjectSimpleButton.Enabled = True
        RemoveProjectSimpleButton.Enabled = True

    End Sub

    ''' <summary>
    ''' Entry mode: inputs are cleared and unlocked, and Add and Remove are locked until Ok or
    ''' Cancel ends the entry.
    ''' </summary>
    Private Sub EnableControls()

        RFCTextEdit.Enabled = True
        IdProjectLookUpEdit.Enabled = True
        RFCTextEdit.Text = String.Empty
        IdProjectLookUpEdit.EditValue = Nothing
        SplitContainerControl1.Collapsed = False
        AddProjectSimpleButton.Enabled = False
        RemoveProjectSimpleButton.Enabled = False
        RFCTextEdit.Focus()

    End Sub

    Private Sub LoadProjectsFromLicense()

        Dim projectBAl As New CLS_Project
        Dim projects As List(Of CLS_ProjectInfo) = projectBAl.DeserializeProjects()
        ' With no license projects the lookup gets no data source, so Ok can never pass its
        ' project Id check.
        If Not projects Is Nothing AndAlso projects.Count > 0 Then
            Dim dt As New DataTable
            dt.Columns.Add("Id", GetType(Integer))
            ' Column 1 is the one AutoSearchColumnIndex points at, so typing searches by
            ' configuration name.
            dt.Columns.Add("ConfigurationName", "".GetType)
            For Each itm In projects
                dt.Rows.Add(New Object() {itm.Id, itm.ConfigurationName})
            Next
            IdProjectLookUpEdit.Properties.DataSource = dt
            IdProjectLookUpEdit.Properties.ValueMember = "Id"
            IdProjectLookUpEdit.Properties.DisplayMember = "ConfigurationName"
            IdProjectLookUpEdit.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
            ' One dropdown row per project, so the whole list shows at once.
            IdProjectLookUpEdit.Properties.DropDownRows = projects.Count
            IdProjectLookUpEdit.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.AutoComplete
            IdProjectLookUpEdit.Properties.AutoSearchColumnIndex = 1
        End If

    End Sub

    Public Shared Function CargarConfiguracionMultiempresa() As List(Of CLS_gConfigMultiempresa_Info)
        Try
            Dim ConfigMultiempresaBAL As New CLS_gConfigMultiempresa_BAL
            Return ConfigMultiempresaBAL.GetAllEntityObject()
        Catch ex As Exception
            ' The rethrown exception carries only the method name, so the load error box does not
            ' show the underlying message.
            Throw New Exception($"CargarConfiguracionMultiempresa")
        End Try
    End Function

    Public Sub GuardarConfiguracionMultiempresa(ProjectsConfig As List(Of CLS_gConfigMultiempresa_Info))
        Try
            If ProjectsConfig Is Nothing Then Throw New ArgumentNullException(NameOf(ProjectsConfig))
            ' The stored configuration is replaced wholesale: everything is deleted first, then
            ' each list item is saved, so an empty list leaves nothing stored.
            ConfigMultiempresaBAL.Delete()
            If ProjectsConfig.Count > 0 Then
                For Each itm In ProjectsConfig
                    ConfigMultiempresaBAL.Save(itm)
                Next
            End If
        Catch ex As Exception
            ' Errors are wrapped with the method name and reach the Save handler's message box.
            Throw New Exception($"GuardarConfiguracionMultiempresa: {ex.Message}")
        End Try
    End Sub

End Class
End Namespace
