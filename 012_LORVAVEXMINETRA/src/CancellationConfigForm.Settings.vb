' Edits the cancellation settings held in the shared gc object: general options, the per-RFC
' project list and the SMTP settings. LoadSettings copies gc.GeneralConfig into the controls and
' ApplySettings copies them back, so gc and the controls must exist before either runs. Projects
' are added through an editor that EnableProjectEditor opens and DisableProjectEditor closes, with
' duplicate ids and RFCs rejected, and they are removed from the grid one confirmed row at a time.
' The add, delete, save and e-mail handlers act only while bEnableEvents is True, and each sets it
' back to True and restores the default cursor in its Finally block.
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports DevExpress.Data
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.EntityObjects

Partial Public NotInheritable Class CancellationConfigForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region " Event Handlers "

	''' <summary>
	''' Gives RFC cells click-to-focus behaviour: a click on an RFC cell focuses that row and column
	''' and marks the mouse event handled so the grid skips its default handling, and only a left
	''' double click opens the editor. Any exception is swallowed, so a failed hit test simply
	''' ignores the click.
	''' </summary>
	Private Sub GridViewMouseDown(sender As Object, e As MouseEventArgs)
		Try
			Dim gridView = TryCast(sender, GridView)
			Dim info = gridView.CalcHitInfo(e.Location)
			If info.InRowCell Then
				If info.Column.FieldName = Me.gridColumnRFC.FieldName Then
					gridView.FocusedRowHandle = info.RowHandle
					gridView.FocusedColumn = info.Column
					DXMouseEventArgs.GetMouseArgs(e).Handled = True
					If e.Clicks = 2 AndAlso e.Button = MouseButtons.Left Then
						gridView.ShowEditor()
					End If
				End If
			End If
		Catch
		End Try
	End Sub

	''' <summary>
	''' Validating handler for an RFC editor. Empty text is accepted; otherwise the text must be 12
	''' or 13 characters long and match the pattern below. A failure sets e.Cancel so focus stays on
	''' the editor; errorMessage only decides whether to cancel and is never shown.
	''' </summary>
	Private Sub ValidateRfc(sender As Object, e As CancelEventArgs)
		Dim txtEditor As TextEdit = TryCast(sender, TextEdit)
		If (Not String.IsNullOrEmpty(txtEditor.Text)) Then
			Dim errorMessage As String = String.Empty
			' Example: a 10-character entry fails here even if the pattern below matches inside
			' it.
			If ((txtEditor.Text.Length <> 12) AndAlso (txtEditor.Text.Length <> 13)) Then
				errorMessage = "La RFC es inválida."
			End If
			' Up to four letters or spaces, then six date-shaped digits, then three letters or
			' digits. The pattern has no anchors, so it may match anywhere in the text, and the
			' length check bounds the total. Example: "ABC991231XY90" has 13 characters and
			' passes.
			Dim pattern As String = "(([A-Z]|[a-z]|\s){1,4})(([0-9]){2}[0-1][0-9][0-3][0-9])([A-Z]|[a-z]|[0-9]){2}([0-9]|[A-Z]|[a-z]){1}"
			If Not Regex.Match(txtEditor.Text, pattern).Success Then
				errorMessage = "La RFC es inválida."
			End If

			If (Not String.IsNullOrEmpty(errorMessage)) Then
				e.Cancel = True
			End If
		End If
	End Sub

	''' <summary>
	''' A refresh reopens the project editor for a new entry, which clears the id field.
	''' </summary>
	Private Sub HandleRefreshRequested(sender As Object, e As EventArgs)
		Me.EnableProjectEditor()
	End Sub

	''' <summary>
	''' Refuses to delete when there is no list or only one entry, so at least one configuration
	''' always remains. Otherwise it walks the selected rows, skips group rows, asks about the first
	''' data row and leaves the loop after it whether or not the user agreed, so one call deletes at
	''' most one row.
	''' </summary>
	Private Sub DeleteSelectedProjects(sender As Object, e As EventArgs)
		If Me.bEnableEvents Then
			Try
				If Me.gc.ProjectsConfig Is Nothing OrElse Me.gc.ProjectsConfig.Count = 1 Then
					MessageBox.Show("No se puede eliminar la única configuración de proyecto.", "Proyectos", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Return
				End If

				Dim selectedRows() As Integer = Me.gridViewProjects.GetSelectedRows()

				For Each rowHandler As Integer In selectedRows
					If Not Me.gridViewProjects.IsGroupRow(rowHandler) Then
						Dim projectConfig As CancelacionConfigProjectsConfig = TryCast(Me.gridViewProjects.GetRow(rowHandler), CancelacionConfigProjectsConfig)
						If MessageBox.Show($"¿Desea eliminar la configuración para el RFC {projectConfig.RFC}: Id {projectConfig.ProjectId}?", "Eliminar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
							Me.gridViewProjects.DeleteRow(rowHandler)
						End If
						Exit For
					End If
				Next
			Catch ex As Exception
				MessageBox.Show("Error: " + ex.Message, "Proyectos", MessageBoxButtons.OK, MessageBoxIcon.Information)
			Finally
				Me.Cursor = Cursors.Default
				Me.bEnableEvents = True
			End Try
		End If
	End Sub

	''' <summary>
	''' Checks run in order and each failure shows a message and returns early: the data source must
	''' be filled, the id must be numeric, and neither the id nor the RFC may already be in
	''' gc.ProjectsConfig. Example: with project 5 present, typing 5 stops at the id check even when
	''' the RFC is new.
	''' </summary>
	Private Sub AddProject(sender As Object, e As EventArgs)
		If Me.bEnableEvents Then
			Try
				Me.Cursor = Cursors.WaitCursor

				If String.IsNullOrEmpty(Me.textEditDataSource.Text) Then
					MessageBox.Show("El campo 'Base de datos' no puede estar vacio.", "Proyectos", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Return
				End If

				If String.IsNullOrEmpty(Me.textEditIdProyecto.Text) OrElse Not IsNumeric(Me.textEditIdProyecto.Text) Then
					MessageBox.Show("El campo 'Id proyecto' debe contener solo numeros.", "Proyectos", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Return
				End If

				' CInt rounds numeric text that IsNumeric accepts, so "5.5" is compared as 6.
				If Me.gc.ProjectsConfig.Exists(Function(projectConfig) projectConfig.ProjectId = CInt(Me.textEditIdProyecto.Text)) Then
					MessageBox.Show(String.Format("La configuración para el projecto: {0} ya existe.", Me.textEditIdProyecto.Text), "Proyectos", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Return
				End If

				' The RFC is compared exactly as typed, without trimming.
				If Me.gc.ProjectsConfig.Exists(Function(projectConfig) projectConfig.RFC = Me.textEditRFC.Text) Then
					MessageBox.Show(String.Format("La configuración para la RFC: {0} ya existe.", Me.textEditRFC.Text), "Proyectos", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Return
				End If

				Me.gc.ProjectsConfig.Add(New CancelacionConfigProjectsConfig With {
					.RFC = Me.textEditRFC.Text,
					.ProjectId = CInt(Me.textEditIdProyecto.Text)
				})

				' After a successful add the editor closes, clearing the id and unlocking the
				' attempt controls.
				Me.DisableProjectEditor()
			Catch ex As Exception
				MessageBox.Show("Error: " + ex.Message, "Proyectos", MessageBoxButtons.OK, MessageBoxIcon.Information)
			Finally
				Me.Cursor = Cursors.Default
				Me.bEnableEvents = True
			End Try
		End If
	End Sub

	''' <summary>
	''' bEnableEvents is False while it works so re-entrant events are ignored; its only step is
	''' closing the project editor.
	''' </summary>
	Private Sub SaveSettings(sender As Object, e As EventArgs)
		If Me.bEnableEvents Then
			Try
				Me.bEnableEvents = False
				Me.Cursor = Cursors.WaitCursor

				Me.DisableProjectEditor()

			Catch ex As Exception
				MessageBox.Show("Error: " + ex.Message, "Proyectos", MessageBoxButtons.OK, MessageBoxIcon.Information)
			Finally
				Me.Cursor = Cursors.Default
				Me.bEnableEvents = True
			End Try
		End If
	End Sub

	''' <summary>
	''' Copies gc.EmailConfig into a new CLS_EmailSenderInfo, decrypting the stored password for the
	''' dialog, then shows EmailSettingsForm modally. Only an OK result writes the edited values
	''' back, with the password encrypted again, so gc holds only the encrypted form; any other
	''' result changes nothing.
	''' </summary>
	Private Sub EditEmailSettings(sender As Object, e As EventArgs)
		If Me.bEnableEvents Then
			Me.bEnableEvents = False
			Me.Cursor = Cursors.WaitCursor

			Try
				Me.SetProgramMessage("Cargando...")

				Dim mailerForm As New EmailSettingsForm()
				mailerForm.mailerConfig = New CLS_EmailSenderInfo()

				With mailerForm.mailerConfig
					' With no stored e-mail settings the dialog opens on the defaults of a new
					' CLS_EmailSenderInfo.
					If Not Me.gc.EmailConfig Is Nothing Then
						.SmtpServer = Me.gc.EmailConfig.Server
						.SmtpPort = Me.gc.EmailConfig.Port
						.EnableSSL = Me.gc.EmailConfig.EnableSSL
						.SmtpLogin = Me.gc.EmailConfig.Login
						.SmtpPassword = CLS_Encryption.Decrypt(Me.gc.EmailConfig.Password)
					End If
				End With

				If mailerForm.ShowDialog() = DialogResult.OK Then
					'Save smtp settings
					With mailerForm.mailerConfig
						Me.gc.EmailConfig.Server = .SmtpServer
						Me.gc.EmailConfig.Port = .SmtpPort
						Me.gc.EmailConfig.EnableSSL = .EnableSSL
						Me.gc.EmailConfig.Login = .SmtpLogin
						Me.gc.EmailConfig.Password = CLS_Encryption.Encrypt(.SmtpPassword)
					End With
				End If

			Catch ex As Exception
				MessageBox.Show($"No se pudo almacenar la configuración de correo electrónico para certificados que vencen. {ex.Message}", "Proyectos", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Finally
				' Clearing the status text here removes the loading message whether the dialog
				' succeeded or failed.
				Me.SetProgramMessage(String.Empty)
				Me.Cursor = Cursors.Default
				Me.bEnableEvents = True
			End Try
		End If
	End Sub

#End Region

#Region "Miembros auxiliares"

	''' <summary>
	''' Fills the controls from gc. Any failure is rethrown as a new Exception that keeps only the
	''' original message text behind a Spanish prefix.
	''' </summary>
	Private Sub LoadSettings()
		Try
			'General
			Me.numericUpDownSpacingHours.DataSource = Me.gc.DailyHours
			Me.spinEditButtons.Value = Me.gc.GeneralConfig.TimeAttemp
			Me.numericUpDownAttemps.Value = Me.gc.GeneralConfig.Attemps
			Me.numericUpDownInterval.Value = Me.gc.GeneralConfig.TimeInterval
			Me.checkEditAutomaticOn.Checked = Me.gc.GeneralConfig.AutomaticEnabled

			Me.numericUpDownAfterHour.Value = Me.gc.GeneralConfig.AfterHour

			Me.checkedEditSupplierCancellation.Checked = Me.gc.GeneralConfig.SearchForSupplierCancellation
			Me.checkeditClientCancellation.Checked = Me.gc.GeneralConfig.SearchForClientCancellation

			' AdminEmail must not be Nothing here, because Trim is called on it.
			Me.comboBoxEditAdminMails.Text = Me.gc.GeneralConfig.AdminEmail.Trim

			Me.comboBoxEditAdminMails.DataSource = Me.gc.ProjectsConfig
			Me.comboBoxEditAdminMails.RefreshDataSource()

			Me.textEditDataSource.Text = Me.gc.GeneralConfig.DataSource

			Me.checkEditCancelaAnteriores.EditValue = Me.gc.GeneralConfig.RejectPrevious
			Me.comboBoxEditTipoRechazoAnteriores.SelectedItem = Me.gc.GeneralConfig.TypeRejectPrevious
			Me.spinEditDiasCancelaAuto.EditValue = Me.gc.GeneralConfig.RejectAfterHours

			' DoEvents lets pending messages run so the newly set values are painted before the
			' caller continues.
			Application.DoEvents()
		Catch ex As Exception
			Throw New Exception(String.Format("Error al cargar la configuración. {0}", ex.Message))
		End Try
	End Sub

	''' <summary>
	''' Writes back the same GeneralConfig fields that LoadSettings reads, trimming the text ones;
	''' the spacing-hours source and the project list are not touched.
	''' </summary>
	Private Sub ApplySettings()
		Try

			Me.gc.GeneralConfig.TimeAttemp = Convert.ToInt32(Me.spinEditButtons.Value)

			Me.gc.GeneralConfig.Attemps = Convert.ToInt32(Me.numericUpDownAttemps.Value)

			Me.gc.GeneralConfig.AutomaticEnabled = Me.checkEditAutomaticOn.Checked
			Me.gc.GeneralConfig.TimeInterval = Convert.ToInt32(Me.numericUpDownInterval.Value)
			Me.gc.GeneralConfig.AfterHour = Convert.ToInt32(Me.numericUpDownAfterHour.Value)

			Me.gc.GeneralConfig.SearchForSupplierCancellation = Me.checkedEditSupplierCancellation.Checked
			Me.gc.GeneralConfig.SearchForClientCancellation = Me.checkeditClientCancellation.Checked

			Me.gc.GeneralConfig.AdminEmail = Me.comboBoxEditAdminMails.Text.Trim

			Me.gc.GeneralConfig.DataSource = Me.textEditDataSource.Text.Trim

			' Under VB conversion rules CInt turns a Boolean True into -1 and Nothing into 0.
			Me.gc.GeneralConfig.RejectPrevious = CInt(Me.checkEditCancelaAnteriores.EditValue)
			Me.gc.GeneralConfig.TypeRejectPrevious = CStr(Me.comboBoxEditTipoRechazoAnteriores.SelectedItem)
			Me.gc.GeneralConfig.RejectAfterHours = CInt(Me.spinEditDiasCancelaAuto.EditValue)

		Catch ex As Exception
			Throw New Exception(String.Format("Error al guardar la configuración. {0}", ex.Message))
		End Try
	End Sub

#End Region

#Region "Interfaz Publica"

	''' <summary>
	''' Returns True only when the admin address is non-blank and passes
	''' CLS_Email.IsValidEmailAddress. On failure it switches to the e-mail tab, focuses the field,
	''' shows the reason and returns False. The Boolean result is returned typed as Object.
	''' </summary>
	Public Function ValidateEmailField() As Object
		Try
			If String.IsNullOrWhiteSpace(Me.comboBoxEditAdminMails.Text.Trim) Then
				Me.xtraTabControl1.SelectedTabPage = Me.tab_EMAIL
				Me.comboBoxEditAdminMails.Focus()
				MessageBox.Show(
				"El Correo Administrador no puede estar vacio.",
				"Proyectos",
				MessageBoxButtons.OK,
				MessageBoxIcon.Information)
				Return False
			End If
			If Not CLS_Email.IsValidEmailAddress(Me.comboBoxEditAdminMails.Text.Trim) Then
				Me.xtraTabControl1.SelectedTabPage = Me.tab_EMAIL
				Me.comboBoxEditAdminMails.Focus()
				MessageBox.Show(
				"Correo inválido.",
				"Proyectos",
				MessageBoxButtons.OK,
				MessageBoxIcon.Information)
				Return False
			End If

			Return True
		Catch ex As Exception
			Throw New Exception(String.Format("Error al validar la configuración. {0}", ex.Message))
		End Try
	End Function

	''' <summary>
	''' Closed state of the project editor: id and RFC inputs disabled, id cleared and collapsed,
	''' attempt controls unlocked. EnableProjectEditor sets the opposite state, so a change here
	''' usually needs a matching change there.
	''' </summary>
	Private Sub DisableProjectEditor()
		Me.textEditIdProyecto.Enabled = False
		Me.textEditRFC.Enabled = False
		Me.textEditIdProyecto.Text = String.Empty
		Me.textEditIdProyecto.EditValue = Nothing
		Me.textEditIdProyecto.Collapsed = True

		Me.spinEditButtons.Enabled = True
		Me.numericUpDownAttemps.Enabled = True
	End Sub

	Private Sub EnableProjectEditor()
		Me.textEditIdProyecto.Enabled = True
		Me.textEditRFC.Enabled = True
		Me.textEditIdProyecto.Text = String.Empty
		Me.textEditIdProyecto.EditValue = Nothing
		Me.textEditIdProyecto.Collapsed = False

		Me.spinEditButtons.Enabled = False
		Me.numericUpDownAttemps.Enabled = False

		Me.textEditIdProyecto.Focus()
	End Sub

	''' <summary>
	''' Loads the saved projects and binds them to the id editor's dropdown as a two-column table of
	''' id and configuration name. When the list is Nothing or empty nothing is bound, and any
	''' earlier data source stays in place.
	''' </summary>
	Private Sub PopulateProjectLookup()
		Dim projectsList As List(Of CLS_ProjectInfo) = New CLS_Project().DeserializeProjects()

		If projectsList Is Nothing Then Return
		If projectsList.Count <= 0 Then Return

		'Build the datatable object
		Dim projectsTable As DataTable = New DataTable

		projectsTable.Columns.Add(DxTempTableAndColumnNames.PROJECTID, New Integer().GetType())
		projectsTable.Columns.Add(DxTempTableAndColumnNames.PROJECNAME, String.Empty.GetType())

		For Each project As CLS_ProjectInfo In projectsList
			projectsTable.Rows.Add(New Object() {project.Id, project.ConfigurationName})
		Next

		'Set datasource and fields
		Me.textEditIdProyecto.Properties.DataSource = projectsTable
		Me.textEditIdProyecto.Properties.ValueMember = DxTempTableAndColumnNames.PROJECTID
		Me.textEditIdProyecto.Properties.DisplayMember = DxTempTableAndColumnNames.PROJECTID
		Me.textEditIdProyecto.Properties.BestFitMode = BestFitMode.BestFitResizePopup
		' One dropdown row per project, so the whole list shows without scrolling; for example, 8
		' projects give 8 rows.
		Me.textEditIdProyecto.Properties.DropDownRows = projectsList.Count
		Me.textEditIdProyecto.Properties.SearchMode = SearchMode.AutoComplete
		' Auto-complete searches column index 1, the configuration name, while the id column
		' serves as both value and display member.
		Me.textEditIdProyecto.Properties.AutoSearchColumnIndex = 1
	End Sub

#End Region

End Class
