' Lets a user pick a server, database and table and map layout binding fields to that table's
' columns, then saves the result as one entry in a shared external-server configuration file.
' Loading reads the file and replays the cascade: list databases, select the stored one, list its
' tables, select the stored table. Selecting a table calls ReadControls, which copies the controls
' into the shared ServerConfig object, merges the layout's binding fields and binds the grid to
' them. Saving validates, opens a test query, runs the cross-configuration check, then writes
' ServerConfig back to the file and closes.
Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.XtraEditors
Imports LORVAVEX.EVRERA.DataAccess
Imports DevExpress.XtraSplashScreen
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core

Namespace Forms
Public Class DatabaseImportConfigForm

    ''' <summary>
    ''' ConfigId and ConfigKey together pick this form's entry in both the ServerConfig and
    ''' BindingFields lists, so other entries in the same file are left alone.
    ''' </summary>
    Public Const ConfigId As Integer = 1
    Public Const FileConfigName As String = "ExternalServerConfig.xml"
    Public Const ConfigKey As String = "GuardataLayoutImport"

    Private dtBindingFields As DataTable
    ''' <summary>
    ''' Holds the whole file's contents. ReadControls and grid edits change it in place, and
    ''' SaveBarButtonItem_ItemClick writes it back to disk.
    ''' </summary>
    Private ServerConfig As EntityObjects.CLS_ExternalTable_Info

    Private Sub DatabaseImportConfigForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Cursor = Cursors.WaitCursor
        Try
            FormNameBarStaticItem.Caption = Name

            ' An instance is created if none exists so LoadOrSaveFromFile can be called on it; the
            ' object it returns then replaces the field.
            If ServerConfig Is Nothing Then
                ServerConfig = New EntityObjects.CLS_ExternalTable_Info
            End If
            ServerConfig = ServerConfig.LoadOrSaveFromFile(FileConfigName)

            ' Must run after the file is loaded, because FillControls reads the stored entry from
            ' ServerConfig.
            FillControls()
        Catch ex As Exception
            MessageBox.Show(String.Format("DatabaseImportConfigForm_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick

        ' bEnableEvents is cleared for the whole save so that combo events fired by ReadControls
        ' or by focus changes return at once. The Finally block sets it back even when a Return
        ' leaves early.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try

                ' AndAlso keeps CheckConnection from running when a field is empty, so the user
                ' sees one message at a time.
                If FormIsValid() AndAlso CheckConnection() Then
                    SetProgramMessage("Guardando configuración...")

                    ' Focus is moved to the ribbon so any open editor in the grid or combos is
                    ' closed before ReadControls reads the values.
                    RibbonControl.Focus()

                    ReadControls()

                    'Validamos que no exista vínculo en otra configuración
                    Try
                        Dim objBL As New BusinessLayer.CLS_InterfazSql_BAL
                        ' This check runs after ReadControls has updated ServerConfig, so it sees
                        ' the values about to be saved. Any exception it throws is shown as plain
                        ' information, and the Return skips saving; the outer Finally still
                        ' restores the cursor and flag.
                        objBL.LayoutCheckConfig(ServerConfig, ConfigId, ConfigKey)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End Try

                    ServerConfig.SaveToFile(FileConfigName)
                    MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Close()
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("SaveBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                SetProgramMessage(String.Empty)
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

    ''' <summary>
    ''' The database list is loaded when the combo gets focus, not on form load, so it always
    ''' reflects the server and credentials currently typed in. FillControls also calls this handler
    ''' directly.
    ''' </summary>
    Private Sub DataBaseNameComboBoxEdit_Enter(sender As Object, e As EventArgs) Handles DataBaseNameComboBoxEdit.Enter

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            ' One wait-form manager per call. It is only shown once the inputs pass validation,
            ' and the Catch and Finally blocks both close it if it is visible.
            Dim objSplash As New SplashScreenManager(Me, GetType(WaitForm1), True, True)

            Try
                If String.IsNullOrWhiteSpace(ServerTextEdit.Text) Then
                    ServerTextEdit.Focus()
                    MessageBox.Show("Falta definir el Servidor.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                ElseIf String.IsNullOrWhiteSpace(UserNameTextEdit.Text) Then
                    UserNameTextEdit.Focus()
                    MessageBox.Show("No se ha indicado el nombre del usuario.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                ElseIf String.IsNullOrWhiteSpace(PasswordTextEdit.Text) Then
                    PasswordTextEdit.Focus()
                    MessageBox.Show("No se ha indicado la contraseña de acceso..", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                Else
                    objSplash.ShowWaitForm()
                    objSplash.SetWaitFormCaption("Espere un momento.")
                    objSplash.SetWaitFormDescription("Cargando Bases de Datos...")

                    SetProgramMessage("Obteniendo información de la base de datos")
                    ' Both combos are emptied because a new database list makes the old selections
                    ' invalid. Setting SelectedIndex to -1 raises SelectedIndexChanged, which does
                    ' nothing while bEnableEvents is False.
                    DataBaseNameComboBoxEdit.Properties.Items.Clear()
                    DataBaseNameComboBoxEdit.Text = String.Empty
                    DataBaseNameComboBoxEdit.SelectedIndex = -1

                    TableNameComboBoxEdit.Properties.Items.Clear()
                    TableNameComboBoxEdit.Text = String.Empty
                    TableNameComboBoxEdit.SelectedIndex = -1

                    ' Connects to the master database because the user has not picked a database
                    ' yet and sys.databases can be read from there.
                    Dim sConnString As String = SqlHelper.BuildSQLConnectionString(ServerTextEdit.Text, UserNameTextEdit.Text, PasswordTextEdit.Text, "master")
                    Dim sSQL As String

                    Using oConnection As New SqlClient.SqlConnection(sConnString)
                        oConnection.Open()

                        sSQL = "select name from sys.databases;"
                        Dim oCommand As New SqlClient.SqlCommand(sSQL, oConnection)
                        Dim oReader As SqlClient.SqlDataReader = oCommand.ExecuteReader()
                        While oReader.Read()
                            DataBaseNameComboBoxEdit.Properties.Items.Add(oReader(0).ToString)
                        End While

                        oConnection.Close()
                    End Using
                End If

            Catch ex As Exception
                If objSplash.IsSplashFormVisible Then
                    objSplash.CloseWaitForm()
                End If
                MessageBox.Show(String.Format("La respuesta del servidor fue la siguiente: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                If objSplash.IsSplashFormVisible Then
                    objSplash.CloseWaitForm()
                End If

                SetProgramMessage(String.Empty)
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Reruns the same credential checks as the Enter handler, then lists the selected database's
    ''' tables. The last ElseIf is reached only when SelectedIndex is 0 or more.
    ''' </summary>
    Private Sub DataBaseNameComboBoxEdit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DataBaseNameComboBoxEdit.SelectedIndexChanged

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Dim objSplash As New SplashScreenManager(Me, GetType(WaitForm1), True, True)

            Try
                If String.IsNullOrWhiteSpace(ServerTextEdit.Text) Then
                    ServerTextEdit.Focus()
                    MessageBox.Show("Falta definir el Servidor.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                ElseIf String.IsNullOrWhiteSpace(UserNameTextEdit.Text) Then
                    UserNameTextEdit.Focus()
                    MessageBox.Show("No se ha indicado el nombre del usuario.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                ElseIf String.IsNullOrWhiteSpace(PasswordTextEdit.Text) Then
                    PasswordTextEdit.Focus()
                    MessageBox.Show("No se ha indicado la contraseña de acceso..", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                ElseIf DataBaseNameComboBoxEdit.SelectedIndex < 0 Then
                    DataBaseNameComboBoxEdit.Focus()
                    MessageBox.Show("No se ha seleccionado una base de datos.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                ElseIf DataBaseNameComboBoxEdit.SelectedIndex >= 0 Then
                    objSplash.ShowWaitForm()
                    objSplash.SetWaitFormCaption("Espere un momento.")
                    objSplash.SetWaitFormDescription("Cargando Tablas...")

                    SetProgramMessage("Obteniendo información de la base de datos")
                    TableNameComboBoxEdit.Properties.Items.Clear()
                    TableNameComboBoxEdit.Text = String.Empty
                    TableNameComboBoxEdit.SelectedIndex = -1

                    ' The column choices for the grid belong to the previous table, so they are
                    ' cleared. ReadControls fills them again once a table is chosen.
                    BindingFieldsRepositoryItemComboBox.Items.Clear()

                    Dim sConnString As String = SqlHelper.BuildSQLConnectionString(ServerTextEdit.Text, UserNameTextEdit.Text, PasswordTextEdit.Text, DataBaseNameComboBoxEdit.SelectedItem)
                    Dim sSQL As String

                    Using oSqlConnection As New SqlClient.SqlConnection(sConnString)
                        oSqlConnection.Open()

                        ' information_schema.tables returns views as well as base tables, so views
                        ' also appear in the table list.
                        sSQL = "select table_name from information_schema.tables;"
                        Dim oSqlCommand As New SqlClient.SqlCommand(sSQL, oSqlConnection)
                        Dim oSqlReader As SqlClient.SqlDataReader = oSqlCommand.ExecuteReader()
                        While oSqlReader.Read()
                            TableNameComboBoxEdit.Properties.Items.Add(oSqlReader(0).ToString)
                        End While

                        oSqlConnection.Close()
                    End Using
                End If

            Catch ex As Exception
                If objSplash.IsSplashFormVisible Then
                    objSplash.CloseWaitForm()
                End If
                MessageBox.Show(String.Format("La respuesta del servidor fue la siguiente: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                If objSplash.IsSplashFormVisible Then
                    objSplash.CloseWaitForm()
                End If

                SetProgramMessage(String.Empty)
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Has no bEnableEvents guard, so it also runs when FillControls sets the stored table. It
    ''' returns early unless both a database and a table are selected, because ReadControls needs
    ''' both.
    ''' </summary>
    Private Sub TableNameComboBoxEdit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TableNameComboBoxEdit.SelectedIndexChanged
        If TableNameComboBoxEdit.SelectedIndex < 0 OrElse DataBaseNameComboBoxEdit.SelectedIndex < 0 Then
            Return
        End If

        Me.Cursor = Cursors.WaitCursor

        Dim objSplash As New SplashScreenManager(Me, GetType(WaitForm1), True, True)

        Try
            objSplash.ShowWaitForm()
            objSplash.SetWaitFormCaption("Espere un momento.")
            objSplash.SetWaitFormDescription("Cargando Columnas...")

            ' Applies the current selections to ServerConfig and reloads the grid, so the grid
            ' shows the chosen table's columns before anything is saved.
            ReadControls()

            'Validamos que no exista vínculo en otra configuración
            Try
                Dim objBL As New BusinessLayer.CLS_InterfazSql_BAL
                ' The check is run here only for its side effects: any exception is swallowed so
                ' that choosing a table never stops loading the columns. The same check runs again
                ' on save, and a failure there does block saving.
                objBL.LayoutCheckConfig(ServerConfig, ConfigId, ConfigKey)
            Catch
            End Try

        Catch ex As Exception
            If objSplash.IsSplashFormVisible Then
                objSplash.CloseWaitForm()
            End If
            MessageBox.Show(String.Format("TableNameComboBoxEdit_SelectedIndexChanged: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.Cursor = Cursors.Default
            If objSplash.IsSplashFormVisible Then
                objSplash.CloseWaitForm()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Highlights each mapping row whose BindingFieldName is not among the current table's columns.
    ''' For example, with columns {Id, Name} a row bound to "Code" turns light salmon. Any error,
    ''' such as an invalid row handle, leaves the row's default style.
    ''' </summary>
    Private Sub BindingFieldsGridView_RowStyle(sender As Object, e As RowStyleEventArgs) Handles BindingFieldsGridView.RowStyle
        Try
            Dim sBindingValue As String = BindingFieldsGridView.GetRowCellValue(e.RowHandle, "BindingFieldName")

            If Not BindingFieldsRepositoryItemComboBox.Items.Contains(sBindingValue) Then
                e.Appearance.BackColor = Color.LightSalmon
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Fills the form only when a stored entry with this Id and Key exists. Otherwise the controls
    ''' stay empty for first-time setup.
    ''' </summary>
    Private Sub FillControls()
        Try
            If ServerConfig.ServerConfig.Count > 0 Then

                Dim oConfig As Facturak.EntityObjects.CLS_ExternalTable_InfoServerConfig = ServerConfig.ServerConfig.Find(Function(x) x.Id = ConfigId AndAlso x.Key = ConfigKey)

                If oConfig IsNot Nothing Then
                    With oConfig
                        ServerTextEdit.Text = .Server
                        UserNameTextEdit.Text = .UserName
                        PasswordTextEdit.Text = .Password

                        ' The database list is loaded first so that assigning SelectedItem below
                        ' can match an item. This works only when bEnableEvents is True, because
                        ' the handler does nothing otherwise.
                        DataBaseNameComboBoxEdit_Enter(DataBaseNameComboBoxEdit, Nothing)
                        ' Setting the database raises SelectedIndexChanged, which loads the
                        ' tables. Setting the table after it then raises the table handler, which
                        ' fills the grid. The order of these two lines matters.
                        DataBaseNameComboBoxEdit.SelectedItem = .DataBaseName
                        TableNameComboBoxEdit.SelectedItem = .TableName
                    End With
                End If

            End If

        Catch ex As Exception
            ' The method name is added to the message so the Load handler's message box shows
            ' where the failure happened.
            Throw New Exception(String.Format("FillControls: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the form into ServerConfig, creating the entry for this Id and Key on first use, then
    ''' brings the binding-field list up to date and rebinds the grid to it. Throws, with the
    ''' message prefixed by the method name, if a combo has no selection or the column query fails.
    ''' </summary>
    Private Sub ReadControls()
        Try

            Dim oConfig As Facturak.EntityObjects.CLS_ExternalTable_InfoServerConfig = Nothing

            If ServerConfig.ServerConfig.Count > 0 Then
                oConfig = ServerConfig.ServerConfig.Find(Function(x) x.Id = ConfigId AndAlso x.Key = ConfigKey)
            End If

            If oConfig Is Nothing Then
                oConfig = New Facturak.EntityObjects.CLS_ExternalTable_InfoServerConfig() With {
                    .Id = ConfigId,
                    .Key = ConfigKey}
                ServerConfig.ServerConfig.Add(oConfig)
            End If

            With oConfig
                ' Id is assigned again even on a found entry. Key is only set when the entry is
                ' created, because Find already matched on it.
                .Id = ConfigId
                .Server = ServerTextEdit.Text.Trim
                .UserName = UserNameTextEdit.Text.Trim
                .Password = PasswordTextEdit.Text.Trim
                ' SelectedItem is used, not Text, so the stored names are always items that came
                ' from the server lists.
                .DataBaseName = DataBaseNameComboBoxEdit.SelectedItem.Trim
                .TableName = TableNameComboBoxEdit.SelectedItem.Trim
            End With

            If ServerConfig.BindingFields Is Nothing Then
                ServerConfig.BindingFields = New List(Of Facturak.EntityObjects.CLS_ExternalTable_InfoBindingFields)
            End If
            Dim oBindingFields As Facturak.EntityObjects.CLS_ExternalTable_InfoBindingFields = Nothing
            oBindingFields = ServerConfig.BindingFields.Find(Function(x) x.ConfigId = ConfigId AndAlso x.ConfigKey = ConfigKey)
            Dim oLayaoutBindingFields As Facturak.EntityObjects.CLS_ExternalTable_InfoBindingFields = BusinessLayer.CLS_InterfazSql_BAL.GetLayoutBindingFields

            ' On first use the layout template object itself becomes this configuration's binding
            ' set and is tagged with this Id and Key. In that case the merge loop below finds
            ' every field already present and adds nothing.
            If oBindingFields Is Nothing Then
                oBindingFields = oLayaoutBindingFields
                oBindingFields.ConfigId = ConfigId
                oBindingFields.ConfigKey = ConfigKey
                ServerConfig.BindingFields.Add(oBindingFields)
            End If

            ' Adds only the template fields that are missing by FieldName, so existing mappings
            ' are kept. For example, stored fields {A, B} and a template of {A, B, C} give {A, B,
            ' C}, with A and B keeping their bound columns.
            For Each oField In oLayaoutBindingFields.Field
                If oBindingFields.Field.Find(Function(x) x.FieldName = oField.FieldName) Is Nothing Then
                    oBindingFields.Field.Add(oField)
                End If
            Next

            Dim sConnString As String = SqlHelper.BuildSQLConnectionString(oConfig.Server, oConfig.UserName, oConfig.Password, oConfig.DataBaseName)
            Dim oBL As New BusinessLayer.CLS_InterfazSql_BAL With {
                .ConnectionString = sConnString}
            ' The column names become the choices in the grid's combo editor, and RowStyle also
            ' uses them to mark unmatched rows.
            Dim oTableFields As List(Of String) = oBL.GetTableColumns(oConfig.TableName, sConnString)
            BindingFieldsRepositoryItemComboBox.Items.Clear()
            BindingFieldsRepositoryItemComboBox.Items.AddRange(oTableFields)

            ' The grid is bound to the same list object held in ServerConfig, so edits made in the
            ' grid are what SaveToFile writes.
            BindingFieldsGridControl.DataSource = oBindingFields.Field

        Catch ex As Exception
            Throw New Exception(String.Format("ReadControls: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Checks the fields in display order and focuses the first missing one, so only one message is
    ''' shown. Unlike the combo handlers, it also requires a table.
    ''' </summary>
    Private Function FormIsValid() As Boolean

        Try
            If String.IsNullOrWhiteSpace(ServerTextEdit.Text) Then
                ServerTextEdit.Focus()
                MessageBox.Show("Falta definir el Servidor.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            ElseIf String.IsNullOrWhiteSpace(UserNameTextEdit.Text) Then
                UserNameTextEdit.Focus()
                MessageBox.Show("No se ha indicado el nombre del usuario.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            ElseIf String.IsNullOrWhiteSpace(PasswordTextEdit.Text) Then
                PasswordTextEdit.Focus()
                MessageBox.Show("No se ha indicado la contraseña de acceso..", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            ElseIf DataBaseNameComboBoxEdit.SelectedIndex < 0 Then
                DataBaseNameComboBoxEdit.Focus()
                MessageBox.Show("No se ha seleccionado una base de datos.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            ElseIf TableNameComboBoxEdit.SelectedIndex < 0 Then
                TableNameComboBoxEdit.Focus()
                MessageBox.Show("No se ha seleccionado una tabla.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Confirms that the typed credentials can open the selected database and that the selected
    ''' table can be queried. Any failure is reported as the server's message and returns False.
    ''' </summary>
    Private Function CheckConnection() As Boolean
        Try

            Dim sConnString As String = SqlHelper.BuildSQLConnectionString(ServerTextEdit.Text, UserNameTextEdit.Text, PasswordTextEdit.Text, DataBaseNameComboBoxEdit.SelectedItem)
            Dim sSQL As String

            Using oSqlConnection As New SqlClient.SqlConnection(sConnString)
                oSqlConnection.Open()

                ' TOP 0 returns no rows but still fails if the table is missing or cannot be read.
                ' Doubling ] keeps the bracketed name intact: a table named a]b becomes [a]]b].
                sSQL = String.Format("select top 0 * from [{0}]", CStr(TableNameComboBoxEdit.SelectedItem).Replace("]", "]]"))
                Dim oSqlCommand As New SqlClient.SqlCommand(sSQL, oSqlConnection)
                Dim oSqlReader As SqlClient.SqlDataReader = oSqlCommand.ExecuteReader()

                oSqlConnection.Close()
            End Using

            Return True

        Catch ex As Exception
            MessageBox.Show(String.Format("La respuesta del servidor fue la siguiente: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
    End Function

End Class
End Namespace
