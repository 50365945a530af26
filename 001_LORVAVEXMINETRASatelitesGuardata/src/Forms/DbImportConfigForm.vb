' Lets a user define how records are imported from an external SQL Server table: the connection,
' the database, the table, and which of that table's columns feeds each fixed import field. It
' also keeps a separate list that pairs each RFC with a licensed project id. Connection settings
' and field bindings live in ServerConfig, which is read from and written to FileConfigName and
' filtered by ConfigKey; the RFC/project list is bound to ProjectsGridControl and stored in
' MultiEmpresaConfig.xml by the two shared methods near the end. Choosing a configuration id runs
' FillControls, which in turn loads the database list, then the table list, then ReadControls, so
' the binding grid is rebuilt from live column names. The bEnableEvents flag keeps handlers from
' re-entering one another, and several methods switch it on purpose so that this chain can run.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text.RegularExpressions
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace Forms
Public Class DbImportConfigForm
    Inherits eBookGeneralRibbonForm

    ''' <summary>
    ''' File name passed to LoadOrSaveFromFile and SaveToFile. The load, Leave, help-list and save
    ''' paths all read or write this one file.
    ''' </summary>
    Public Const FileConfigName As String = "ExternalServerConfig.xml"
    ''' <summary>
    ''' Marks this form's entries in the shared settings: server entries are matched on Key and
    ''' binding groups on ConfigKey, so entries stored under other keys are not shown or edited
    ''' here.
    ''' </summary>
    Public Const ConfigKey As String = "GuardataDefaultImport"

    ''' <summary>
    ''' In-memory copy of the whole settings file. ReadControls and the binding grid change it
    ''' directly, so unsaved edits stay in it until IdButtonEdit_Leave reloads it from disk or Save
    ''' writes it out.
    ''' </summary>
    Private ServerConfig As CLS_ExternalTable_Info

    ''' <summary>
    ''' The body runs only while bStart is set, and the Finally clears it. The Finally also turns on
    ''' bEnableEvents, after which the guarded handlers start responding. An exception in any step
    ''' is only reported, so the form stays open with whatever had been filled.
    ''' </summary>
    Private Sub DbImportConfigForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If bStart Then
            bStart = True
            Cursor = Cursors.WaitCursor
            Try
                FormNameBarStaticItem.Caption = Name
                If ServerConfig Is Nothing Then ServerConfig = New CLS_ExternalTable_Info
                ' The returned instance replaces the empty one created just above.
                ServerConfig = ServerConfig.LoadOrSaveFromFile(FileConfigName)

                ' An id of 0 makes FillControls show the first entry stored under ConfigKey.
                FillControls(0)

                ProjectsGridControl.DataSource = CargarConfiguracionMultiempresa()

                LoadProjectsFromLicense()

                ' The collapsible panel opens only through EnableControls, when a project is being
                ' added; DisableControls returns the form to list mode.
                SplitContainerControl1.CollapsePanel = DevExpress.XtraEditors.SplitCollapsePanel.Panel2
                SplitContainerControl1.Collapsed = True

                DisableControls()
            Catch ex As Exception
                MessageBox.Show($"xSYSALIX320110_Load: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                Cursor = Cursors.Default
                bStart = False
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Commits pending editor values, validates the form and the connection, copies the controls
    ''' into ServerConfig, runs LayoutCheckConfig, unbinds Origen for some table-content choices,
    ''' then writes both files and closes. An exception from LayoutCheckConfig or from the loop ends
    ''' the save before anything is written.
    ''' </summary>
    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Cursor = Cursors.WaitCursor
            Try
                ' Events are switched on briefly while focus moves to the ribbon. This lets the
                ' focused editor commit its value and lets Leave handlers such as
                ' IdButtonEdit_Leave run before the fields are read. Events are switched off again
                ' so that nothing triggered later in the save re-enters the guarded handlers.
                bEnableEvents = True

                RibbonControl.Focus()

                bEnableEvents = False

                ' validar campos y conexion
                If FormIsValid() AndAlso CheckConnection() Then

                    SetProgramMessage("Guardando configuración...")

                    ' Besides copying values, ReadControls reloads the column names and rebinds
                    ' the grid. It throws if the database or table selection is empty, and the
                    ' outer Catch reports that.
                    ReadControls()

                    Try
                        Dim InterfazDAL = New CLS_InterfazSql_BAL
                        ' An error from this call shows its own message and leaves through Exit
                        ' Sub; the Finally still restores the cursor and bEnableEvents.
                        InterfazDAL.LayoutCheckConfig(ServerConfig, CType(IdButtonEdit.EditValue, Integer), ConfigKey)

                        ' Covers every stored entry, not only the current one. When CustomField1
                        ' (the table-content choice) is non-blank and is not VARIADO in any letter
                        ' case, the Origen binding is emptied. When it is blank or VARIADO, the
                        ' binding is kept.
                        For Each item In ServerConfig.ServerConfig
                            If Not String.IsNullOrWhiteSpace(item.CustomField1) AndAlso item.CustomField1.Trim.ToUpper <> "VARIADO" Then
                                Dim BindingFieldsGroup = ServerConfig.BindingFields.Find(Function(x) x.ConfigId = item.Id AndAlso x.ConfigKey = item.Key)
                                If BindingFieldsGroup IsNot Nothing Then
                                    Dim Field = BindingFieldsGroup.Field.Find(Function(x) x.FieldName = "Origen")
                                    If Field IsNot Nothing Then Field.BindingFieldName = String.Empty
                                End If
                            End If
                        Next
                    Catch ex As Exception
                        MessageBox.Show($"{ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try

                    ' Writes the whole ServerConfig, entries under other keys included, before the
                    ' project list is saved.
                    ServerConfig.SaveToFile(FileConfigName)

                    ' This is the list built by CargarConfiguracionMultiempresa and edited by the
                    ' OK and remove buttons, so it is written back exactly as it stands in the
                    ' grid.
                    GuardarConfiguracionMultiempresa(TryCast(ProjectsGridControl.DataSource, List(Of EmpresaProjectConfig)))

                    MessageBox.Show($"Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Close()

                End If
            Catch ex As Exception
                MessageBox.Show($"SaveBarButtonItem_ItemClick: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                SetProgramMessage(String.Empty)
                Cursor = Cursors.Default

                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs each time the database combo gets focus, and when FillControls calls it. It connects to
    ''' master with the typed credentials and reloads the names from sys.databases. Both the
    ''' database and table lists are cleared first, because entries from an earlier server or
    ''' database would be stale. An Exit Sub inside the Try still runs the Finally, so the cursor
    ''' and bEnableEvents come back even when a field is missing.
    ''' </summary>
    Private Sub DataBaseNameComboBoxEdit_Enter(sender As Object, e As EventArgs) Handles DataBaseNameComboBoxEdit.Enter
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Dim SplashScreenManager1 As New SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.WinForms.WaitForm1), True, True)
            Try
                If String.IsNullOrWhiteSpace(ServerTextEdit.Text) Then
                    ServerTextEdit.Focus()
                    MessageBox.Show($"Falta definir el Servidor.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                If String.IsNullOrWhiteSpace(UserNameTextEdit.Text) Then
                    UserNameTextEdit.Focus()
                    MessageBox.Show($"No se ha indicado el nombre del usuario.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                If String.IsNullOrWhiteSpace(PasswordTextEdit.Text) Then
                    PasswordTextEdit.Focus()
                    MessageBox.Show($"No se ha indicado la contraseña de acceso..", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' The wait form appears only after the three checks pass. The Catch closes it
                ' before the error message box is shown.
                SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormCaption("Espere un momento.")
                SplashScreenManager1.SetWaitFormDescription("Cargando Bases de Datos...")

                SetProgramMessage("Obteniendo información de la base de datos")

                DataBaseNameComboBoxEdit.Properties.Items.Clear()
                DataBaseNameComboBoxEdit.Text = String.Empty
                DataBaseNameComboBoxEdit.SelectedIndex = -1

                TableNameComboBoxEdit.Properties.Items.Clear()
                TableNameComboBoxEdit.Text = String.Empty
                TableNameComboBoxEdit.SelectedIndex = -1

                ' Connects to master because no database has been chosen yet at this point.
                Dim connStr = SqlHelper.BuildSQLConnectionString(ServerTextEdit.Text, UserNameTextEdit.Text, PasswordTextEdit.Text, "master")

                Dim query As String
                Using conn As New SqlConnection(connStr)
                    conn.Open()

                    query = "select name from sys.databases;"
                    Dim command As SqlCommand = New SqlCommand(query, conn)
                    Dim reader As SqlDataReader = command.ExecuteReader()

                    While reader.Read()
                        DataBaseNameComboBoxEdit.Properties.Items.Add(reader(0).ToString())
                    End While

                    conn.Close()
                End Using
            Catch ex As Exception
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                MessageBox.Show($"La respuesta del servidor fue la siguiente: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()

                SetProgramMessage(String.Empty)
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reloads the table list for the newly selected database from information_schema.tables. It
    ''' makes the same credential checks as the Enter handler and also requires a selection. The
    ''' binding column choices are cleared as well, since they belonged to a table in the previous
    ''' database. Only table_name is read, so tables from different schemas appear unqualified and
    ''' the same name can appear twice.
    ''' </summary>
    Private Sub DataBaseNameComboBoxEdit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DataBaseNameComboBoxEdit.SelectedIndexChanged
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Dim SplashScreenManager1 As New SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.WinForms.WaitForm1), True, True)
            Try
                If String.IsNullOrWhiteSpace(ServerTextEdit.Text) Then
                    ServerTextEdit.Focus()
                    MessageBox.Show($"Falta definir el Servidor.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                If String.IsNullOrWhiteSpace(UserNameTextEdit.Text) Then
                    UserNameTextEdit.Focus()
                    MessageBox.Show($"No se ha indicado el nombre del usuario.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                If String.IsNullOrWhiteSpace(PasswordTextEdit.Text) Then
                    PasswordTextEdit.Focus()
                    MessageBox.Show($"No se ha indicado la contraseña de acceso..", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                If DataBaseNameComboBoxEdit.SelectedIndex < 0 Then
                    DataBaseNameComboBoxEdit.Focus()
                    MessageBox.Show($"No se ha seleccionado una base de datos.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormCaption("Espere un momento.")
                SplashScreenManager1.SetWaitFormDescription("Cargando Tablas...")

                SetProgramMessage("Obteniendo información de la base de datos")

                TableNameComboBoxEdit.Properties.Items.Clear()
                TableNameComboBoxEdit.Text = String.Empty
                TableNameComboBoxEdit.SelectedIndex = -1

                BindingFieldsRepositoryItemComboBox.Items.Clear()

                Dim connStr = SqlHelper.BuildSQLConnectionString(ServerTextEdit.Text, UserNameTextEdit.Text, PasswordTextEdit.Text, CType(DataBaseNameComboBoxEdit.SelectedItem, String))

                Dim query As String
                Using conn As New SqlConnection(connStr)
                    conn.Open()

                    query = "select table_name from information_schema.tables;"
                    Dim command As SqlCommand = New SqlCommand(query, conn)
                    Dim reader As SqlDataReader = command.ExecuteReader()

                    While reader.Read()
                        TableNameComboBoxEdit.Properties.Items.Add(reader(0).ToString())
                    End While

                    conn.Close()
                End Using
            Catch ex As Exception
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                MessageBox.Show($"La respuesta del servidor fue la siguiente: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()

                SetProgramMessage(String.Empty)
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Not guarded by bEnableEvents, so it also runs when FillControls sets the table; a negative
    ''' index, as left by clearing the combo, is ignored. ReadControls writes the current fields
    ''' into ServerConfig and loads the table's columns into the binding dropdown and grid. Unlike
    ''' in the save path, a failure of LayoutCheckConfig is ignored here.
    ''' </summary>
    Private Sub TableNameComboBoxEdit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TableNameComboBoxEdit.SelectedIndexChanged
        If TableNameComboBoxEdit.SelectedIndex < 0 Then Exit Sub
        Cursor = Cursors.WaitCursor
        Dim SplashScreenManager1 As New SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.WinForms.WaitForm1), True, True)
        Try
            SplashScreenManager1.ShowWaitForm()
            SplashScreenManager1.SetWaitFormCaption("Espere un momento.")
            SplashScreenManager1.SetWaitFormDescription("Cargando Columnas...")

            ReadControls()

            Try
                Dim InterfazDAL = New CLS_InterfazSql_BAL
                InterfazDAL.LayoutCheckConfig(ServerConfig, CInt(IdButtonEdit.EditValue), ConfigKey)
            Catch
            End Try
        Catch ex As Exception
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            MessageBox.Show($"TableNameComboBoxEdit_SelectedIndexChanged: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Cursor = Cursors.Default
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
        End Try
    End Sub

    ''' <summary>
    ''' Colours rows whose bound column is not among the columns loaded for the current table. The
    ''' Origen row turns grey when the table-content combo is past its first item, which matches the
    ''' save step that clears that binding; every other unmatched row turns light salmon. Example:
    ''' with columns Id and Amount loaded, a row bound to Total is salmon. Styling errors are
    ''' swallowed so painting continues.
    ''' </summary>
    Private Sub BindingFieldsGridView_RowStyle(sender As Object, e As RowStyleEventArgs) Handles BindingFieldsGridView.RowStyle
        Try
            Dim CurrentCellValue = CType(BindingFieldsGridView.GetRowCellValue(e.RowHandle, BindingFieldNameGridColumn.FieldName), String)
            If Not BindingFieldsRepositoryItemComboBox.Items.Contains(CurrentCellValue) Then
                Dim FieldValue As String
                FieldValue = CType(BindingFieldsGridView.GetRowCellValue(e.RowHandle, FieldNameGridColumn.FieldName), String)
                If FieldValue = "Origen" AndAlso TableContentComboBoxEdit.SelectedIndex > 0 Then
                    e.Appearance.BackColor = Color.Gray
                Else
                    e.Appearance.BackColor = Color.LightSalmon
                End If
            End If
        Catch
        End Try
    End Sub

#Region "Configuracion de servidores"
    ''' <summary>
    ''' Sets Tag to 1 as an edited mark whenever the id text changes outside form start-up,
    ''' including when the help list or FillControls sets it. IdButtonEdit_Leave reloads only when
    ''' this mark is present.
    ''' </summary>
    Private Sub IdButtonEdit_TextChanged(sender As Object, e As EventArgs) Handles IdButtonEdit.TextChanged
        If Not bStart Then
            IdButtonEdit.Tag = 1
        End If
    End Sub

    ''' <summary>
    ''' When leaving the id box after an edit, discards unsaved changes by reloading ServerConfig
    ''' from the file, then shows the entry for the typed id. An empty id converts to 0 and shows
    ''' the first entry under ConfigKey. An id with no stored entry leaves the fields cleared, ready
    ''' for a new configuration under that id. Non-numeric text makes CInt fail, and the error is
    ''' reported.
    ''' </summary>
    Private Sub IdButtonEdit_Leave(sender As Object, e As EventArgs) Handles IdButtonEdit.Leave
        If bEnableEvents Then
            bEnableEvents = False

            Try
                If IdButtonEdit.Tag IsNot Nothing Then
                    IdButtonEdit.Tag = Nothing
                    ServerConfig = ServerConfig.LoadOrSaveFromFile(FileConfigName)
                    FillControls(CInt(IdButtonEdit.EditValue))
                End If
            Catch ex As Exception
                MessageBox.Show($"IdButtonEdit_Leave: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Finally
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds a one-column table of the ids stored under ConfigKey, reading them fresh from the
    ''' file rather than from ServerConfig, and offers them in the help dialog; a returned row sets
    ''' the id. The Finally turns events back on before calling IdButtonEdit_Leave directly. This
    ''' order matters because Leave does nothing while bEnableEvents is off, and calling it here
    ''' makes the chosen entry load at once.
    ''' </summary>
    Private Sub IdButtonEdit_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles IdButtonEdit.ButtonClick
        If bEnableEvents Then
            bEnableEvents = False

            Try
                Dim InfoCore = New CLS_ExternalTable_Info
                InfoCore = InfoCore.LoadOrSaveFromFile(FileConfigName)

                Dim dt = New DataTable

                dt.Columns.Add("Id", GetType(Integer))

                For Each item In InfoCore.ServerConfig
                    If item.Key = ConfigKey Then
                        dt.Rows.Add(item.Id)
                    End If
                Next

                Dim drOut = Funciones.ayudaF4x_(dt, String.Empty, "Ayuda de Configuraciones.", "Id", "Id", "", "", "", "", "", "")

                If drOut IsNot Nothing Then
                    IdButtonEdit.EditValue = CInt(drOut("Id"))
                End If
            Catch ex As Exception
                MessageBox.Show($"IdButtonEdit_ButtonClick: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Finally
                bEnableEvents = True
                IdButtonEdit_Leave(Nothing, Nothing)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Double-click and F4 both open the same id help list as the edit button.
    ''' </summary>
    Private Sub IdButtonEdit_DoubleClick(sender As Object, e As EventArgs) Handles IdButtonEdit.DoubleClick
        IdButtonEdit_ButtonClick(Nothing, Nothing)
    End Sub

    Private Sub IdButtonEdit_KeyDown(sender As Object, e As KeyEventArgs) Handles IdButtonEdit.KeyDown
        If e.KeyCode = Keys.F4 Then
            IdButtonEdit_ButtonClick(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Only opens the input area; OkSimpleButton_Click is what adds the project to the list.
    ''' </summary>
    Private Sub AddProjectSimpleButton_Click(sender As Object, e As EventArgs) Handles AddProjectSimpleButton.Click
        EnableControls()
    End Sub

    ''' <summary>
    ''' Acts only on the first selected row that is not a group row. The loop ends after that row
    ''' whether or not the user confirms, so a multi-row selection needs one click per row. The
    ''' change stays in the grid's data until Save writes the list to disk.
    ''' </summary>
    Private Sub RemoveProjectSimpleButton_Click(sender As Object, e As EventArgs) Handles RemoveProjectSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False

            Try
                Dim selectedRows As Integer() = ProjectsGridView.GetSelectedRows()
                For Each selectedRow As Integer In selectedRows
                    If Not ProjectsGridView.IsGroupRow(selectedRow) Then
                        Dim row As EmpresaProjectConfig = TryCast(ProjectsGridView.GetRow(selectedRow), EmpresaProjectConfig)

                        If MessageBox.Show($"¿Realmente desea eliminar este proyecto [{row.RFC} - {row.ProjectId}] de la configuración?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            ProjectsGridView.DeleteRow(selectedRow)
                        End If

                        Exit For
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show("Error en RemoveProjectSimpleButton_Click:" & ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Adds an RFC/project pair to the bound list after four checks: the RFC is present, the
    ''' project text is present and numeric, the project id is not already listed, and the RFC is
    ''' not already listed. Each RFC and each project id therefore appears at most once. The RFC
    ''' comparison is exact and case-sensitive. Nothing reaches disk until Save.
    ''' </summary>
    Private Sub OkSimpleButton_Click(sender As Object, e As EventArgs) Handles OkSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Cursor = Cursors.WaitCursor
                If String.IsNullOrEmpty(RFCTextEdit.Text) Then
                    MessageBox.Show("Falta capturar RFC", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                If String.IsNullOrEmpty(IdProjectLookUpEdit.Text) OrElse Not IsNumeric(IdProjectLookUpEdit.Text) Then
                    MessageBox.Show("Falta capturar IdProyecto", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                Dim lstData As List(Of EmpresaProjectConfig) = TryCast(ProjectsGridControl.DataSource, List(Of EmpresaProjectConfig))

                ' Example: with RFC ABC010101AB1 and project 5 already listed, adding project 5
                ' for any RFC is refused here, and adding RFC ABC010101AB1 with project 6 is
                ' refused by the next check.
                If lstData.Find(Function(x) x.ProjectId = CInt(IdProjectLookUpEdit.Text)) IsNot Nothing Then
                    MessageBox.Show($"El IdProyecto [{IdProjectLookUpEdit.Text}] ya está en uso", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                If lstData.Find(Function(x) x.RFC = RFCTextEdit.Text) IsNot Nothing Then
                    MessageBox.Show($"La empresa [{RFCTextEdit.Text}] ya está en uso", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' A plain List raises no change notifications, so the grid has to be refreshed by
                ' hand to show the new row.
                lstData.Add(New EmpresaProjectConfig With {.RFC = RFCTextEdit.Text, .ProjectId = CInt(IdProjectLookUpEdit.Text)})
                ProjectsGridControl.RefreshDataSource()

                DisableControls()

            Catch ex As Exception
                MessageBox.Show("OkSimpleButton_Click:" & ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

    Private Sub CancelSimpleButton_Click(sender As Object, e As EventArgs) Handles CancelSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                DisableControls()
            Catch ex As Exception
                MessageBox.Show("Error en CancelSimpleButton_Click:" & ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

    ''' <summary>
    ''' An empty box is accepted. Otherwise the text must have 12 or 13 characters and match the
    ''' pattern: 3–4 uppercase letters or '&amp;', then six digits, then an optional block of three
    ''' uppercase letters or digits. Failing either check cancels validation, so focus stays in the
    ''' box. Example: XAXX010101000 is 4+6+3 = 13 characters and passes; ABC010101 matches the
    ''' pattern but is only 9 characters, so the length test refuses it; lowercase letters fail the
    ''' pattern.
    ''' </summary>
    Private Sub RFCTextEdit_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles RFCTextEdit.Validating
        Dim txt As TextEdit = TryCast(sender, TextEdit)
        If String.IsNullOrEmpty(txt.Text) Then Return
        Dim msg = String.Empty

        If txt.Text.Length <> 12 AndAlso txt.Text.Length <> 13 Then
            msg = "Debe escribir un RFC válido. Ejemplo: XAXX010101000"
        End If

        Dim pattern = "^[A-Z&]{3,4}(\d{6})(([A-Z0-9]){3})?$"
        Dim match As Match = Regex.Match(txt.Text, pattern)

        If Not match.Success Then
            msg = "Debe escribir un RFC válido. Ejemplo: XAXX010101000"
        End If

        If Not String.IsNullOrEmpty(msg) Then
            e.Cancel = True
            MessageBox.Show(msg, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Moves focus to the binding grid once the table-content choice changes; the grey or salmon
    ''' colouring of the Origen row depends on this choice.
    ''' </summary>
    Private Sub TableContentComboBoxEdit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TableContentComboBoxEdit.SelectedIndexChanged
        BindingFieldsGridControl.Focus()
    End Sub

#End Region

    ''' <summary>
    ''' Clears the fields, then shows one stored entry. A positive id must match both Id and
    ''' ConfigKey, while 0 takes the first entry under ConfigKey; an id with no match leaves
    ''' everything cleared. Any error is rethrown with the method name in front.
    ''' </summary>
    Private Sub FillControls(ConfigId As Integer)
        Try
            ClearControls()

            If ServerConfig.ServerConfig.Count > 0 Then
                Dim Config As CLS_ExternalTable_InfoServerConfig
                If ConfigId > 0 Then
                    Config = ServerConfig.ServerConfig.Find(Function(x) x.Id = ConfigId AndAlso x.Key = ConfigKey)
                Else
                    Config = ServerConfig.ServerConfig.Find(Function(x) x.Key = ConfigKey)
                End If
                If Config IsNot Nothing Then
                    With Config
                        IdButtonEdit.EditValue = .Id
                        ServerTextEdit.Text = .Server
                        UserNameTextEdit.Text = .UserName
                        PasswordTextEdit.Text = .Password

                        ' CustomField1 holds the table-content choice written by ReadControls.
                        TableContentComboBoxEdit.SelectedItem = .CustomField1

                        ' CustomField2 holds the check state as Boolean text written by
                        ' ReadControls. Text that cannot be converted, such as an empty value,
                        ' falls back to unchecked.
                        Try
                            DeleteXmlsCheckEdit.Checked = CType(.CustomField2, Boolean)
                        Catch
                            DeleteXmlsCheckEdit.Checked = False
                        End Try
                        ' Events are switched on so that the Enter handler does not return early.
                        ' It fills the database list, and its Finally leaves events on. As a
                        ' result, setting the database next also fires the table-list load, and
                        ' setting the table runs ReadControls through its unguarded handler. The
                        ' database list is filled first so the stored name can be found among its
                        ' items.
                        bEnableEvents = True
                        DataBaseNameComboBoxEdit_Enter(DataBaseNameComboBoxEdit, Nothing)

                        DataBaseNameComboBoxEdit.SelectedItem = .DataBaseName

                        TableNameComboBoxEdit.SelectedItem = .TableName

                        ' Switched off again on return; callers such as Load and
                        ' IdButtonEdit_Leave turn it back on in their Finally blocks.
                        bEnableEvents = False
                    End With
                End If
            End If
        Catch ex As Exception
            Throw New Exception($"FillControls: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Empties every input and removes the id's edited mark. The table-content combo goes back to
    ''' index 0, the choice for which RowStyle does not grey the Origen row.
    ''' </summary>
    Private Sub ClearControls()
        IdButtonEdit.Tag = Nothing
        ServerTextEdit.Text = String.Empty
        UserNameTextEdit.Text = String.Empty
        PasswordTextEdit.Text = String.Empty

        TableContentComboBoxEdit.SelectedIndex = 0
        DeleteXmlsCheckEdit.Checked = False

        DataBaseNameComboBoxEdit.Properties.Items.Clear()
        DataBaseNameComboBoxEdit.Text = String.Empty
        DataBaseNameComboBoxEdit.SelectedIndex = -1

        TableNameComboBoxEdit.Properties.Items.Clear()
        TableNameComboBoxEdit.Text = String.Empty
        TableNameComboBoxEdit.SelectedIndex = -1

        BindingFieldsRepositoryItemComboBox.Items.Clear()

        BindingFieldsGridControl.DataSource = Nothing
    End Sub

    ''' <summary>
    ''' Copies the form into ServerConfig, creating the entry for the current id and ConfigKey if
    ''' none exists. It then makes sure a binding-field group exists for that entry and loads the
    ''' table's columns. Values are trimmed before storing, and a missing database or table
    ''' selection makes the Trim calls throw. Errors are rethrown with the method name in front.
    ''' </summary>
    Private Sub ReadControls()
        Try
            Dim ConfigId = CInt(IdButtonEdit.EditValue)

            Dim Config As CLS_ExternalTable_InfoServerConfig = Nothing
            If ServerConfig.ServerConfig.Count > 0 Then Config = ServerConfig.ServerConfig.Find(Function(x) x.Id = ConfigId And x.Key = ConfigKey)
            If Config Is Nothing Then
                Config = New CLS_ExternalTable_InfoServerConfig With {.Id = ConfigId}
                ServerConfig.ServerConfig.Add(Config)
            End If

            With Config
                .Id = ConfigId
                .Key = ConfigKey
                .Server = ServerTextEdit.Text.Trim
                .UserName = UserNameTextEdit.Text.Trim
                .Password = PasswordTextEdit.Text.Trim

                .DataBaseName = DataBaseNameComboBoxEdit.SelectedItem.Trim
                .TableName = TableNameComboBoxEdit.SelectedItem.Trim

                .CustomField1 = CType(TableContentComboBoxEdit.SelectedItem, String)
                ' Stored as Boolean text, which FillControls converts back.
                .CustomField2 = DeleteXmlsCheckEdit.Checked.ToString
            End With

            If ServerConfig.BindingFields Is Nothing Then ServerConfig.BindingFields = New List(Of CLS_ExternalTable_InfoBindingFields)

            Dim BindingFields As CLS_ExternalTable_InfoBindingFields = Nothing
            BindingFields = ServerConfig.BindingFields.Find(Function(x) x.ConfigId = ConfigId And x.ConfigKey = ConfigKey)

            ' The template from GetXmlBindingFields becomes the new group when none exists;
            ' otherwise it is used only to add missing fields. Example: a stored group with fields
            ' A and B, checked against a template with A, B and C, gains C and keeps the saved
            ' bindings of A and B.
            Dim BindingFieldsXml = CLS_InterfazSql_BAL.GetXmlBindingFields

            If BindingFields Is Nothing Then
                BindingFields = BindingFieldsXml

                With BindingFields
                    .ConfigId = ConfigId
                    .ConfigKey = ConfigKey
                End With

                ServerConfig.BindingFields.Add(BindingFields)
            End If

            For Each xmlField In BindingFieldsXml.Field
                If BindingFields.Field.Find(Function(x) x.FieldName = xmlField.FieldName) Is Nothing Then
                    BindingFields.Field.Add(xmlField)
                End If
            Next

            Dim ConnStr = SqlHelper.BuildSQLConnectionString(Config.Server, Config.UserName, Config.Password, Config.DataBaseName)
            Dim Interfaz = New CLS_InterfazSql_BAL With {.ConnectionString = ConnStr}

            ' The selected table's column names become the dropdown choices for the binding
            ' column, and RowStyle checks each row's binding against them.
            Dim DataList = Interfaz.GetTableColumns(Config.TableName, ConnStr)

            BindingFieldsRepositoryItemComboBox.Items.Clear()
            BindingFieldsRepositoryItemComboBox.Items.AddRange(DataList)

            ' The grid is bound to the stored group's own field list, so edits in the grid change
            ' ServerConfig directly.
            BindingFieldsGridControl.DataSource = BindingFields.Field

        Catch ex As Exception
            Throw New Exception($"ReadControls: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Checks server, user, password, database and table in that order. At the first failure it
    ''' focuses that control, shows a message and returns False.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            If String.IsNullOrWhiteSpace(ServerTextEdit.Text) Then
                ServerTextEdit.Focus()
                MessageBox.Show($"Falta definir el Servidor.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            If String.IsNullOrWhiteSpace(UserNameTextEdit.Text) Then
                UserNameTextEdit.Focus()
                MessageBox.Show($"No se ha indicado el nombre del usuario.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            If String.IsNullOrWhiteSpace(PasswordTextEdit.Text) Then
                PasswordTextEdit.Focus()
                MessageBox.Show($"No se ha indicado la contraseña de acceso..", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            If DataBaseNameComboBoxEdit.SelectedIndex < 0 Then
                DataBaseNameComboBoxEdit.Focus()
                MessageBox.Show($"No se ha seleccionado una base de datos.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            If TableNameComboBoxEdit.SelectedIndex < 0 Then
                TableNameComboBoxEdit.Focus()
                MessageBox.Show($"No se ha seleccionado una tabla.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens the selected database with the typed credentials and runs select top 0 * on the table.
    ''' The query returns no rows, but it fails if the database cannot be opened or the table cannot
    ''' be read. The name is wrapped in brackets with any ']' doubled, so a]b becomes [a]]b]. A
    ''' failure shows the server's message and returns False.
    ''' </summary>
    Private Function CheckConnection() As Boolean
        Try
            Dim sqlConnectionString As String = SqlHelper.BuildSQLConnectionString(ServerTextEdit.Text, UserNameTextEdit.Text, PasswordTextEdit.Text, CType(DataBaseNameComboBoxEdit.SelectedItem, String))

            Dim sqlquery As String
            Using sqlCnn As SqlConnection = New SqlConnection(sqlConnectionString)
                sqlCnn.Open()

                Dim tableName As String = CType(TableNameComboBoxEdit.SelectedItem, String)
                sqlquery = "select top 0 * from [" & If(tableName, String.Empty).Replace("]", "]]") & "]"

                Dim sqlCmd As SqlCommand = New SqlCommand(sqlquery, sqlCnn)
                Dim reader As SqlDataReader = sqlCmd.ExecuteReader()

                sqlCnn.Close()
            End Using
            Return True
        Catch ex As Exception
            MessageBox.Show($"La respuesta del servidor fue la siguiente: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' List mode: clears and locks the RFC and project inputs, collapses the input panel, and
    ''' enables add and remove.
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
    ''' Entry mode, the reverse of DisableControls: inputs are cleared and unlocked, the panel
    ''' opens, and add and remove stay locked until OK or Cancel returns to list mode.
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

    ''' <summary>
    ''' Fills the project-id lookup from DeserializeProjects with columns Id and ConfigurationName,
    ''' using Id as both the value and the display text. The drop-down is sized to one row per
    ''' project. When no projects come back, the lookup is left without a data source.
    ''' </summary>
    Private Sub LoadProjectsFromLicense()
        Dim ProjectBal = New CLS_Project
        Dim lstProjectsTmp = ProjectBal.DeserializeProjects

        If lstProjectsTmp IsNot Nothing AndAlso lstProjectsTmp.Count > 0 Then
            Dim dt As New DataTable
            dt.Columns.Add("Id", CInt(0).GetType)
            dt.Columns.Add("ConfigurationName", "".GetType)

            For Each child In lstProjectsTmp
                dt.Rows.Add(child.Id, child.ConfigurationName)
            Next

            IdProjectLookUpEdit.Properties.DataSource = dt
            IdProjectLookUpEdit.Properties.ValueMember = "Id"
            IdProjectLookUpEdit.Properties.DisplayMember = "Id"
            IdProjectLookUpEdit.Properties.BestFitMode = BestFitMode.BestFitResizePopup
            IdProjectLookUpEdit.Properties.DropDownRows = lstProjectsTmp.Count
            IdProjectLookUpEdit.Properties.SearchMode = SearchMode.AutoComplete
            IdProjectLookUpEdit.Properties.AutoSearchColumnIndex = 1
        End If
    End Sub

    ''' <summary>
    ''' Reads the RFC/project list from MultiEmpresaConfig.xml in the process's current directory,
    ''' which need not be the program's folder. A missing file is first created empty through
    ''' GuardarConfiguracionMultiempresa(Nothing). ReadXml infers the schema, so values arrive as
    ''' text and CType converts ProjectId to Integer. A missing ImportacionGuardata table or zero
    ''' rows gives an empty list. Any error is replaced by one carrying only the method name.
    ''' </summary>
    Public Shared Function CargarConfiguracionMultiempresa() As List(Of EmpresaProjectConfig)
        Dim configDataSet As DataSet = Nothing

        Try

            Dim FilePath As String = Path.Combine(System.Environment.CurrentDirectory, "MultiEmpresaConfig.xml")

            If Not File.Exists(FilePath) Then
                GuardarConfiguracionMultiempresa(Nothing)
            End If

            configDataSet = New DataSet("MultiEmpresaConfig")
            configDataSet.ReadXml(FilePath)

            Dim ProjectConfigEnumerable As New List(Of EmpresaProjectConfig)

            If configDataSet.Tables.Contains("ImportacionGuardata") AndAlso configDataSet.Tables("ImportacionGuardata").Rows.Count > 0 Then
                For Each configRow As DataRow In configDataSet.Tables("ImportacionGuardata").Rows
                    ProjectConfigEnumerable.Add(New EmpresaProjectConfig With {.RFC = CType(configRow("RFC"), String),
                                                                               .ProjectId = CType(configRow("ProjectId"), Integer)})
                Next
            End If

            Return ProjectConfigEnumerable

        Catch ex As Exception
            Throw New Exception($"CargarConfiguracionMultiempresa")
        Finally
            If configDataSet IsNot Nothing Then configDataSet.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Rewrites MultiEmpresaConfig.xml in the current directory with one row per pair, replacing
    ''' the previous contents; passing Nothing writes a file with no rows. The table is added to a
    ''' DataSet named MultiEmpresaConfig before writing, so the XML uses the element names that
    ''' CargarConfiguracionMultiempresa looks for. Errors are replaced by one carrying only the
    ''' method name.
    ''' </summary>
    Public Shared Sub GuardarConfiguracionMultiempresa(ProjectsConfig As List(Of EmpresaProjectConfig))
        Dim configDataSet As DataSet = Nothing
        Dim configTable As DataTable = Nothing
        Try

            Dim FilePath As String = Path.Combine(System.Environment.CurrentDirectory, "MultiEmpresaConfig.xml")

            configDataSet = New DataSet("MultiEmpresaConfig")

            configTable = New DataTable("ImportacionGuardata")
            configTable.Columns.Add("RFC", GetType(String))
            configTable.Columns.Add("ProjectId", GetType(Integer))

            If ProjectsConfig IsNot Nothing Then
                For Each ProjecfInfoItem In ProjectsConfig
                    configTable.Rows.Add(ProjecfInfoItem.RFC.ToString, ProjecfInfoItem.ProjectId)
                Next
            End If

            configDataSet.Tables.Add(configTable)
            configTable.WriteXml(FilePath)

        Catch ex As Exception
            Throw New Exception($"GuardarConfiguracionMultiempresa")
        Finally
            If configTable IsNot Nothing Then configTable.Dispose()
            If configDataSet IsNot Nothing Then configDataSet.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' One RFC/project pair, saved as the RFC and ProjectId columns of MultiEmpresaConfig.xml;
    ''' OkSimpleButton_Click keeps both values unique within the list.
    ''' </summary>
    Public Class EmpresaProjectConfig
        Public Property RFC() As String

        Public Property ProjectId() As Integer
    End Class

End Class
End Namespace
