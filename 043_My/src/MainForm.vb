' A Windows Forms screen for looking up and saving user records. Load fills one shared DataSet
' with user rows and profile rows through two CLS_DATA adapters, so every other handler needs Load
' to have run first. Leaving the code box, pressing F4 or double-clicking it fills the text boxes
' from the cached user table. Save edits or adds a row in that table, sends it back through the
' same adapter, and for an existing user runs one more insert through SqlHelper.
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.CLS_IMPR_REPORTE
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Utilidades
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.EVRERA.[GLOBAL]

Public Class MainForm

#Region " Constructor "

	Public Sub New()
		MyBase.New()

		'El Diseñador de Windows Forms requiere esta llamada.
		InitializeComponent()

		'Agregar cualquier inicialización después de la llamada a InitializeComponent()

	End Sub

#End Region

#Region " Variables "

	'Datos SQL
	Private dataSQL As CLS_DATA
	''' <summary>
	''' Separate data wrapper whose adapter fills the profile table into the same DataSet as the
	''' user table.
	''' </summary>
	Private dataSQL_perfiles As CLS_DATA
	''' <summary>
	''' Created in Load, and read by Save, CodeBox_Leave and the F4 lookup; if Load fails it may
	''' still be Nothing, and those handlers end in their Catch blocks.
	''' </summary>
	Private dsSQL As DataSet

	''' <summary>
	''' Set to False only while BuscadorUsuariosF4 runs from F4 or a double-click, then set back to
	''' True.
	''' </summary>
	Private flagConsultaF4 As Boolean = True 'Controla cuando se realiza una consulta automatica ...
	''' <summary>
	''' Lets the Activated handler's focus logic run only on the first activation.
	''' </summary>
	Private flgLoad As Boolean = True

#End Region

#Region " Eventos del Formulario "

	Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
			Me.Cursor = Cursors.WaitCursor

			' The whole view is cached in memory, so later lookups filter locally instead of
			' querying again.
			Dim strSQL As String = "SELECT * FROM vw_helper_usuarios"

			'Datos de usuarios
			dataSQL = New CLS_DATA(CONFIG.CONN_STRING_SIST)
			dsSQL = New DataSet

			'Usuario
			dataSQL.SetDataAdapter_(strSQL)
			' The table takes the DATA.vw_helper_usuarios name, and every later Select and Update
			' refers to the table by that key.
			dataSQL.DataAdapter.Fill(dsSQL, DATA.vw_helper_usuarios)

			strSQL = "SELECT vw_helper_usuario_perfiles.txt_usuario, vw_helper_usuario_perfiles.perfil_clave, vw_helper_usuario_perfiles.perfil_nombre " & _
					 " FROM vw_helper_usuario_perfiles WHERE vw_helper_usuario_perfiles.txt_usuario = ''"

			dataSQL_perfiles = New CLS_DATA(CONFIG.CONN_STRING_SIST)

			'perfiles
			dataSQL_perfiles.SetDataAdapter_(strSQL)
			' Profile rows go into the same DataSet under the DATA.usuario_perfiles key.
			dataSQL_perfiles.DataAdapter.Fill(dsSQL, DATA.usuario_perfiles)

			Me.ActiveControl = Me.CodeBox

		Catch ex As Exception
			' The error is only reported, and the form stays open with whatever was loaded before
			' the failure.
			MessageBox.Show("Ocurrio un error al cargar el formulario: " & ex.Message)

		Finally
			Me.Cursor = Cursors.Default
			Me.CodeBox.Focus()
		End Try
	End Sub

	''' <summary>
	''' Escape disposes the form the same way CancelButton does, and Enter moves focus to the next
	''' control as Tab would.
	''' </summary>
	Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		If e.KeyCode = Keys.Escape Then
			Me.Dispose()

		ElseIf e.KeyCode = Keys.Enter Then
			Me.ProcessTabKey(True)
		End If
	End Sub

	Private Sub MainForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		' Activated fires every time the form regains focus, so the flag limits this to the first
		' time.
		If flgLoad Then
			flgLoad = False
			Me.Focus()
			CodeBox.Focus()
		End If
	End Sub

#End Region

#Region " Botones "

	Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
		' The check trims the code, so a code of only spaces is rejected, but the row below stores
		' the untrimmed CodeBox text.
		If Me.CodeBox.Text.Trim.Length = 0 Then
			MessageBox.Show("Debe Ingresar un Codigo Valido", "Error")
			Me.CodeBox.Focus()

		Else
			Try

				' The filter doubles single quotes, so a code O'Neil becomes txt_usuario =
				' 'O''Neil' and is read as a literal.
				Dim row As DataRow

				'Buscamos registro existente
				Dim results As DataRow() = dsSQL.Tables(DATA.vw_helper_usuarios).Select("txt_usuario = '" & CodeBox.Text.Replace("'", "''") & "'")
				' Stays 0 when the code is new, so the profile insert further down runs only for
				' existing users.
				Dim nUsuario As Integer = 0

				' Only the first match is edited, even if more than one row has the same code.
				If results.Length > 0 Then
					row = results(0)
					row(DATA.txt_usuario) = CodeBox.Text
					row(DATA.txt_clave) = DescriptionBox.Text
					row(DATA.in_activo) = FileNameBox.Text
					nUsuario = CInt(row("in_usuario"))
				Else
					' New rows get code, key and in_activo only, and any other column keeps its
					' table default until Update.
					row = dsSQL.Tables(DATA.vw_helper_usuarios).NewRow()
					row(DATA.txt_usuario) = CodeBox.Text
					row(DATA.txt_clave) = DescriptionBox.Text
					row(DATA.in_activo) = FileNameBox.Text
					' The adapter Update that follows sends the added or changed row; if it
					' throws, control goes to Catch, which skips the profile insert and leaves the
					' fields filled.
					dsSQL.Tables(DATA.vw_helper_usuarios).Rows.Add(row)
				End If

				'Actualizamos el origen de datos
				dataSQL.DataAdapter.Update(dsSQL.Tables(DATA.vw_helper_usuarios))

				If nUsuario > 0 Then
					Dim nombre_usuario As String = Me.CodeBox.Text.Trim

					' Each Case, Case Else included, issues the same ExecuteNonQuery call, so the
					' user code does not change which statement runs.
					Select Case nombre_usuario

						Case "PROG"
							' The statement text joins the trimmed DescriptionBox value, with
							' quotes doubled, and nUsuario as a string.
							SqlHelper.ExecuteNonQuery("INSERT INTO usuarios_perfil(co_usuario, perfil_clave) VALUES('" & Me.DescriptionBox.Text.Trim.Replace("'", "''") & "','" & CStr(nUsuario), CONFIG.CONN_STRING_SIST)
						Case "BECARIOS"
							SqlHelper.ExecuteNonQuery("INSERT INTO usuarios_perfil(co_usuario, perfil_clave) VALUES('" & Me.DescriptionBox.Text.Trim.Replace("'", "''") & "','" & CStr(nUsuario), CONFIG.CONN_STRING_SIST)
						Case "APRO"
							SqlHelper.ExecuteNonQuery("INSERT INTO usuarios_perfil(co_usuario, perfil_clave) VALUES('" & Me.DescriptionBox.Text.Trim.Replace("'", "''") & "','" & CStr(nUsuario), CONFIG.CONN_STRING_SIST)
						Case "SEGU"
							SqlHelper.ExecuteNonQuery("INSERT INTO usuarios_perfil(co_usuario, perfil_clave) VALUES('" & Me.DescriptionBox.Text.Trim.Replace("'", "''") & "','" & CStr(nUsuario), CONFIG.CONN_STRING_SIST)
						Case "CON"
							SqlHelper.ExecuteNonQuery("INSERT INTO usuarios_perfil(co_usuario, perfil_clave) VALUES('" & Me.DescriptionBox.Text.Trim.Replace("'", "''") & "','" & CStr(nUsuario), CONFIG.CONN_STRING_SIST)
						Case "PAGO"
							SqlHelper.ExecuteNonQuery("INSERT INTO usuarios_perfil(co_usuario, perfil_clave) VALUES('" & Me.DescriptionBox.Text.Trim.Replace("'", "''") & "','" & CStr(nUsuario), CONFIG.CONN_STRING_SIST)
						Case "SASS"
							SqlHelper.ExecuteNonQuery("INSERT INTO usuarios_perfil(co_usuario, perfil_clave) VALUES('" & Me.DescriptionBox.Text.Trim.Replace("'", "''") & "','" & CStr(nUsuario), CONFIG.CONN_STRING_SIST)
						Case "SIST"
							SqlHelper.ExecuteNonQuery("INSERT INTO usuarios_perfil(co_usuario, perfil_clave) VALUES('" & Me.DescriptionBox.Text.Trim.Replace("'", "''") & "','" & CStr(nUsuario), CONFIG.CONN_STRING_SIST)
						Case "CONS"
							SqlHelper.ExecuteNonQuery("INSERT INTO usuarios_perfil(co_usuario, perfil_clave) VALUES('" & Me.DescriptionBox.Text.Trim.Replace("'", "''") & "','" & CStr(nUsuario), CONFIG.CONN_STRING_SIST)

						Case Else
							SqlHelper.ExecuteNonQuery("INSERT INTO usuarios_perfil(co_usuario, perfil_clave) VALUES('" & Me.DescriptionBox.Text.Trim.Replace("'", "''") & "','" & CStr(nUsuario), CONFIG.CONN_STRING_SIST)
					End Select

				End If

				MessageBox.Show("Datos Guardados Satisfactoriamente ", "Mensaje del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Information)

				' ShortNameBox is cleared too, although Save never reads it.
				Me.CodeBox.Text = String.Empty
				Me.DescriptionBox.Text = String.Empty
				Me.ShortNameBox.Text = String.Empty
				Me.FileNameBox.Text = String.Empty
				Me.CodeBox.Focus()

			Catch ex As Exception
				MessageBox.Show("Ocurrio un error durante la actualización de los datos: " & ex.Message)
			End Try
		End If
	End Sub

	''' <summary>
	''' Fills the boxes when the typed code matches a cached row; with no match the boxes keep what
	''' they show.
	''' </summary>
	Private Sub CodeBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CodeBox.Leave
		Try
			'Buscamos registro existente
			Dim results As DataRow() = dsSQL.Tables(DATA.vw_helper_usuarios).Select("txt_usuario = '" & CodeBox.Text.Replace("'", "''") & "'")
			If results.Length > 0 Then
				Dim row As DataRow
				row = results(0)

				' DataTable filters ignore case unless CaseSensitive is set, so typing prog can be
				' replaced by the stored spelling.
				CodeBox.Text = row(DATA.txt_usuario)
				DescriptionBox.Text = row(DATA.txt_clave)
				ShortNameBox.Text = String.Empty
				' A DBNull in any of these columns throws on the string conversion, and the empty
				' Catch leaves the boxes partly filled.
				FileNameBox.Text = row(DATA.in_activo)

			End If


		Catch ex As Exception
			'Manejamos silenciosamente la actualización de pantalla
		End Try
	End Sub

	Private Sub CodeBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CodeBox.KeyDown
		' F4 and double-click, the handler at 233, run the same lookup wrapped in the same flag
		' toggling.
		If e.KeyCode = Keys.F4 Then
			flagConsultaF4 = False
			Me.BuscadorUsuariosF4()
			flagConsultaF4 = True
		End If
	End Sub

	Private Sub CodeBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CodeBox.GotFocus
		' Panel index 1 carries the context hint; the status bar needs at least two panels or this
		' throws.
		Me.StatusBarControl.Panels.Item(1).Text = "Consulta F4 para Buscar"
	End Sub

	Private Sub CodeBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CodeBox.LostFocus
		Me.StatusBarControl.Panels.Item(1).Text = String.Empty
	End Sub

	Private Sub DescriptionBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescriptionBox.GotFocus
		Me.StatusBarControl.Panels.Item(1).Text = "Consulta F4 para Buscar"
	End Sub

	Private Sub DescriptionBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescriptionBox.LostFocus
		Me.StatusBarControl.Panels.Item(1).Text = String.Empty
	End Sub

	''' <summary>
	''' Hands the cached user table and the current code to Funciones.ayudaF4x_, and fills the boxes
	''' from the row it returns.
	''' </summary>
	Private Sub BuscadorUsuariosF4()
		Try
			Dim rowReturn As DataRow
			rowReturn = Funciones.ayudaF4x_(Me.dsSQL.Tables(DATA.vw_helper_usuarios), Me.CodeBox.Text, _
											"Codigo de Usuario", DATA.txt_usuario, TITULOS.TITULO_BUSCAR_SECTOR, DATA.txt_clave, "Clave", String.Empty, String.Empty, String.Empty, String.Empty)

			' A Nothing result leaves every box unchanged.
			If Not rowReturn Is Nothing Then
				Me.CodeBox.Text = rowReturn(DATA.txt_usuario)
				Me.DescriptionBox.Text = rowReturn(DATA.txt_clave)
				' Unlike CodeBox_Leave, in_activo is copied only when it is neither null nor
				' blank, so FileNameBox keeps its old text otherwise.
				If Not IsDBNull(rowReturn(DATA.in_activo)) Then If Trim(rowReturn(DATA.in_activo)) <> String.Empty Then Me.FileNameBox.Text = rowReturn(DATA.in_activo)
			End If

		Catch ex As Exception
			MessageBox.Show("Ocurrio un error al realizar la consulta: " & ex.Message)
		End Try
		Return
	End Sub

	Private Sub CodeBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CodeBox.DoubleClick
		flagConsultaF4 = False
		Me.BuscadorUsuariosF4()
		flagConsultaF4 = True
	End Sub

	Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
		Me.Dispose()
	End Sub

	''' <summary>
	''' The chosen path goes into FileNameBox, which Save writes to the in_activo column.
	''' </summary>
	Private Sub FileNameBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileNameBox.DoubleClick
		Me.FileDialog.Filter = "Todos los archivos (*.*)|*.*"
		If Me.FileDialog.ShowDialog = DialogResult.OK Then
			FileNameBox.Text = Me.FileDialog.FileName
		End If
	End Sub

	Private Sub FileNameBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileNameBox.GotFocus
		Me.StatusBarControl.Panels.Item(1).Text = "Consulta F4 para Buscar"
	End Sub

	Private Sub FileNameBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileNameBox.LostFocus
		Me.StatusBarControl.Panels.Item(1).Text = String.Empty
	End Sub

	''' <summary>
	''' F4 here opens the file dialog instead of the user lookup, even though the status hint is the
	''' same.
	''' </summary>
	Private Sub FileNameBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FileNameBox.KeyDown
		If e.KeyCode = Keys.F4 Then
			Me.FileDialog.Filter = "Todos los archivos (*.*)|*.*"
			If Me.FileDialog.ShowDialog = DialogResult.OK Then
				FileNameBox.Text = Me.FileDialog.FileName
			End If
		End If
	End Sub

	''' <summary>
	''' A path picked here goes into DescriptionBox, which Save writes to txt_clave and uses in the
	''' profile insert.
	''' </summary>
	Private Sub DescriptionBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescriptionBox.DoubleClick
		Me.FileDialog.Filter = "Todos los archivos (*.*)|*.*"
		If Me.FileDialog.ShowDialog = DialogResult.OK Then
			DescriptionBox.Text = Me.FileDialog.FileName
		End If
	End Sub

	Private Sub DescriptionBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DescriptionBox.KeyDown
		If e.KeyCode = Keys.F4 Then
			Me.FileDialog.Filter = "Todos los archivos (*.*)|*.*"
			If Me.FileDialog.ShowDialog = DialogResult.OK Then
				DescriptionBox.Text = Me.FileDialog.FileName
			End If
		End If
	End Sub
#End Region

End Class
