' Edits and persists the settings for importing from an external SQL Server table: server
' credentials, database, table, and a mapping from ten fixed internal column names to columns of
' that table. It also keeps a separate list of RFC to project-id pairs in MultiEmpresaConfig.xml
' in the current directory. On load, FillControls reads the saved server file and cascades from
' server to databases, tables and columns, each step querying SQL Server with what the earlier
' step put into the controls. Saving runs FormIsValid, then ReadControls, which rebuilds the
' ServerConfig field from the controls before it is written to FileConfigName. The shared
' LoadConfig and LoadFieldsConfig read the same file for callers outside the form.
Imports LORVAVEX.EVRERA.DataAccess
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.IO

Namespace Forms
Public Class xSYSALIX460010

    ''' <summary>
    ''' Name of the file that LoadOrSaveFromFile and SaveToFile use for the server settings and
    ''' column bindings; all load paths and the save path in this form pass it.
    ''' </summary>
    Public Const FileConfigName As String = "ExternalServerConfig.xml"
    Public Const ConfigKey As String = "GuardataDefaultImport"


    ''' <summary>
    ''' Set by FillControls on load and rebuilt by ReadControls just before
    ''' SaveBarButtonItem_ItemClick writes it, so its contents at save time come from the controls,
    ''' not from the load.
    ''' </summary>
    Private ServerConfig As Core.EntityObjects.CLS_ExternalTable_Info


    ''' <summary>
    ''' The body runs only while bStart is set; the Finally clears bStart and sets bEnableEvents, so
    ''' the click handlers that check bEnableEvents respond only after loading has finished, even if
    ''' loading failed.
    ''' </summary>
    Private Sub xSYSALIX460010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If bStart Then
            bStart = True
            Me.Cursor = Cursors.WaitCursor
            Try
                FormNameBarStaticItem.Caption = Me.Name
                FillControls()

                ' The multi-company list is bound after the server settings are filled, and
                ' OkSimpleButton_Click later casts this DataSource back to List(Of
                ' EmpresaProjectConfig) to check and add entries.
                ProjectsGridControl.DataSource = CargarConfiguracionMultiempresa()
            Catch ex As Exception
                MessageBox.Show($"xSYSALIX460010_Load: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                Me.Cursor = Cursors.Default
                bStart = False
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub VerifySimpleButton_Click(sender As Object, e As EventArgs) Handles VerifySimpleButton.Click
        ' FormIsValid also requires a database and a table to be chosen, so verification cannot
        ' run on a blank form even though CheckConnection itself uses only server, user and
        ' password.
        If FormIsValid() Then
            If CheckConnection() Then
                ' After a successful test the database list is reloaded with the same credentials,
                ' so the combo matches the server just verified.
                GetDataBases()
                MessageBox.Show($"La conexión se establecio correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        If bEnableEvents Then
            ' bEnableEvents is cleared before any work so a second click while saving falls
            ' through the outer If; the Finally sets it back whatever the outcome.
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Moving focus to the ribbon takes it away from the active editor, so the editor's
                ' pending value and its Validating handler are processed before the controls are
                ' read.
                RibbonControl.Focus()
                bEnableEvents = False
                If FormIsValid() Then
                    SetProgramMessage("Guardando configuración...")
                    Call ReadControls()
                    ' The form closes only after the file write returns; any exception from
                    ' ReadControls or SaveToFile skips Close and is shown instead.
                    ServerConfig.SaveToFile(FileConfigName)
                    MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                End If
            Catch ex As Exception
                MessageBox.Show($"SaveBarButtonItem_ItemClick: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                SetProgramMessage(String.Empty)
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    Private Sub OkSimpleButton_Click(sender As Object, e As EventArgs) Handles OkSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.Cursor = Cursors.WaitCursor
                ' Exit Try jumps to the Finally, so each failed check shows its message and leaves
                ' the list unchanged while still restoring the cursor and bEnableEvents.
                If String.IsNullOrEmpty(RFCTextEdit.Text) Then
                    RFCTextEdit.Focus()
                    MessageBox.Show("Falta capturar el RFC.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Try
                End If

                If String.IsNullOrEmpty(ProjectIdTextEdit.Text) Then
                    ProjectIdTextEdit.Focus()
                    MessageBox.Show("Falta capturar el Id del Proyecto.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Try
                End If

                Dim Lista = TryCast(ProjectsGridControl.DataSource, List(Of EmpresaProjectConfig))

                ' CInt throws on a non-numeric project id, and that exception ends up in the Catch
                ' message. Example: with an entry for project 5 already listed, typing 5 stops
                ' here before the RFC check.
                If Lista.Find(Function(x) x.ProjectId = CInt(Me.ProjectIdTextEdit.Text)) IsNot Nothing Then
                    MessageBox.Show($"El IdProyecto [{Me.ProjectIdTextEdit.Text}] ya está en uso", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Try
                End If

                ' The RFC comparison is exact and case-sensitive, so the same RFC can be listed
                ' only once and cannot be paired with a second project id.
                If Lista.Find(Function(x) x.RFC = Me.RFCTextEdit.Text) IsNot Nothing Then
                    MessageBox.Show($"La empresa [{RFCTextEdit.Text}] ya está en uso", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Try
                End If

                ' ProjectId is an Integer, so the text is converted on assignment. The new entry
                ' is added to the bound list and RefreshDataSource makes the grid show it.
                Lista.Add(New EmpresaProjectConfig With {.RFC = Me.RFCTextEdit.Text, .ProjectId = Me.ProjectIdTextEdit.Text})
                ProjectsGridControl.RefreshDataSource()

            Catch ex As Exception
                MessageBox.Show($"OkSimpleButton_Click: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub RFCTextEdit_Validating(sender As Object, e As CancelEventArgs) Handles RFCTextEdit.Validating
        Dim textedit As DevExpress.XtraEditors.TextEdit = TryCast(sender, DevExpress.XtraEditors.TextEdit)
        ' An empty RFC is accepted here; OkSimpleButton_Click rejects it separately.
        If String.IsNullOrEmpty(textedit.Text) Then
            Return
        End If

        Dim EmptyMsg As String = String.Empty
        ' Only 12 or 13 characters can pass. A 12-character RFC has three leading letters, a
        ' 13-character RFC has four, and each is followed by six digits and three characters.
        If textedit.Text.Length <> 12 AndAlso textedit.Text.Length <> 13 Then
            EmptyMsg = "Debe escribir un RFC válido. Ejemplo: ABCD800101AB1"
        End If

        ' Three or four uppercase letters or ampersands, six digits, and an optional group of
        ' three uppercase letters or digits. Example: "ABCD800101AB1" is 4 + 6 + 3 = 13 characters
        ' and matches. "abcd800101ab1" fails because the class has no lowercase letters.
        Dim pattern = "^[A-Z&]{3,4}(\d{6})(([A-Z0-9]){3})?$"
        Dim result = Regex.Match(textedit.Text, pattern)
        If Not result.Success Then
            EmptyMsg = "Debe escribir un RFC válido. Ejemplo: ABCD800101AB1"
        End If

        If Not String.IsNullOrEmpty(EmptyMsg) Then
            MessageBox.Show(EmptyMsg, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Setting Cancel keeps focus in the RFC editor until the text is corrected or cleared.
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' The checks run in screen order and return at the first failure after focusing that control,
    ''' so the user sees only one message at a time.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            If String.IsNullOrWhiteSpace(Me.ServerTextEdit.Text) Then
                Me.ServerTextEdit.Focus()
                MessageBox.Show($"Falta definir el servidor. ", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            If String.IsNullOrWhiteSpace(Me.UserTextEdit.Text) Then
                Me.UserTextEdit.Focus()
                MessageBox.Show($"Falta definir el usuario. ", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            If String.IsNullOrWhiteSpace(Me.PasswordTextEdit.Text) Then
                Me.PasswordTextEdit.Focus()
                MessageBox.Show($"Falta definir la contraseña. ", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            ' CStr of a Nothing EditValue gives Nothing, which IsNullOrEmpty treats the same as an
            ' empty selection.
            If String.IsNullOrEmpty(CStr(Me.DataBaseComboBoxEdit.EditValue)) Then
                DataBaseComboBoxEdit.Focus()
                MessageBox.Show($"No se ha seleccionado una base de datos.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            If String.IsNullOrEmpty(CStr(Me.TableNameComboBoxEdit.EditValue)) Then
                TableNameComboBoxEdit.Focus()
                MessageBox.Show($"No se ha seleccionado una tabla.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try
    End Function

    Private Function CheckConnection() As Boolean
        Try
            ' The connection targets the master database, so the test checks only the server and
            ' credentials, whatever database is selected.
            Dim ConnectionString = SqlHelper.BuildSQLConnectionString(Me.ServerTextEdit.Text, Me.UserTextEdit.Text, Me.PasswordTextEdit.Text, "master")
            Return SqlHelper.VerifyDatabaseConnection(ConnectionString)
        Catch ex As Exception
            MessageBox.Show($"La repuesta del servidor fue la siguiente: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' One RFC to project-id pair; CargarConfiguracionMultiempresa and
    ''' GuardarConfiguracionMultiempresa store each pair as one row of the ImportacionGuardata
    ''' table.
    ''' </summary>
    Public Class EmpresaProjectConfig
        Public Property RFC As String
        Public Property ProjectId As Integer
    End Class
    ''' <summary>
    ''' Reads MultiEmpresaConfig.xml from Environment.CurrentDirectory, so the file found depends on
    ''' the process's working directory. If the file is absent, an empty file is written first so
    ''' that ReadXml always has something to read.
    ''' </summary>
    Public Shared Function CargarConfiguracionMultiempresa() As List(Of EmpresaProjectConfig)
        Dim Config As DataSet = Nothing
        Dim FileName As String
        Try
            FileName = Path.Combine(Environment.CurrentDirectory, "MultiEmpresaConfig.xml")
            If Not File.Exists(FileName) Then
                GuardarConfiguracionMultiempresa(Nothing)
            End If

            Config = New DataSet("MultiEmpresaConfig")
            Config.ReadXml(FileName)
            Dim ProjectsConfig As New List(Of EmpresaProjectConfig)
            ' A missing table or a table with no rows gives an empty list rather than Nothing, so
            ' the grid and OkSimpleButton_Click always receive a list.
            If Config.Tables.Contains("ImportacionGuardata") AndAlso Config.Tables("ImportacionGuardata").Rows.Count > 0 Then
                For Each Row As DataRow In Config.Tables("Importacionguardata").Rows
                    ProjectsConfig.Add(New EmpresaProjectConfig With {.RFC = Row("RFC"), .ProjectId = Row("ProjectId")})
                Next
            End If
            Return ProjectsConfig
        Catch ex As Exception
            ' The caught exception is not kept, so the message callers see names this method only.
            Throw New Exception($"CargarConfiguracionMultiempresa")
        Finally
            If Config IsNot Nothing Then Config.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the whole file from the given list. Passing Nothing writes the table with its two
    ''' columns and no rows, which is how CargarConfiguracionMultiempresa creates a missing file.
    ''' </summary>
    Public Shared Sub GuardarConfiguracionMultiempresa(ProjectsConfig As List(Of EmpresaProjectConfig))
        Dim Dts As DataSet = Nothing
        Dim Dt As DataTable = Nothing
        Dim FileName As String
        Try
            FileName = Path.Combine(Environment.CurrentDirectory, "MultiEmpresaConfig.xml")

            Dts = New DataSet("MultiEmpresaConfig")
            Dt = New DataTable("ImportacionGuardata")
            Dt.Columns.Add("RFC", GetType(String))
            Dt.Columns.Add("ProjectId", GetType(Integer))
            If ProjectsConfig IsNot Nothing Then
                For Each pConf As EmpresaProjectConfig In ProjectsConfig
                    Dt.Rows.Add(pConf.RFC.ToString, pConf.ProjectId)
                Next
            End If
            ' The table is placed inside a DataSet named MultiEmpresaConfig before writing, the
            ' same name CargarConfiguracionMultiempresa gives the DataSet it reads into.
            Dts.Tables.Add(Dt)
            Dt.WriteXml(FileName)
        Catch ex As Exception
            Throw New Exception($"GuardarConfiguracionMultiempresa")
        Finally
            If Dt IsNot Nothing Then Dt.Dispose()
            If Dts IsNot Nothing Then Dts.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds the ServerConfig field from the file plus the current controls. Server settings go
    ''' into the first ServerConfig entry, which is created if the list is empty, and the bindings
    ''' replace every existing BindingFields entry.
    ''' </summary>
    Private Sub ReadControls()
        Try
            Dim Config As Facturak.EntityObjects.CLS_ExternalTable_InfoServerConfig = Nothing
            ServerConfig = New Core.EntityObjects.CLS_ExternalTable_Info()
            ServerConfig = ServerConfig.LoadOrSaveFromFile(FileConfigName)
            If ServerConfig Is Nothing OrElse ServerConfig.ServerConfig.Count <= 0 Then
                Config = New Facturak.EntityObjects.CLS_ExternalTable_InfoServerConfig
                ServerConfig.ServerConfig.Add(Config)
            Else
                Config = ServerConfig.ServerConfig(0)
            End If

            ' Every value is trimmed, and the database and table names come from the combos' Text
            ' rather than EditValue.
            With Config
                .Server = ServerTextEdit.Text.Trim
                .UserName = UserTextEdit.Text.Trim
                .Password = PasswordTextEdit.Text.Trim
                .DataBaseName = DataBaseComboBoxEdit.Text.Trim
                .TableName = TableNameComboBoxEdit.Text.Trim
            End With

            ' Clearing before the Add leaves exactly one bindings entry, the one FillControls
            ' looks up by ConfigId 1 and ConfigKey 1.
            If ServerConfig IsNot Nothing AndAlso ServerConfig.BindingFields.Count > 0 Then
                ServerConfig.BindingFields.Clear()
            End If

            Dim FieldList = New Facturak.EntityObjects.CLS_ExternalTable_InfoBindingFields
            FieldList.ConfigId = 1
            FieldList.ConfigKey = 1
            FieldList.Field = New List(Of Facturak.EntityObjects.CLS_ExternalTable_InfoBindingFieldsField)

            ' Reads the mapping grid by position: column 0 is the internal name and column 1 the
            ' external column, matching the Columna and ColumnaExterna order built in ColumnsReset
            ' and FillControls.
            For Each fRow As DataRow In TryCast(FieldNameGridControl.DataSource, DataTable).Rows
                Dim newField = New Facturak.EntityObjects.CLS_ExternalTable_InfoBindingFieldsField
                newField.FieldName = fRow(0)
                newField.BindingFieldName = fRow(1)
                FieldList.Field.Add(newField)
            Next
            ServerConfig.BindingFields.Add(FieldList)
        Catch ex As Exception
            Throw New Exception($"ReadControls: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first saved server entry for other callers, or Nothing when the file holds none.
    ''' </summary>
    Public Shared Function LoadConfig() As Facturak.EntityObjects.CLS_ExternalTable_InfoServerConfig
        Try
            Dim NewConfig As New Core.EntityObjects.CLS_ExternalTable_Info()
            NewConfig = NewConfig.LoadOrSaveFromFile(FileConfigName)
            If NewConfig IsNot Nothing AndAlso NewConfig.ServerConfig IsNot Nothing AndAlso NewConfig.ServerConfig.Count > 0 Then
                Return NewConfig.ServerConfig(0)
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception($"LoadConfig: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Returns the field list of the first bindings entry, or Nothing when none are saved. Unlike
    ''' FillControls, it does not check ConfigId or ConfigKey.
    ''' </summary>
    Public Shared Function LoadFieldsConfig() As List(Of Facturak.EntityObjects.CLS_ExternalTable_InfoBindingFieldsField)
        Try
            Dim NewConfig As New Core.EntityObjects.CLS_ExternalTable_Info()
            NewConfig = NewConfig.LoadOrSaveFromFile(FileConfigName)
            If NewConfig IsNot Nothing AndAlso NewConfig.BindingFields IsNot Nothing AndAlso NewConfig.BindingFields.Count > 0 Then
                Return NewConfig.BindingFields(0).Field
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception($"LoadConfig: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' The order matters. Credentials must be in the text boxes before GetDataBases, the database
    ''' must be set before GetTableName, and the table must be set before GetColumnsName, because
    ''' each step builds its connection or query from those controls.
    ''' </summary>
    Private Sub FillControls()
        Try
            ServerConfig = New Core.EntityObjects.CLS_ExternalTable_Info()
            ServerConfig = ServerConfig.LoadOrSaveFromFile(FileConfigName)
            If ServerConfig IsNot Nothing Then
                If ServerConfig.ServerConfig IsNot Nothing AndAlso ServerConfig.ServerConfig.Count > 0 Then
                    Dim Config = ServerConfig.ServerConfig(0)
                    Me.ServerTextEdit.Text = Config.Server
                    Me.UserTextEdit.Text = Config.UserName
                    Me.PasswordTextEdit.Text = Config.Password

                    Me.GetDataBases()
                    Me.DataBaseComboBoxEdit.EditValue = Config.DataBaseName

                    Me.GetTableName()
                    Me.TableNameComboBoxEdit.Text = Config.TableName

                    Dim Dt = New DataTable
                    Dt.Columns.Add("Columna", GetType(String))
                    Dt.Columns.Add("ColumnaExterna", GetType(String))

                    ' GetColumnsName fills the external-column dropdown and also resets the grid
                    ' to the ten default rows. The saved bindings in Dt replace that grid only
                    ' when BindingFields exists.
                    GetColumnsName()

                    If ServerConfig.BindingFields IsNot Nothing Then
                        ' If a bindings entry with ConfigId 1 and ConfigKey 1 is missing or has no
                        ' fields, Dt stays empty and the grid is shown with no rows.
                        Dim FieldList = ServerConfig.BindingFields.Find(Function(x) x.ConfigId = 1 And x.ConfigKey = 1)
                        If FieldList IsNot Nothing Then
                            If FieldList.Field.Count > 0 Then
                                For Each BindingField In FieldList.Field
                                    Dt.Rows.Add(BindingField.FieldName, BindingField.BindingFieldName)
                                Next
                            End If
                        End If
                        Me.FieldNameGridControl.DataSource = Dt
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception($"FillControls: {ex.Message}")
        End Try
    End Sub

    Private Sub GetDataBases()
        Try
            ' With no server text nothing is queried and the existing items stay. Otherwise the
            ' list is rebuilt from the first column of each row returned through master.
            If Not String.IsNullOrEmpty(ServerTextEdit.Text) Then
                Dim ConnectionString = SqlHelper.BuildSQLConnectionString(Me.ServerTextEdit.Text, Me.UserTextEdit.Text, Me.PasswordTextEdit.Text, "master")
                Dim sql = New Core.BusinessLayer.CLS_InterfazSql_BAL With {.ConnectionString = ConnectionString}
                Dim Table = sql.GetDatabases
                DataBaseComboBoxEdit.Properties.Items.Clear()
                If Table IsNot Nothing AndAlso Table.Rows.Count > 0 Then
                    For Each Column As DataRow In Table.Rows
                        DataBaseComboBoxEdit.Properties.Items.Add(Column(0))
                    Next
                End If
            End If
        Catch ex As Exception
            Throw New Exception($"GetDataBases: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Connects to the selected database and lists the first column of each returned row as table
    ''' choices; the old items are removed first, so an empty result leaves the combo empty.
    ''' </summary>
    Private Sub GetTableName()
        Try
            Dim ConnectionString = SqlHelper.BuildSQLConnectionString(Me.ServerTextEdit.Text,
                                                                      Me.UserTextEdit.Text,
                                                                      Me.PasswordTextEdit.Text,
                                                                      CStr(Me.DataBaseComboBoxEdit.EditValue))
            Dim sql = New Core.BusinessLayer.CLS_InterfazSql_BAL With {.ConnectionString = ConnectionString}
            Dim Table = sql.GetTablesName
            Me.TableNameComboBoxEdit.Properties.Items.Clear()
            If Table IsNot Nothing AndAlso Table.Rows.Count > 0 Then
                For Each Column As DataRow In Table.Rows
                    Me.TableNameComboBoxEdit.Properties.Items.Add(Column(0))
                Next
            End If
        Catch ex As Exception
            Throw New Exception($"GetDataBases: {ex.Message}")
        End Try
    End Sub

    Private Sub GetColumnsName()
        Try
            Dim ConnectionString = SqlHelper.BuildSQLConnectionString(Me.ServerTextEdit.Text,
                                                                      Me.UserTextEdit.Text,
                                                                      Me.PasswordTextEdit.Text,
                                                                      CStr(Me.DataBaseComboBoxEdit.EditValue))
            Dim sql = New Core.BusinessLayer.CLS_InterfazSql_BAL With {.ConnectionString = ConnectionString}
            ' The returned column names become the choices of the grid's external-column editor,
            ' so each mapping can only pick a column of the selected table.
            Dim Lista = sql.GetTableColumns(CStr(Me.TableNameComboBoxEdit.EditValue), ConnectionString)
            ColumnExternalRepositoryItemComboBox.Items.Clear()
            ' Any mapping the user had entered is discarded here, because ColumnsReset replaces
            ' the grid's data source with blank mappings.
            ColumnsReset()

            If Lista IsNot Nothing AndAlso Lista.Count > 0 Then
                ColumnExternalRepositoryItemComboBox.Items.Clear()
                ColumnExternalRepositoryItemComboBox.Items.AddRange(Lista)
            End If
            FieldNameGridControl.RefreshDataSource()
        Catch ex As Exception
            Throw New Exception($"GetColumnsName: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the ten fixed internal names (RFC, XML, XMLName, PDF, PDFName, UUID, Serie, Folio,
    ''' Fecha, Procesado) with empty external columns, in the column order that ReadControls reads
    ''' by index.
    ''' </summary>
    Private Sub ColumnsReset()
        Try
            Dim Dt As DataTable = New DataTable
            Dt.Columns.Add("Columna", GetType(String))
            Dt.Columns.Add("ColumnaExterna", GetType(String))
            Dt.Rows.Add("RFC", "")
            Dt.Rows.Add("XML", "")
            Dt.Rows.Add("XMLName", "")
            Dt.Rows.Add("PDF", "")
            Dt.Rows.Add("PDFName", "")
            Dt.Rows.Add("UUID", "")
            Dt.Rows.Add("Serie", "")
            Dt.Rows.Add("Folio", "")
            Dt.Rows.Add("Fecha", "")
            Dt.Rows.Add("Procesado", "")
            FieldNameGridControl.DataSource = Dt
        Catch ex As Exception
            Throw New Exception($"ColumnsReset: {ex.Message}")
        End Try
    End Sub

    Private Sub ClearControlls()
        Me.ServerTextEdit.Text = String.Empty
        Me.UserTextEdit.Text = String.Empty
        Me.PasswordTextEdit.Text = String.Empty
        Me.DataBaseComboBoxEdit.Text = String.Empty
        Me.TableNameComboBoxEdit.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Choosing another table reloads its columns and resets every mapping to blank.
    ''' </summary>
    Private Sub TableNameComboBoxEdit_SelectedValueChanged(sender As Object, e As EventArgs) Handles TableNameComboBoxEdit.SelectedValueChanged
        Try
            GetColumnsName()
        Catch ex As Exception
            Throw New Exception($"TableNameComboBoxEdit_SelectedValueChanged: {ex.Message}")
        End Try

    End Sub

    ''' <summary>
    ''' Choosing another database reloads its tables, clears the table choice and blanks the
    ''' mappings, so no mapping from the previous table carries over.
    ''' </summary>
    Private Sub DataBaseComboBoxEdit_SelectedValueChanged(sender As Object, e As EventArgs) Handles DataBaseComboBoxEdit.SelectedValueChanged
        Try
            GetTableName()
            TableNameComboBoxEdit.EditValue = Nothing
            ColumnsReset()
        Catch ex As Exception
            Throw New Exception($"DataBaseComboBoxEdit_SelectedIndexChanged: {ex.Message}")
        End Try

    End Sub

    ''' <summary>
    ''' The database list is requeried each time the combo gains focus. Errors are shown here rather
    ''' than rethrown because this runs as a focus event.
    ''' </summary>
    Private Sub DataBaseComboBoxEdit_Enter(sender As Object, e As EventArgs) Handles DataBaseComboBoxEdit.Enter
        Try
            GetDataBases()
        Catch ex As Exception
            MessageBox.Show($"DataBaseComboBoxEdit_Enter: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

End Class
End Namespace
