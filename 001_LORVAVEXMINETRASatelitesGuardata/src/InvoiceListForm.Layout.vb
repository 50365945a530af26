' Code-behind for a ribbon form that lists invoices in a grid for a chosen month and year. Most
' actions read the grid's selected rows and either pass them to a modal form or check and update
' each one through business-layer classes. A shared bEnableEvents flag stops handlers from
' re-entering while one is already running. After the bulk actions, the selection is cleared and
' the refresh button is clicked so the grid shows the updated rows. Layout handling builds a
' per-form, per-user file name from _currentLayoutName, which ApplyLayout sets and SaveLayout
' reads.
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.IO
Imports System.Xml

Partial Public NotInheritable Class InvoiceListForm
	Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Propiedades"

#End Region

#Region "Eventos"

	''' <summary>
	''' Collects the selected invoice rows and the current period, then shows them in a modal
	''' grouping form. If nothing is selected, it shows an informational message instead.
	''' </summary>
	Private Sub AssignSelectedRows(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
		' bEnableEvents works as a re-entrancy guard: it is cleared on entry and set again in
		' Finally, so a second click while the dialog is open does nothing.
		If bEnableEvents = True Then
			bEnableEvents = False

			Cursor = Cursors.WaitCursor
			Try
				If Not GridViewInvoices Is Nothing AndAlso GridViewInvoices.SelectedCount > 0 Then
					Dim l_List As New List(Of CLS_gMaestraInfo)
					For i As Int32 = 0 To GridViewInvoices.SelectedCount - 1
						l_List.Add(GridViewInvoices.GetSelectedRow(i))
					Next

					If l_List.Count > 0 Then
						Using agrupThis As New AssignGroupForm()
							agrupThis.SetInvoices(l_List)
							' SelectedIndex is zero-based and the form expects a month from 1 to
							' 12, so March (index 2) is passed as 3.
							agrupThis.SetMonth(ComboBoxEditMonth.SelectedIndex + 1)
							agrupThis.SetYear(CInt(SpinEditYear.EditValue))
							agrupThis.ShowDialog()
						End Using
						' Clearing the selection after the dialog closes keeps the same rows from
						' being sent again by mistake.
						GridViewInvoices.ClearSelection()
					End If
				Else
					MessageBox.Show(StringLookup.GetString(1663666555), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
				End If
			Catch ex As Exception
				MessageBox.Show(ex.Message & StringLookup.GetString(1663633607) & ex.StackTrace, StringLookup.GetString(1663633662), MessageBoxButtons.OK, MessageBoxIcon.Information)
			Finally
				bEnableEvents = True
				Cursor = Cursors.Default
			End Try
		End If
	End Sub

	''' <summary>
	''' Shows a VaForm modally; the Using block disposes it once the dialog closes.
	''' </summary>
	Private Sub ShowOpenDialog(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
		Using _addAdendum As New VaForm
			_addAdendum.ShowDialog()
		End Using
	End Sub

	''' <summary>
	''' Handles Shown, so it runs once when the form is first displayed and sets the period to the
	''' current month and year.
	''' </summary>
	Private Sub SetDefaultPeriod() Handles Me.Shown
		'Evento para llenar controles años y meses para periodo
		SpinEditYear.EditValue = Now.Year
		' Inverse of the mapping in AssignSelectedRows: month 3 selects index 2.
		ComboBoxEditMonth.SelectedIndex = Now.Month - 1

	End Sub

	''' <summary>
	''' Load fires before Shown, so the month and year captured here are the values the controls
	''' held before SetDefaultPeriod runs.
	''' </summary>
	Private Sub ReloadPreservingSelection() Handles MyBase.Load
		'Al cargar se consume el evento de refresh para refrescar la información

		bEnableEvents = True
		Dim _mesActual As String = CStr(ComboBoxEditMonth.SelectedItem)
		Dim _anyoActual As Integer = CInt(SpinEditYear.EditValue)

		' RefreshGrid may change the period controls, so the captured month and year are written
		' back afterwards, before the refresh button is clicked.
		RefreshGrid(Me, New EventArgs)

		SpinEditYear.EditValue = _anyoActual
		ComboBoxEditMonth.SelectedItem = _mesActual

		ButtonRefresh.PerformClick()
		bEnableEvents = False
	End Sub

	''' <summary>
	''' Restores one of three saved grid layouts, matched against trimmed lookup strings. Two of the
	''' three branches also switch between the two-column and three-column layout items. The first
	''' branch leaves those items as they are. A name that matches none of them leaves both the
	''' layout and _currentLayoutName unchanged, but columns are still best-fitted.
	''' </summary>
	Private Sub ApplyLayout(ByVal layoutName As String)
		Dim _configDA As New CLS_xtraGridControl()

		If String.Equals(layoutName, StringLookup.GetString(1663638719).Trim) Then
			_currentLayoutName = StringLookup.GetString(1663638719).Trim
			_configDA.RestoreDevexpressLayout(BuildLayoutFileName(StringLookup.GetString(1663638719)), GridViewInvoices)
		ElseIf String.Equals(layoutName, StringLookup.GetString(1663637744).Trim) Then
			_currentLayoutName = StringLookup.GetString(1663637744).Trim
			_configDA.RestoreDevexpressLayout(BuildLayoutFileName(StringLookup.GetString(1663637744)), GridViewInvoices)
			LayoutThreeColumn1.Visible = False
			LayoutThreeColumn2.Visible = False
			LayoutTwoColumn1.Visible = True
			LayoutTwoColumn2.Visible = True
		ElseIf String.Equals(layoutName, StringLookup.GetString(1663637710).Trim) Then
			_currentLayoutName = StringLookup.GetString(1663637710).Trim

			_configDA.RestoreDevexpressLayout(BuildLayoutFileName(StringLookup.GetString(1663637710)), GridViewInvoices)
			LayoutThreeColumn1.Visible = True
			LayoutThreeColumn2.Visible = True
			LayoutTwoColumn1.Visible = False
			LayoutTwoColumn2.Visible = False
		End If

		GridViewInvoices.BestFitColumns()
	End Sub

	''' <summary>
	''' Builds the layout file name from a format string using the form name, the user's initials
	''' and the layout name with a lookup substring removed, so each user keeps separate layouts per
	''' form.
	''' </summary>
	Private Function BuildLayoutFileName(ByVal layoutName As String) As String
		Return String.Format(StringLookup.GetString(1663666623), MyBase.Name, gUsuario.Iniciales, layoutName.Replace(StringLookup.GetString(1663632159), String.Empty))
	End Function

	''' <summary>
	''' Same pieces as BuildLayoutFileName, but with the application startup path and a folder name
	''' added at the front.
	''' </summary>
	Private Function BuildLayoutFullPath(ByVal layoutName As String) As String
		Return String.Format(StringLookup.GetString(1663666607), Application.StartupPath, StringLookup.GetString(1663666632), MyBase.Name, gUsuario.Iniciales, layoutName.Replace(StringLookup.GetString(1663632159), String.Empty))
	End Function

	Private Sub SaveLayout(ByVal sender As Object, ByVal e As EventArgs)
		Dim _gridDA As New CLS_xtraGridControl()

		Try
			' Saves under _currentLayoutName, so it writes to whichever layout ApplyLayout last
			' chose.
			_gridDA.SaveDevexpressLayout(BuildLayoutFileName(_currentLayoutName), GridViewInvoices)
		Catch ex As Exception
			MessageBox.Show(ex.Message)
		End Try
	End Sub

	''' <summary>
	''' For each selected invoice, asks for its status using the issuer, the receiver, the total and
	''' the uuid. It then marks the invoice as cancelled or current and stores the change. At the
	''' end it shows a summary of the counters.
	''' </summary>
	Private Sub CancelInvoices(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
		Dim _gMaestraInfo As CLS_gMaestraInfo

		Dim _iRequestCertificate As Int32 = 0
		Dim _iValidate = 0
		Dim _iCanCancel = 0

		WaitFormManager.ShowWaitForm()
		Try
			If GridViewInvoices.SelectedCount = 0 Then
				MessageBox.Show(StringLookup.GetString(1663666681))
			Else
				If GridViewInvoices.SelectedCount > 0 Then
					For I As Integer = 0 To GridViewInvoices.SelectedCount - 1
						WaitFormManager.SetWaitFormDescription(String.Format(StringLookup.GetString(1663668198), I + 1, GridViewInvoices.SelectedCount.ToString))

						' Lets the wait form repaint its progress text during the long loop.
						Application.DoEvents()

						Dim _comprobanteDA As New CLS_ComprobanteBAL
						Dim _gMaestraDA As New CLS_gMaestraBAL

						_gMaestraInfo = TryCast(GridViewInvoices.GetSelectedRow(I), CLS_gMaestraInfo)

						If Not _gMaestraInfo Is Nothing Then

							' _iValidate counts rows that were already flagged as cancelled before
							' the check; the row is still checked again.
							If _gMaestraInfo.Cancelado = True Then
								_iValidate += 1
							End If

							Dim _esVigente As Boolean = True
							Dim _isValid As Boolean = False
							Dim _xmlDoc As New XmlDocument()
							Dim dsEstatus As New DataSet()

							_xmlDoc.LoadXml(_gMaestraDA.GetXML(_gMaestraInfo.ID))

							Dim _oComprobanteXML As New CLS_ComprobanteInfo()

							' The addenda node is removed from this copy only. _xmlDoc keeps the
							' full XML.
							_oComprobanteXML.CFDXML = _gMaestraDA.GetXML(_gMaestraInfo.ID)

							Dim _blIoXml As New CLS_IoXMLBAL()
							_blIoXml.RemoveAddendaNode(_oComprobanteXML)

							Dim myStringWriter As New StringReader(_oComprobanteXML.CFDXML)
							dsEstatus.ReadXml(myStringWriter)

							Dim dtTotal As New DataTable()

							' The total is read from the first row of the first table parsed from
							' the XML. If the XML has no such table, row or column, the outer
							' Catch ends the whole loop, the summary is skipped, and Finally still
							' refreshes the grid.
							Dim blTotal As Decimal = CDec(dsEstatus.Tables(0).Rows(0)(StringLookup.GetString(1663666744)).ToString)

							Dim _estatus As String = _comprobanteDA.EstatusAnteSAT(_gMaestraInfo.RFCEmisor, _gMaestraInfo.RFCReceptor, blTotal, _gMaestraInfo.uuid)

							' Only these two status strings count as a valid answer. The second
							' one means "not current", and only that leads to cancellation. Any
							' other answer adds to _iRequestCertificate.
							If _estatus = StringLookup.GetString(1663666740) Or _estatus = StringLookup.GetString(1663666722) Then
								_isValid = True

								If _estatus = StringLookup.GetString(1663666740) Then
									_esVigente = True
								End If

								If _estatus = StringLookup.GetString(1663666722) Then
									_esVigente = False
								End If
							End If

							If _isValid = True Then
								If _esVigente = False Then
									_iCanCancel += 1
									_gMaestraInfo.Cancelado = True
									_gMaestraInfo.Informacion = StringLookup.GetString(1663656073)
									_gMaestraInfo.IsValid = True
								Else
									_gMaestraInfo.Cancelado = False
									_gMaestraInfo.Informacion = StringLookup.GetString(1663666770)
									_gMaestraInfo.IsValid = True
								End If

								' Fixes the signs: Total and Iva become non-negative and Subtotal
								' becomes non-positive. For example, Total -100, Subtotal 80 and
								' Iva -16 become 100, -80 and 16.
								_gMaestraInfo.Total = If(_gMaestraInfo.Total < 0, _gMaestraInfo.Total * -1, _gMaestraInfo.Total)
								_gMaestraInfo.Subtotal = If(_gMaestraInfo.Subtotal > 0, _gMaestraInfo.Subtotal * -1, _gMaestraInfo.Subtotal)
								_gMaestraInfo.Iva = If(_gMaestraInfo.Iva < 0, _gMaestraInfo.Iva * -1, _gMaestraInfo.Iva)

								' The progress text changes only when the stored update reports
								' success.
								If _gMaestraDA.ActualizarFechaCambioEstatus(_gMaestraInfo) Then
									WaitFormManager.SetWaitFormDescription(String.Format(StringLookup.GetString(1663666810), I + 1, GridViewInvoices.SelectedCount.ToString))
								End If
							Else
								_iRequestCertificate = _iRequestCertificate + 1
							End If
						Else
							WaitFormManager.SetWaitFormDescription(String.Format(StringLookup.GetString(1663666824), I + 1, GridViewInvoices.SelectedCount.ToString))
						End If
					Next

					Dim _message As String = StringLookup.GetString(1663666848) & _iCanCancel.ToString & StringLookup.GetString(1663666915) & _iValidate.ToString & StringLookup.GetString(1663667002) & _iRequestCertificate.ToString & StringLookup.GetString(1663667018) & StringLookup.GetString(1663667098) & _iCanCancel.ToString & StringLookup.GetString(1663666915) & _iCanCancel.ToString & StringLookup.GetString(1663667188)
					WaitFormManager.SetWaitFormDescription(StringLookup.GetString(1663665154))
					MessageBox.Show(_message, StringLookup.GetString(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Information)
				End If
			End If

		Catch ex As Exception
			MessageBox.Show(ex.Message, StringLookup.GetString(1663665198), MessageBoxButtons.OK, MessageBoxIcon.Information)
		Finally
			' Runs on success and on failure: clears the selection, restores the cursor and flags,
			' closes the wait form, then refreshes the grid so it shows the new states.
			GridViewInvoices.ClearSelection()
			SetProgramMessage(String.Empty)
			bEnableEvents = True
			Cursor = Cursors.Default
			If WaitFormManager.IsSplashFormVisible Then
				WaitFormManager.CloseWaitForm()
			End If
			BarButtonRefresh.PerformClick()
		End Try
	End Sub

#End Region

#Region "Methods"

	''' <summary>
	''' Loads the user's permission array. Entries 0 and 1 enable the two export items. Entries 2 to
	''' 4 each add text to LabelPermissions. If the array has fewer than five entries, the
	''' out-of-range error is caught and shown as a message.
	''' </summary>
	Private Sub ApplyPermissionLabels()

		Try
			Dim _PermissionBal As New CLS_PermissionBAL

			_permissions = _PermissionBal.GetUserPermissionsOverGuardata

			If Not _permissions Is Nothing Then
				'Al no contar con los permisos el botón se deshabilita, en lugar de desaparecer.
				Me.ExportXmlBarItem.Enabled = Me._permissions(0)
				Me.ExportPdfBarItem.Enabled = Me._permissions(1)

				If Me._permissions(2) Then
					With Me.LabelPermissions
						' When the label already has text, a different lookup string is added,
						' presumably one that starts with a separator.
						.Text &= If(Not LabelPermissions.Text = String.Empty, StringLookup.GetString(1663665218), StringLookup.GetString(1663665235))
					End With
				End If
				If Me._permissions(3) Then
					With Me.LabelPermissions
						.Text &= If(Not LabelPermissions.Text = String.Empty, StringLookup.GetString(1663665304), StringLookup.GetString(1663665268))
					End With
				End If
				If Me._permissions(4) Then
					With Me.LabelPermissions
						.Text &= If(Not LabelPermissions.Text = String.Empty, StringLookup.GetString(1663665321), StringLookup.GetString(1663665295))
					End With
				End If
			End If
		Catch ex As Exception
			MessageBox.Show(String.Format(StringLookup.GetString(1663665362), ex.Message))
		End Try
	End Sub

	Private Sub DisableImportItems()
		Dim _sDa As New CLS_GeneralConfigBAL
		Dim _sInfo As CLS_GeneralConfigInfo = _sDa.GetGeneralConfig

		If Not IsNothing(_sInfo) Then
			' Any non-zero import source disables all five import items; zero leaves them as they
			' are.
			If Not IsDBNull(_sInfo.ImportSource) And _sInfo.ImportSource <> 0 Then
				ImportBarItem1.Enabled = False
				ImportBarItem2.Enabled = False
				ImportBarItem3.Enabled = False
				ImportBarItem4.Enabled = False
				ImportBarItem5.Enabled = False
			End If
		End If
	End Sub

	Private Sub OnPlaceholderClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)

	End Sub

	''' <summary>
	''' Activates the license service, looks up the project for the instance ID and returns its
	''' system connection string. Returns an empty string both when no project is found and after an
	''' error, so callers cannot tell the two cases apart.
	''' </summary>
	Private Function GetSystemConnectionString(ByVal _instanceID As Integer) As String
		Dim _projectInfo As CLS_ProjectInfo

		Try
			Dim _Project As New CLS_Project
			Dim lics As New CLS_LicenseServiceProxy
			lics.LicenseServiceActive()
			_projectInfo = New CLS_ProjectInfo()
			_projectInfo = lics.GetProject(_instanceID)

			If Not _projectInfo Is Nothing Then
				Dim _Config As New CLS_Config99
				Return _Project.GetConnectionStringsObject(_projectInfo).SystemConnectionString
			Else
				Return String.Empty
			End If

		Catch ex As Exception
			MessageBox.Show(String.Format(StringLookup.GetString(1663665395), ex.Message))
			Return String.Empty
		End Try
	End Function

	''' <summary>
	''' Works the same way as GetSystemConnectionString but returns the project's DbSystem value,
	''' with the same empty-string result on failure.
	''' </summary>
	Private Function GetDbSystemName(ByVal instanceID As Integer) As String
		Dim projectInfo As CLS_ProjectInfo

		Try
			Dim _Project As New CLS_Project
			Dim lics As New CLS_LicenseServiceProxy
			lics.LicenseServiceActive()
			projectInfo = New CLS_ProjectInfo()
			projectInfo = lics.GetProject(instanceID)

			If Not projectInfo Is Nothing Then
				Dim _Config As New CLS_Config99
				Return _Project.GetConnectionStringsObject(projectInfo).DbSystem
			Else
				Return String.Empty
			End If
		Catch ex As Exception
			MessageBox.Show(String.Format(StringLookup.GetString(1663665427), ex.Message))
			Return String.Empty
		End Try
	End Function

	''' <summary>
	''' Passes the system name straight to the export business class and returns its connection
	''' check.
	''' </summary>
	Private Function CheckZalbenoConnection(ByVal sSistema As String) As Boolean
		Dim _exportDA As New CLS_ExportarZalbeno_BAL()
		Return _exportDA.VerificaConexionZalbeno(sSistema)
	End Function

	''' <summary>
	''' Passes the database name to the export business class and returns its check of whether that
	''' database is empty.
	''' </summary>
	Private Function CheckZalbenoDatabaseEmpty(ByVal sBaseDatos As String) As Boolean
		Dim _exportaDA As New CLS_ExportarZalbeno_BAL
		Return _exportaDA.CompruebaBaseVaciaZalbeno(sBaseDatos)
	End Function

	Private Sub OnNoOpClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
	End Sub
#End Region

End Class
