' A ribbon form that lists the training programs returned by the license proxy, keeping only those
' whose program code matches a satellite in the local database, and binds them to a grid. Export
' and print preview work on that grid. A click on a row's link either opens a videos page or
' switches the application's global configuration over to a newly created training project and
' then closes the form. The license proxy must be set before the form loads, because Load and the
' project switch both call through it.
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects

Public NotInheritable Class TrainingProjectForm
	Inherits eBookGeneralRibbonForm

	''' <summary>
	''' Everything the proxy returned, before filtering.
	''' </summary>
	Private _trainingList As List(Of CLS_TrainingSatelliteInfo)
	''' <summary>
	''' The filtered subset that is bound to the grid; created in the constructor so Load can append
	''' to it.
	''' </summary>
	Private _sourceTrainingList As List(Of CLS_TrainingSatelliteInfo)

#Region "Management Objects"
	''' <summary>
	''' Only set through SetLicenseProxy; if it is Nothing when Load runs, the call throws, and the
	''' Catch shows the message.
	''' </summary>
	Private _LicenseServiceProxy As CLS_LicenseServiceProxy

	Public Function GetLicenseProxy() As CLS_LicenseServiceProxy
		Return _LicenseServiceProxy
	End Function

	Public Sub SetLicenseProxy(ByVal value As CLS_LicenseServiceProxy)
		_LicenseServiceProxy = value
	End Sub

#End Region

	Sub New()
		_sourceTrainingList = New List(Of CLS_TrainingSatelliteInfo)
		InitializeComponent()
	End Sub

	Private Sub TrainingProjectForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		Dim _satInfo As CLS_SatelliteInfo
		Dim _satListInfo As CLS_TrainingSatelliteInfo
		Dim _programCode As String
		Dim ex As Exception

		' bStart and bEnableEvents keep Load from running its body while it is already running;
		' the Finally block restores both.
		If bStart Then

			bStart = False

			If bEnableEvents Then

				bEnableEvents = False

				Me.Cursor = Windows.Forms.Cursors.WaitCursor

				FormNameBarStaticItem.Caption = Me.Name

				Me.SetProgramMessage(MessagesResources.Loading_training_programs)

				Try

					_trainingList = _LicenseServiceProxy.GetTrainingSatellites
					Dim _satelliteBAL As New CLS_SatelliteBAL
					Dim _satelliteList As New List(Of CLS_SatelliteInfo)

					_satelliteList = _satelliteBAL.GetSatellites

					' When there are no local satellites, or the proxy returned Nothing, a warning
					' is shown and the grid stays unbound.
					If _satelliteList.Count >= 1 Then
						If _trainingList IsNot Nothing Then

							' Each training entry is kept once if its ProgramCode equals any local
							' satellite's code under a case-sensitive String.Compare; Exit For
							' stops after the first match, so repeated local codes add nothing
							' more. Training codes A, B, C against local A, C give a grid of A
							' then C, in proxy order.
							For Each _satListInfo In _trainingList

								For Each _satInfo In _satelliteList

									_programCode = _satInfo.ProgramCode

									If String.Compare(_satListInfo.ProgramCode, _programCode) = 0 Then
										_sourceTrainingList.Add(_satListInfo)
										Exit For
									End If

								Next


							Next

							Me.GridControl.DataSource = _sourceTrainingList
							Me.GridView.BestFitColumns()

							' The link handlers are attached only on this path, so the links do
							' nothing when no list was bound.
							AddHandler Me.HyperLinkEditItem.Click, AddressOf HyperLinkEditItem_Click
							AddHandler Me.VideoLinkEdit.Click, AddressOf VideoLinkEdit_Click
						Else
							MessageBox.Show(MessagesResources.No_training_programs_avaliable, MessagesResources.Warning, MessageBoxButtons.OK, MessageBoxIcon.Warning)
						End If
					Else
						MessageBox.Show(MessagesResources.No_training_programs_avaliable, MessagesResources.Warning, MessageBoxButtons.OK, MessageBoxIcon.Warning)

					End If

				Catch ex

					MessageBox.Show(ex.Message, MessagesResources.License, MessageBoxButtons.OK, MessageBoxIcon.Information)
				Finally
					bStart = True
					bEnableEvents = True
					Me.SetProgramMessage(String.Empty)
					Me.Cursor = Windows.Forms.Cursors.Default
				End Try


			End If

		End If

	End Sub

	Private Sub ExportExcelItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelItem.ItemClick

		' A click while another guarded handler is running is ignored rather than queued.
		If bEnableEvents Then

			bEnableEvents = False


			Me.Cursor = Windows.Forms.Cursors.WaitCursor

			Me.SetProgramMessage(MessagesResources.Exporting_and_opening_data_in_excel)

			Try

				' Exports whatever the grid currently shows, including any filtering or sorting
				' applied there.
				LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControl)

			Catch ex As Exception

				MessageBox.Show(ex.Message, MessagesResources.Reports, MessageBoxButtons.OK, MessageBoxIcon.Information)

			Finally

				bEnableEvents = True
				Me.Cursor = Windows.Forms.Cursors.Default
				Me.SetProgramMessage(String.Empty)

			End Try
		End If
	End Sub

	Private Sub PrintPreviewItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewItem.ItemClick

		If bEnableEvents Then

			bEnableEvents = False

			Me.Cursor = Windows.Forms.Cursors.WaitCursor

			Try

				Me.SetProgramMessage(MessagesResources.printing_report)

				GridControl.ShowPrintPreview()

			Catch ex As Exception

				MessageBox.Show(String.Format(MessagesResources.Error_reading_data, ex.Message))

			Finally

				Me.SetProgramMessage(String.Empty)

				bEnableEvents = True

				Me.Cursor = Windows.Forms.Cursors.Default

			End Try

		End If
	End Sub

	Private Sub HyperLinkEditItem_Click()

		Try

			' The status is compared as a version against "1.5.3"; statuses above it only offer the
			' videos page, and all others switch the project.
			If CompareVersionText(CStr(GridView.GetFocusedRowCellValue(StatusColumn)), "1.5.3") > 0 Then
				If MessageBox.Show(String.Format(MessagesResources.In_this_version__0__training_program_is_not_avaliable, "1.5.3"), MessagesResources.License, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

					Dim MyFrmXvideos As New xVideos

					MyFrmXvideos.Text = MessagesResources.Training_videos
					MyFrmXvideos.Url = "http://training.example/rights.htm?rscm=1&slc[increases.jpg][32]=1&slc[rights32.jpg][0]=1&slc[rights64.jpg][1]=1&slc[rights128.gif][2]=1&slc[choose.jpg][1]=1"

					MyFrmXvideos.ShowDialog()

				End If

			Else

				' The panel is shown and DoEvents lets it paint before the long synchronous work;
				' the Finally block hides it again on every path.
				ProgressPanel.Visible = True
				Application.DoEvents()

				Dim _licenseBAL As New CLS_Project
				Dim _actProject As CLS_ProjectInfo
				Dim ID As Integer
				Dim _productInfo As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_ProductInfo
				Dim _projectBAL As LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project
				Dim _projectID As Integer
				Dim _bitacora As CLS_Bitacora
				_projectID = CInt(GridView.GetFocusedRowCellValue(ProjectIdColumn))
				ID = GetLicenseProxy().CreateTrainingProject(_projectID, LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial)
				' A negative ID skips every later step silently and leaves the form open.
				If ID >= 0 Then
					_actProject = New CLS_ProjectInfo
					_actProject = GetLicenseProxy().GetProject(ID)
					' Read before CONFIG is replaced below, so this holds the previous project's
					' code; it is the value later passed to UpdateTrainingProject.
					Dim _PROJECTname As Integer = CInt(LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode)
					' The logout is recorded with the old project's connection string, before the
					' switch.
					Call AccessLogService.RecordLogout(LORVAVEX.EVRERA.GLOBAL.gUsuario, LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString)

					_bitacora = New CLS_Bitacora
					_bitacora.PushBitacora(LORVAVEX.EVRERA.GLOBAL.gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Tutorial, "cmdCambiar")
					' From here on, every CONFIG connection string points to the training project;
					' if the verification below fails, CONFIG keeps these values and the form
					' stays open.
					LORVAVEX.EVRERA.GLOBAL.CONFIG = _licenseBAL.GetConnectionStringsObject(_actProject)

					If _licenseBAL.VerifyConnectionToProjectDatabases(_actProject) Then
						' A user missing from the new project's database is recreated as an admin
						' with the same login, and that user's menus are activated.
						If LORVAVEX.EVRERA.Classes.CLS_USUARIO.ExistUsuario_(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login, LORVAVEX.EVRERA.GLOBAL.gUsuario.Password, LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString) = False Then
							Dim _userInfo As New LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer.CLS_User With {.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString}

							_userInfo.CreateAdminUser(LORVAVEX.EVRERA.GLOBAL.gUsuario.Nombre, LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales, LORVAVEX.EVRERA.GLOBAL.gUsuario.Correo, LORVAVEX.EVRERA.GLOBAL.gUsuario.Login, LORVAVEX.EVRERA.GLOBAL.gUsuario.Password)

							Dim _menuPermitions As New CLS_MenuPermitions With {.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString}

							_menuPermitions.ActivateMenuForUser(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales)
						End If

						_productInfo = (New CLS_ProductInfo With {.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString}).GetEntityObject()


						' An older product version in the training project offers an upgrade,
						' which runs the database verification behind a progress window.
						If CompareVersionText(_productInfo.EstuderVersion, "1.5.3") < 0 Then
							If MessageBox.Show(String.Format(MessagesResources.Your_free_training_program_is_version__0__and_the_last_estuder_version_is__1____would_you_like_to_upgrade_now_Y_N, _productInfo.EstuderVersion, "1.5.3", "http://updates.example/Projects/eStuder/web/Links/ePublish.exe"), MessagesResources.eStuder_has_an_update, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
								_projectBAL = New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project
								Dim _frmPro As New xFrmProgress(_projectBAL.ProgressTable)

								Using _frmPro
									_frmPro.ProgressBarControl1.Properties.Maximum = 11
									_frmPro.Show()
									Application.DoEvents()

									_projectBAL.VerifyProjectDatabases(_actProject)

									_frmPro.Close()
								End Using

							End If

						End If

						Dim _clientConfigurationBAL As New CLS_ClientConfiguration
						_clientConfigurationBAL.UpdateTrainingProject(_PROJECTname)
						Me.SetProgramMessage(MessagesResources.Updating_configuration_file_values)
						' The schema is loaded, the configuration is saved and read back, and only
						' then are the working connection strings copied from the reloaded values.
						LORVAVEX.EVRERA.GLOBAL.CONFIG.LoadXMLSchema()
						LORVAVEX.EVRERA.GLOBAL.CONFIG.Save()
						LORVAVEX.EVRERA.GLOBAL.CONFIG.Read()
						LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
						LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_PASS = LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString
						LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_SIST = LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString
						' A second log entry with the same tag, now written after the switch.
						_bitacora.PushBitacora(LORVAVEX.EVRERA.GLOBAL.gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Tutorial, "cmdCambiar")

						' The license is fetched with the serial from the new configuration and
						' stored on the local server before the form closes.
						Dim _license As CLS_LicenseInfo = GetLicenseProxy().GetLicense(LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial)

						_licenseBAL.SaveLicenseToLocalServer(_actProject, _license)
						Me.Close()

					End If

				End If
			End If

		Catch ex As Exception

			MessageBox.Show(ex.Message)

		Finally
			ProgressPanel.Visible = False
		End Try

	End Sub

	''' <summary>
	''' Compares as System.Version when both strings parse, otherwise ordinally. As versions,
	''' "1.10.0" against "1.5.3" is greater, while ordinal comparison would call it smaller because
	''' '1' sorts before '5'. A non-version status such as "Active" is compared ordinally, and since
	''' 'A' sorts after '1' it counts as greater.
	''' </summary>
	Private Shared Function CompareVersionText(ByVal left As String, ByVal right As String) As Integer
		Dim leftVersion As Version = Nothing
		Dim rightVersion As Version = Nothing
		If Version.TryParse(left, leftVersion) AndAlso Version.TryParse(right, rightVersion) Then
			Return leftVersion.CompareTo(rightVersion)
		End If
		Return String.CompareOrdinal(left, right)
	End Function

	Private Sub VideoLinkEdit_Click()

		Try
			Me.Cursor = Windows.Forms.Cursors.WaitCursor

			Me.SetProgramMessage(MessagesResources.Opening_training_video)

			' The Using block disposes the dialog once it is closed. The page shown is the focused
			' row's display text in the video column.
			Using MyFrmXvideos As New xVideos

			MyFrmXvideos.Text = MessagesResources.Opening_training_video

			MyFrmXvideos.Url = GridView.GetFocusedRowCellDisplayText(VideoUrlColumn)

			MyFrmXvideos.ShowDialog()

			End Using

		Catch ex As Exception

			MessageBox.Show(ex.Message, MessagesResources.Reports, MessageBoxButtons.OK, MessageBoxIcon.Information)

		Finally
			Me.Cursor = Windows.Forms.Cursors.Default
		End Try
	End Sub
End Class
